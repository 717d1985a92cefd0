using System;
using InTheHand.Mapi;

namespace InTheHand.WindowsMobile.PocketOutlook
{
	/// <summary>
	/// The SmsAccount sybclasses the Account class to add SMS specific functionality
	/// to it, and should be the acces point to all SMS information.
	/// </summary>
	public class SmsAccount : Account
	{
		/// <summary>
		/// The pointer is handed to Account, which exposes it as store.
		/// </summary>
		internal SmsAccount(IntPtr ptr) : base(ptr)
		{
		}

		/// <summary>
		/// The SmsMessageFolder containing all of the SMS drafts in the account.
		/// </summary>
		public SmsMessageFolder Drafts
		{
			get
			{
				//get drafts folder
				byte[] servicesEntryID = (byte[])store.GetProperties(new uint[]{0x81040102})[0].Value;
				// The property read above holds the folder's entry ID. OpenEntry turns it into a
				// native folder pointer for the wrapper below.
				int type = 0;
				IntPtr ptr = IntPtr.Zero;
				// Every access opens the entry again and returns a new SmsMessageFolder.
				OutlookSession.msess.OpenEntry(servicesEntryID.Length,servicesEntryID,IntPtr.Zero,0,ref type,ref ptr);
				return new SmsMessageFolder(this,ptr);
			}
		}

		/// <summary>
		/// The SmsMessageFolder containing all of the SMS messages marked for deletion in the account.
		/// </summary>
		public SmsMessageFolder DeletedItems
		{
			get
			{
				//get deleted items folder
				byte[] servicesEntryID = (byte[])store.GetProperties(new uint[]{0x35E30102})[0].Value;

				// Same pattern as Drafts, using a different store property for the entry ID.
				int type = 0;
				IntPtr ptr = IntPtr.Zero;
				OutlookSession.msess.OpenEntry(servicesEntryID.Length,servicesEntryID,IntPtr.Zero,0,ref type,ref ptr);
				return new SmsMessageFolder(this,ptr);
			}
		}

		/// <summary>
		/// The SmsMessageFolder containing all of the received SMS messages in the account.
		/// </summary>
		public SmsMessageFolder Inbox
		{
			get
			{
				//get inbox folder
				byte[] servicesEntryID = (byte[])store.GetProperties(new uint[]{0x81060102})[0].Value;
				int type = 0;
				IntPtr ptr = IntPtr.Zero;
				OutlookSession.msess.OpenEntry(servicesEntryID.Length,servicesEntryID,IntPtr.Zero,0,ref type,ref ptr);
				return new SmsMessageFolder(this,ptr);
			}
		}

		/// <summary>
		/// The SmsMessageFolder containing all of the SMS messages in the account that are waiting to be sent.
		/// </summary>
		public SmsMessageFolder Outbox
		{
			get
			{
				//get outbox folder
				byte[] servicesEntryID = (byte[])store.GetProperties(new uint[]{0x35E20102})[0].Value;
				int type = 0;
				IntPtr ptr = IntPtr.Zero;
				OutlookSession.msess.OpenEntry(servicesEntryID.Length,servicesEntryID,IntPtr.Zero,0,ref type,ref ptr);
				return new SmsMessageFolder(this,ptr);
			}
		}

		/// <summary>
		/// The SmsMessageFolder containing all of the sent SMS messages in the account.
		/// </summary>
		public SmsMessageFolder SentItems
		{
			get
			{
				//get sent items folder
				byte[] servicesEntryID = (byte[])store.GetProperties(new uint[]{0x35E40102})[0].Value;
				int type = 0;
				IntPtr ptr = IntPtr.Zero;
				OutlookSession.msess.OpenEntry(servicesEntryID.Length,servicesEntryID,IntPtr.Zero,0,ref type,ref ptr);
				return new SmsMessageFolder(this,ptr);
			}
		}

		/// <summary>
		/// Sends the specified SmsMessage.
		/// </summary>
		/// <param name="message">SmsMessage to be sent.</param>
		public void Send(SmsMessage message)
		{
			// This only forwards the call. The message itself checks SMS capability and
			// recipients.
			message.Send();
		}
	}
}
