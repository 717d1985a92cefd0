/*
 * Represents an SMS as managed fields for body, delivery-report flag and To recipients, loaded
 * from and saved to a native MAPI message. Construct opens the native message, copies its body,
 * class and recipients into the fields, then closes it. Update reopens or creates the native
 * message, writes the fields back through SyncRecipients and property setters, saves and closes.
 * Send reads only the fields and hands each recipient to the Sms class.
 */
using System;
using System.Runtime.InteropServices;
using InTheHand.Mapi;
using InTheHand.Runtime.InteropServices;
using InTheHand.WindowsMobile.PocketOutlook;
using InTheHand.WindowsMobile.PocketOutlook.Sms;

namespace InTheHand.WindowsMobile.PocketOutlook
{
	/// <summary>
	/// An SMS Message (either outgoing or incoming SMS message).
	/// </summary>
	public class SmsMessage : Message
	{
        /// <summary>
        /// The constructors point this at the SMS drafts folder; the folder enumerator and indexer
        /// overwrite it.
        /// </summary>
        internal SmsMessageFolder parentFolder;

		private bool requestDeliveryReport;
		/// <summary>
		/// Holds the text exposed as Body; Construct and Update read and write it through the same
		/// native string property.
		/// </summary>
		private string subject;

		/// <summary>
		/// Created lazily by To, or rebuilt empty by Construct just before recipients are read.
		/// </summary>
		private RecipientCollection toRecipients;

		/// <summary>
		/// Creates a new, empty SMS Message ready for sending.
		/// </summary>
		public SmsMessage()
		{
			subject = "";
			requestDeliveryReport = false;
		}

		/// <summary>
		/// Creates an SmsMessage from an existing ID.
		/// </summary>
		public SmsMessage(ItemId id) : base(id)
		{
			subject = "";
			requestDeliveryReport = false;
			Construct(id,false);
		}

		/// <summary>
		/// Creates a new SmsMessage with the specified recipient and message.
		/// </summary>
		/// <param name="recipientPhoneNumber">The phone number of the SMS recipient.</param>
		/// <param name="message">The body of the SMS message.</param>
		public SmsMessage(string recipientPhoneNumber, string message)
		{
            parentFolder = OutlookSession.msess.SmsAccount.Drafts;
			subject = "";
			requestDeliveryReport = false;
			// The recipient gets an empty display name and the phone number as its address; To
			// creates the collection on first use.
			To.Add(new Recipient("",recipientPhoneNumber));
			this.Body = message;
		}

		internal void Construct(ItemId id, bool deleteNativeMessage)
		{
            parentFolder = OutlookSession.msess.SmsAccount.Drafts;
			this.OpenNativeMessage();

			CacheProperties();

			this.subject = (string)message.GetStringProperty(0x0037001Fu);
			string messageClass = (string)message.GetStringProperty(0x001A001Fu);
			// A delivery report counts as requested when the stored class contains "ReturnCall",
			// matching the ".ReturnCall" suffix Update appends.
			this.requestDeliveryReport = (messageClass.IndexOf("ReturnCall") != -1);

			//set recipient collections
			toRecipients = new RecipientCollection(this,RecipientCollectionType.To);
			// Reads the native recipient table, so it has to run before the native message is
			// closed.
			PopulateRecipients();
			//release COM object
			this.CloseNativeMessage();
		}

		/// <summary>
		/// The body of the SMS message.
		/// </summary>
		public string Body
		{
			get
			{
				return this.subject;
			}
			set
			{
				this.subject = value;
			}
		}

		/// <summary>
		/// Sets whether or not the SMS message requests a delivery report.
		/// </summary>
		public bool RequestDeliveryReport
		{
			get
			{
				return this.requestDeliveryReport;
			}
			set
			{
				requestDeliveryReport = value;
			}
		}

		/// <summary>
		/// All of the recipients that will receive the message when it is sent.
		/// </summary>
		public RecipientCollection To
		{
			get
			{
				if(this.toRecipients == null)
				{
					this.toRecipients = new RecipientCollection(this,RecipientCollectionType.To);
				}
				return this.toRecipients;
			}
		}

        /// <summary>
        /// Sends the message.
        /// </summary>
        public void Send()
        {
            if (OutlookSession.msess.SmsAccount == null)
            {
                throw new PocketOutlookException("Device does not have SMS capability");
            }

            // With no recipients nothing is sent and no error is raised.
            if (this.To.Count > 0)
            {
                InTheHand.WindowsMobile.PocketOutlook.Sms.Sms sms = new InTheHand.WindowsMobile.PocketOutlook.Sms.Sms();

                foreach (Recipient recipient in To)
                {
                    // One send per recipient; any failure is rethrown as a PocketOutlookException,
                    // and recipients after it are not attempted.
                    try
                    {
                        sms.SendMessage(recipient.Address, Body, requestDeliveryReport);
                    }
                    catch
                    {
                        throw new PocketOutlookException("Error sending SMS Message");
                    }
                }

                sms.Close();
            }
        }

