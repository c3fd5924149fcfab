using System;

namespace ALROTRA.Util
{
	/// <summary>
	/// DisplayValue starts as the unformatted value; a handler replaces it with the text to show.
	/// </summary>
	public class FormatDisplayValueEventArgs : EventArgs
	{
		private object listItem;
		private string displayValue;

		public FormatDisplayValueEventArgs(object listItem, string displayValue)
		{
			this.listItem = listItem;
			this.displayValue = displayValue;
		}

		public object ListItem
		{
			get { return listItem; }
		}

		public string DisplayValue
		{
			get { return displayValue; }
			set { displayValue = value; }
		}
	}

	/// <summary>
	/// A handler may set ListItemWrapper; when it stays null the list builds the default wrapper.
	/// </summary>
	public class WrapListItemEventArgs : EventArgs
	{
		private object listItem;
		private FormattableListItem listItemWrapper;

		public WrapListItemEventArgs(object listItem)
		{
			this.listItem = listItem;
		}

		public object ListItem
		{
			get { return listItem; }
		}

		public FormattableListItem ListItemWrapper
		{
			get { return listItemWrapper; }
			set { listItemWrapper = value; }
		}
	}

	/// <summary>
	/// A handler may set ListItem; when it stays null the list unwraps the wrapper itself.
	/// </summary>
	public class UnwrapListItemEventArgs : EventArgs
	{
		private object listItemWrapper;
		private object listItem;

		public UnwrapListItemEventArgs(object listItemWrapper)
		{
			this.listItemWrapper = listItemWrapper;
		}

		public object ListItemWrapper
		{
			get { return listItemWrapper; }
		}

		public object ListItem
		{
			get { return listItem; }
			set { listItem = value; }
		}
	}
}
