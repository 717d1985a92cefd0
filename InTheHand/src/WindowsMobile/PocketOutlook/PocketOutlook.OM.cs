// PocketOutlook.OM

using System;

using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

using System.Globalization;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    #region common classes

#if CF  // temporarily - until something better is available!
    internal class CeBlob : System.IDisposable
    {
        #region contructors
        public CeBlob()
        {
            dwCount = 0;
            lpByte = System.IntPtr.Zero;
        }
    
        public System.IntPtr ToHLocal()
        {
            System.IntPtr pBlob = InTheHand.Runtime.InteropServices.ComMarshal.AllocHGlobal(2 * sizeof(int));

            Marshal.WriteInt32(pBlob, dwCount);
            Marshal.WriteInt32(pBlob, 4, lpByte.ToInt32());

            return pBlob;
        }

        public static CeBlob FromHLocal(System.IntPtr p)
        {
            CeBlob blob = new CeBlob();

            blob.dwCount = Marshal.ReadInt32(p, 0);
            blob.lpByte = new System.IntPtr(Marshal.ReadInt32(p, 4));

            return blob;
        }

        public static implicit operator System.IntPtr(CeBlob b)
        {
            return b.ToHLocal();
        }

        public static implicit operator CeBlob(System.IntPtr p)
        {
            return CeBlob.FromHLocal(p);
        }
        public CeBlob(byte[] byteArray)
        {

            this.dwCount = byteArray.Length;

            this.lpByte = InTheHand.Runtime.InteropServices.ComMarshal.AllocHGlobal(this.dwCount);

            for (int i = 0; i < this.dwCount; i++)
            {
                System.Runtime.InteropServices.Marshal.WriteByte(this.lpByte, i, byteArray[i]);
            }
        }

        public void Dispose()
        {
            if (lpByte != System.IntPtr.Zero)
            {
                InTheHand.Runtime.InteropServices.ComMarshal.FreeHGlobal(lpByte);
                lpByte = System.IntPtr.Zero;
            }
        }

        ~CeBlob()
        {
            Dispose();
        }
        #endregion

        public int dwCount;
        public System.IntPtr lpByte;
        public byte[] Data
        {
            get
            {
                byte[] data = new byte[dwCount];
                for (int i = 0; i < data.Length; i++)
                    data[i] = System.Runtime.InteropServices.Marshal.ReadByte(lpByte, i);

                return data;
            }
        }
    }
