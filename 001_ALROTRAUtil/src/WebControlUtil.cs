/*
 * Static helpers for web controls: selecting list items by value, resetting a DataGrid page index
 * that is out of range, and removing whitespace-only literals that follow images.
 */
using System;
using System.Data;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace ALROTRA.Util
{
	public class WebControlUtil
	{
		public static void SelectItemByValue(ListControl listControl, string value)
		{
			ListItem li = listControl.Items.FindByValue(value);
			// A value that is not found clears the selection rather than keeping the previous one.
			if(li == null) listControl.SelectedIndex = -1;
			else listControl.SelectedIndex = listControl.Items.IndexOf(li);
		}
		public static void SelectItemByValue(System.Web.UI.HtmlControls.HtmlSelect listControl, string value)
		{
			ListItem li = listControl.Items.FindByValue(value);
			if(li == null) listControl.SelectedIndex = -1;
			else listControl.SelectedIndex = listControl.Items.IndexOf(li);
		}

		public static string SelectedItemText(ListControl listControl)
		{
			// With no selection an empty string is returned, not null.
			if(listControl.SelectedIndex == -1) return "";
			return listControl.SelectedItem.Text;
		}
		public static string SelectedItemValue(ListControl listControl)
		{
			if(listControl.SelectedIndex == -1) return "";
			return listControl.SelectedItem.Value;
		}

		public static void GridFixPagingOverflow(DataGrid grd)
		{
			DataView dv = grd.DataSource as DataView;
			// Only a DataView data source is checked; any other source leaves the page index as it
			// is.
			if(grd.AllowPaging && dv != null)
			{
				int pageIndex = grd.CurrentPageIndex;
				int pageCount = dv.Count / grd.PageSize;
				// The page count is rounded up: 25 rows at PageSize 10 gives 2 + 1 = 3 pages, so
				// index 3 is reset to 0. With zero rows every index is reset.
				if((dv.Count % grd.PageSize) > 0) pageCount++;
				if(pageIndex >= pageCount) grd.CurrentPageIndex = 0;
			}
		}

		/// <summary>
		/// Walks the tree depth-first and removes a LiteralControl made only of spaces, tabs and
		/// line breaks when it directly follows an Image.
		/// </summary>
		public static void ImageWhitespaceRemove(System.Web.UI.Control parent)
		{
			int i = 0;
			while (i < parent.Controls.Count)
			{
				System.Web.UI.Control control = parent.Controls[i];
				ImageWhitespaceRemove(control);

				// This guard makes sure there is a sibling at i + 1 to look at.
				if (i < parent.Controls.Count - 1)
				{
					// This requires that the image is immediately followed by a literal
					//	(likely LiteralControl) with only whitespace content
					System.Web.UI.WebControls.Image theImage = control as System.Web.UI.WebControls.Image;
					if (theImage != null)
					{
						System.Web.UI.LiteralControl literal = theImage.Parent.Controls[i + 1] as System.Web.UI.LiteralControl;
						if (literal != null)
						{
							StringBuilder literalText = new StringBuilder(literal.Text);
							literalText.Replace(" ", "");
							literalText.Replace("\t", "");
							literalText.Replace("\n", "");
							literalText.Replace("\r", "");
							if (literalText.Length == 0)
							{
								theImage.Parent.Controls.Remove(literal);
								// i is not advanced, so the same image is checked again against
								// its new next sibling, and a run of whitespace literals after it
								// is removed one by one.
								continue;
							}
						}
					}
				}
				++i;
			}
		}
	}
}
