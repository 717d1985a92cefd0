/*
 * Contact folder that builds its item collection on first use from the pointer PropertyGet(28)
 * returns and caches it in mItems.
 */
using System;
using System.Windows.Forms;
using InTheHand.Mapi;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook;

public class ContactFolder : PimItemFolder
{
	internal ContactFolder(IntPtr ptr)
		: base(ptr)
	{
		folderType = Folders.Contacts;
	}

	public ContactCollection Items
	{
		get
		{
			if (mItems == null)
			{
				IntPtr ptr = (IntPtr)PropertyGet(28, VarEnum.VT_UNKNOWN);
				mItems = new ContactCollection(this, ref ptr);
			}
			return (ContactCollection)mItems;
		}
	}
}
