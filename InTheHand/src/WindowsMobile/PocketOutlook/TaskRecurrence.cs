using System;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// Defines a recurrence pattern for  a Task
    /// </summary>
    public class TaskRecurrence : Recurrence
    {
        #region Constructors
        internal TaskRecurrence(Task item, IntPtr ptr)
            :base(item, ptr)
        {
        }
        #endregion

        /// <summary>
        /// Skips a recurring instance 
        /// </summary>
        /// <remarks>
        /// Throws Invalid operation if Task is not a recurring task (i.e. IsRecurring = false)
        /// </remarks>
        public void Skip()
        {
            ((Task)m_item).SkipRecurrence();
        }
    }
}
