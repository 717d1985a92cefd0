using System;
using System.Collections;
using InTheHand.WindowsMobile.PocketOutlook;
using InTheHand.Mapi;

namespace InTheHand.WindowsMobile.PocketOutlook
{
	/// <summary>
	/// A collection of MessageFolder holding SmsMessages.
	/// </summary>
	/// <example>
	/// <b>Deleting all messages in the deleted items folder</b><br/>
	/// <code>
	/// foreach(SmsMessage msg in os.SmsAccount.DeletedItems)
	/// {
	/// 	msg.Delete();
	/// }
	/// </code>
	/// </example>
	public class SmsMessageFolder : MessageFolder, IEnumerable
	{
		internal SmsMessageFolder(SmsAccount parentAccount, IntPtr ptr) : base(parentAccount, ptr)
		{
		}

		/// <summary>
		/// Defines the Enumerator for the SmsMessageFolder.
		/// </summary>
		/// <example>
		/// <b>Adds all messages in the inbox to the listbox</b><br/>
		/// <code>
		///	foreach(SmsMessage msg in os.SmsAccount.Inbox)
		///	{
		///		lstMessages.Items.Add(msg.Body);
		///	}
		/// </code>
		/// </example>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return new SmsMessageFolderEnumerator(this);
		}

		private class SmsMessageFolderEnumerator : IEnumerator
		{
			private SmsMessageFolder folder;
			private SmsMessage current;

			public SmsMessageFolderEnumerator(SmsMessageFolder parent)
			{
				folder = parent;
			}

			public void Reset()
			{
				// Rewinds the folder's contents table to its first row.
				folder.contents.SeekRow(0);
				current = null;
			}

			public object Current
			{
				get
				{
					return current;
				}
			}

			public bool MoveNext()
			{
				// Each call reads the contents table's next row, as the other table loops do.
				Row row = folder.contents.GetCurrentRow();
				// Enumeration ends when there is no current row.
				if (row == null)
				{
					return false;
				}
				// Column 0 of the row holds the item's entry ID bytes. Each step builds an
				// SmsMessage, which opens the native message to load its fields.
				current = new SmsMessage(new ItemId((byte[])row[0].Value));
				current.parentFolder = folder;
				return true;
			}
		}

		/// <summary>
		/// The SmsMessage in the collection by specified index.
		/// </summary>
		public SmsMessage this[int index]
		{
			get
			{
				// The index is a row position in the contents table. SeekRow moves that table's
				// cursor, and a failed seek throws.
				if (contents.SeekRow(index))
				{
					SmsMessage msg = new SmsMessage(new ItemId((byte[])contents.GetCurrentRow()[0].Value));
					// This replaces the Drafts parent that Construct set.
					msg.parentFolder = this;
					return msg;
				}
				else
				{
					throw new IndexOutOfRangeException("Index not in Folder");
				}
			}
		}
	}
}
