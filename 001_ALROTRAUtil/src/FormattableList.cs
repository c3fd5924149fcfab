using System;
using System.Collections;
using System.ComponentModel;

namespace ALROTRA.Util
{
    /// <summary>
    /// FormattableList is an implementation of IList, IBindingList, and ITypedList designed to wrap an existing list (or list-like object) to present the DisplayValue calculation
    /// functionality.  It handles the conversion from the parent list object to a "FormattableListItem" object which represents the formatted display of the corresponding
    /// item from the underlying list.  The advantage of this approach is that list items can be bound to regular web or Windows forms controls for "lookup" behavior.  When bound
    /// to a Windows forms control, the DataSourceUpdateMode should be set to OnPropertyChanged.  When bound to a web forms control, the control should be set to post back if it
    /// is updated.
    /// </summary>
    public class FormattableList : IList, ITypedList, IBindingList
    {

        /// <summary>
        /// The name of the DisplayValue property of the FormattableListItemWrappers inserted into the FormattableList.  This is used
        /// for binding purposes and bound control reflection.
        /// </summary>
        public const string WrapperDisplayMember = "DisplayValue";

        /// <summary>
        /// The name of the ValueMember property of the FormattableListItemWrappers inserted into the FormattableList.  This is used
        /// for binding purposes and bound control reflection.
        /// </summary>
        public const string WrapperValueMember = "BoundValue";

        /// <summary>
        /// Create a new FormattableList wrapping an existing (underlying) list and specifying the mapping to be
        /// used for the DisplayValue and BoundValue properties of the wrapper, into the underlying list objects
        /// </summary>
        /// <param name="wrappedList">The list to wrap</param>
        /// <param name="valueMember">The name of the property from the underlying list items to map to the BoundValue property of the FormattableListItem</param>
        /// <param name="displayMember">The name of the property from the underlying list items to map to the DisplayValue property of the FormattableListItem</param>
        public FormattableList(IList wrappedList, string valueMember, string displayMember)
        {
            // The list is stored by reference, not copied. IBindingList and ITypedList members
            // cast it, so those members throw if it lacks those interfaces.
            this.wrappedList = wrappedList;
            this.valueMember = valueMember;
            this.displayMember = displayMember;
        }


        /// <summary>
        /// Create an event to allow custom list item wrapper creation when adding items.  Normally, the FormattableList engine constructs an item wrapper automatically, using the specified
        /// valueMember and displayMember properties, if that wrapper is not created by the event handler.
        /// </summary>
        public event WrapListItemEventHandler WrapListItem;

        /// <summary>
        /// Create an event to allow custom list item unwrapping when removing items.  Normally, the FormattableList engine unwraps the item wrapper automatically, using the specified
        /// valueMember and displayMember properties, if that item is not created by the event handler.
        /// </summary>
        public event UnwrapListItemEventHandler UnwrapListItem;

        /// <summary>
        /// Create an event to handle the DisplayValue calculation and formatting for the items must be defined in
        /// the host because it has no knowledge of the process of synthesizing the DisplayValue property for each item (other than
        /// the FormattableListItem.DisplayValue property being specified as a "value + name description").
        /// </summary>
        public event FormatDisplayValueEventHandler FormatDisplayValue;

        /// <summary>
        /// This creates FormattableListItemWrappers around each list item.  The host must handle the
        /// FormattableListItem.FormatDisplayValue event to format the DisplayValue item text.
        /// </summary>
        /// <param name="e">The list item wrapper event argument object.  This contains the list item as a property.</param>
        /// <returns>The wrapped list item corresponding to the list item passed in the event argument.  This list item
        /// contains a "DisplayValue" property which can be used to bind directly to controls.  Note that the host
        /// must fill this DisplayValue by handling the specialized OnFormatDisplayValue event.</returns>
        public virtual object OnWrapListItem(WrapListItemEventArgs e)
        {
            if (WrapListItem != null)
                WrapListItem(this, e);
            // A handler may supply its own wrapper. Otherwise a default wrapper is built from the
            // member names.
            if (e.ListItemWrapper == null)
                e.ListItemWrapper = new FormattableListItem(e.ListItem, this.valueMember, this.displayMember);
            // Each wrapper forwards its formatting requests to this list's FormatDisplayValue
            // event.
            e.ListItemWrapper.FormatDisplayValue += new FormatDisplayValueEventHandler(ListItemWrapper_FormatDisplayValue);
            return e.ListItemWrapper;
        }