        private void PopulateRecipients()
        {

            InTheHand.Mapi.MapiTable recipientTable = null;
            IntPtr recipientTablePtr = IntPtr.Zero;
            this.message.GetRecipientTable(0, ref recipientTablePtr);
            if (recipientTablePtr != IntPtr.Zero)
            {
                recipientTable = new InTheHand.Mapi.MapiTable(recipientTablePtr);
            }

            if (recipientTable != null)
            {
                // Rows are matched by property id below, so the order of these columns does not
                // matter to the loop.
                recipientTable.SetColumns(new uint[] { 
                    0x0FFF0102, 
                    0x3003001F, 
                    0x3002001F, 
                    0x0C150003, 
                    0x3001001F 
                });
                bool rowType = true;
                // GetCurrentRow yields the next row on each call and null after the last, which
                // ends the loop.
                while (rowType)
                {
                    Row recipientRow = recipientTable.GetCurrentRow();

                    if (recipientRow != null)
                    {
                        string name = null;
                        string adr = null;
                        string adrType = null;
                        // Properties absent from a row keep these defaults, so a Recipient may be
                        // built with a null name, address or type.
                        RecipientCollectionType rcptype = 0;

                        for (int i = 0; i < recipientRow.Count; i++)
                        {
                            switch (recipientRow[i].PropertyId)
                            {
                                case MessageProperty.RecipientType:
                                    rcptype = (RecipientCollectionType)recipientRow[i].Value;
                                    break;
                                case MessageProperty.EmailAddress:
                                    adr = recipientRow[i].Value.ToString();
                                    break;
                                case MessageProperty.AddressType:
                                    adrType = recipientRow[i].Value.ToString();
                                    break;
                                case MessageProperty.DisplayName:
                                    name = recipientRow[i].Value.ToString();
                                    break;
                            }
                        }

                        Recipient newrec = new Recipient(name, adr, adrType);
                        // Only rows typed To are kept; other recipient types are read and
                        // discarded.
                        switch (rcptype)
                        {
                            case RecipientCollectionType.To:
                                this.To.Add(newrec);
                                break;
                        }
                    }
                    else
                    {
                        rowType = false;
                    }
                }
                recipientTable.Dispose();
            }
        }

		internal override void SyncRecipients()
		{
			int recCount = To.Count;
			// A 4-byte count, then one 12-byte entry per recipient: value count at 8+12i, pointer
			// to the values at 12+12i, bytes 4+12i left zero. For 2 recipients the buffer is 28
			// bytes with entries at 4 and 16.
			byte[] recipientRows = new byte[(recCount * 12) + 4];
			GCHandle[] pinnedCols = new GCHandle[recCount];

			System.BitConverter.GetBytes(recCount).CopyTo(recipientRows, 0);

			int i = 0;
			int contLen = 0;
			foreach(Recipient rec in toRecipients)
			{
				// Each recipient's property array is pinned so its address, written below as a
				// 32-bit integer, stays valid until ModifyRecipients has read it.
				pinnedCols[i] = GCHandleHelper.Alloc(rec.ToByteArray(RecipientCollectionType.To, ref contLen, "SMS"));

				//length of the propval array
				System.BitConverter.GetBytes(contLen).CopyTo(recipientRows,8 + (12 * i));
				//pointer to the propval array
				System.BitConverter.GetBytes(GCHandleHelper.AddrOfPinnedObject(pinnedCols[i]).ToInt32()).CopyTo(recipientRows,12 + (i * 12));
				i++;
			}

			message.ModifyRecipients((int)RecipientRow.Add,recipientRows);

			// Freed only after the native call has used the buffer, since until then it points
			// into these pinned arrays.
			foreach(GCHandle p in pinnedCols)
			{
				if (p.IsAllocated)
				{
					p.Free();
				}
			}
		}

		/// <summary>
		/// Saves changes made to the message.
		/// </summary>
		public void Update()
		{
			if (message == null)
			{
                // Without an ItemId there is no stored copy yet, so a new native message is
                // created in the SMS SentItems folder; otherwise the stored one is reopened.
                if (this.ItemId == null)
                {
                    CreateNativeMessage(OutlookSession.msess.SmsAccount.SentItems.folder);
                }
                else
                {
                    OpenNativeMessage();
                }
			}

            // store recipients
            SyncRecipients();

			// With the flag set the class becomes "IPM.SMSText.ReturnCall", which Construct later
			// detects.
			string msgClass = "IPM.SMSText";
			if (this.requestDeliveryReport)
			{
				msgClass += ".ReturnCall";
			}

            // store body
            message.SetStringProperty(0x0037001Fu, subject);
            message.SetStringProperty(0x001A001Fu, msgClass);

            // set message status
            message.SetLongProperty(0x0E170003u, 0x00040000);

            // save message
			SavePropertiesToNativeObject();
			CloseNativeMessage();
		}
	}
}