#endif
    internal sealed partial class PimDatabase : Microsoft.WindowsCE.Forms.MessageWindow, IDisposable
    {
        private OutlookSession mParent;
        
        private struct CeDbTableInfo  
        {
            public int Oid;
            public ItemType Type;
            public string TableName;
            public uint Handle;

            public CeDbTableInfo(int oid, ItemType type, string tableName, uint handle)
            {
                Oid = oid;
                Type = type;
                TableName = tableName;
                Handle = handle;
            }
        }

        private PimDatabase.CeDbTableInfo[] m_tables;
        internal byte[] m_request;

        #region Windows API
#if CF
        [DllImport("coredll.dll")]
        private static extern int RegisterWindowMessage(string name);
        [DllImport("coredll.dll")]
        private static extern uint CeOpenDatabaseEx(
            InTheHand.WindowsCE.CeGuid pceguid,
            ref int oidDbase,
            string tableName,
            uint sortProperty,
            int flags,
            byte[] notification);
        [DllImport("coredll.dll")]
        private static extern bool CloseHandle(uint handle);
#endif
        #endregion

        private bool disposed = false;

        // handles contextMenu messages
        private Hashtable m_pimcommands;
        public void AddCePimCommand(string name)
        {
#if CF
            int ContextMenuMessage = RegisterWindowMessage(name.ToLower());

            m_pimcommands.Add(ContextMenuMessage, name.ToLower());
#endif
        }

        ~PimDatabase()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                foreach (PimDatabase.CeDbTableInfo info in m_tables)
                {
                    if (info.Handle != 0)
                        CloseHandle(info.Handle);
                }

                m_tables = null;

                this.disposed = true;
                base.Dispose ();
            }
        }
        #region MessageWindow

        protected override void WndProc (ref Microsoft.WindowsCE.Forms.Message m)
        {
            foreach (System.Collections.DictionaryEntry entry in m_pimcommands)
            {
                if (m.Msg == (int)entry.Key)
                {
                    mParent.OnContextMenu(new PimEventArgs((ItemType)(int)m.LParam, (int)m.WParam, entry.Value.ToString()));
                }
            }
            
            switch ((CeDbNotifications)m.Msg)
            {
                case CeDbNotifications.Created:
                    
                    if (db != null) db(this, new PimEventArgs(TypeFromTableOid(m.LParam.ToInt32()), (int)m.WParam, string.Empty));

                    mParent.OnItemAdd(new PimEventArgs(TypeFromTableOid(m.LParam.ToInt32()), (int)m.WParam, string.Empty));
                
                    break;

                case CeDbNotifications.Changed:

                    if (dc != null) dc(this, new PimEventArgs(TypeFromTableOid(m.LParam.ToInt32()), (int)m.WParam, string.Empty));
					
                    mParent.OnItemChange(new PimEventArgs(TypeFromTableOid(m.LParam.ToInt32()), (int)m.WParam, string.Empty));

                    break;

                case CeDbNotifications.RecordDeleted:

                    if (dd != null) dd(this, new PimEventArgs(TypeFromTableOid(m.LParam.ToInt32()), (int)m.WParam, string.Empty));
					
                    mParent.OnItemRemove(new PimEventArgs(TypeFromTableOid(m.LParam.ToInt32()), (int)m.WParam, string.Empty));

                    break;

                case CeDbNotifications.DatabaseDeleted:
                    break;
            }
            
            base.WndProc (ref m);
        }
        #endregion

        #region Notification Event
        private PimEventHandler db;
        public event PimEventHandler ItemCreated
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                db += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                db -= value;
            }
        }
        private PimEventHandler dc;
        public event PimEventHandler ItemChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                dc += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                dc -= value;
            }
        }
        private PimEventHandler dd;
        public event PimEventHandler ItemDeleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                dd += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                dd -= value;
            }
        }
        #endregion

        #region Utilities

        private ItemType TypeFromTableOid(int oid)
        {
            foreach (PimDatabase.CeDbTableInfo info in m_tables)
            {
                if (info.Oid == oid)
                {
                    return info.Type;
                }
            }

            return ItemType.All;
        }
        #endregion

    }

    #endregion

    #region Event Delegates
    public class PimEventArgs : EventArgs
    {
        private ItemType m_type;
        private int m_oid;
        private string m_sender; 

        public PimEventArgs(ItemType type, int oid, string sender)
        {
            m_type = type;
            m_oid = oid;
            m_sender = sender;
        }

        public ItemType Type
        {
            get
            {
                return m_type;
            }
        }

        public int Oid
        {
            get
            {
                return m_oid;
            }
        }

        public string Sender
        {
            get
            {
                return m_sender;
            }
        }
    }
    #endregion

    #region InfraredFolder

    public class InfraredFolder : Folder
    {
        internal InfraredFolder(System.IntPtr ptr)
            : base (ptr)
        {
            folderType = Folders.Infrared;
        }
        public void AddItemToInfraredFolder(ItemType type, PimItem item)
        {
            int vtblIndex = 40;
            object[] args = new object[2];

            args[0] = (int)type;
            args[1] = item.Handle;

            InTheHand.Runtime.InteropServices.ComMarshal.ThrowExceptionForHR(this.Invoke(vtblIndex, args));
        }
        public void SendToInfrared()
        {
            int vtblIndex = 44;

            InTheHand.Runtime.InteropServices.ComMarshal.ThrowExceptionForHR(this.Invoke(vtblIndex));
        }
    }
    #endregion

    #region ItemId
    public class ItemId : IComparable
    {
        internal enum IDType
        {
            PoomID = 1,
            MapiID = 2,
        };

        internal IDType type;
        internal int poomId;
        internal byte[] mapiId;

        public ItemId(int id)
        {
            this.poomId = id;
            this.type = IDType.PoomID;
        }
        internal ItemId(byte[] id)
        {
            this.mapiId = id;
            this.type = IDType.MapiID;
        }
        public override string ToString()
        {
            switch (type)
            {
#if CF
                case IDType.PoomID:
                    return poomId.ToString(CultureInfo.InvariantCulture);
                case IDType.MapiID:
                    // Entry ids of another length than a Guid's are shown as hex bytes.
                    return mapiId.Length == 16 ? new Guid(mapiId).ToString() : BitConverter.ToString(mapiId);

#endif
                default:
                    return base.ToString();
            }
        }
        public override int GetHashCode()
        {
            switch (type)
            {
#if CF
                case IDType.PoomID:
                    return poomId;
                case IDType.MapiID:
                    // Taken from the bytes, so equal ids in separate arrays hash alike.
                    int hash = 0;
                    foreach (byte b in mapiId)
                        hash = hash * 31 + b;
                    return hash;
#endif
                default:
                    return 0;
            }
        }
        public override bool Equals(object obj)
        {
            if (!(obj is ItemId))
            {
                return false;
            }
            return this == (ItemId)obj;
        }
        public static bool operator ==(ItemId x, ItemId y)
        {
            if (((object)x == null) && ((object)y == null))
            {
                return true;
            }
            if (((object)x == null) || ((object)y == null) || x.type != y.type)
            {
                return false;
            }
            if (x.type == IDType.PoomID)
            {
#if CF
                return (x.poomId == y.poomId);
#else
                return false;
#endif
            }
            else
            {
                return OutlookSession.msess.CompareEntryIDs(x.mapiId, y.mapiId);
            }

        }
        public static bool operator !=(ItemId x, ItemId y)
        {
            return !(x == y);
        }
        public int CompareTo(object obj)
        {
            if (obj == null)
            {
                return 1;
            }
            if (type == IDType.MapiID)
                return string.CompareOrdinal(ToString(), obj.ToString());
            return poomId.CompareTo(((ItemId)obj).poomId);
        }
        public object Value
        {
            get
            {
                switch (type)
                {
#if CF
                    case IDType.PoomID:
                        return poomId;
                    case IDType.MapiID:
                        return mapiId;
#endif
                    default:
                        return 0;
                }
            }
        }

    }
    #endregion
}
#region OutlookSession
namespace InTheHand.WindowsMobile.PocketOutlook
{
    public class OutlookSession : IDisposable
    {
        #region Public methods

