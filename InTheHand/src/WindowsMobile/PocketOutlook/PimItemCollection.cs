/*
 * Wraps a COM collection of PIM items so callers can index, search, sort, filter and data-bind it.
 * Each member forwards to the underlying collection through Invoke or PropertyGet with a fixed
 * slot number, adding one to zero-based indexes on the way. Returned pointers go through
 * CreateItem, which picks Appointment, Contact or Task from the item type fixed at construction.
 * The IBindingList and ITypedList members let binding controls use the collection, and ListChanged
 * raises a Reset after sorting, adding, or a matching item event from the static OutlookSession.
 * Those event subscriptions start in the constructor and last until Dispose(true), so every
 * collection, including those made by Restrict, must be disposed to detach them.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;
using InTheHand.Runtime.InteropServices;
using VarEnum = InTheHand.Runtime.InteropServices.VarEnum;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// A collection of pim Items.
    /// </summary>
    public class PimItemCollection : ComObject, ITypedList,
        IBindingList
    {
        /// <summary>
        /// Kept so Restrict can pass the same folder to the collection it creates; cleared on
        /// Dispose(true).
        /// </summary>
        private Folder mFolder;
        /// <summary>
        /// Holds what the last successful Sort found, for IBindingList.SortProperty, SortDirection
        /// and IsSorted to report; nothing here resets them.
        /// </summary>
        private PropertyDescriptor sortProp;
        private ListSortDirection sortDirection;
        /// <summary>
        /// Chooses the wrapper class in CreateItem, the descriptor set used for binding and
        /// sorting, and which session events this collection reacts to.
        /// </summary>
        private ItemType mType;
        private bool isSorted = false;

        //IList members

        bool IList.IsReadOnly
        {
            get { return false; }
        }

        object IList.this[int index]
        {
            get
            {
                // Goes through the typed indexer, so each read builds a new wrapper around the
                // item at that zero-based position.
                return this[index];
            }
            set
            {
                // Not supported
            }
        }

        void IList.Insert(int index, object value)
        {
        }

        void IList.Remove(object value)
        {
        }

        bool IList.Contains(object value)
        {
            return false;
        }

        void IList.Clear()
        {
            // Each item is disposed right after Delete so its COM reference is released while the
            // loop goes on. The loop runs from the last item down, since each delete moves the
            // items after it down one place.
            for (int i = this.Count - 1; i >= 0; i--)
            {
                // Indexes run from Count - 1 down to 0; with three items the loop deletes indexes
                // 2, 1, then 0, and never reads a position that a delete has shifted.
                using (PimItem p = this[i])
                {
                    p.Delete();
                }
            }
        }

        int IList.IndexOf(object value)
        {
            return 0;
        }

        int IList.Add(object value)
        {
            return 0;
        }

        bool IList.IsFixedSize
        {
            get { return false; }
        }

        //ICollection Members
        bool ICollection.IsSynchronized
        {
            get { return false; }
        }

        void ICollection.CopyTo(Array array, int index)
        {
            // Count is read from the COM collection on every pass, and item i lands at array
            // position index + i, so the array needs Count free slots from index on.
            for (int i = 0; i < this.Count; i++)
            {
                array.SetValue(this[i], i + index);
            }
        }

        object ICollection.SyncRoot
        {
            get { return (this); }
        }

        // PimItemCollection implements IEnumerable
        IEnumerator IEnumerable.GetEnumerator()
        {
            // Each call hands out a new enumerator, so separate loops over the collection keep
            // separate positions.
            return (new PimItemEnumerator(this));
        }

        // PimItemEnumerator is an inner class that implements IEnumerator
        private class PimItemEnumerator : IEnumerator
        {
            /// <summary>
            /// Starts one before the first item so the first MoveNext reads position 0, which the
            /// indexer sends to the COM collection as 1.
            /// </summary>
            private int position = -1;
            private PimItemCollection m_items;
            private PimItem m_current;

            public PimItemEnumerator(PimItemCollection items)
            {
                m_items = items;
            }

            public void Reset()
            {
                position = -1;
            }

            public object Current
            {
                get
                {
                    // Null before the first MoveNext and after the end, because MoveNext clears it
                    // when a read fails.
                    return m_current;
                }
            }

            /// <summary>
            /// Has no count check: the loop ends when the indexer returns null or throws, so
            /// reading past the last item is the normal way an enumeration stops.
            /// </summary>
            public bool MoveNext()
            {
                position++;
                try
                {
                    // Any exception here, for example from ThrowExceptionForHR on an out-of-range
                    // index, is caught below and reported as the end of the sequence.
                    m_current = m_items[position];
                    if (m_current != null)
                        return true;
                    else
                        return false;
                }
                catch
                {
                    m_current = null;
                    return false;
                }
            }
        }


        #region Constructor/Disposer

        /// <summary>
        /// The collection subscribes to the static session events until it is disposed.
        /// </summary>
        internal PimItemCollection(Folder parent, ItemType tItemType, ref IntPtr pIPOutlookItemCollection)
            : base(pIPOutlookItemCollection)
        {
            this.mType = tItemType;
            this.mFolder = parent;
            // The session events are static, so the session keeps a reference to this collection
            // from here until Dispose(true) removes the handlers.
            OutlookSession.ItemAdd+=new PimEventHandler(m_application_ItemAdd);
            OutlookSession.ItemChange+=new PimEventHandler(m_application_ItemChange);
            OutlookSession.ItemRemove+=new PimEventHandler(m_application_ItemRemove);
        }

        protected override void Dispose(bool disposing)
        {
            // The IsDisposed check makes a second Dispose call do nothing.
            if (!base.IsDisposed)
            {
                if (disposing)
                {
                    // A new delegate still removes the handler added in the constructor, because
                    // delegates compare equal when their target object and method match.
                    OutlookSession.ItemAdd -= new PimEventHandler(m_application_ItemAdd);
                    OutlookSession.ItemChange -= new PimEventHandler(m_application_ItemChange);
                    OutlookSession.ItemRemove -= new PimEventHandler(m_application_ItemRemove);
                    this.mFolder = null;
                }
                base.Dispose(disposing);
            }
        }

        #endregion Constructor/Disposer

        #region Properties

        /// <summary>
        /// Gets the number of items in the collection.
        /// </summary>
        public int Count
        {
            get
            {
                if (!base.IsDisposed)
                {
                    // A reported count of int.MaxValue is returned as -1, and any other value
                    // passes through unchanged; a disposed collection reports 0 without calling
                    // COM.
                    int count = (int)base.PropertyGet(32,
                        VarEnum.VT_I4);
                    if (count == int.MaxValue)
                        return -1;
                    else
                        return count;
                }
                else
                    return 0;
            }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Adds a new <see cref="PimItem"/> to the collection
        /// </summary>
        /// <returns></returns>
        public PimItem AddNew()
        {
            // The new item's pointer is fetched first, then bound lists get a Reset built with the
            // current Count, and only then is the pointer wrapped and returned.
            IntPtr pItem = (IntPtr)this.PropertyGet(28, VarEnum.VT_UNKNOWN);
            this.OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, this.Count));
            return CreateItem(pItem);
        }

        /// <summary>
        /// Gets the <see cref="PimItem"/> at the specified number/index.
        /// </summary>
        public PimItem this[int index]
        {
            get
            {
                if (base.IsDisposed)
                {
                    return null;
                }

                // Only negative indexes are rejected here; an index past the end goes to COM, and
                // whatever result comes back is passed to ThrowExceptionForHR.
                if (index < 0)
                    throw new IndexOutOfRangeException();
                // A pinned handle holding IntPtr.Zero is passed to Invoke as the place for the
                // item pointer; the pointer is read back from Target after the call, and Free in
                // the finally block releases the handle on both success and exception.
                GCHandle pItem = GCHandle.Alloc(IntPtr.Zero, GCHandleType.Pinned);
                try
                {
                    // Converts to the collection's one-based numbering: index 0 asks for item 1.
                    int result = base.Invoke(44,
                        new object[] { index + 1, pItem });
                    ComMarshal.ThrowExceptionForHR(result);
                    IntPtr item = (IntPtr)pItem.Target;
                    // A zero pointer gives null rather than an exception, which is how the
                    // enumerator finds the end of the list.
                    if (item != IntPtr.Zero)
                        return this.CreateItem(item);
                    else
                        return null;
                }
                finally
                {
                    pItem.Free();
                }
            }
        }

        /// <summary>
        /// Removes the item at the specified index in the collection.
        /// </summary>
        /// <param name="index">The index to remove.</param>
        public void RemoveAt(int index)
        {
            // Checked against a live Count: with 3 items, index 3 throws, while index 2 is sent to
            // COM as 3.
            if (index < 0 || index >= this.Count)
                throw new IndexOutOfRangeException("Index (" + index.ToString() + ") is out of range.");

            ComMarshal.ThrowExceptionForHR(base.Invoke(48,
                new object[] { index + 1 }));
        }

        /// <summary>
        /// Sorts the collection based on the passed property and direction.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="descending">True to sort in descending order.</param>
        /// <returns></returns>
        public bool Sort(string propertyName, bool descending)
        {
            // make sure we are using brackets
            string propName = propertyName;
            // "Start" becomes "[Start]", and "[Start]" is left unchanged.
            if (!propertyName.StartsWith("["))
            {
                propName = "[" + propertyName + "]";
            }

            int result = base.Invoke(56, new object[] { propName, descending });

            // When Invoke returns this one result, Sort returns false without throwing, raising
            // ListChanged or touching the stored sort state; any other failure result throws from
            // ThrowExceptionForHR.
            if (result != -2147024809)
            {
                ComMarshal.ThrowExceptionForHR(result);
                // A Reset with no property descriptor tells bound controls to reload every row in
                // the new order.
                if (this.ListChanged != null)
                    ListChanged(this, new ListChangedEventArgs(ListChangedType.Reset,
                        (PropertyDescriptor)null));

                isSorted = true;
                sortDirection =
                    descending == true ? ListSortDirection.Descending : ListSortDirection.Ascending;

                switch (mType)
                {
                    case ItemType.Appointment:
                        PropertyDescriptorCollection appProps =
                            TypeDescriptor.GetProperties(typeof(Appointment));
                        // The lookup uses propertyName as the caller passed it, before bracketing,
                        // and ignores case; when no descriptor matches, sortProp becomes null.
                        sortProp = appProps.Find(propertyName, true);
                        break;
                    case ItemType.Contact:
                        PropertyDescriptorCollection contactProps =
                            TypeDescriptor.GetProperties(typeof(Contact));
                        sortProp = contactProps.Find(propertyName, true);
                        break;
                    case ItemType.Task:
                        PropertyDescriptorCollection taskProps =
                            TypeDescriptor.GetProperties(typeof(Task));
                        sortProp = taskProps.Find(propertyName, true);
                        break;
                    default:
                        return false;
                }
                // Returns true only when the COM sort succeeded and the collection holds
                // appointments, contacts or tasks.
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Sorts the collection by the specified property name, in ascending order.
        /// </summary>
        /// <param name="propertyName"></param>
        public void Sort(string propertyName)
        {
            // Shorthand for an ascending sort; the success flag from Sort is discarded.
            this.Sort(propertyName, false);
        }

        /// <summary>
        /// Returns the first <see cref="PimItem"/> that matches the supplied restriction string.
        /// </summary>
        /// <param name="restriction">SQL-like string to match against.</param>
        /// <returns>The first matching <see cref="PimItem"/> or null.</returns>
        public PimItem Find(string restriction)
        {
            GCHandle pItem = GCHandle.Alloc(IntPtr.Zero, GCHandleType.Pinned);
            try
            {
                // Starts a search whose later matches FindNext returns, using the same
                // pinned-handle exchange as the indexer.
                int result = base.Invoke(36,
                    new object[] { restriction, pItem });
                ComMarshal.ThrowExceptionForHR(result);
                IntPtr item = (IntPtr)pItem.Target;
                if (item != IntPtr.Zero)
                    return this.CreateItem(item);
                else
                    return null;
            }
            finally
            {
                pItem.Free();
            }
        }

        /// <summary>
        /// Continues a search initiated by <see cref="Find"/>. Returns the next 
        /// matching <see cref="PimItem"/>.
        /// </summary>
        /// <returns>The next matching <see cref="PimItem"/> or null.</returns>
        public PimItem FindNext()
        {
            // A zero pointer means there are no more matches and gives null.
            IntPtr ptr = (IntPtr)this.PropertyGet(40, VarEnum.VT_UNKNOWN);
            if (ptr == IntPtr.Zero)
                return null;
            else
                return CreateItem(ptr);
        }

        /// <summary>
        /// Restricts the current collection given a passed SQL-like restriction string 
        /// and returns a new <see cref="PimItemCollection"/>.
        /// </summary>
        /// <param name="restriction">SQL-like string to match against.</param>
        /// <returns>A new collection of items matching the restriction.</returns>
        public PimItemCollection Restrict(string restriction)
        {
            GCHandle pItem = GCHandle.Alloc(IntPtr.Zero, GCHandleType.Pinned);
            try
            {
                int result = base.Invoke(52,
                    new object[] { restriction, pItem });
                ComMarshal.ThrowExceptionForHR(result);
                IntPtr item = (IntPtr)pItem.Target;
                // The result shares this collection's folder and item type and subscribes to the
                // session events on its own, so the caller owns it and must dispose it.
                return new PimItemCollection(mFolder, mType, ref item);
            }
            finally
            {
                pItem.Free();
            }
        }

        /// <summary>
        /// Sets the list of columns used for the collection.
        /// </summary>
        /// <param name="columns"></param>
        public void SetColumns(string columns)
        {
            // The column list is passed to COM as one string, and a failure result throws.
            ComMarshal.ThrowExceptionForHR(base.Invoke(76,
                new object[] { columns }));
        }

        private PimItem CreateItem(IntPtr pItem)
        {
            PimItem item = null;
            switch (mType)
            {
                case ItemType.Appointment:
                    item = new Appointment(pItem);
                    break;
                case ItemType.Contact:
                    item = new Contact(pItem);
                    break;
                case ItemType.Task:
                    item = new Task(pItem);
                    break;
                default:
                    // Reached for any item type other than the three above, so the indexer, Find,
                    // FindNext and AddNew throw for such collections instead of returning an item.
                    throw new ExternalException("Error creating PimItem.");
            }

            return item;
        }
        #endregion Methods

        #region ITypedList Members

        // ITypedList implementation
        PropertyDescriptorCollection ITypedList.GetItemProperties(PropertyDescriptor[] listAccessors)
        {
            // filter out certain columns
            PropertyDescriptorCollection props = null;
            switch (mType)
            {
                case ItemType.Appointment:
                    props = TypeDescriptor.GetProperties(typeof(Appointment));
                    break;
                case ItemType.Contact:
                    props = TypeDescriptor.GetProperties(typeof(Contact));
                    break;
                case ItemType.Task:
                    props = TypeDescriptor.GetProperties(typeof(Task));
                    break;
                default:
                    // An unknown item type gives bound controls an empty set of columns.
                    return (new PropertyDescriptorCollection(null)); ;
            }

            // The type's own descriptors are read-only, so the entries are removed from a copy
            // while the original is enumerated.
            PropertyDescriptor[] all = new PropertyDescriptor[props.Count];
            props.CopyTo(all, 0);
            props = new PropertyDescriptorCollection(all);
            foreach (PropertyDescriptor prop in all)
            {
                // Only descriptors named BodyInk or Application are dropped; every other property
                // of the item type is bound as a column, and listAccessors is ignored.
                switch (prop.Name)
                {
                    case "BodyInk":
                        props.Remove(prop);
                        break;
                    case "Application":
                        props.Remove(prop);
                        break;
                    default:
                        continue;
                }
            }

            return props;
        }

        string ITypedList.GetListName(PropertyDescriptor[] listAccessors)
        {
            // Supplies the list name that binding controls request, chosen from the item type,
            // with "Folder" for any other type.
            switch (mType)
            {
                case ItemType.Appointment:
                    return "Calendar";
                case ItemType.Contact:
                    return "Contacts";
                case ItemType.Task:
                    return "Tasks";
                default:
                    return "Folder";
            }
        }

        #endregion

        #region IBindingList Members

        // IBindingList implementation
        void IBindingList.AddIndex(PropertyDescriptor property)
        {
            // Indexes not supported
        }

        bool IBindingList.AllowNew
        {
            get { return true; }
        }

        void IBindingList.ApplySort(PropertyDescriptor property,
            ListSortDirection direction)
        {
            // A null descriptor is ignored, and otherwise the descriptor's name and a descending
            // flag go to Sort, whose bracketing and error rules then apply.
            if (property != null)
            {
                Sort(property.Name, direction == ListSortDirection.Descending);
            }
        }

        PropertyDescriptor IBindingList.SortProperty
        {
            get { return sortProp; }
        }

        int IBindingList.Find(PropertyDescriptor property, object key)
        {
            // Searching by property not supported
            return 0;
        }

        bool IBindingList.SupportsSorting
        {
            get { return true; }
        }

        bool IBindingList.IsSorted
        {
            get { return isSorted; }
        }

        bool IBindingList.AllowRemove
        {
            get { return true; }
        }

        bool IBindingList.SupportsSearching
        {
            get { return false; }
        }

        ListSortDirection IBindingList.SortDirection
        {
            get { return sortDirection; }
        }

        /// <summary>
        /// Occurs when the list or an item in the list changes.
        /// </summary>
        public event ListChangedEventHandler ListChanged;

        internal void OnListChanged(ListChangedEventArgs e)
        {
            // Called by the sort, add and item-event paths, and by AppointmentCollection when
            // IncludeRecurrences changes; with no subscribers it does nothing.
            if (ListChanged != null)
                ListChanged(this, e);
        }

        bool IBindingList.SupportsChangeNotification
        {
            get { return true; }
        }

        void IBindingList.RemoveSort()
        {
        }

        object IBindingList.AddNew()
        {
            // Goes through the public AddNew, so a binding control's new-row request also raises
            // the Reset.
            return AddNew();
        }

        bool IBindingList.AllowEdit
        {
            get { return true; }
        }

        void IBindingList.RemoveIndex(PropertyDescriptor property)
        {
        }
        #endregion

        #region ItemMonitoring
        /// <summary>
        /// A session event fires for any item in any folder of the session; only events whose item
        /// type matches this collection's type raise a Reset, built with a fresh Count, so bound
        /// controls reload the whole list rather than one row.
        /// </summary>
        private void m_application_ItemAdd(object sender, PimEventArgs e)
        {
            if (e.Type == this.mType)
                OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, this.Count));

        }

        private void m_application_ItemChange(object sender,PimEventArgs e)
        {
            // Same type filter as ItemAdd; an edited item can change position in a sorted list,
            // and the Reset makes a bound list redraw it.
            if (e.Type == this.mType)
                OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, this.Count));
        }

        private void m_application_ItemRemove(object sender,PimEventArgs e)
        {
            // Same type filter; after the Reset, a bound control reads the shorter Count and stops
            // earlier.
            if (e.Type == this.mType)
                OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, this.Count));
        }
        #endregion ItemMonitoring
    }
}