        private void ListItemWrapper_FormatDisplayValue(object sender, FormatDisplayValueEventArgs e)
        {
            OnFormatDisplayValue( e );
        }

        protected virtual void OnFormatDisplayValue(FormatDisplayValueEventArgs e)
        {
			if(FormatDisplayValue  != null)
				FormatDisplayValue( this, e );
        }

        /// <summary>
        /// This unwraps a FormattableListItemWrapper, removing the wrapper, returning the underlying list
        /// item object.  This is necessary when an item is being removed, to ensure that the underlying
        /// list does not retain a reference to the item.
        /// </summary>
        /// <param name="e">The UnwrapListItemEventArgs that contains the item to unwrap, and to contain the
        /// unwrapped list item.</param>
        /// <returns>The list item unwrapped from the FormattableListItem, or generated by the UnwrapListItemEventHandler</returns>
        protected virtual object OnUnwrapListItem(UnwrapListItemEventArgs e)
        {
            if (UnwrapListItem != null)
                UnwrapListItem(this, e);
            // A handler's result wins. Otherwise a FormattableListItem is unwrapped, and any other
            // value passes through as it is.
            if (e.ListItem != null)
                return e.ListItem;
            else if (e.ListItemWrapper is FormattableListItem)
                return ((FormattableListItem)e.ListItemWrapper).ListItem;
            else
                return e.ListItemWrapper;
        }

        #region Property Descriptor Mapping

        /// <summary>
        /// This handles the mapping of the wrapper property descriptors to the property descriptors defined by the wrapped list item type (ie, the
        /// type of the underlying list).
        /// </summary>
        /// <param name="wrapperProperty">The wrapper property descriptor to map to the underlying type's property descriptor</param>
        /// <returns>The underlying type's property descriptor corresponding to this wrapper property descriptor</returns>
        private PropertyDescriptor MapWrapperProperty(PropertyDescriptor wrapperProperty)
        {
            // Only DisplayValue and BoundValue map. Any other wrapper property throws.
            if (wrapperProperty.Name == WrapperDisplayMember)
                return WrappedTypedList.GetItemProperties(null).Find(displayMember, false);
            else if (wrapperProperty.Name == WrapperValueMember)
                return WrappedTypedList.GetItemProperties(null).Find(valueMember, false);
            else
                throw new ApplicationException(String.Format("Unknown wrapper property {0}", wrapperProperty));
        }

        /// <summary>
        /// This handles the mapping of the wrapped type's property descriptors to the wrapper property descriptors.
        /// </summary>
        /// <param name="listProperty">The wrapped (underlying) object's property descriptor to map to the wrapper list's property descriptor.</param>
        /// <returns>The wrapper property corresponding to the underlying list's property</returns>
        private PropertyDescriptor MapListProperty(PropertyDescriptor listProperty)
        {
            // An unsorted list has no sort property, which maps to none.
            if (listProperty == null)
                return null;
            if (listProperty.Name == displayMember)
                return ReflectionUtil.GetPropertyDescriptor(this, WrapperDisplayMember);
            else if (listProperty.Name == valueMember)
                return ReflectionUtil.GetPropertyDescriptor(this, WrapperValueMember);
            else
                throw new ApplicationException(String.Format("Unknown list property {0}", listProperty));
        }

        #endregion

        #region Type Properties

        /// <summary>
        /// Gets the IBindingList that is the underlying list.  This is used to implement the
        /// IBindingList methods in the wrapper.
        /// </summary>
        private IBindingList WrappedBindingList
        {
            get
            {
                return (IBindingList)wrappedList;
            }
        }

        /// <summary>
        /// Gets the ITypedList that is the underlying list.  This is used to implement the
        /// IBindingList methods in the wrapper.
        /// </summary>
        private ITypedList WrappedTypedList
        {
            get
            {
                return (ITypedList)wrappedList;
            }
        }

        private IList wrappedList;

        /// <summary>
        /// Get or set the name of the field in each item of the underlying list to be mapped to the "BoundValue" wrapper property.
        /// </summary>
        public string ValueMember
        {
            get
            {
                return valueMember;
            }
            set
            {
                valueMember = value;
            }
        }
        private string valueMember;

        /// <summary>
        /// Get or set the name of the field in each item of the underlying list to be mapped to th "DisplayValue" wrapper property.
        /// </summary>
        public string DisplayMember
        {
            get
            {
                return displayMember;
            }
            set
            {
                displayMember = value;
            }
        }
        private string displayMember;

        /// <summary>
        /// Forward the call to the IsReadOnly property to the underlying list.
        /// </summary>
        public bool IsReadOnly
        {
            get
            {
                return wrappedList.IsReadOnly;
            }
        }

