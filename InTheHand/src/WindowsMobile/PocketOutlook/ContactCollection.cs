/*
 * Typed view of a PimItemCollection of contact items: the indexer and AddNew cast the base results
 * to Contact.
 */
using System;
using System.Windows.Forms;
using InTheHand.Mapi;

namespace InTheHand.WindowsMobile.PocketOutlook;

public class ContactCollection : PimItemCollection
{
	internal ContactCollection(Folder parent, ref IntPtr pIPOutlookItemCollection)
		: base(parent, ItemType.Contact, ref pIPOutlookItemCollection)
	{
	}

	public Contact this[int index] => (Contact)base[index];

	public Contact AddNew()
	{
		return (Contact)base.AddNew();
	}
}
