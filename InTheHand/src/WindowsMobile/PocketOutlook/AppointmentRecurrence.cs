using System;
using System.Runtime.InteropServices;
using InTheHand.Runtime.InteropServices;
using VarEnum = InTheHand.Runtime.InteropServices.VarEnum;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// class for handling an appointment recurrence pattern
    /// </summary>
    /// <remarks>Note that this class supplies <see cref="PatternStartTime"/>, <see cref="PatternEndTime"/> and <see cref="Duration"/> properties, corresponding to 
    /// those supplied by Recurrence. They are distinct from the parent Appointment StartTime, EndTime and Duration, which may be different for exceptions.</remarks>
    public class AppointmentRecurrence : Recurrence
    {
        /// <summary>
        /// Create an AppointmentRecurrence from an Appointment and its recurrence pattern pointer
        /// </summary>
        internal AppointmentRecurrence(Appointment item, IntPtr ptr) : base(item, ptr)
        {
        }

        /// <summary>
        /// get/set the Start time for the recurrence pattern
        /// </summary>
        /// <remarks>This property is usually the same as the start date of the appointment, but the initial Appointment StartTime can be different.</remarks>
        public DateTime PatternStartTime
        {
            get
            {
                // The pattern start is read on its own and can differ from the appointment's
                // StartTime.
                return (DateTime)PropertyGet(36, VarEnum.VT_DATE);
            }
            set
            {
                // A failing HRESULT from the native setter is turned into an exception instead of
                // being ignored.
                ComMarshal.ThrowExceptionForHR(Invoke(88, new object[] { value }));
            }
        }

        /// <summary>
        /// get/set the End time for the recurrence pattern.
        /// </summary>
        /// <remarks>This end time is that of the recurrence pattern, and may differ from the end time of the main appointment. Exceptions may also have different(later) end times.</remarks>
        public DateTime PatternEndTime
        {
            get
            {
                // The pattern end is read on its own and can differ from the appointment's
                // EndTime.
                return (DateTime)PropertyGet(40, VarEnum.VT_DATE);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke(92, new object[] { value }));
            }
        }

        /// <summary>
        /// get/set the duration for each occurrence in the pattern
        /// </summary>
        /// <remarks>This duration is that of the recurrence pattern, and may differ from the duration of the main appointment. Exceptions may also have different(longer) durations.</remarks>
        public TimeSpan Duration
        {
            get
            {
                int nDur = (int)PropertyGet(72, VarEnum.VT_I4);
                // The pattern stores the duration as whole minutes, for example 90 becomes 1 hour
                // 30 minutes.
                return TimeSpan.FromMinutes(nDur);
            }
            set
            {
                // The limit is checked in whole days of TotalDays, so 30 days 23 hours passes
                // while exactly 31 days is rejected.
                if (value.TotalDays >= 31)
                {
                    throw new ArgumentOutOfRangeException("Duration property must be less than 31 days.");
                }

                // Sent as whole minutes, so seconds are dropped: 90.5 minutes is stored as 90. The
                // 31-day limit keeps the value near 44,640 minutes, well within an int.
                ComMarshal.ThrowExceptionForHR(Invoke(124, new object[] { (int)value.TotalMinutes }));
            }

        }

        #region GetOccurrence
        /// <summary>
        /// return an Appointment representing an occurrence of the appointment defined by this recurrence pattern
        /// </summary>
        /// <remarks>This allows access to the properties of individual occurrences specified by this recurrence pattern which may have been edited by 
        /// the end-user.For example, these Appointments may have Categories set or a different duration or desrcription to others in the series.
        /// The original recurrence pattern is not changed. Note that this is a disconnected Appointment - changes to it are not 
        /// persitent. However, the user-set properites may be transfered to a main Appointment to produce an exception.</remarks>
        public Appointment GetOccurrence(DateTime occurrenceDate)
        {
            IntPtr occItem = IntPtr.Zero;
            GCHandle ptrOcc = GCHandle.Alloc(occItem, GCHandleType.Pinned);

            int hRes;
            try
            {
                // The out slot is passed as a pinned handle so the native call can write the
                // occurrence pointer into it; the handle must stay allocated until Target is read
                // below.
                hRes = Invoke(140, new object[] { occurrenceDate, ptrOcc });
                ComMarshal.ThrowExceptionForHR(hRes);

                occItem = (IntPtr)ptrOcc.Target;
                // A successful call can still leave the slot empty, in which case no Appointment
                // is built and null is returned.
                if (occItem == IntPtr.Zero)
                {
                    return null;
                }
                else
                {
                    return new Appointment(occItem);
                }
            }
            finally
            {
                // Freed in all cases, including when ThrowExceptionForHR throws, so the pinned
                // handle never leaks.
                ptrOcc.Free();
            }
        }
        #endregion

        #region Exceptions

        /// <summary>
        /// get the exceptions for this recurrence.
        /// </summary>
        /// <remarks>Exceptions are further occurrences of the recurrence pattern where there are changes from that pattern, 
        /// such as a different start time. These may be modified, or new exceptions added by the user. Note however,
        /// that these additional exceptions do not alter this pattern or its GetOccurrences() method. 
        /// Exceptions are also returned from the GetOccurrences() call, so the only method avaiable for restricting GetOccurrences() is to
        /// set restrictions on the recurrence pattern itself, not the exceptions.<p>Adding new exceptions will create an
        /// occurrence at that date in the calendar regardless of the pattern, overriding any pattern, start date or end date restrictions.<p>
        /// <b>WARNING:</b> At present, adding exceptions adjusts the modified date fields of the Appointment, but this means that
        /// any further changes to the main Appointment or the recurrence pattern may result in the exceptions being lost.<p>
        /// <b>Note:</b> Historical exceptions cannot be retrieved at present.</remarks>
        public RecurrenceExceptionCollection Exceptions
        {
            get
            {
                // The exceptions come back as a raw interface pointer, which can be zero.
                IntPtr excepPtr = (IntPtr)PropertyGet(132, VarEnum.VT_UNKNOWN);
                if (excepPtr != IntPtr.Zero)
                {
                    // The collection is tied to the owning Appointment as well as the pointer, so
                    // the base item is cast back to Appointment.
                    return new RecurrenceExceptionCollection((Appointment)m_item, excepPtr);
                }
                else
                {
                    // Callers must check for null rather than expect an empty collection.
                    return null;
                }
            }
        }
        #endregion
    }
}
