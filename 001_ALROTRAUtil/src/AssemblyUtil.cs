using System.Reflection;
using System.Runtime.CompilerServices;

namespace ALROTRA.Util
{
	public class AssemblyUtil
	{
		/// <summary>
		/// The version of the assembly that calls this method, for example "1.0.0.0".
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string GetAssemblyVersionString()
		{
			return Assembly.GetCallingAssembly().GetName().Version.ToString();
		}
	}
}
