/*
 * A markup-less wrapper control that fills itself at PreRender from a file under the application's
 * templates/<CustomerName>/<FileName> folder. The file is parsed into a control tree and added as
 * a child. If the file is missing or empty, the template declared in the page is used instead. The
 * begin and end tags are left out, so only the content renders.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.IO;
using System.Configuration;

namespace ALROTRA.Util
{

	public class WebTemplate : WebControl, INamingContainer
	{
		/// <summary>
		/// The same key names both the appSettings entry and the ViewState slot.
		/// </summary>
		const string customerNameAppSetting = "CustomerName";

		ITemplate template = null;
		[TemplateContainer(typeof(WebTemplate))]
		public ITemplate Template
		{
			get { return template; }
			set { template = value; }
		}

		[System.ComponentModel.Category("Behavior"), System.ComponentModel.Description("The name of the file to read from the TemplateFolder"), System.ComponentModel.DefaultValue("")]
		public string FileName
		{
			get { return StringUtil.Denullify(ViewState["FileName"]); }
			set { ViewState["FileName"] = value; }
		}
		
		[System.ComponentModel.Category("Behavior"), System.ComponentModel.Description("The name of the subfolder of the template root"), System.ComponentModel.DefaultValue("")]
		public string CustomerName
		{
			get
			{
				// A non-empty app setting overrides the property, so the setter only has an effect
				// when that setting is missing or empty.
				string name = ConfigurationSettings.AppSettings[WebTemplate.customerNameAppSetting];
				if (StringUtil.IsEmpty(name))
					name = StringUtil.Denullify(ViewState[WebTemplate.customerNameAppSetting]);
				return name;
			}
			set
			{
				ViewState[WebTemplate.customerNameAppSetting] = value;
			}
		}

		/// <summary>
		/// Returns null when the file does not exist; the caller reads the stream and must close
		/// it.
		/// </summary>
		private StreamReader FindFile()
		{
			StreamReader r = null;
			HttpRequest req = HttpContext.Current.Request;
			// looks for ~/templates/<customer>/<file>
			string templateDir = Path.Combine(req.MapPath(req.ApplicationPath), "templates");
			string customerDir = Path.Combine(templateDir, this.CustomerName);
			string fullPath = Path.Combine(customerDir, this.FileName);
			FileInfo file = new FileInfo(fullPath);
			if (file.Exists)
				r = File.OpenText(fullPath);
			return r;
		}

		/// <summary>
		/// Empty overrides keep WebControl from writing its wrapping element.
		/// </summary>
		public override void RenderBeginTag(HtmlTextWriter writer) {}
		public override void RenderEndTag(HtmlTextWriter writer) {}

		protected override void OnPreRender(EventArgs e)
		{
			base.OnPreRender (e);

			// nb this means that the file stream will only be opened if OnPreRender ever gets called
			Control control = null;
			StreamReader reader = null;
			string contents = "";
			reader = FindFile();
			if (reader != null)
				contents = reader.ReadToEnd();
			
			// An empty file is treated like a missing one and falls back to the declared Template.
			if (StringUtil.IsEmpty(contents))
			{
				if (reader != null) reader.Close();
				// if we could not open the template, then use the .ASPX's declared Template
				if (template != null)
					template.InstantiateIn(this);
			} else {
				try 
				{
					// ParseControl builds controls from the file's markup text. The finally block
					// closes the reader even if parsing throws.
					control = Page.ParseControl(contents);
					this.Controls.Add(control);
				} finally {
					if (reader != null) reader.Close();
				}
			}
		}
	}
}
