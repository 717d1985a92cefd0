// PocketOutlook.OM


#if CF

namespace InTheHand.WindowsCE
{
  internal class Property : System.IDisposable
  {
      internal static CeDbType CeDbTypeFromPropId (uint propid)
      {
          return (CeDbType)System.BitConverter.ToInt16(System.BitConverter.GetBytes(propid),0);
      }
      
      internal static System.Type CeDbTypeToSystemType(CeDbType dt)
      {
          switch(dt)
          {
              case CeDbType.Object:
                  return System.Type.GetType("System.Byte[]");
              case CeDbType.Boolean:
              	return System.Type.GetType("System.Boolean");
              case CeDbType.Int16:
                  return System.Type.GetType("System.Int16");
              case CeDbType.Int32:
                  return System.Type.GetType("System.Int32");
              case CeDbType.DateTime:
                  return System.Type.GetType("System.DateTime");
              case CeDbType.String:
                  return System.Type.GetType("System.String");
              case CeDbType.Double:
              	return System.Type.GetType("System.Double");
              case CeDbType.UInt16:
              	return System.Type.GetType("System.UInt16");
              case CeDbType.UInt32:
              	return System.Type.GetType("System.UInt32");
          }
          return System.Type.GetType("System.DBNull");
      }

      private uint m_propid;
      public Property()
      {
          m_propid = 0;
          this.m_value = System.DBNull.Value;
          this.m_objptr = System.IntPtr.Zero;
      }
      public Property (uint propid) : this()
      {
          m_propid = propid;
      }
      ~Property()
      {
          Dispose(false);
          System.GC.KeepAlive(this);
      }

      public uint ID
      {
          get
          {
              return m_propid;
          }
          set
          {
              m_propid = value;
          }
      }

      public System.Type Type
      {
          get
          {
              return Property.CeDbTypeToSystemType(Property.CeDbTypeFromPropId(this.ID));
          }
      }

      private object m_value;
      public object Value
      {
          get
          {
              return m_value;
          }
          set
          {
              if (value == System.DBNull.Value)
              {
                  m_value = System.DBNull.Value;
              }
              else
              {
                  CeDbType ceType = Property.CeDbTypeFromPropId(this.ID);

                  switch (ceType)
                  {
                      case CeDbType.String:
                          m_value = ((string)value);
                          break;
                      case CeDbType.Object:
                          m_value = ((byte[])value);
                          break;
                      case CeDbType.Boolean:
                          m_value = ((bool)value);
                          break;
                      case CeDbType.DateTime:
                          m_value = (System.DateTime)value;
                          break;
                      case CeDbType.Int16:
                          m_value = (short)value;
                          break;
                      case CeDbType.Int32:
                          m_value = (int)value;
                          break;
                      case CeDbType.UInt16:
                          m_value = (ushort)value;
                          break;
                      case CeDbType.UInt32:
                          m_value = (uint)value;
                          break;
                      case CeDbType.Double:
                          m_value = (double)value;
                          break;
                      default:
                          break;
                  }
              }
          }
      }

