/*
 * DropDownList that, while IsReadOnly is set, renders only the HTML-encoded text of its selected
 * item instead of the select element; the flag lives in view state, so it survives postbacks.
 */
using System.Web.UI;
using System.Web.UI.WebControls;
using System.ComponentModel;

namespace ALROTRA.Util
{
	[
		ToolboxData("<{0}:DropDownLabel runat=server></{0}:DropDownLabel>"),
		Description("The DropDownLabel behaves as either a DropDownList or label, depending on it's readonly property")
	]
	public class DropDownLabel: System.Web.UI.WebControls.DropDownList
	{

		[
			Browsable(true), 
			Description("Indicates if either a label or a DropDownList should be displayed"),
			Category("Appearance")
		]
		public bool IsReadOnly
		{
			// An unset view state entry reads as false, so a new control renders as an editable
			// list.
			get	{ object o=ViewState["RO"]; return ((o == null) ? false : (bool)o);}
			set { ViewState["RO"] = value; }
		}

		protected override void LoadViewState(object savedState) 
		{
			base.LoadViewState(savedState);
			System.Diagnostics.Debug.WriteLine ( this.ID + " "+ this.IsReadOnly);
		}

        protected override void Render(HtmlTextWriter writer)
        {
            if (IsReadOnly)
                writer.Write(System.Web.HttpUtility.HtmlEncode(WebControlUtil.SelectedItemText(this)));
            else
                base.Render (writer);
        }

	}
}
