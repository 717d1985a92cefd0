/*
 * Wraps a native MAPI property object reached through ComObject.Invoke and exposes calls to read,
 * write, delete and stream its properties. GetProperties is the path for reading values: the typed
 * getters, EntryId and ToString each ask it for one tag and unwrap the first Property it returns.
 * SetStringProperty and SetLongProperty build a one-element array for SetProperties. Each native
 * call pins its managed buffers with GCHandle for the length of the call and frees them in a
 * finally block.
 */
using System;
using System.Runtime.InteropServices;
using InTheHand.IO;
using System.Windows.Forms;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.Mapi
{
    class MapiProp : ComObject
    {
        internal MapiProp(IntPtr ptr) : base(ptr) { }

        /// <summary>
        /// When OutlookSession.msess is null, the pointer is cleared first, so base.Dispose
        /// receives IntPtr.Zero instead of the native object pointer.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (WindowsMobile.PocketOutlook.OutlookSession.msess == null)
                pointer = IntPtr.Zero;

            base.Dispose(disposing);
        }

        [CLSCompliant(false)]
        internal Property[] GetProperties(UInt32[] properties)
        {
            // The tag array sent to native code starts with its count. For tags {A, B}, PropsExt
            // becomes {2, A, B}: the tags are copied from byte offset 4 onward and the count goes
            // into slot 0.
            UInt32[] PropsExt = new UInt32[properties.Length + 1];
            Buffer.BlockCopy(properties, 0, PropsExt, 4, properties.Length * 4);
            PropsExt[0] = (UInt32)properties.Length;
            GCHandle pProps = GCHandle.Alloc(PropsExt, GCHandleType.Pinned);
            // These pinned boxes receive the native outputs, the number of values and the pointer
            // to their array, which are read back through Target after the call.
            GCHandle cValues = GCHandle.Alloc(0, GCHandleType.Pinned);
            GCHandle ppProps = GCHandle.Alloc(IntPtr.Zero, GCHandleType.Pinned);
            try
            {
                ComMarshal.ThrowExceptionForHR(this.Invoke(20, new object[]{pProps, 0, 
                    cValues, ppProps}));

                Property[] Props = new Property[(Int32)cValues.Target];
                IntPtr pProp = (IntPtr)ppProps.Target;
                // Each Property is built from pProp plus i times Property.Size before FreeMapi
                // releases the native array, so the objects must be created first.
                for (Int32 i = 0; i < Props.Length; i++)
                    Props[i] = new Property(new IntPtr(
                        pProp.ToInt32() + i * Property.Size));
                NativeMethods.FreeMapi(pProp);
                return Props;
            }
            finally
            {
                pProps.Free();
                cValues.Free();
                ppProps.Free();
            }
        }

        [CLSCompliant(false)]
        internal ComStream OpenProperty(UInt32 proptag)
        {
            GCHandle pStream = GCHandle.Alloc(IntPtr.Zero, GCHandleType.Pinned);    // Opened stream
            try
            {
                Int32 hr = this.Invoke(28, new object[]{proptag,
                    0, 0, 1, pStream});
                ComMarshal.ThrowExceptionForHR(hr);
                return new ComStream((IntPtr)pStream.Target);
            }
            finally
            {
                pStream.Free();
            }
        }

        internal int[] GetIDsFromNames(string[] names)
        {
            return null;
        }

        internal void SetProperties(Property[] props)
        {
            // Properties are packed back to back, Property.Size bytes each. With two properties
            // the second starts at offset Property.Size, and BlockCopy throws if a ToByteArray
            // result is shorter than Property.Size.
            byte[] buffer = new byte[Property.Size * props.Length];
            for (int nIndex = 0; nIndex < props.Length; nIndex++)
                Buffer.BlockCopy(props[nIndex].ToByteArray(), 0, buffer,
                    nIndex * Property.Size, Property.Size);

            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                ComMarshal.ThrowExceptionForHR(this.Invoke(32, new object[]{props.Length, handle,
                    IntPtr.Zero}));
            }
            finally
            {
                handle.Free();
            }
        }

        [CLSCompliant(false)]
        internal void DeleteProperties(UInt32[] propids, IntPtr lppProblems)
        {
            GCHandle handle = GCHandle.Alloc(propids, GCHandleType.Pinned);
            try
            {
                // The result of this Invoke is discarded, so a failing call raises no exception
                // here.
                this.Invoke(36, new object[]{handle,
                    IntPtr.Zero});
            }
            finally
            {
                handle.Free();
            }
        }

        internal void SetStringProperty(UInt32 property, string value)
        {
            Property p = new Property((MessageProperty)property);
            p.Value = value;
            SetProperties(new Property[] { p });
        }

        internal void SetLongProperty(UInt32 property, Int32 value)
        {
            Property p = new Property((MessageProperty)property);
            p.Value = (int)value;
            SetProperties(new Property[] { p });
        }

        internal byte[] EntryId
        {
            get
            {
                UInt32[] props = new uint[1];
                props[0] = 0x0FFF0102; // PR_ENTRYID
                Property[] p = GetProperties(props);

                return (byte[])p[0].Value;
            }
        }

        internal Int32 GetLongProperty(UInt32 property)
        {
            UInt32[] props = new UInt32[1];
            props[0] = property;
            Property[] p = GetProperties(props);
            // Returns 0 both when no value comes back and when the value is not Int32, so a stored
            // zero cannot be told apart from a missing property.
            if ((p.Length > 0) && 
                (p[0].PropertyType == MessagePropertyType.Int32))
                return (Int32)p[0].Value;
            return 0;
        }

        internal string GetStringProperty(UInt32 property)
        {
            UInt32[] props = new UInt32[1];
            props[0] = property;
            Property[] p = GetProperties(props);
            // Gives null for a missing value or one that is not a string.
            if ((p.Length > 0) && 
                (p[0].PropertyType == MessagePropertyType.String))
                return p[0].Value.ToString();
            return null;
        }

        internal DateTime GetDateTimeProperty(UInt32 property)
        {
            UInt32[] props = new UInt32[1];
            props[0] = property;
            Property[] p = GetProperties(props);
            // Gives DateTime.MinValue for a missing value or one that is not a time.
            if ((p.Length > 0) && 
                (p[0].PropertyType == MessagePropertyType.SysTime))
                return (DateTime)p[0].Value;
            return DateTime.MinValue;
        }

        public override string ToString()
        {
            // Only an exception falls back to base.ToString. A display name that is absent or not
            // a string makes GetStringProperty return null, and that null is returned.
            try
            {
                return GetStringProperty(0x3001001F);// PR_DISPLAY_NAME
            }
            catch
            {
                //do nothing if there is no display name
            }

            return base.ToString();
        }


    }
}
