/*
 * Wraps a native MAPI message in two layers. Message keeps the sender, read flag and timestamps,
 * and EmailMessage adds subject, body, importance, sensitivity, recipients and attachments. The
 * managed fields are the working copy; the native MapiMessage is open only while it is read or
 * written and is closed again afterwards, so message is null between calls. A message loaded by
 * ItemId is read in full by its constructor and then closed. Update and Send reopen it by ItemId
 * or, when there is none, create it in a Drafts folder, write everything back and close it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using InTheHand.IO;
using InTheHand.Mapi;
using InTheHand.Runtime.InteropServices;
using System.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    public class Message : IDisposable
    {
        internal enum CreationType
        {
            New = 0,
            FromItemId = 1
        }

        internal CreationType creationType;
        private Recipient fromRecipient;
        private ItemId id;
        private DateTime lastModified;
        /// <summary>
        /// Holds the native message only while it is open; CloseNativeMessage sets it to null, so
        /// any member that uses it needs OpenNativeMessage or CreateNativeMessage to run first.
        /// </summary>
        internal MapiMessage message;
        private bool read;
        private DateTime received;

        internal Message()
        {
            received = DateTime.Now;
            lastModified = DateTime.Now;
            creationType = CreationType.New;
        }
        /// <summary>
        /// Does nothing here; EmailMessage overrides it to write its To, CC and Bcc lists to the
        /// native message.
        /// </summary>
        internal virtual void SyncRecipients()
        {

        }

        /// <summary>
        /// Opens the stored message by its id and copies its sender, read flag and times into
        /// fields. The message is left open for a derived constructor.
        /// </summary>
        internal Message(ItemId itemId)
        {
            creationType = CreationType.FromItemId;
            id = itemId;
            OpenNativeMessage();
            CacheProperties();
        }

        internal void CacheProperties()
        {
            string address = message.GetStringProperty(0x0C1F001F); // PR_SENDER_EMAIL_ADDRESS_W
            string name = message.GetStringProperty(0x0C1A001F); // PR_SENDER_NAME_W
            fromRecipient = new Recipient(name, address);

            // Only bit 1 of the flags decides Read: flags 0x9 gives true and 0x8 gives false. A
            // missing flags property reads as 0, and missing times read as DateTime.MinValue.
            read = (message.GetLongProperty((Int32)PropertyTags.PR_MESSAGE_FLAGS) & 1) != 0;
            received = message.GetDateTimeProperty(0x0E060040); // PR_MESSAGE_DELIVERY_TIME
            lastModified = message.GetDateTimeProperty(0x30080040); // PR_LAST_MODIFICATION_TIME
        }

        internal void CloseNativeMessage()
        {
            // Throws if no message is open, because message is dereferenced before it is cleared.
            message.Dispose();
            message = null;
        }

        internal void CreateNativeMessage(MapiFolder mapiFolder)
        {
            IntPtr pMessage = IntPtr.Zero;
            mapiFolder.CreateMessage(IntPtr.Zero, 0x01000000, ref pMessage);
            message = new MapiMessage(pMessage);
            // Taking the new message's entry id here gives the object a non-null ItemId, so a
            // later Update reopens this message instead of creating another.
            id = new ItemId(message.EntryId);
        }

        /// <summary>
        /// Dispose(bool) releases nothing; the native message is freed only through
        /// CloseNativeMessage.
        /// </summary>
        ~Message()
        {
            Dispose(false);
        }


        internal void OpenNativeMessage()
        {
            Int32 objType = 0;
            IntPtr pMessage = IntPtr.Zero;
            // A message that is still open, such as the one the base constructor opened, is
            // released before the next one takes its place.
            if (message != null)
                message.Dispose();
            // Passes 16 as the entry-id length, as the length argument of OpenEntry, so id.mapiId
            // is read as 16 bytes.
            OutlookSession.msess.OpenEntry(16, id.mapiId, IntPtr.Zero,
                0, ref objType, ref pMessage);
            message = new MapiMessage(pMessage);
        }

        internal void RemoveId()
        {
            if (this.id != null)
            {
                // With the id cleared, the next Update or Send creates a fresh native message
                // instead of reopening this one.
                id = null;
            }
        }

        /// <summary>
        /// Reads the current native flags and changes only bit 1 before writing them back. For
        /// example, flags 0x9 with Read false become 0x8, and flags 0x8 with Read true become 0x9.
        /// </summary>
        internal void SavePropertiesToNativeObject()
        {
            int flags = message.GetLongProperty((Int32)PropertyTags.PR_MESSAGE_FLAGS);
            if (read)
            {
                flags |= 0x00000001;
            }
            else
            {
                flags &= ~0x00000001;
            }
            message.SetLongProperty((Int32)PropertyTags.PR_MESSAGE_FLAGS, flags);
        }

        public Recipient From
        {
            get { return fromRecipient; }
            set { fromRecipient = value; }
        }

        public ItemId ItemId
        {
            get { return id; }
        }

        public DateTime LastModified
        {
            get { return lastModified; }
        }

        public bool Read
        {
            get { return read; }
            set { read = value; }
        }

        public DateTime Received
        {
            get { return received; }
        }

        #region IDisposable Members

        protected void Dispose(bool disposing)
        {
        }

        void IDisposable.Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
        #endregion
    }



    public class EmailMessage : Message
    {
        private AttachmentCollection attachmentCollection;
        private RecipientCollection bccRecipients;
        private string bodyText = "";
        private RecipientCollection ccRecipients;
        private Importance importance = PocketOutlook.Importance.Normal;
        private EmailMessageFolder parentFolder;
        private Sensitivity sensitivity = PocketOutlook.Sensitivity.Normal;
        private string subject = "";
        private RecipientCollection toRecipients;

        /// <summary>
        /// Needs at least one email account, since index 0 of EmailAccounts is read, and opens that
        /// account's Drafts folder on every construction.
        /// </summary>
        public EmailMessage()
        {
            parentFolder = OutlookSession.msess.EmailAccounts[0].Drafts;
        }

        internal EmailMessage(ItemId id)
            : base(id)
        {
            creationType = Message.CreationType.FromItemId;

            // Opens the message again; the earlier instance from the base constructor is released
            // inside OpenNativeMessage.
            OpenNativeMessage();
            CacheProperties();

            // The parent is the first account's Drafts whatever folder the message was loaded
            // from, and Send compares against it.
            parentFolder = OutlookSession.msess.EmailAccounts[0].Drafts;

            toRecipients = new RecipientCollection(this, RecipientCollectionType.To);
            ccRecipients = new RecipientCollection(this, RecipientCollectionType.Cc);
            bccRecipients = new RecipientCollection(this, RecipientCollectionType.Bcc);
            PopulateRecipients();
            ReadAttachments();
            subject = message.GetStringProperty(0x0037001F); // PR_SUBJECT_W
            bodyText = message.GetMessageBody();
            Int32 imp = message.GetLongProperty(0x00170003); // PR_IMPORTANCE
            // A missing importance or sensitivity reads as 0 and is cast to the enum as 0.
            importance = (PocketOutlook.Importance)imp;
            Int32 sens = message.GetLongProperty(0x002E0003);
            sensitivity = (PocketOutlook.Sensitivity)sens;
            // Everything has been copied into fields, so the native message is closed and message
            // becomes null.
            CloseNativeMessage();
        }

        /// <summary>
        /// Saves the properties to the message for later updating in Pocket Outlook.
        /// </summary>
        public void Update()
        {
            // Only the first Update creates the message; later ones open it again by its ItemId.
            if (this.ItemId == null)
            {
                CreateNativeMessage(OutlookSession.msess.EmailAccounts[0].Drafts.folder);
            }
            else
            {
                OpenNativeMessage();
            }
            // Every Update writes subject, body, importance and sensitivity, then recipients, then
            // the sender address, then attachments, and finally the read flag.
            message.SetStringProperty(0x0037001F, subject); // PR_SUBJECT_W
            message.SetStringProperty(0x1000001F, bodyText); // PR_BODY_W
            message.SetLongProperty(0x00170003, (Int32)importance); // PR_IMPORTANCE
            message.SetLongProperty(0x002E0003, (Int32)sensitivity);

            SyncRecipients();

            // The account name of the parent folder is stored in the sender email address
            // property.
            message.SetStringProperty(0x0C1F001F,
                parentFolder.account.Name);

            // Each call creates a native attachment for every entry whose Name exists as a file.
            WriteAttachments();

            SavePropertiesToNativeObject();

            // Leaves message null, while ItemId stays set for the next Update.
            CloseNativeMessage();
        }


        /// <summary>
        /// Opens or creates the native message if none is open, makes sure it sits in this
        /// account's Drafts, writes the fields and attachments, submits it, and then drops the id.
        /// </summary>
        public void Send(EmailAccount account)
        {
            if (message == null)
            {
                if (this.ItemId == null)
                {
                    CreateNativeMessage(account.Drafts.folder);
                    parentFolder = account.Drafts;
                }
                else
                {
                    OpenNativeMessage();
                }
            }

            // A message whose parent is another Drafts folder is moved into this account's Drafts
            // first, and parentFolder is updated to match.
            if (parentFolder.ItemId != account.Drafts.ItemId)
            {
                parentFolder.folder.MoveMessage(this.ItemId, account.Drafts.folder);
                parentFolder = account.Drafts;
            }

            SyncRecipients();

            // Flags are set to 5 * 8 = 40 (0x28), replacing every earlier flag bit, including the
            // read bit.
            message.SetLongProperty((int)PropertyTags.PR_MESSAGE_FLAGS, (5 * 8));
            message.SetLongProperty(0x0E170003, 0x20000); // PR_MSG_STATUS

            // A null subject leaves the stored subject unchanged.
            if (this.Subject != null)
            {
                message.SetStringProperty(0x0037001F, subject); // PR_SUBJECT_W
            }
            message.SetMessageBody(bodyText);
            message.SetLongProperty(0x00170003, (Int32)importance); // PR_IMPORTANCE
            message.SetLongProperty(0x002E0003, (Int32)sensitivity);

            WriteAttachments();

            message.SubmitMessage(0);
            CloseNativeMessage();

            // After the send ItemId is null, so a later Update or Send on this object creates a
            // new draft.
            RemoveId();
        }


        /// <summary>
        /// Walks the attachment table row by row until GetCurrentRow returns null, opening each
        /// attachment by the number in column 0. Each resulting Attachment reads its file name and
        /// size and owns its Attach.
        /// </summary>
        private void ReadAttachments()
        {
            IntPtr pTable = IntPtr.Zero;

            message.GetAttachmentTable(0, ref pTable);

            MapiTable table = new MapiTable(pTable);
            Row row = table.GetCurrentRow();
            while (row != null)
            {
                IntPtr pAttach = IntPtr.Zero;
                message.OpenAttach((int)row[0].Value, IntPtr.Zero, 0, ref pAttach);
                Attach attach = new Attach(pAttach);

                Attachments.Add(new Attachment(attach));

                row = table.GetCurrentRow();
            }
            table.Dispose();
        }

        /// <summary>
        /// Copies each existing file into a new by-value attachment. Only the file part of the path
        /// is stored as the name, so a Name of "\My Documents\a.txt" is stored as "a.txt".
        /// </summary>
        private void WriteAttachments()
        {
            foreach (Attachment attach in Attachments)
            {
                try
                {
                    if (System.IO.File.Exists(attach.Name))
                    {
                        IntPtr pAttach = IntPtr.Zero;
                        int attachPos = 0;
                        message.CreateAttach(IntPtr.Zero, 0, ref attachPos, ref pAttach);

                        Attach msg = new Attach(pAttach);

                        msg.SetLongProperty(0x37050003, 1); // PR_ATTACH_METHOD, by value
                        msg.SetStringProperty(0x3704001F, System.IO.Path.GetFileName(attach.Name)); // PR_ATTACH_FILENAME_W

                        System.IO.BinaryReader reader = new System.IO.BinaryReader(new System.IO.FileStream(attach.Name, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite));
                        byte[] attachData = new byte[256];

                        ComStream str = msg.OpenProperty((UInt32)PropertyTags.PR_ATTACH_DATA_BIN);
                        // The file is copied in 256-byte pieces: a 600-byte file is written as
                        // 256, 256 and then 88 bytes.
                        int totalBytesRead = reader.Read(attachData, 0, attachData.Length);
                        while (totalBytesRead > 0)
                        {
                            str.Write(attachData, 0, totalBytesRead);
                            totalBytesRead = reader.Read(attachData, 0, attachData.Length);
                        }
                        str.Close();
                        str.Dispose();
                        reader.Close();
                        msg.Dispose();
                        msg = null;
                    }
                }
                catch
                {
                    // Any failure while attaching is replaced by this exception, and the original
                    // one is not kept.
                    throw new PocketOutlookException("Error attaching files to the message to be sent.");
                }
            }
        }


        /// <summary>
        /// For an unknown name the collection indexer returns null, and Send then fails when it
        /// uses the account.
        /// </summary>
        public void Send(string accountName)
        {
            Send(OutlookSession.msess.EmailAccounts[accountName]);
        }

        /// <summary>
        /// Builds the recipient block for ModifyRecipients in the order To, CC, then Bcc. Each
        /// recipient's bytes are pinned until the native call returns and are freed afterwards.
        /// </summary>
        internal override void SyncRecipients()
        {
            int numRecip = To.Count + CC.Count + Bcc.Count;
            // The layout is a 4-byte count followed by 12 bytes per recipient: a zero word, the
            // send flags, then a pointer. With two recipients the buffer is 28 bytes, with flags
            // at offsets 8 and 20 and pointers at 12 and 24. With no recipients it holds only the
            // count 0.
            byte[] abProps = new byte[(4 + (numRecip * 12))];
            GCHandle[] passHandles = new GCHandle[numRecip];
            BitConverter.GetBytes(numRecip).CopyTo(abProps, 0);

            Int32 recipIndex = 0;

            // One sendFlags variable is passed by ref for every recipient, and the value it holds
            // after ToByteArray is what is written into that entry.
            Int32 sendFlags = 0;
            foreach (Recipient ap in To)
            {
                passHandles[recipIndex] = GCHandleHelper.Alloc(ap.ToByteArray(RecipientCollectionType.To,
                    ref sendFlags, "SMTP"));
                BitConverter.GetBytes(sendFlags).CopyTo(abProps, 8 + (12 * recipIndex));
                IntPtr ptr = GCHandleHelper.AddrOfPinnedObject(passHandles[recipIndex]);
                // Addresses are stored as 32-bit values through ToInt32.
                BitConverter.GetBytes(ptr.ToInt32()).CopyTo(abProps, 12 + (recipIndex * 12));
                recipIndex++;
            }
            foreach (Recipient ap in CC)
            {
                passHandles[recipIndex] = GCHandleHelper.Alloc(ap.ToByteArray(RecipientCollectionType.Cc,
                    ref sendFlags, "SMTP"));
                BitConverter.GetBytes(sendFlags).CopyTo(abProps, 8 + (12 * recipIndex));
                IntPtr ptr = GCHandleHelper.AddrOfPinnedObject(passHandles[recipIndex]);
                BitConverter.GetBytes(ptr.ToInt32()).CopyTo(abProps, 12 + (recipIndex * 12));
                recipIndex++;
            }
            foreach (Recipient ap in Bcc)
            {
                passHandles[recipIndex] = GCHandleHelper.Alloc(ap.ToByteArray(RecipientCollectionType.Bcc,
                    ref sendFlags, "SMTP"));
                BitConverter.GetBytes(sendFlags).CopyTo(abProps, 8 + (12 * recipIndex));
                IntPtr ptr = GCHandleHelper.AddrOfPinnedObject(passHandles[recipIndex]);
                BitConverter.GetBytes(ptr.ToInt32()).CopyTo(abProps, 12 + (recipIndex * 12));
                recipIndex++;
            }


            message.ModifyRecipients(2, abProps);
            foreach (GCHandle gc in passHandles)
            {
                if (gc.IsAllocated)
                {
                    gc.Free();
                }
            }
        }

        /// <summary>
        /// Reads the native recipient table and adds each row, as a Recipient, to the To, CC or Bcc
        /// list that matches its recipient type.
        /// </summary>
        private void PopulateRecipients()
        {
            MapiTable disp = null;

            IntPtr pTable = IntPtr.Zero;
            message.GetRecipientTable(0, ref pTable);
            // With no table pointer, no recipients are added.
            if (pTable != IntPtr.Zero)
            {
                disp = new MapiTable(pTable);
            }

            if (disp != null)
            {
                disp.SetColumns(new uint[]{
                    0x0FFF0102, // PR_ENTRYID
                    0x3003001F, // PR_EMAIL_ADDRESS_W
                    0x3002001F, // PR_ADDRTYPE_W
                    0x0C150003, // PR_RECIPIENT_TYPE
                    0x3001001F}); // PR_DISPLAY_NAME_W


                bool hasMoreData = true;
                while (hasMoreData == true)
                {
                    Row attributes = disp.GetCurrentRow();
                    if (attributes != null)
                    {
                        string alias = null;
                        string displayName = null;
                        string addressType = null;
                        // Properties missing from a row stay null, and the type stays 0.
                        RecipientCollectionType rType = (RecipientCollectionType)0;

                        for (int i = 0; i < attributes.Count; i++)
                        {
                            switch (attributes[i].PropertyId)
                            {
                                case MessageProperty.RecipientType:
                                    rType = (RecipientCollectionType)attributes[i].Value;
                                    break;
                                case MessageProperty.DisplayName:
                                    displayName = attributes[i].Value.ToString();
                                    break;
                                case MessageProperty.EmailAddress:
                                    alias = attributes[i].Value.ToString();
                                    break;
                                case MessageProperty.AddressType:
                                    addressType = attributes[i].Value.ToString();
                                    break;
                            }
                        }

                        Recipient recipient = new Recipient(displayName, alias, addressType);

                        // A row whose type is none of To, Cc or Bcc is not added to any list.
                        switch (rType)
                        {
                            case RecipientCollectionType.To:
                                To.Add(recipient);
                                break;

                            case RecipientCollectionType.Cc:
                                CC.Add(recipient);
                                break;

                            case RecipientCollectionType.Bcc:
                                Bcc.Add(recipient);
                                break;
                        }
                    }
                    else
                    {
                        hasMoreData = false;
                    }
                }
                disp.Dispose();
            }

        }

        /// <summary>
        /// The attachment list and the recipient lists below are created on first access, so they
        /// are never null.
        /// </summary>
        public AttachmentCollection Attachments
        {
            get
            {
                if (attachmentCollection == null)
                {
                    attachmentCollection = new AttachmentCollection();
                }
                return attachmentCollection;
            }
        }

        public RecipientCollection Bcc
        {
            get
            {
                if (bccRecipients == null)
                    bccRecipients = new RecipientCollection(this, RecipientCollectionType.Bcc);
                return bccRecipients;
            }
        }

        public string BodyText
        {
            get { return bodyText; }
            set { bodyText = value; }
        }

        public RecipientCollection CC
        {
            get
            {
                if (ccRecipients == null)
                    ccRecipients = new RecipientCollection(this, RecipientCollectionType.Cc);
                return ccRecipients;
            }
        }

        public Importance Importance
        {
            get { return importance; }
            set { importance = value; }
        }

        public Sensitivity Sensitivity
        {
            get { return sensitivity; }
            set { sensitivity = value; }
        }

        public string Subject
        {
            get { return subject; }
            set { subject = value; }
        }

        public RecipientCollection To
        {
            get
            {
                if (toRecipients == null)
                    toRecipients = new RecipientCollection(this, RecipientCollectionType.To);
                return toRecipients;
            }
        }
    }
}