        /// <summary>
        /// Forward the indexer method to the underlying list's indexer method.  Wrap the item in a FormattableListItemWrapper<br></br><br></br>
        /// <b>NOTE</b>: This method creates a NEW wrapper each time it is called -- this prevents this method from being reentrant (suitable for use in threading or in recursive 
        /// event handlers.
        /// </summary>
        public object this[int index]
        {
            get
            {
                // Every read builds a new wrapper with a new event subscription, so two reads of
                // one index return different objects.
                object listItem = wrappedList[index];
                WrapListItemEventArgs e = new WrapListItemEventArgs(listItem);
                return OnWrapListItem(e);
            }
            set
            {
                UnwrapListItemEventArgs e = new UnwrapListItemEventArgs(value);
                // The value is unwrapped before it is stored, so the underlying list holds only
                // the original items.
                wrappedList[index] = OnUnwrapListItem(e);
            }
        }
        #endregion

        #region IList Members

        public void RemoveAt(int index)
        {
            wrappedList.RemoveAt(index);
        }
        public void Insert(int index, object value)
        {
            // Insert, Remove, Contains, IndexOf and Add require a FormattableListItem. Any other
            // type throws InvalidCastException.
            wrappedList.Insert(index, ((FormattableListItem)value).ListItem);
        }
        public void Remove(object value)
        {
            wrappedList.Remove(((FormattableListItem)value).ListItem);
        }
        public bool Contains(object value)
        {
            return wrappedList.Contains(((FormattableListItem)value).ListItem);
        }
        public void Clear()
        {
            wrappedList.Clear();
        }
        public int IndexOf(object value)
        {
            return wrappedList.IndexOf(((FormattableListItem)value).ListItem);
        }
        public int Add(object value)
        {
            return wrappedList.Add(((FormattableListItem)value).ListItem);
        }
        public bool IsFixedSize
        {
            get { return wrappedList.IsFixedSize; }
        }

        #endregion

        #region ICollection Members

        public bool IsSynchronized
        {
            get { return wrappedList.IsSynchronized; }
        }

        public int Count
        {
            get { return wrappedList.Count; }
        }

        public void CopyTo(Array array, int index)
        {
            // Wraps each item through the indexer, so the array gets fresh wrappers rather than
            // the underlying items.
            for (int i = 0; i < Count; i++)
                array.SetValue(this[i], index + i);
        }

        public object SyncRoot
        {
            get { return wrappedList.SyncRoot; }
        }

        #endregion

        #region IEnumerable Members

        public IEnumerator GetEnumerator()
        {
            return new FormattableListEnumerator(this, wrappedList.GetEnumerator());
        }

        #endregion

        #region ITypedList Members

        public PropertyDescriptorCollection GetItemProperties(PropertyDescriptor[] listAccessors)
        {
            return WrapPropertyDescriptors(WrappedTypedList.GetItemProperties(listAccessors)); 
        }

        public string GetListName(PropertyDescriptor[] listAccessors)
        {
            return this.WrappedTypedList.GetListName(listAccessors);  
        }

        #endregion

        /// <summary>
        /// Wrap the list of property descriptors from the underlying type, to those describing (mapping to) this wrapper object.  Currently
        /// this completely defeats the mapping of property descriptors, but could be enhanced to specify the wrapper property names explicitly
        /// </summary>
        /// <param name="descriptors">The underlying object's property descriptor list</param>
        /// <returns>The wrapper's property descriptor list</returns>
        private PropertyDescriptorCollection WrapPropertyDescriptors(PropertyDescriptorCollection descriptors)
        {
            // Returns the underlying descriptors unchanged, so binding sees the item's own
            // property names.
            return descriptors;
        }

        #region IBindingList Members

        public void AddIndex(PropertyDescriptor property)
        {
            this.WrappedBindingList.AddIndex(MapWrapperProperty(property));
        }

        public bool AllowNew
        {
            get { return this.WrappedBindingList.AllowNew; }
        }

        public void ApplySort(PropertyDescriptor property, ListSortDirection direction)
        {
            this.WrappedBindingList.ApplySort(MapWrapperProperty(property), direction);
        }

        public PropertyDescriptor SortProperty
        {
            get { return this.MapListProperty(this.WrappedBindingList.SortProperty); }
        }

        public int Find(PropertyDescriptor property, object key)
        {
            return this.WrappedBindingList.Find(this.MapWrapperProperty(property), key);
        }

