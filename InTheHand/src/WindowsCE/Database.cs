/*
 * Wraps a Windows CE property database that is opened by name under a volume GUID, and reads its
 * records into Record objects through coredll. Open must succeed before ReadRecord, because reads
 * use the handle Open stores. ReadRecord walks the native property array returned by the read call
 * and copies each value into managed objects before it frees the buffer. Close, Dispose and the
 * finalizer share m_handle, where zero means closed.
 */
using System;
using System.Runtime.InteropServices;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsCE
{
    /// <summary>
    /// Access Pocket Outlook storage using OIDs and record IDs
    /// </summary>
    internal sealed class Database : IDisposable
    {
        private CeGuid m_guid;
        /// <summary>
        /// CeOpenDatabaseEx fills this in through its ref argument during Open.
        /// </summary>
        private uint m_oid;
        /// <summary>
        /// Zero means not open, and IsOpen, Close and Dispose all rely on that.
        /// </summary>
        private uint m_handle;
        /// <summary>
        /// Passed as the flags argument of CeOpenDatabaseEx, and AutoIncrement keeps it at 1 or 0.
        /// </summary>
        private int m_increment = 1;
        private uint m_sort = 0;
        private string m_name;

        #region System Methods
        [DllImport("coredll.dll")]
        private static extern bool CeSetDatabaseInfoEx(CeGuid pguid, uint oidDbase, byte[] pNewInfo);

        [DllImport("coredll.dll")]
        private static extern uint CeOpenDatabaseEx(CeGuid pceguid, ref uint oidDbase, string tableName, uint sortProperty, int flags, byte[] notification);

        [DllImport("coredll.dll")]
        private static extern uint CeSeekDatabase(uint hDatabase , uint dwSeekType, byte[] dwValue, ref uint lpdwIndex);

        [DllImport("coredll.dll")]
        private static extern bool CeDeleteRecord(uint hDatabase, uint oidRecord);
        
        [DllImport("coredll.dll")]
        private static extern uint CeReadRecordPropsEx(uint hDbase, uint dwFlags, ref ushort lpcPropID, uint[] rgPropID, ref IntPtr lplpbuffer, ref uint lpcbBuffer, IntPtr heap);

        [DllImport("coredll.dll")]
        private static extern uint CeWriteRecordProps(uint hDbase, uint oidRecord, ushort cPropID, byte[] newdata);
        #endregion

        #region Constructors
        public Database(string tableName, CeGuid guid)
        {
            m_name = tableName;
            m_guid = guid;
        }

        /// <summary>
        /// Closes a handle that is still open when the object is collected without Dispose.
        /// </summary>
        ~Database()
        {
            Dispose();
        }
        #endregion

        #region Private Methods
        public uint Oid
        {
            get
            {
                return m_oid;
            }
        }

        public bool AutoIncrement
        {
            get
            {
                if (m_increment == 0)
                    return false; //CEDB_AUTOINCREMENT
                return true;
            }
            set
            {
                if (value)
                    m_increment = 1;
                else
                    m_increment = 0;
            }
        }
        #endregion

        #region Public Methods
        public bool IsOpen
        {
            get
            {
                if (m_handle == 0)
                    return false;

                return true;
            }
        }

        /// <summary>
        /// The flag is read here, so a change to AutoIncrement takes effect only on the next Open.
        /// </summary>
        public void Open()
        {
           // sort options = By_Access_Order, By_Array_Position, By_Modified_Time, By_Name
            m_handle = CeOpenDatabaseEx(m_guid, ref m_oid, m_name, m_sort, m_increment, null);
            // Only uint.MaxValue is treated as failure; any other handle, including zero, is
            // accepted.
            if (m_handle == uint.MaxValue)
                throw new ArgumentException("Invalid Table specified");
        }
        
        public Record ReadRecord(uint[] propids)
        {
            Record record;
            uint errid = 0;
            IntPtr buffer = IntPtr.Zero;
            uint bufferSize = 0;
            ushort numProps;

            if (propids == null)
                numProps = 0;
            else
                numProps = (ushort)propids.Length;

            // numProps is passed by ref, so the loop below uses the count the call writes back,
            // not the requested length.
            errid = CeReadRecordPropsEx(m_handle, 1, ref numProps, propids, ref buffer, ref bufferSize, IntPtr.Zero);
            // A zero return counts as failure and ends in null; any other return value is handed
            // to the Record constructor.
            if (errid != 0)
            {
                record = new Record(errid, (int)numProps);
                for (int x = 0; x < numProps; x++)
                {
                    // Each property takes 16 bytes, so property 2 starts at buffer+32 with its
                    // value at buffer+40. The ID is the whole first 32-bit word.
                    uint u = (uint)Marshal.PtrToStructure(new IntPtr(buffer.ToInt32() + (x * 16)), typeof(uint)); 
                    record[x].ID = u;
                    // A nonzero 16-bit field at offset 6 marks the value as null; it is stored as
                    // DBNull without reading the type.
                    if (Marshal.ReadInt16(buffer, (x * 16) + 6) != 0)
                    {
                        record[x].Value = DBNull.Value;
                        continue;
                    }
                    // The type code is the first 16 bits of the same word the ID came from.
                    short type = Marshal.ReadInt16(buffer, x * 16);
                    switch (type)
                    {
                        case 2:
                            record[x].Value = Marshal.ReadInt16(buffer, (x * 16) + 8);
                            break;
                        case 3:
                            record[x].Value = Marshal.ReadInt32(buffer, (x * 16) + 8);
                            break;
                        case 5:
                            // The 64 bits are reinterpreted as a double, not converted
                            // numerically.
                            record[x].Value = BitConverter.Int64BitsToDouble(Marshal.ReadInt64(buffer, (x * 16) + 8));
                            break;
                        case 11:
                            record[x].Value = Marshal.ReadInt16(buffer, (x * 16) + 8) != 0;
                            break;
                        case 18:
                            record[x].Value = (ushort)Marshal.ReadInt16(buffer, (x * 16) + 8);
                            break;
                        case 19:
                            record[x].Value = (uint)Marshal.ReadInt32(buffer, (x * 16) + 8);
                            break;
                        case 64:
                            long l = (long)Marshal.PtrToStructure(new IntPtr(buffer.ToInt32() + (x * 16) + 8), Type.GetType("System.Int64"));
                            // The 64-bit value is read as a FILETIME, which counts 100-nanosecond
                            // ticks since 1601 UTC.
                            record[x].Value = DateTime.FromFileTimeUtc(l);
                            break;
                        // The pointer is read as 32 bits, and the text is copied into a managed
                        // string before the buffer is freed.
                        case 31: //unicode string (null terminated)
                            // this reads the pointer to unmanaged memory that was returned
                            IntPtr strptr = (IntPtr)Marshal.ReadInt32(buffer, (x * 16) + 8);

                            // this gets the string (beginning at the pointer) into the CE_PROPVAL value
                            record[x].Value = Marshal.PtrToStringUni(strptr);
                            break;
                        case 65: //blob
                            // The value slot holds the byte count at offset 8 and a 32-bit data
                            // pointer at offset 12, and the bytes are copied one at a time.
                            int size = Marshal.ReadInt32(buffer, (x * 16) + 8);
                            IntPtr ptr = (IntPtr)Marshal.ReadInt32(buffer, (x * 16) + 12);
                            byte[] bytes = new byte[size];
                            for (int i = 0; i < size; i++)
                            {
                                bytes[i] = Marshal.ReadByte(ptr, i);
                            }
                            record[x].Value = bytes;
                            break;
                        default:
                            // Unrecognised type codes give DBNull rather than an error.
                            record[x].Value = DBNull.Value;
                            break;
                    }
                }
                // Freed only after every value has been copied into managed objects.
                ComMarshal.FreeHGlobal(buffer);
                return record;
			}
			
			return null;
		}

        /// <summary>
        /// Calls CloseHandle without checking IsOpen, then zeroes the handle so that Dispose and
        /// the finalizer skip it.
        /// </summary>
        public void Close()
        {
            CeDbCore.CloseHandle(m_handle);
            m_handle = 0;
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            if (IsOpen)
                Close();
        }

        #endregion
    }
}
