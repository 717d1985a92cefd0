using System;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// A collection of Appointments
    /// </summary>
    public class AppointmentCollection : PimItemCollection
    {
        internal AppointmentCollection(Folder parent, ref IntPtr pIPOutlookItemCollection)
            : base(parent, ItemType.Appointment, ref pIPOutlookItemCollection)
        {
        }

        /// <summary>
        /// Determines whether or not Recurrences should be returned.
        /// </summary>
        public bool IncludeRecurrences
        {
            get
            {
                // The getter reads a COM property slot as VT_BOOL, while the setter goes through
                // Invoke on a different slot.
                return (bool)base.PropertyGet(60, InTheHand.Runtime.InteropServices.VarEnum.VT_BOOL);
            }
            set
            {
                base.Invoke(64, new object[] { value });
                // Turning recurrences on or off raises a Reset, so a bound list reloads its rows.
                OnListChanged(new System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.Reset, this.Count));
            }
        }

        /// <summary>
        /// Gets the appointment at the specified index.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public new Appointment this[int index]
        {
            get
            {
                // The cast holds because this collection is built with ItemType.Appointment, so
                // the base indexer creates Appointment objects.
                return (Appointment)base[index];
            }
        }

        /// <summary>
        /// Adds a new Appointment to the collection.
        /// </summary>
        /// <returns></returns>
        public new Appointment AddNew()
        {
            // The base AddNew already raises a Reset; this only narrows the returned type.
            return (Appointment)base.AddNew();
        }
    }
}
