using System;
using System.IO;
using System.Reflection;

namespace ALROTRA.Util
{
	public class ResourceUtil
	{
		/// <summary>
		/// Returns the named manifest resource from the first loaded assembly that holds it.
		/// </summary>
		public static Stream GetResourceStream(string name)
		{
			foreach(Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
			{
				if (assembly.IsDynamic)
					continue;
				Stream stream = assembly.GetManifestResourceStream(name);
				if (stream != null)
					return stream;
			}
			throw new ApplicationException("Resource '" + name + "' not found");
		}
	}
}
