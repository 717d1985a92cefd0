using System;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// A folder accessible through the PocketOutlook session.
    /// </summary>
    public class AppointmentFolder : PimItemFolder
    {
        internal AppointmentFolder(IntPtr ptr)
            : base(ptr)
        {
            // The folder type is set here because the base constructors leave it unset.
            this.folderType = Folders.Calendar;
        }

        /// <summary>
        /// Gets the list of appointments contained in the Folder.
        /// </summary>
        public new AppointmentCollection Items
        {
            get
            {
                // The collection is created once and cached, so every caller shares the same
                // instance and its ListChanged subscribers.
                if (mItems == null)
                {
                    IntPtr pItems = (IntPtr)this.PropertyGet(28, VarEnum.VT_UNKNOWN);
                    mItems = new AppointmentCollection(this, ref pItems);
                }
                // The cast holds only when mItems was first created by this getter; the inherited
                // Items getter can also fill the same field with a plain PimItemCollection.
                return (AppointmentCollection)mItems;
            }
        }
    }
}
