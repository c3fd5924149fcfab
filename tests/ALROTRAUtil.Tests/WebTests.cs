/*
 * Renders Web controls to strings without a page request. This checks the read-only label controls
 * and WebControlUtil's selection, grid paging and image whitespace helpers on controls built in
 * code.
 */
using System.Data;
using System.IO;
using System.Web.UI;
using System.Web.UI.WebControls;
using Xunit;

namespace ALROTRA.Util.Tests
{
	public class WebTests
	{
		private static string Render(Control control)
		{
			StringWriter writer = new StringWriter();
			control.RenderControl(new HtmlTextWriter(writer));
			return writer.ToString();
		}

		[Fact]
		public void LabelsRenderTextWhenReadOnlyAndInputsOtherwise()
		{
			TextBoxLabel text = new TextBoxLabel();
			text.ID = "name";
			text.Text = "a<b\r\nc";
			Assert.Contains("<input", Render(text));
			text.IsReadOnly = true;
			// When read-only, the text is HTML-encoded with the line break turned into a br tag,
			// and empty text renders as a non-breaking space.
			Assert.Equal("a&lt;b<br>c", Render(text));
			text.Text = "";
			Assert.Equal("&nbsp;", Render(text));

			DropDownLabel list = new DropDownLabel();
			list.Items.Add(new ListItem("One & only", "1"));
			list.Items.Add(new ListItem("Two", "2"));
			WebControlUtil.SelectItemByValue(list, "1");
			Assert.Contains("<select", Render(list));
			list.IsReadOnly = true;
			// A read-only drop-down renders the selected item's encoded text instead of a select
			// element.
			Assert.Equal("One &amp; only", Render(list));
		}

		[Fact]
		public void SelectsItemsByValueAndReportsTheSelection()
		{
			ListBox list = new ListBox();
			list.Items.Add(new ListItem("One", "1"));
			list.Items.Add(new ListItem("Two", "2"));
			WebControlUtil.SelectItemByValue(list, "2");
			Assert.Equal("Two", WebControlUtil.SelectedItemText(list));
			// Selecting a value that no item has clears the earlier selection, so
			// SelectedItemValue returns an empty string.
			WebControlUtil.SelectItemByValue(list, "3");
			Assert.Equal("", WebControlUtil.SelectedItemValue(list));
		}

		[Fact]
		public void ResetsAPageIndexPastTheEndAndRemovesWhitespaceAfterImages()
		{
			DataTable table = new DataTable();
			table.Columns.Add("x");
			for (int i = 0; i < 25; i++) table.Rows.Add(i.ToString());
			DataGrid grid = new DataGrid();
			grid.AllowPaging = true;
			grid.PageSize = 10;
			grid.DataSource = table.DefaultView;
			grid.CurrentPageIndex = 2;
			WebControlUtil.GridFixPagingOverflow(grid);
			// 25 rows at 10 per page give three pages, 0 to 2, so index 2 is kept while 3 is reset
			// to the first page.
			Assert.Equal(2, grid.CurrentPageIndex);
			grid.CurrentPageIndex = 3;
			WebControlUtil.GridFixPagingOverflow(grid);
			Assert.Equal(0, grid.CurrentPageIndex);

			Panel panel = new Panel();
			panel.Controls.Add(new Image());
			panel.Controls.Add(new LiteralControl(" \r\n\t"));
			panel.Controls.Add(new LiteralControl(" "));
			panel.Controls.Add(new LiteralControl("text"));
			WebControlUtil.ImageWhitespaceRemove(panel);
			// Only the whitespace-only literals after the image are removed, leaving the image and
			// the text literal.
			Assert.Equal(2, panel.Controls.Count);
			Assert.Equal("text", ((LiteralControl)panel.Controls[1]).Text);
		}
	}
}
