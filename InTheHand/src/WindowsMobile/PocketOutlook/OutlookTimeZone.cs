using System;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// This class represents a specific time zone from the list of available time zones
    /// on the current device and how it relates to Coordinated Universal Time.
    /// </summary>
    public sealed class OutlookTimeZone : ComObject
    {
        /// <summary>
        /// DISPIDs are passed to base.PropertyGet to read the matching time zone property, and each
        /// one must pair with the VarEnum given at its call site.
        /// </summary>
        private const int DISPID_BIAS = 28;
        private const int DISPID_DST = 32;
        private const int DISPID_STDABSDATE = 36;
        private const int DISPID_DLTABSDATE = 40;
        private const int DISPID_STDBIAS = 44;
        private const int DISPID_STDNAME = 48;
        private const int DISPID_STDDATE = 52;
        private const int DISPID_STDDOW = 56;
        private const int DISPID_STDINSTANCE = 60;
        private const int DISPID_STDMONTH = 64;
        private const int DISPID_DLTBIAS = 68;
        private const int DISPID_DLTNAME = 72;
        private const int DISPID_DLTDATE = 76;
        private const int DISPID_DLTDOW = 80;
        private const int DISPID_DLTINSTANCE = 84;
        private const int DISPID_DLTMONTH = 88;

        private OutlookApplication m_application;
        
        /// <summary>
        /// Position of this zone in the list it came from, kept as given and reset to -1 on
        /// dispose.
        /// </summary>
        private int mIndex;
        /// <summary>
        /// Read once in the constructor and cached; every Daylight and Standard getter below checks
        /// it before calling PropertyGet.
        /// </summary>
        private bool dst;
        /// <summary>
        /// Create an OutlookTimeZone
        /// 
        /// This constructor is for internal use only.  Proper use is to obtain
        /// an OutlookTimeZone from the OutlookApplication class.
        /// </summary>
        /// <param name="pTimeZone">Pointer for the TimeZone object</param>
        /// <param name="parent">OutlookApplication object.</param>
        /// <param name="index">Index of object</param>
        internal OutlookTimeZone(IntPtr pTimeZone, OutlookApplication parent, int index)
            : base(pTimeZone)
        {
            m_application = parent;
            mIndex = index;
            
            // Reading DST here, before any other property, lets the getters return defaults when
            // the zone has no DST instead of querying those fields.
            dst = (bool)base.PropertyGet(DISPID_DST, VarEnum.VT_BOOL);
        }

        public int Index
        {
            get { return mIndex; }
        }

        /// <summary>
        /// Gets the number of minutes that a particular time zone offsets from Coordinated Universal Time (UTC).
        /// </summary>
        public int Bias
        {
            // Read on every access, unlike SupportsDst, so it is never cached.
            get { return (int)base.PropertyGet(DISPID_BIAS, VarEnum.VT_I4); }
        }

        /// <summary>
        /// Identifies whether the time zone supports Daylight Saving Time (DST).
        /// </summary>
        public bool SupportsDst
        {
            get { return dst; }
        }

        /// <summary>
        /// Identifies whether the standard (non-Daylight Saving) date for a particular time zone is absolute. 
        /// </summary>
        public bool IsStandardAbsoluteDate
        {
            get
            {
                // Without DST there is no transition date, so both absolute-date flags report
                // false.
                if (!dst)
                    return false;
                else
                    return (bool)base.PropertyGet(DISPID_STDABSDATE, VarEnum.VT_BOOL);
            }
        }

        /// <summary>
        /// Identifies whether the Daylight Saving date for a particular time zone is absolute.
        /// </summary>
        public bool IsDaylightAbsoluteDate
        {
            get
            {
                if (!dst)
                    return false;
                else
                    return (bool)base.PropertyGet(DISPID_DLTABSDATE, VarEnum.VT_BOOL);
            }
        }

        /// <summary>
        /// Returns the number of minutes between standard time and Coordinated Universal Time (UTC).
        /// </summary>
        public int StandardBias
        {
            get
            {
                // Zones without DST report 0 minutes here rather than reading the field.
                if (dst)
                    return (int)base.PropertyGet(DISPID_STDBIAS, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        /// <summary>
        /// The name on standard time.
        /// </summary>
        public string StandardName
        {
            get
            {
                // Empty string, not null, is returned when the zone has no DST.
                if (dst)
                    return (string)base.PropertyGet(DISPID_STDNAME, VarEnum.VT_BSTR);
                else
                    return string.Empty;
            }
        }

        /// <summary>
        /// The time during standard time at which the time zone rule takes effect.
        /// </summary>
        public DateTime StandardDate
        {
            get
            {
                // DateTime.MinValue means no transition date; callers must test SupportsDst or
                // compare against MinValue.
                if (dst)
                    return (DateTime)base.PropertyGet(DISPID_STDDATE, VarEnum.VT_DATE);
                else
                    return DateTime.MinValue;
            }
        }

        /// <summary>
        /// Gets the day of the week that the time zone rule, as mentioned in DayOfWeekMask,
        /// takes effect.
        /// </summary>
        public DaysOfWeek StandardDayOfWeekMask
        {
            get
            {
                // A zero mask has no day flag set, so it matches no day when DST is absent.
                if (dst)
                    return (DaysOfWeek)(int)base.PropertyGet(DISPID_STDDOW, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        /// <summary>
        /// Gets an offset from the first week during which the time zone rule, as
        /// mentioned in DayOfWeekMask, takes effect.
        /// </summary>
        public int StandardInstance
        {
            get
            {
                // Instance and month are 0 when DST is absent; a real month reads 1 to 12.
                if (dst)
                    return (int)base.PropertyGet(DISPID_STDINSTANCE, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        /// <summary>
        /// The month during standard time that the time zone rule takes effect.
        /// </summary>
        public int StandardMonthOfYear
        {
            get
            {
                if (dst)
                    return (int)base.PropertyGet(DISPID_STDMONTH, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        /// <summary>
        /// The number of minutes between Daylight Saving Time and Coordinated Universal Time (UTC).
        /// </summary>
        public int DaylightBias
        {
            get
            {
                // Returned as the raw minute count from the zone; 0 when DST is absent.
                if (dst)
                    return (int)base.PropertyGet(DISPID_DLTBIAS, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        /// <summary>
        /// Returns the name of Daylight Saving Time.
        /// </summary>
        public string DaylightName
        {
            get
            {
                if (dst)
                    return (string)base.PropertyGet(DISPID_DLTNAME, VarEnum.VT_BSTR);
                else
                    return string.Empty;
            }
        }

        /// <summary>
        /// The time during Daylight Saving Time at which the time zone rule takes effect.
        /// </summary>
        public DateTime DaylightDate
        {
            get
            {
                if (dst)
                    return (DateTime)base.PropertyGet(DISPID_DLTDATE, VarEnum.VT_DATE);
                else
                    return DateTime.MinValue;
            }
        }

        /// <summary>
        /// Gets the day of the week that the time zone rule, as mentioned in DayOfWeekMask,
        /// takes effect.
        /// </summary>
        public DaysOfWeek DaylightDayOfWeekMask
        {
            get
            {
                if (dst)
                    return (DaysOfWeek)(int)base.PropertyGet(DISPID_DLTDOW, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        /// <summary>
        /// Returns an offset from the first week during which the time zone rule, as
        /// mentioned in DayOfWeekMask, takes effect.
        /// </summary>
        public int DaylightInstance
        {
            get
            {
                if (dst)
                    return (int)base.PropertyGet(DISPID_DLTINSTANCE, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        /// <summary>
        /// Gets the month during Daylight Saving Time that the time zone rule takes effect.
        /// </summary>
        public int DaylightMonthOfYear
        {
            get
            {
                if (dst)
                    return (int)base.PropertyGet(DISPID_DLTMONTH, VarEnum.VT_I4);
                else
                    return 0;
            }
        }

        #region Helper functions

        /// <summary>
        /// Maps a single-flag mask to System.DayOfWeek; a combined mask or 0 falls through to
        /// Sunday, so Sunday is also the result for an unknown value.
        /// </summary>
        System.DayOfWeek OutlookDaysToDayOfWeek(DaysOfWeek dow)
        {
            switch (dow)
            {
                case DaysOfWeek.Sunday:
                    return System.DayOfWeek.Sunday;
                case DaysOfWeek.Monday:
                    return System.DayOfWeek.Monday;
                case DaysOfWeek.Tuesday:
                    return System.DayOfWeek.Tuesday;
                case DaysOfWeek.Wednesday:
                    return System.DayOfWeek.Wednesday;
                case DaysOfWeek.Thursday:
                    return System.DayOfWeek.Thursday;
                case DaysOfWeek.Friday:
                    return System.DayOfWeek.Friday;
                case DaysOfWeek.Saturday:
                    return System.DayOfWeek.Saturday;
                default:
                    return System.DayOfWeek.Sunday;
            }
        }

        /// <summary>
        /// Inverse of the above; an out-of-range DayOfWeek gives 0, an empty mask.
        /// </summary>
        DaysOfWeek DayOfWeekToOutlookDays(System.DayOfWeek dow)
        {
            switch (dow)
            {
                case System.DayOfWeek.Sunday:
                    return DaysOfWeek.Sunday;
                case System.DayOfWeek.Monday:
                    return DaysOfWeek.Monday;
                case System.DayOfWeek.Tuesday:
                    return DaysOfWeek.Tuesday;
                case System.DayOfWeek.Wednesday:
                    return DaysOfWeek.Wednesday;
                case System.DayOfWeek.Thursday:
                    return DaysOfWeek.Thursday;
                case System.DayOfWeek.Friday:
                    return DaysOfWeek.Friday;
                case System.DayOfWeek.Saturday:
                    return DaysOfWeek.Saturday;
                default:
                    return 0;
            }
        }
        #endregion

        /// <summary>
        /// Once the parent application is disposed, the pointer is cleared instead of releasing it
        /// through base.Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (m_application.IsDisposed)
            {
                pointer = IntPtr.Zero;
            }
            else
            {
                base.Dispose(disposing);
            }

            if (disposing)
            {
                // Clearing dst makes later getter calls return defaults instead of touching the
                // released object.
                dst = false;

                m_application = null;
                mIndex = -1;
            }
        }
    }
}
