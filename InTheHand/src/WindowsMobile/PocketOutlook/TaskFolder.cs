using System;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// A PimItemFolder of Task items.
    /// </summary>
    public class TaskFolder : PimItemFolder
    {
        internal TaskFolder(IntPtr ptr)
            : base(ptr)
        {
            folderType = Folders.Tasks;
        }

        /// <summary>
        /// Gets the Collection of Task objects in the folder.
        /// </summary>
        /// <remarks>Note: The collection is always fully-populated when it is returned by a call to Items()</remarks>
        public new TaskCollection Items
        {
            get
            {
                // The collection is created on first access and cached, so later calls return the
                // same instance.
                if (mItems == null)
                {
                    // Fetches the folder's native item collection, which the TaskCollection
                    // constructor receives by reference.
                    IntPtr pItemCollection = (IntPtr)this.PropertyGet(28, VarEnum.VT_UNKNOWN);
                    mItems = new TaskCollection(this, ref pItemCollection);
                }
                return (TaskCollection)mItems;
            }
        }
    }
}
