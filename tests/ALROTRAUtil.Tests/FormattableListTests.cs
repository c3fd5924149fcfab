/*
 * Builds a two-row DataView for each test and checks how FormattableList wraps its rows in
 * FormattableListItem objects. Also checks how the wrap, unwrap and format events let handlers
 * take over.
 */
using System.Data;
using Xunit;

namespace ALROTRA.Util.Tests
{
	public class FormattableListTests
	{
		private static DataView People()
		{
			DataTable table = new DataTable();
			table.Columns.Add("ID", typeof(int));
			table.Columns.Add("Name", typeof(string));
			table.Rows.Add(1, "Ann");
			table.Rows.Add(2, "Bob");
			return table.DefaultView;
		}

		[Fact]
		public void WrapsItemsWithDisplayValueFromTheEventAndUnwrapsThem()
		{
			DataView view = People();
			FormattableList list = new FormattableList(view, "ID", "Name");
			list.FormatDisplayValue += delegate(object sender, FormatDisplayValueEventArgs e)
			{
				// The handler receives the unformatted Name and prefixes the row's ID, giving 1 -
				// Ann.
				e.DisplayValue = ((DataRowView)e.ListItem)["ID"] + " - " + e.DisplayValue;
			};
			FormattableListItem first = (FormattableListItem)list[0];
			Assert.Equal("1 - Ann", first.DisplayValue);
			Assert.Equal(2, ((FormattableListItem)list[1]).BoundValue);
			// The wrapper holds the view's own DataRowView, and IndexOf accepts the wrapper.
			Assert.Same(view[0], first.ListItem);
			Assert.Equal(0, list.IndexOf(first));

			int n = 0;
			foreach (FormattableListItem item in list)
				Assert.Equal(view[n++], item.ListItem);
			Assert.Equal(2, n);
			// Item properties still expose the view's Name column, and no sort property is
			// reported.
			Assert.NotNull(list.GetItemProperties(null).Find("Name", false));
			Assert.Null(list.SortProperty);
		}

		[Fact]
		public void HandlersMaySupplyTheirOwnWrappersAndItems()
		{
			DataView view = People();
			FormattableList list = new FormattableList(view, "ID", "Name");
			list.WrapListItem += delegate(object sender, WrapListItemEventArgs e)
			{
				// This wrapper binds Name instead of ID, so BoundValue becomes Ann.
				e.ListItemWrapper = new FormattableListItem(e.ListItem, "Name", "Name");
			};
			Assert.Equal("Ann", ((FormattableListItem)list[0]).BoundValue);

			object unwrapped = null;
			list.UnwrapListItem += delegate(object sender, UnwrapListItemEventArgs e) { unwrapped = e.ListItemWrapper; };
			FormattableListItem wrapper = (FormattableListItem)list[1];
			// Assigning through the indexer raises UnwrapListItem with the wrapper first. The
			// handler supplies no item, and the assignment then throws ArgumentException.
			Assert.Throws<System.ArgumentException>(() => list[0] = wrapper);
			Assert.Same(wrapper, unwrapped);
		}
	}
}