        static internal OutlookApplication app;
        static internal InTheHand.Mapi.MapiSession msess;

        static internal int refcount = 0;
        static private InTheHand.WindowsCE.Database m_categories;

        static internal InTheHand.WindowsCE.Volume m_volume;
		
        private PimDatabase  mPimDatabase;
        private bool disposed;
 
        public OutlookSession()
        {
            refcount++;

            if(app == null)
            {
                try
                {
                    app = new OutlookApplication(System.IntPtr.Zero);
                }
                catch
                {
                }
                finally { }
            }
            if(msess == null)
            {
                try
                {
                    msess = new InTheHand.Mapi.MapiSession();
                }
                catch
                {
                }
                finally { }
            }
#if CF
            if(System.Environment.OSVersion.Version.Major < 5) // only available in CE
                mPimDatabase = new PimDatabase(this);
#endif
        }
        public EmailAccountCollection EmailAccounts
        {
            get
            {
                return msess.EmailAccounts;
            }
        }
        public SmsAccount SmsAccount
        {
            get
            {
                return msess.SmsAccount;
            }
        }
    
        public AppointmentFolder Appointments
        {
            get
            {
                return app.Calendar;
            }
        }
        public ContactFolder Contacts
        {
            get
            {
                return app.Contacts;
            }
        }
        public TaskFolder Tasks
        {
            get
            {
                return app.Tasks;
            }
        }
        public InfraredFolder Infrared
        {
            get
            {
                return app.Infrared;
            }
        }

