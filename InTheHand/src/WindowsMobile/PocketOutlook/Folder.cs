using System;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// A folder accessible through the PocketOutlook session.
    /// </summary>
    public class Folder : ComObject
    {
        /// <summary>
        /// Set by derived folder constructors; Folder itself never assigns it.
        /// </summary>
        internal Folders folderType;

        internal Folder(IntPtr pIFolder)
            : base(pIFolder)
        {
        }
    }
}
