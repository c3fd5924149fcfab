/*
 * A TextBox that, while IsReadOnly is set, writes its Text as encoded HTML instead of an input
 * field. The flag lives in ViewState, so it survives postbacks.
 */
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel;
using ALROTRA.Util;

namespace ALROTRA.Util
{
	[
	ToolboxData("<{0}:TextBoxLabel runat=server></{0}:TextBoxLabel>"),
	Description("The TextBoxLabel behaves as either a TextBox or label, depending on it's IsReadOnly property")
	]
	public class TextBoxLabel : TextBox
	{
		[
		Browsable(true),
		Category("Appearance"),
		Description("Indicates if either a label or a TextBox should be displayed")
		]
		public bool IsReadOnly
		{
			get
			{
				object o = ViewState["RO"];
				// With no ViewState entry the control is editable.
				return (o != null && (bool)o);
			}
			set
			{
				ViewState["RO"] = value;
			}
		}	// public bool IsReadOnly
		
		
		protected override void Render(HtmlTextWriter writer)
		{
			if(IsReadOnly)
			{
				string formatted = HTMLUtil.HTMLEncodeWithLineBreaks(Text);
				// An empty value still writes visible content.
				if (formatted.Length == 0) formatted = "&nbsp;";
				writer.Write(formatted);
			}
			else
				base.Render (writer);
		}
		
	}
}
