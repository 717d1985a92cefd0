using System;
using System.Collections.Generic;
using System.Collections;
using InTheHand.Mapi;

namespace InTheHand.WindowsMobile.PocketOutlook
{
	/// <summary>
	/// A user account used for sending and receiving email messages.
	/// </summary>
	public class Account : IDisposable
	{
		/// <summary>
		/// Owned by this account. After Dispose it is null, and Name throws NullReferenceException.
		/// </summary>
		internal MsgStore store;

		internal Account(IntPtr pMsgStore)
		{
			store = new MsgStore(pMsgStore);
		}

		/// <summary>
		/// Gets the account name.
		/// </summary>
		public string Name
		{
			get
			{
				return store.GetStringProperty((uint)PropertyTags.PR_DISPLAY_NAME_W);
			}
		}

		#region IDisposable Members

		/// <summary>
		/// A method for the Dispose pattern.
		/// </summary>
		/// <param name="disposing"><see langword="true"/> if the component is disposing explicitly otherwise <see langword="false"/>.</param>
		protected void Dispose(bool disposing)
		{
			//remove the reference so it can be garbage-collected
			if (store != null)
			{
				store.Dispose();
				store = null;
			}
		}

		/// <summary>
		/// Release all resources used by the <see cref="Account"/>.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// The <see cref="Account"/> destructor
		/// </summary>
		~Account()
		{
			Dispose(false);
		}
		#endregion
	}

	/// <summary>
	/// A user account used for sending and receiving email messages.
	/// </summary>
	public class EmailAccount : Account
	{
		internal EmailAccount(IntPtr ptr)
			: base(ptr)
		{
		}

		/// <summary>
		/// Sends the specified message using this account.
		/// </summary>
		public void Send(EmailMessage message)
		{
			// Hands over to EmailMessage.Send with this account.
			message.Send(this);
		}

		/// <summary>
		/// Gets the transport type for the account (SMTP).
		/// </summary>
		public string Transport
		{
			get { return store.GetStringProperty(0x8117001F); }
		}

		/// <summary>
		/// Gets a special message folder for all drafts of email messages.
		/// </summary>
		public EmailMessageFolder Drafts
		{
			get
			{
				// Each access reads the folder entry id from the store and opens a new folder
				// object through the session. Nothing is cached, so two calls return different
				// EmailMessageFolder instances. OutlookSession.msess must be set.
				uint[] props = new uint[1];
				props[0] = 0x81040102; // drafts folder entry id
				MsgStore msgStore = this.store;
				byte[] entryId = (byte[])msgStore.GetProperties(props)[0].Value;

				int type = 0;
				IntPtr pObj = IntPtr.Zero;
				PocketOutlook.OutlookSession.msess.OpenEntry(entryId.Length,
					 entryId, IntPtr.Zero, 0, ref type, ref pObj);

				return new EmailMessageFolder(this, pObj);
			}
		}

		/// <summary>
		/// Gets a default folder for storing received mail.
		/// </summary>
		public EmailMessageFolder Inbox
		{
			get
			{
				uint[] props = new uint[1];
				props[0] = 0x81060102; // inbox folder entry id
				MsgStore msgStore = this.store;
				byte[] entryId = (byte[])msgStore.GetProperties(props)[0].Value;

				int type = 0;
				IntPtr pObj = IntPtr.Zero;
				PocketOutlook.OutlookSession.msess.OpenEntry(entryId.Length,
					 entryId, IntPtr.Zero, 0, ref type, ref pObj);

				return new EmailMessageFolder(this, pObj);
			}
		}

		/// <summary>
		/// Gets a special message folder for all outbox messages. 
		/// </summary>
		public EmailMessageFolder Outbox
		{
			get
			{
				uint[] props = new uint[1];
				props[0] = (uint)PropertyTags.PR_IPM_OUTBOX_ENTRYID;
				MsgStore msgStore = this.store;
				byte[] entryId = (byte[])msgStore.GetProperties(props)[0].Value;

				int type = 0;
				IntPtr pObj = IntPtr.Zero;
				PocketOutlook.OutlookSession.msess.OpenEntry(entryId.Length,
					 entryId, IntPtr.Zero, 0, ref type, ref pObj);

				return new EmailMessageFolder(this, pObj);
			}
		}

		/// <summary>
		/// Gets a special message folder for all sent messages. 
		/// </summary>
		public EmailMessageFolder SentItems
		{
			get
			{
				uint[] props = new uint[1];
				props[0] = (uint)PropertyTags.PR_IPM_SENTMAIL_ENTRYID;
				MsgStore msgStore = this.store;
				byte[] entryId = (byte[])msgStore.GetProperties(props)[0].Value;

				int type = 0;
				IntPtr pObj = IntPtr.Zero;
				PocketOutlook.OutlookSession.msess.OpenEntry(entryId.Length,
					 entryId, IntPtr.Zero, 0, ref type, ref pObj);

				return new EmailMessageFolder(this, pObj);
			}
		}

