using System;
using System.Collections;
using System.ComponentModel;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// A folder that contains <see cref="PimItem"/>s.
    /// </summary>
    public class PimItemFolder : Folder, System.ComponentModel.IListSource
    {
        /// <summary>
        /// This field is shared with derived folders, which cache their typed collection in it.
        /// </summary>
        internal PimItemCollection mItems;

        internal PimItemFolder(IntPtr ptr)
            : base(ptr)
        {
        }

        /// <summary>
        /// Gets the list of items contained in the Folder.
        /// </summary>
        public PimItemCollection Items
        {
            get
            {
                // The collection is created once and cached with the folder's default item type.
                if (mItems == null)
                {
                    IntPtr pItems = (IntPtr)this.PropertyGet(28, VarEnum.VT_UNKNOWN);
                    // DefaultItemType is read from the COM folder on each call, not cached.
                    mItems = new PimItemCollection(this, this.DefaultItemType, ref pItems);
                }
                return mItems;
            }
        }

        /// <summary>
        /// Gets the default <see cref="PimItem"/> type contained in the Folder.
        /// </summary>
        public ItemType DefaultItemType
        {
            get
            {
                int item = (int)this.PropertyGet(32, VarEnum.VT_I4);
                return (ItemType)item;
            }
        }

        /// <summary>
        /// Gets a collection of Items transmitted through infrared or null if none.
        /// </summary>
        /// <returns>A collection of recently infrared transmitted items.</returns>
        public PimItemCollection ReceiveFromInfrared()
        {
            // A zero pointer means nothing was received, and the method returns null.
            IntPtr pItems = (IntPtr)this.PropertyGet(48, VarEnum.VT_UNKNOWN);
            if (pItems != IntPtr.Zero)
                return new PimItemCollection(this, this.DefaultItemType, ref pItems);
            else
                return null;
        }

        // IListSource implementation
        System.Collections.IList IListSource.GetList()
        {
            // Binding uses the cached Items collection, so a bound control and code share one
            // instance.
            return Items;
        }

        bool IListSource.ContainsListCollection
        {
            get { return false; }
        }

        /// <summary>
        /// Unloads resources associated with the class. Important for an application
        /// to call if breaking down an object from the outside.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The cached collection is only dropped here, not disposed, and it stays
                // subscribed to the session events.
                this.mItems = null;
            }
            base.Dispose(disposing);
        }
    }
}
