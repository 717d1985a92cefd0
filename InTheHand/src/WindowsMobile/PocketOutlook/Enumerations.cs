using System;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// Specifies the various attribute of an Appointment Occurrence.
    /// </summary>
    public enum BusyStatus
    {
        /// <summary>
        /// The Owner is free
        /// </summary>
        Free = 0,

        /// <summary>
        /// The Owner is Tentative
        /// </summary>
        Tentative = 1,

        /// <summary>
        /// The Owner is busy
        /// </summary>
        Busy = 2,

        /// <summary>
        /// The Owner is out of office 
        /// </summary>
        OutOfOffice = 3
    }

    /// <summary>
    /// Specifies the various options of an an Appointment remainder before the Appointment starts
    /// </summary>
    [Flags]
    enum ReminderOptions
    {
        /// <summary>
        /// Makes the device notification LED flash
        /// </summary>
        Led = 1,

        /// <summary>
        /// Makes the device vibrate
        /// </summary>
        Vibrate = 2,

        /// <summary>
        /// Show a dialog window with a reminder
        /// </summary>
        Dialog = 4,

        /// <summary>
        /// Plays a sound reminder
        /// </summary>
        Sound = 8,

        /// <summary>
        /// Repeats the Forms Notifications
        /// </summary>
        Repeat = 16
    }

    /// <summary>
    /// Specifies the days of the week
    /// </summary>
    [Flags]
    public enum DaysOfWeek
    {
        /// <summary>
        /// Single-bit flags, so days combine with OR; Sunday is bit 0, while System.DayOfWeek
        /// counts Sunday as 0, so the two enums cannot be cast into each other.
        /// </summary>
        Sunday = 1,

        Monday = 2,

        Tuesday = 4,

        Wednesday = 8,

        Thursday = 16,

        Friday = 32,

        Saturday = 64
    }

    /// <summary>
    /// Specifies the various importances of an Email
    /// </summary>
    public enum Importance
    {
        /// <summary>
        /// Specifies low importance
        /// </summary>
        Low = 0,

        /// <summary>
        /// Specifies normal importance
        /// </summary>
        Normal = 1,

        /// <summary>
        /// Specifies high importance
        /// </summary>
        High = 2
    }

    /// <summary>
    /// Specifies the various recurrence types of an Appointment
    /// </summary>
    public enum RecurrenceType
    {
        /// <summary>
        /// Does not recur
        /// </summary>
        NoRecurrence = -1,
        
        /// <summary>
        /// Recurs daily
        /// </summary>
        Daily = 0,
        
        /// <summary>
        /// Recurs weekly
        /// </summary>
        Weekly = 1,
        
        /// <summary>
        /// Recurs monthly
        /// </summary>
        Monthly = 2,
        
        /// <summary>
        /// Recurs monthly by number
        /// </summary>
        MonthByNumber = 3,

        /// <summary>
        /// Recurs yearly
        /// </summary>
        Yearly = 5,

        /// <summary>
        /// Recurs yearly by number
        /// </summary>        
        YearByNumber = 6
    }

    /// <summary>
    /// Specifies the months of the gregorian calendar
    /// </summary>
    public enum Month
    {
        /// <summary>
        /// Values 1 to 12 match DateTime.Month, so a cast converts directly.
        /// </summary>
        January = 1,

        /// <summary>
        /// The member name is used as spelled; renaming it breaks callers that refer to it.
        /// </summary>
        Febrary = 2,

        March = 3,

        April = 4,

        May = 5,

        June = 6,

        July = 7,

        August = 8,

        September = 9,

        October = 10,

        November = 11,

        December = 12
    }

    /// <summary>
    /// Specifies the security or sensitivity of an Apointment or Task
    /// </summary>
    public enum Sensitivity
    {
        /// <summary>
        /// Specifies normal sensitivity
        /// </summary>
        Normal = 0,

        /// <summary>
        /// Specifies personal sensitivity
        /// </summary>
        Personal = 1,

        /// <summary>
        /// Specifies private sensitivity
        /// </summary>
        Private = 2,

        /// <summary>
        /// Specifies Confidential sensitivity
        /// </summary>
        Confidential = 3
    }

    /// <summary>
    /// Specifies the week of the month, used for year by number and month by number recurrences
    /// </summary>
    public enum WeekOfMonth
    {
        /// <summary>
        /// None is -1 so that 0 stays unused and First starts at 1.
        /// </summary>
        None = -1,

        First = 1,

        /// <summary>
        /// Implicit values continue from First, so Second is 2 and Last is 5.
        /// </summary>
        Second,

        Third,

        Fourth,

        Last
    }

    /// <summary>
    /// Specifies the status of a meeting.
    /// </summary>
    public enum MeetingStatus
    {
        /// <summary>
        /// This is a user's non-meeting
        /// </summary>
        NonMeeting = 0,

        /// <summary>
        /// This is a meeting
        /// </summary>
        Meeting = 1,

        /// <summary>
        /// This is a user's received meeting
        /// </summary>
        MeetingAccepted = 3,

        /// <summary>
        /// This is a received meeting that has been canceled
        /// </summary>
        MeetingCanceled = 7
    }

    /// <summary>
    /// Specifies the type of data contained in a PimEventArgs
    /// </summary>
    public enum ItemType
    {
        /// <summary>
        /// Contains an Appointment
        /// </summary>
        Appointment = 1,

        /// <summary>
        /// Contains a Contact
        /// </summary>
        Contact = 2,

        /// <summary>
        /// Contains a Task
        /// </summary>
        Task = 3
    }

    /// <summary>
    /// Values start at 1, so a default of 0 is not a valid collection type.
    /// </summary>
    enum RecipientCollectionType
    {
        /// <summary>
        /// The collection of recipients are Required recipietns
        /// </summary>
        To = 1,

        /// <summary>
        /// the collection of recipients are Optional  recipietns
        /// </summary>
        Cc = 2,

        /// <summary>
        /// The collection of recipients will receive a blind copy of email (they are not visable to other recipients)
        /// </summary>
        Bcc = 3,

        /// <summary>
        /// The collection of recipients are recipients of a reply to a message
        /// </summary>
        ReplyTo = 4
    }

    /// <summary>
    /// Stored as short; the gaps in the numbers are intentional and the values must stay as given.
    /// </summary>
    enum Folders : short
    {
        Calendar = 9,
        Contacts = 10,
        Tasks = 13,
        Infrared = 102
    }
}