      private System.IntPtr m_objptr;
      internal byte[] Bytes
      {
          get
          {
              this.Dispose(true);

              byte[] bytes = new byte[16];

              System.BitConverter.GetBytes(this.ID).CopyTo(bytes, 0);

              if (m_value == System.DBNull.Value)
              {
                  System.BitConverter.GetBytes(512).CopyTo(bytes, 6);
              }
              else
              {
                  // don't need the high 16, it's also in the propid.
                  switch (Property.CeDbTypeFromPropId(this.ID))
                  {
                      case CeDbType.String:
                          m_objptr = InTheHand.Runtime.InteropServices.ComMarshal.StringToHGlobalUni((string)m_value);

                          System.BitConverter.GetBytes(m_objptr.ToInt32()).CopyTo(bytes, 8);
                          break;
                      case CeDbType.Object:
                          // put the value somewhere the marshaling knows about.
                          int size = ((byte[])m_value).Length;
                          m_objptr = InTheHand.Runtime.InteropServices.ComMarshal.AllocHGlobal(size);

                          for (int i = 0; i < size; i++)
                          {
                              System.Runtime.InteropServices.Marshal.WriteByte(m_objptr, i, ((byte[])m_value)[i]);
                          }

                          System.BitConverter.GetBytes(size).CopyTo(bytes, 8);
                          System.BitConverter.GetBytes(m_objptr.ToInt32()).CopyTo(bytes, 12);
                          break;
                      case CeDbType.Boolean:
                          System.BitConverter.GetBytes((bool)m_value).CopyTo(bytes, 8);
                          break;
                      case CeDbType.DateTime:
                          System.BitConverter.GetBytes(((System.DateTime)m_value).ToFileTimeUtc()).CopyTo(bytes, 8);
                          break;
                      case CeDbType.Int16:
                          System.BitConverter.GetBytes((short)m_value).CopyTo(bytes, 8);
                          break;
                      case CeDbType.Int32:
                          System.BitConverter.GetBytes((int)m_value).CopyTo(bytes, 8);
                          break;
                      case CeDbType.UInt16:
                          System.BitConverter.GetBytes((ushort)m_value).CopyTo(bytes, 8);
                          break;
                      case CeDbType.UInt32:
                          System.BitConverter.GetBytes((uint)m_value).CopyTo(bytes, 8);
                          break;
                      case CeDbType.Double:
                          System.BitConverter.GetBytes((double)m_value).CopyTo(bytes, 8);
                          break;
                      default:
                          break;
                  }
              }

              return bytes;
          }
          set
          {
              this.m_propid = System.BitConverter.ToUInt32(value, 0);
              ushort var = System.BitConverter.ToUInt16(value, 6);

              if (var == 0x100)
              {
                  m_value = System.DBNull.Value;
              }
              else
              {
                  switch ((CeDbType)System.BitConverter.ToInt16(value, 0))
                  {
                      case CeDbType.Boolean:
                          m_value = System.BitConverter.ToBoolean(value, 8);
                          break;
                      case CeDbType.Int16:
                          m_value = System.BitConverter.ToInt16(value, 8);
                          break;
                      case CeDbType.Int32:
                          m_value = System.BitConverter.ToInt32(value, 8);
                          break;
                      case CeDbType.UInt16:
                          m_value = System.BitConverter.ToUInt16(value, 8);
                          break;
                      case CeDbType.UInt32:
                          m_value = System.BitConverter.ToUInt32(value, 8);
                          break;
                      case CeDbType.Double:
                          m_value = System.BitConverter.ToDouble(value, 8);
                          break;
                      case CeDbType.DateTime:
                          m_value = System.DateTime.FromFileTimeUtc(System.BitConverter.ToInt64(value, 8));
                          break;
                      case CeDbType.Object:
                          // if we get one ensure that it gets converted to the right type.
                          int size = System.BitConverter.ToInt32(value, 8);
                          System.IntPtr ptr = new System.IntPtr(System.BitConverter.ToInt32(value, 12));
                          byte[] bytes = new byte[size];
                          System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, size);
                          m_value = bytes;
                          break;
                      case CeDbType.String:
                          System.IntPtr ptr2 = new System.IntPtr(System.BitConverter.ToInt32(value, 8));
                          m_value = System.Runtime.InteropServices.Marshal.PtrToStringUni(ptr2);
                          break;
                      default:
                          break;
                  }
              }
          }
      }
      public void Dispose()
      {
          this.Dispose(true);
      }
      protected void Dispose(bool disposing)
      {
          if (m_objptr != System.IntPtr.Zero)
          {
              InTheHand.Runtime.InteropServices.ComMarshal.FreeHGlobal(m_objptr);
              m_objptr = System.IntPtr.Zero;
          }
      }
  }
}
#endif

