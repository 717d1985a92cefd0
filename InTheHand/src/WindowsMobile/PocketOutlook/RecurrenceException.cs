using System;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
	/// <summary>
	/// An exception to the recursive series from set by a RecursePattern.
	/// </summary>
	public sealed class RecurrenceException : ComObject
	{
        /// <summary>
        /// The owning appointment is only referenced here; it is never disposed by this object and
        /// is cleared on dispose.
        /// </summary>
        private Appointment m_appointment = null;

        /// <summary>
        /// Creates a RecurrenceException from a native IException interface pointer.
        /// </summary>
        internal RecurrenceException(Appointment appointment, IntPtr pIException)
            : base(pIException)
        {
            m_appointment = appointment;
        }

        /// <summary>
        /// Performs object cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed references are dropped only on an explicit dispose; during finalization
            // other managed objects may already be collected.
            if (disposing)
            {
                m_appointment = null;
            }

            // Base cleanup runs on both the dispose and the finalizer paths, after the local
            // reference is cleared.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Returns the Appointment of this exception.
        /// </summary>
        public Appointment AppointmentItem
		{
            get
            {
                IntPtr nativeAppointment = (IntPtr)PropertyGet(
                    28, VarEnum.VT_DISPATCH);
                // A zero dispatch pointer yields null rather than an Appointment around a null
                // pointer. Each read builds a new wrapper.
                if (nativeAppointment != IntPtr.Zero)
                {
                    return new Appointment(nativeAppointment);
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Returns the original date of this RecurrenceException.
        /// </summary>
        /// <remarks>This should not be in form of a pattern. The
        /// time value must be consistent with the RecurPattern.StartTime,
        /// and the RecurPattern.DayOfWeekMask (if any).
        /// </remarks>
        public DateTime OriginalDate
		{
            get
            {
                return (DateTime)PropertyGet(
                    32, VarEnum.VT_DATE);
            }
        }

        /// <summary>
        /// Gets the deletion state of the item.
        /// </summary>
        /// <remarks>Use this property to determine if a calendar item
        /// has been deleted.
        /// </remarks>
        public bool Deleted
		{
            get
            {
                return (bool)PropertyGet(
                    Properties.Deleted, VarEnum.VT_BOOL);
            }
        }
	}
}
