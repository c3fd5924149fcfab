using System;
using System.IO;
using System.Web;
using System.Web.Hosting;

namespace ALROTRA.Util.Example
{
	/// <summary>
	/// Hosts ASP.NET in this process and prints the page it renders: Example [page.aspx]
	/// </summary>
	public class PageHost : MarshalByRefObject
	{
		public string Render(string page)
		{
			StringWriter writer = new StringWriter();
			HttpRuntime.ProcessRequest(new SimpleWorkerRequest(page, "", writer));
			return writer.ToString();
		}

		public static void Main(string[] args)
		{
			string siteDir = Path.GetDirectoryName(Path.GetDirectoryName(typeof(PageHost).Assembly.Location));
			PageHost host = (PageHost)ApplicationHost.CreateApplicationHost(typeof(PageHost), "/", siteDir);
			Console.WriteLine(host.Render(args.Length > 0 ? args[0] : "Default.aspx"));
		}
	}
}