        public string[] Categories
        {
            get
            {
                if(System.Environment.OSVersion.Version.Major < 5)
                {

                    ArrayList al = new ArrayList();

                    if (m_categories == null)
                    {
#if CF
                        if (PocketOutlook.IsSmartphone())
                            return null;

                        m_categories = new InTheHand.WindowsCE.Database("\\Categories Database", InTheHand.WindowsCE.CeGuid.System);
#endif
                    }
                    if (!m_categories.IsOpen)
                        m_categories.Open();
#if CF
                    InTheHand.WindowsCE.Record rec = m_categories.ReadRecord(null);

                    while (rec != null)
                    {
                        al.Add(rec[0].Value.ToString());
                        rec = m_categories.ReadRecord (null);
                    }
#endif
                    m_categories.Close();

                    al.Sort();

                    return (string[])al.ToArray(typeof(string));
                }
                return null;
            }
        }

        #endregion

        #region PimEvents and Delegates
        
        static PimEventHandler de;
        public static event PimEventHandler ItemAdd
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                de += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                de -= value;
            }
        }
        internal void OnItemAdd(PimEventArgs e)
        {
            if (de != null)
                de(this, e);
        }
        
        static PimEventHandler df;
        public static event PimEventHandler ItemChange
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                df += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                df -= value;
            }
        }
        internal void OnItemChange(PimEventArgs e)
        {
            if (df != null)
                df(this, e);
        }

        static PimEventHandler dg;
        public static event PimEventHandler ItemRemove
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                dg += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                dg -= value;
            }
        }
        internal void OnItemRemove(PimEventArgs e)
        {
            if (dg != null)
                dg(this, e);
        }
        
        static PimEventHandler dh;
        public static event PimEventHandler ContextMenu
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                dh += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                dh -= value;
            }
        }
        internal void OnContextMenu(PimEventArgs e)
        {
            if (dh != null)
                dh(this, e);
        }
        public void AddCePimCommand(string name)
        {
            mPimDatabase.AddCePimCommand(name);
        }
        #endregion

        #region Other Methods
        public void ReceiveFromInfrared()
        {
            app.ReceiveFromInfrared();
        }

        public OutlookTimeZone GetTimeZoneFromIndex(int index)
        {
            return app.GetTimeZoneFromIndex(index);
        }
        #endregion
		
        #region Version
        public System.Version Version
        {
            get
            {
                return app.Version;
            }
        }

        #endregion

        #region IDisposable Members
        
        protected void Dispose(bool disposing)
        {
            // A session counts down the shared count once, however often it is disposed.
            if (disposed)
                return;
            disposed = true;
            refcount--;

            // The message window and its database handles are this session's own.
            if (mPimDatabase != null)
            {
                mPimDatabase.Dispose();
                mPimDatabase = null;
            }

            if ((refcount < 1))
            {
                if (app != null)
                {
                    app.Dispose();
                    app = null;
                }

                if (msess != null)
                {
                    msess.Dispose();
                    msess = null;
                }

                refcount = 0;

                if (m_categories != null)
                {
                    m_categories.Dispose();
                    m_categories = null;
                }

                if (m_volume != null)
                {
                    m_volume.Dispose();
                    m_volume = null;
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);

        }
#pragma warning disable 465
        ~OutlookSession()
        {
            Dispose(false);
        }
#pragma warning restore 465
        #endregion
    }
    #endregion
}
