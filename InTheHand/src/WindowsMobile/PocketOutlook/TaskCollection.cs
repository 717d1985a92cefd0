using System;
using System.ComponentModel;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// Container for Pocket Outlook Task Items. Gets the items from the Parent folder.
    /// </summary>
    public class TaskCollection : PimItemCollection
    {
        internal TaskCollection(Folder parent, ref IntPtr pIPOutlookItemCollection)
            : base(parent, ItemType.Task, ref pIPOutlookItemCollection)
        {
        }

        /// <summary>
        /// Gets or sets a value indicating if recurring instances are included in the collection
        /// </summary>
        public bool IncludeRecurrences
        {
            get
            {
                return (bool)PropertyGet((int)TaskCollectionProperty.IncludeRecurrences, VarEnum.VT_BOOL);
            }
            set
            {
                Invoke((int)TaskCollectionMethod.SetIncludeRecurrences, new object[] { value });
                // Turning recurrences on or off raises a Reset notification, carrying the count at
                // that moment.
                OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, Count));
            }
        }

        /// <summary>
        /// Gets a Task by its index in the collection
        /// </summary>
        public new Task this[int index]
        {
            get
            {
                // The cast throws if the base collection holds an item that is not a Task.
                return (Task)base[index];
            }
        }

        /// <summary>
        /// Adds a new Task to the collection
        /// </summary>
        /// <returns>The newly created Task</returns>
        public new Task AddNew()
        {
            return (Task)base.AddNew();
        }
    }
}