        public bool SupportsSorting
        {
            get { return this.WrappedBindingList.SupportsSorting; }
        }

        public bool IsSorted
        {
            get { return this.WrappedBindingList.IsSorted; }
        }

        public bool AllowRemove
        {
            get { return this.WrappedBindingList.AllowRemove; }
        }

        public bool SupportsSearching
        {
            get { return this.WrappedBindingList.SupportsSearching; }
        }

        public ListSortDirection SortDirection
        {
            get { return this.WrappedBindingList.SortDirection; }
        }

        /// <summary>
        /// Handlers attach straight to the underlying list, so their sender and item indexes are
        /// the underlying list's.
        /// </summary>
        public event ListChangedEventHandler ListChanged
        {
            add
            {
                this.WrappedBindingList.ListChanged += value;
            }
            remove
            {
                this.WrappedBindingList.ListChanged -= value;
            }
        }

        public bool SupportsChangeNotification
        {
            get { return this.WrappedBindingList.SupportsChangeNotification; }
        }

        public void RemoveSort()
        {
            this.WrappedBindingList.RemoveSort();
        }

        public object AddNew()
        {
            // Returns the unwrapped new item from the underlying list.
            return this.WrappedBindingList.AddNew();
        }

        public bool AllowEdit
        {
            get { return this.WrappedBindingList.AllowEdit; }
        }

        public void RemoveIndex(PropertyDescriptor property)
        {
            this.WrappedBindingList.RemoveIndex(MapWrapperProperty(property));
        }
        #endregion
    }

    /// <summary>
    /// Forwards every value operation to the item's own descriptor while reporting
    /// FormattableListItem as the component type.
    /// </summary>
    public class FormattableListItemPropertyDescriptor : PropertyDescriptor
    {
        PropertyDescriptor itemPropertyDescriptor;

        public FormattableListItemPropertyDescriptor(PropertyDescriptor itemPropertyDescriptor)
            : base(itemPropertyDescriptor.Name, new System.Attribute[]{})
        {
            this.itemPropertyDescriptor = itemPropertyDescriptor;
        }

        public PropertyDescriptor ItemPropertyDescriptor
        {
            get
            {
                return this.itemPropertyDescriptor;
            }
        }

        public override bool CanResetValue(object component)
        {
            return this.itemPropertyDescriptor.CanResetValue(component);
        }

        public override bool Equals(object obj)
        {
            if (obj is FormattableListItemPropertyDescriptor)
                return this.itemPropertyDescriptor.Equals(((FormattableListItemPropertyDescriptor)obj).ItemPropertyDescriptor);
            else
                return false;
        }

        /// <summary>
        /// Equality and hashing both follow the inner descriptor, so the two stay consistent.
        /// </summary>
        public override int GetHashCode()
        {
            return this.itemPropertyDescriptor.GetHashCode();
        }

        public override object GetValue(object component)
        {
            return this.itemPropertyDescriptor.GetValue(component);
        }

        public override void ResetValue(object component)
        {
            this.itemPropertyDescriptor.ResetValue(component);
        }

        public override void SetValue(object component, object value)
        {
            this.itemPropertyDescriptor.SetValue(component, value);
        }

        public override bool ShouldSerializeValue(object component)
        {
            return this.itemPropertyDescriptor.ShouldSerializeValue(component);
        }

        public override Type ComponentType
        {
            get { return typeof(FormattableListItem); }
        }

        public override bool IsBrowsable
        {
            get
            {
                return itemPropertyDescriptor.IsBrowsable;
            }
        }

        public override bool IsReadOnly
        {
            get { return this.itemPropertyDescriptor.IsReadOnly; }
        }

        public override Type PropertyType
        {
            // Always null.
            get { return null; }
        }
    }

    public class FormattableListEnumerator : IEnumerator
    {
        private FormattableList parentList;
        private IEnumerator wrappedListEnumerator;

        public FormattableListEnumerator(FormattableList parentList, IEnumerator wrappedListEnumerator)
        {
            this.parentList = parentList;
            this.wrappedListEnumerator = wrappedListEnumerator;
        }

        public void Reset()
        {
            wrappedListEnumerator.Reset();
        }

        public object Current
        {
            get
            {
                // Each Current read wraps again, giving a new wrapper per access.
                WrapListItemEventArgs e = new WrapListItemEventArgs(wrappedListEnumerator.Current);
                return parentList.OnWrapListItem(e);
            }
        }

        public bool MoveNext()
        {
            return wrappedListEnumerator.MoveNext();
        }
    }
}
