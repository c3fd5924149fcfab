namespace ALROTRA.Util
{
	/// <summary>
	/// Wraps one item of the list behind a FormattableList. BoundValue is the item's valueMember
	/// property; DisplayValue is its displayMember property, formatted by the FormatDisplayValue
	/// event.
	/// </summary>
	public class FormattableListItem
	{
		private object listItem;
		private string valueMember;
		private string displayMember;

		public event FormatDisplayValueEventHandler FormatDisplayValue;

		public FormattableListItem(object listItem, string valueMember, string displayMember)
		{
			this.listItem = listItem;
			this.valueMember = valueMember;
			this.displayMember = displayMember;
		}

		public object ListItem
		{
			get { return listItem; }
		}

		public object BoundValue
		{
			get { return MemberValue(valueMember); }
		}

		public string DisplayValue
		{
			get
			{
				FormatDisplayValueEventArgs e = new FormatDisplayValueEventArgs(listItem, StringUtil.Denullify(MemberValue(displayMember)));
				if (FormatDisplayValue != null)
					FormatDisplayValue(this, e);
				return e.DisplayValue;
			}
		}

		private object MemberValue(string member)
		{
			if (StringUtil.IsEmpty(member))
				return listItem;
			return ReflectionUtil.GetPropertyDescriptor(listItem, member).GetValue(listItem);
		}

		public override string ToString()
		{
			return DisplayValue;
		}
	}
}