namespace InTheHand.WindowsCE
{
#if CF
  internal class Record : System.Collections.IList, System.Collections.ICollection, System.IDisposable
  {
      private class RecordEnumerator : System.Collections.IEnumerator
      {
          private Record m_record;
          private int m_position;

          public RecordEnumerator(Record record)
          {
              this.m_record = record;
              m_position = -1;
          }

          public void Reset()
          {
              m_position = -1;
          }

          public object Current
          {
              get
              {
                  return m_record[m_position];
              }
          }

          public bool MoveNext()
          {
              m_position++;

              if (m_position < m_record.Count)
                  return true;
              else
                  return false;
          }
      }

      private Property[] m_props;

      public Record ()
      {
          m_oid = 0;
          this.m_props = new Property[0];
      }

      public Record (uint oid, int size)
      {
          m_oid = oid;

          this.m_props = new Property[size];

          for (int i = 0; i < size; i++)
              m_props[i] = new Property();
      }

      ~Record()
      {
          this.Dispose();
      }

      private uint m_oid;
      public uint Oid
      {
          get { return m_oid; }
      }

      public bool IsReadOnly
      {
          get
          {
              return false;
          }
      }

      public Property this[int index]
      {
          get
          {
              return m_props[index];
          }
      }
      object System.Collections.IList.this[int index]
      {
          get
          {
              return (object)m_props[index];
          }
          set
          {

          }
      }

      public void RemoveAt(int index)
	  {

	  }
      public void Insert (int index, object value)
	  {

	  }
	
      public void Remove (object value)
	  {

	  }

      public bool Contains (object value)
      {
          return false;
      }

      public void Clear()
      {

      }

      public int IndexOf (object value)
      {
          return 0;
      }

      public int Add (object value)
      {
          return 0;
      }

      public bool IsFixedSize
      {
          get { return true; }
      }

      public bool IsSynchronized
      {
          get { return false; }
      }

      public int Count
      {
          get { return m_props.Length; }
      }

      public void CopyTo (System.Array array, int index)
      {

      }

      public object SyncRoot
      {
          get { return null; }
      }

      public System.Collections.IEnumerator GetEnumerator()
      {
          return new RecordEnumerator(this);
      }
      // IDisposable
      public void Dispose()
      {
          foreach (Property var in this)
          {
              var.Dispose();
          }
      }
  }
  internal class Volume : System.IDisposable
  {
      private bool m_open = false;
      public Volume ()
      {
          m_guid = InTheHand.WindowsCE.CeGuid.Invalid;
      }
      const uint MaxPath = 260;
      private CeGuid m_guid;
      public CeGuid GUID
      {
          get { return m_guid; }
      }
      [System.Runtime.InteropServices.DllImport("coredll.dll")]
      private static extern bool CeMountDBVol(CeGuid pceguid,
            string path,
            uint flags);
      [System.Runtime.InteropServices.DllImport("coredll.dll")]
      private static extern bool CeUnmountDBVol(CeGuid pceguid);

      internal void Open(string filename)
      {
          if (!m_open)
          {
              if (CeMountDBVol(m_guid, filename, 3))
              {
                  m_open = true;
              }
          }
      }
      public void Open()
      {
          if (!m_open)
          {
              m_guid = InTheHand.WindowsCE.CeGuid.System;
              m_open = true;
          }
      }
      public bool IsOpen
      {
          get
          {
              return m_open;
          }
      }
      public void Close()
      {
          if (m_open && !(m_guid.IsSystem))
          {
              CeUnmountDBVol(m_guid);
              m_open = false;
          }
      }
      public void Dispose()
      {
          Dispose(true);
          System.GC.SuppressFinalize(this);
      }
      protected virtual void Dispose(bool disposing)
      {
          Close();
      }
#pragma warning disable 465
      ~Volume()
      {
          Dispose(false);
      }
#pragma warning restore 465
      [System.Runtime.InteropServices.DllImport("coredll.dll")]
      public static extern bool CloseHandle(uint handle);
  }
#endif


}
