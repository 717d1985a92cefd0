using System;
using InTheHand.Runtime.InteropServices;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// Represents a recurring pattern in a calendar item (appointment or meeting).
    /// </summary>
    public class Recurrence : ComObject
    {
        internal PimItem m_item;

        internal Recurrence(PimItem theItem, IntPtr pIRecurrencePattern)
            : base(pIRecurrencePattern)
        {
            // The owning item is kept because Clear must go through it.
            this.m_item = theItem;
        }

        /// <summary>
        /// Releases all resources used by this <see cref="Recurrence"/> object.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
                this.m_item = null;

            base.Dispose(disposing);
        }

        /// <summary>
        /// Clears the specified recurrence from an appointment or meeting item.
        /// </summary>
        public void Clear()
        {
            // Fails with NullReferenceException once the object is disposed, because m_item is set
            // to null.
            this.m_item.ClearRecurrence();
        }

        /// <summary>
        /// Gets or sets the scheduling pattern for an appointment or meeting.
        /// </summary>
        public RecurrenceType RecurrenceType
        {
            get
            {
                int type = (int)this.PropertyGet(28, VarEnum.VT_I4);
                return (RecurrenceType)type;
            }
            set
            {
                // Each change event is raised only after the HRESULT check passes, so a failed COM
                // call raises no event.
                ComMarshal.ThrowExceptionForHR(base.Invoke(80,
                    new object[] { (int)value }));
                if (this.RecurrenceTypeChanged != null)
                    this.RecurrenceTypeChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Occurs when the <see cref="RecurrenceType"/> property changes.
        /// </summary>
        public event EventHandler RecurrenceTypeChanged;

        /// <summary>
        /// Gets or sets the start date for the recurring pattern.
        /// </summary>
        public DateTime PatternStartDate
        {
            get
            {
                return (DateTime)this.PropertyGet(32, VarEnum.VT_DATE);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(base.Invoke(84,
                    new object[] { value }));
                if (this.PatternStartDateChanged != null)
                    this.PatternStartDateChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Occurs when the <see cref="PatternStartDate"/> property changes.
        /// </summary>
        public event EventHandler PatternStartDateChanged;

        /// <summary>
        /// Gets or sets the end date for the pattern.
        /// </summary>
        public DateTime PatternEndDate
        {
            get
            {
                // With no end date, DateTime.MinValue is returned instead of asking COM.
                if (!this.NoEndDate)
                {
                    return (DateTime)this.PropertyGet(44, VarEnum.VT_DATE);
                }
                return DateTime.MinValue;
            }
            set
            {
                // Setting the end date does not clear NoEndDate here; that is left to the COM
                // object.
                ComMarshal.ThrowExceptionForHR(base.Invoke(96,
                    new object[] { value }));
                if (this.PatternEndDateChanged != null)
                    this.PatternEndDateChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Occurs when the <see cref="PatternEndDate"/> property value changes.
        /// </summary>
        public event EventHandler PatternEndDateChanged;

        /// <summary>
        /// Gets or sets whether the recurring event has no end date.
        /// </summary>
        public bool NoEndDate
        {
            get
            {
                int noEndDate = (int)this.PropertyGet(48, VarEnum.VT_I4);
                // Any nonzero value counts as true.
                if (noEndDate != 0)
                {
                    return true;
                }
                return false;
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(base.Invoke(100,
                    new object[] { (value == true ? 1 : 0) }));
                if (this.NoEndDateChanged != null)
                    this.NoEndDateChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Occurs when the <see cref="NoEndDate"/> property value changes.
        /// </summary>
        public event EventHandler NoEndDateChanged;

        /// <summary>
        /// Gets or sets the number of occurences tp be included in the recurring pattern.
        /// </summary>
        public int Occurrences
        {
            get
            {
                if (!this.NoEndDate)
                {
                    return (int)this.PropertyGet(52, VarEnum.VT_I4);
                }
                // Reading Occurrences is refused when the pattern has no end.
                throw new NotFiniteNumberException("Occurences property is invalid when NoEndDate property is True");
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(base.Invoke(104,
                    new object[] { value }));
                if (this.OccurrencesChanged != null)
                    this.OccurrencesChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Occurs when the <see cref="Occurrences"/> property value changes.
        /// </summary>
        public event EventHandler OccurrencesChanged;

        /// <summary>
        /// Gets or sets the frequency of the recurring event in whatever units
        /// are logical for the scheduling pattern.
        /// eg. For a Monthly scheduling pattern, an interval of 1 will mean every
        /// month, 2 will mean every 2 months and so on.
        /// </summary>
        public int Interval
        {
            get
            {
                // Interval is refused for the two yearly types, on both get and set.
                if ((this.RecurrenceType != RecurrenceType.Yearly) && (this.RecurrenceType != RecurrenceType.YearByNumber))
                {
                    return (int)this.PropertyGet(56, VarEnum.VT_I4);
                }
                throw new NotSupportedException("Interval property only valid for Daily, Weekly, Monthly and MonthByNumber Recurrence Types.");
            }
            set
            {
                if ((this.RecurrenceType == RecurrenceType.Yearly) || (this.RecurrenceType == RecurrenceType.YearByNumber))
                {
                    throw new NotSupportedException("Interval property only valid for Daily, Weekly, Monthly and MonthByNumber Recurrence Types.");
                }
                ComMarshal.ThrowExceptionForHR(base.Invoke(108,
                    new object[] { value }));
                if (this.IntervalChanged != null)
                    this.IntervalChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Occurs when the <see cref="Interval"/> property value changes.
        /// </summary>
        public event EventHandler IntervalChanged;

        /// <summary>
        /// Gets or sets a valid combination of <see cref="DaysOfWeek"/> values
        /// which define the days on which an recurring event should occur.
        /// </summary>
        public DaysOfWeek DaysOfWeekMask
        {
            get
            {
                // The day mask applies only to Weekly, MonthByNumber and YearByNumber.
                if (((this.RecurrenceType == RecurrenceType.Weekly) || (this.RecurrenceType == RecurrenceType.MonthByNumber))
                     || (this.RecurrenceType == RecurrenceType.YearByNumber))
                {
                    int itemsPerWeek = (int)this.PropertyGet(60, VarEnum.VT_I4);
                    return (DaysOfWeek)itemsPerWeek;
                }
                throw new NotSupportedException("DayOfWeekMask property only valid for Weekly, MonthByNumber and YearByNumber Recurrence Types.");
            }
            set
            {
                if (((this.RecurrenceType == RecurrenceType.Weekly) || (this.RecurrenceType == RecurrenceType.MonthByNumber))
                     || (this.RecurrenceType == RecurrenceType.YearByNumber))
                {
                    ComMarshal.ThrowExceptionForHR(base.Invoke(112,
                        new object[] { (int)value }));
                    if (this.DaysOfWeekMaskChanged != null)
                        this.DaysOfWeekMaskChanged(this, EventArgs.Empty);
                }
                else
                {
                    throw new NotSupportedException("DayOfWeekMask property only valid for Weekly, MonthByNumber and YearByNumber Recurrence Types.");
                }
            }
        }

        /// <summary>
        /// Occurs when the <see cref="DaysOfWeekMask"/> property value changes.
        /// </summary>
        public event EventHandler DaysOfWeekMaskChanged;

        /// <summary>
        /// Gets or sets the day of the month on which an event should recur.
        /// </summary>
        public int DayOfMonth
        {
            get
            {
                if ((this.RecurrenceType == RecurrenceType.Monthly) || (this.RecurrenceType == RecurrenceType.Yearly))
                {
                    return (int)this.PropertyGet(64, VarEnum.VT_I4);
                }
                throw new NotSupportedException("DayOfMonth property only valid for Monthly and Yearly Recurrence Types.");
            }
            set
            {
                if ((this.RecurrenceType == RecurrenceType.Monthly) || (this.RecurrenceType == RecurrenceType.Yearly))
                {
                    // 0x1f is 31, so valid days run from 1 to 31; the month length is not checked.
                    if ((value < 1) | (value > 0x1f))
                    {
                        throw new ArgumentOutOfRangeException("Day of Month must be between 1 and 31 inclusive");
                    }
                    ComMarshal.ThrowExceptionForHR(base.Invoke(116,
                        new object[] { value }));
                    if (this.DayOfMonthChanged != null)
                        this.DayOfMonthChanged(this, EventArgs.Empty);
                }
                else
                {
                    throw new NotSupportedException("DayOfMonth property only valid for Monthly and Yearly Recurrence Types.");
                }
            }
        }

        /// <summary>
        /// Occurs when the <see cref="DayOfMonth"/> property value changes.
        /// </summary>
        public event EventHandler DayOfMonthChanged;

        /// <summary>
        /// Gets or sets the week of the month (first, second, third, fourth, 
        /// last) on which an event should recur.
        /// </summary>
        public WeekOfMonth Instance
        {
            get
            {
                if ((this.RecurrenceType == RecurrenceType.MonthByNumber) || (this.RecurrenceType == RecurrenceType.YearByNumber))
                {
                    return (WeekOfMonth)((int)this.PropertyGet(68, VarEnum.VT_I4));
                }
                // For other types this returns None instead of throwing, unlike the other pattern
                // getters.
                return WeekOfMonth.None;
            }
            set
            {
                // The setter applies no type check, unlike the getter.
                ComMarshal.ThrowExceptionForHR(base.Invoke(120,
                    new object[] { (int)value }));
                if (this.InstanceChanged != null)
                    this.InstanceChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Occurs when the <see cref="Instance"/> property value changes.
        /// </summary>
        public event EventHandler InstanceChanged;

        /// <summary>
        /// Gets or sets the month of the year on which an event should recur.
        /// </summary>
        public Month MonthOfYear
        {
            get
            {
                if ((this.RecurrenceType == RecurrenceType.Yearly) || (this.RecurrenceType == RecurrenceType.YearByNumber))
                {
                    return (Month)((int)this.PropertyGet(76, VarEnum.VT_I4));
                }
                throw new NotSupportedException("MonthOfYear property only valid for Yearly and YearByNumber Recurrence Types.");
            }
            set
            {
                if ((this.RecurrenceType == RecurrenceType.Yearly) || (this.RecurrenceType == RecurrenceType.YearByNumber))
                {
                    // Any value not defined in Month is rejected before the COM call.
                    if (!Enum.IsDefined(typeof(Month), value))
                    {
                        throw new ArgumentOutOfRangeException("MonthOfYear value must be between 1 and 12 inclusive.");
                    }
                    ComMarshal.ThrowExceptionForHR(base.Invoke(128,
                       new object[] { (int)value }));
                    if (this.MonthOfYearChanged != null)
                        this.MonthOfYearChanged(this, EventArgs.Empty);
                }
                else
                {
                    throw new NotSupportedException("MonthOfYear property only valid for Yearly and YearByNumber Recurrence Types.");
                }
            }
        }

        /// <summary>
        /// Occurs when the <see cref="MonthOfYear"/> property value changes.
        /// </summary>
        public event EventHandler MonthOfYearChanged;
    }
}
