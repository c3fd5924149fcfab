/*
 * Reads a text resource embedded in the test assembly and expects an ApplicationException naming a
 * missing one. Also checks that the reported version is the calling test assembly's.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace ALROTRA.Util.Tests
{
	public class ResourceTests
	{
		[Fact]
		public void ReadsResourcesOfLoadedAssembliesAndTheCallersVersion()
		{
			using (StreamReader reader = new StreamReader(ResourceUtil.GetResourceStream("ALROTRA.Util.Tests.Greeting.txt")))
				Assert.Equal("Hello from a resource", reader.ReadToEnd());
			ApplicationException ex = Assert.Throws<ApplicationException>(() => ResourceUtil.GetResourceStream("Missing.xml"));
			Assert.Contains("Missing.xml", ex.Message);
			Assert.Equal(Assembly.GetExecutingAssembly().GetName().Version.ToString(), AssemblyUtil.GetAssemblyVersionString());
		}
	}
}
