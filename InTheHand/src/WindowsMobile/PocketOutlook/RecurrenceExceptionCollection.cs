/*
 * Wraps a native COM exceptions collection belonging to one appointment and exposes it as a
 * read-only, zero-based list of RecurrenceException wrappers. Count and each item are fetched from
 * the native object on every access rather than cached, so the indexer, the enumerator and CopyTo
 * all work against the collection's current size. Every item handed out carries the owning
 * Appointment given to the constructor.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

using Microsoft.Win32;

using InTheHand.Runtime.InteropServices;
using InTheHand.WindowsMobile.PocketOutlook;

using VarEnum = InTheHand.Runtime.InteropServices.VarEnum;

namespace InTheHand.WindowsMobile.PocketOutlook
{
	/// <summary>
	/// A collection of exceptions to the recursive series
    /// specified by a RecurrencePattern.
	/// </summary>
    public sealed class RecurrenceExceptionCollection :
        ComObject,
        IList
    {
        /// <summary>
        /// Owning appointment, passed on to every RecurrenceException the indexer creates.
        /// </summary>
        private Appointment m_appointment = null;

        /// <summary>
        /// Creates a RecurrenceExceptionCollection from a native IExceptions interface pointer.
        /// </summary>
        internal RecurrenceExceptionCollection(Appointment appointment, IntPtr pIExceptions)
            : base(pIExceptions)
        {
            m_appointment = appointment;
        }

        /// <summary>
        /// Performs object cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The appointment reference is dropped only on an explicit Dispose; the base Dispose
            // runs in both cases.
            if (disposing)
            {
                m_appointment = null;
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Returns the recurrence exception item in the collection having the specified index.
        /// </summary>
        /// <param name="index">The index to the desired exception. Indexes start at 0.</param>
        public RecurrenceException this[int index]
        {
            get
            {
                // Rejects indexes outside 0..Count-1 before any native call; Count is queried
                // natively here, so an empty collection rejects every index.
                if (index < 0 || index >= Count)
                {
                    throw new IndexOutOfRangeException();
                }

                // Out-parameter slot for the native call: the handle is pinned so the callee can
                // write the interface pointer, which is read back through Target afterwards.
                IntPtr pIException = IntPtr.Zero;
                GCHandle pIExceptionHandle = GCHandle.Alloc(pIException,
                    GCHandleType.Pinned);
                try
                {
                    // The native collection counts from 1, so the zero-based index is shifted:
                    // index 0 asks for item 1, index 2 for item 3.
                    int hr = Invoke(28,
                        new object[] { index + 1, pIExceptionHandle });
                    ComMarshal.ThrowExceptionForHR(hr);
                    pIException = (IntPtr)pIExceptionHandle.Target;
                    if (pIException != IntPtr.Zero)
                    {
                        return new RecurrenceException(m_appointment, pIException);
                    }
                }
                finally
                {
                    // Freed in finally so the pinned handle is released whether Invoke succeeds,
                    // throws or returns a failure code.
                    pIExceptionHandle.Free();
                }
                // Reached when the native call succeeded but produced no pointer.
                return null;
            }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return new RecurrenceExceptionEnumerator(this);
        }

        /// <summary>
        /// Starts before the first item at -1; each MoveNext re-reads Count, and Current builds a
        /// fresh wrapper through the indexer.
        /// </summary>
        private sealed class RecurrenceExceptionEnumerator : IEnumerator
        {
            private RecurrenceExceptionCollection m_Exceptions;
            private int position;

            public RecurrenceExceptionEnumerator(RecurrenceExceptionCollection Exceptions)
            {
                m_Exceptions = Exceptions;
                position = -1;
            }

            public void Reset()
            {
                position = -1;
            }


            public object Current
            {
                get
                {
                    return m_Exceptions[position];
                }
            }

            /// <summary>
            /// For 2 items, positions 0 and 1 return true and position 2 returns false.
            /// </summary>
            public bool MoveNext()
            {
                position++;
                if (position < m_Exceptions.Count)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Returns the number of items in the collection.
        /// </summary>
        public int Count
        {
            get
            {
                return (int)PropertyGet(32,
                    VarEnum.VT_I4);
            }
        }

        bool IList.IsReadOnly { get { return true; } }

        object IList.this[int index]
        {
            get
            {
                return this[index];
            }
            set
            {
            }
        }

        void IList.RemoveAt(int index)
        {
        }

        void IList.Insert(int index, object value)
        {
        }

        void IList.Remove(object value)
        {
        }

        bool IList.Contains(object value)
        {
            return false;
        }

        void IList.Clear()
        {
        }

        int IList.IndexOf(object value)
        {
            return 0;
        }

        int IList.Add(object value)
        {
            return 0;
        }

        bool IList.IsFixedSize
        {
            get { return false; }
        }

        bool System.Collections.ICollection.IsSynchronized
        {
            get { return false; }
        }

        void System.Collections.ICollection.CopyTo(Array array, int index)
        {
            // Item i lands at array[i + index], so with index 3 item 0 goes to array[3]; Count is
            // re-read on each loop test.
            for (int i = 0; i < Count; i++)
            {
                array.SetValue(this[i], i + index);
            }
        }

        object System.Collections.ICollection.SyncRoot
        {
            get { return null; }
        }
    }
}