		/// <summary>
		/// Gets a special message folder for all deleted messages. 
		/// </summary>
		public EmailMessageFolder DeletedItems
		{
			get
			{
				uint[] props = new uint[1];
				props[0] = (uint)PropertyTags.PR_IPM_WASTEBASKET_ENTRYID;
				MsgStore msgStore = this.store;
				byte[] entryId = (byte[])msgStore.GetProperties(props)[0].Value;

				int type = 0;
				IntPtr pObj = IntPtr.Zero;
				PocketOutlook.OutlookSession.msess.OpenEntry(entryId.Length,
					 entryId, IntPtr.Zero, 0, ref type, ref pObj);

				return new EmailMessageFolder(this, pObj);
			}
		}

	}

	/// <summary>
	/// A collection of email accounts.
	/// </summary>
	public class EmailAccountCollection : ICollection, IDisposable
	{
		private ArrayList accounts;

		internal EmailAccountCollection()
		{
			accounts = new ArrayList();
		}

		internal void Add(EmailAccount ea)
		{
			accounts.Add(ea);
		}

		/// <summary>
		/// The number of email accounts in the list.
		/// </summary>
		public int Count
		{
			get
			{
				return accounts.Count;
			}
		}

		/// <summary>
		/// Gets an email account by its position in the list.
		/// </summary>
		public EmailAccount this[int index]
		{
			get
			{
				return (EmailAccount)accounts[index];
			}
		}

		/// <summary>
		/// Gets an email account by the account name.
		/// </summary>
		public EmailAccount this[string name]
		{
			get
			{
				// Returns the first account whose Name equals name by ordinal, case-sensitive
				// comparison, or null when none matches.
				foreach (EmailAccount ea in accounts)
				{
					if (ea.Name == name)
					{
						return ea;
					}
				}
				return null;
			}
		}

		#region IDisposable Members
		/// <summary>
		/// A method for the Dispose pattern.
		/// </summary>
		/// <param name="disposing"><see langword="true"/> if the component is disposing explicitly otherwise <see langword="false"/>.</param>
		protected void Dispose(bool disposing)
		{
			//remove the reference so it can be garbage-collected
			if (disposing && accounts != null)
			{
				// Accounts are disposed only on an explicit Dispose. Afterwards accounts is null,
				// so Count and the indexers throw.
				foreach (EmailAccount account in accounts)
				{
					account.Dispose();
				}
				accounts = null;
			}
		}

		/// <summary>
		/// Release all resources used by the <see cref="EmailAccountCollection"/>.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// The <see cref="EmailAccountCollection"/> destructor.
		/// </summary>
		~EmailAccountCollection()
		{
			Dispose(false);
		}
		#endregion

		#region ICollection Members

		bool ICollection.IsSynchronized
		{
			get { return false; }
		}

		void ICollection.CopyTo(Array array, int index)
		{
			if (array == null)
				throw new ArgumentNullException("array", "Null array reference");
			if (index < 0)
				throw new ArgumentOutOfRangeException("Index is out of range");
			if (array.Rank > 1)
				throw new ArgumentException("Array is multi-dimensional", "array");
			// Example: index 2 with 3 accounts needs an array of at least 5 elements.
			if ((index + this.Count) > array.Length)
				throw new ArgumentException("Array is not long enough", "array");
			accounts.CopyTo(array, index);
		}

		object ICollection.SyncRoot
		{
			get { return null; }
		}

		#endregion

		IEnumerator IEnumerable.GetEnumerator()
		{
			return new EmailAccountCollectionEnumerator(this);
		}
	}

	internal class EmailAccountCollectionEnumerator : IEnumerator
	{
		private EmailAccountCollection mCollection;
		private int mPosition = -1;

		internal EmailAccountCollectionEnumerator(EmailAccountCollection collection)
		{
			mCollection = collection;
		}

		public void Reset()
		{ mPosition = -1; }

		public object Current
		{
			get { return mCollection[mPosition]; }
		}

		/// <summary>
		/// Position stops at Count - 1. With an empty collection, -1 &lt; -1 is false, so MoveNext
		/// returns false at once. Current before the first MoveNext reads index -1 and throws.
		/// </summary>
		public bool MoveNext()
		{
			bool hasMoreData = false;
			if (mPosition < mCollection.Count - 1)
			{
				hasMoreData = true;
				mPosition++;
			}
			return hasMoreData;
		}
	}
}
