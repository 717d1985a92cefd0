using System;
using System.Runtime.InteropServices ;
using InTheHand.Runtime.InteropServices;
namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// Task is an item within Pocket Outlook that represents a to-do for the user
    /// </summary>
    public sealed class Task : PimItem, IDisposable 
    {
        #region Events
        // generate the events
        /// <summary>
        /// Raised when the Subject property is changed
        /// </summary>
        public event EventHandler SubjectChanged;
        /// <summary>
        /// Raised when the Body property is changed
        /// </summary>
        public event EventHandler BodyChanged;
        /// <summary>
        /// Raised when the Categories property is changed
        /// </summary>
        public event EventHandler CategoriesChanged;
        /// <summary>
        /// Raised when the Sensitivity property is changed
        /// </summary>
        public event EventHandler SensitivityChanged;
        /// <summary>
        /// Raised when the TeamTask property is changed
        /// </summary>
        public event EventHandler TeamTaskChanged;
        /// <summary>
        /// Raised when the Complete property is changed
        /// </summary>
        public event EventHandler CompleteChanged;
        /// <summary>
        /// Raised when the ReminderLed property is changed
        /// </summary>
        public event EventHandler ReminderLedChanged;
        /// <summary>
        /// Raised when the ReminderVibrate property is changed
        /// </summary>
        public event EventHandler ReminderVibrateChanged;
        /// <summary>
        /// Raised when the ReminderDialog property is changed
        /// </summary>
        public event EventHandler ReminderDialogChanged;
        /// <summary>
        /// Raised when the ReminderSound property is changed
        /// </summary>
        public event EventHandler ReminderSoundChanged;
        /// <summary>
        /// Raised when the ReminderRepeat property is changed
        /// </summary>
        public event EventHandler ReminderRepeatChanged;
        /// <summary>
        /// Raised when the Importance property is changed
        /// </summary>
        public event EventHandler ImportanceChanged;
        /// <summary>
        /// Raised when the StartDate property is changed
        /// </summary>
        public event EventHandler StartDateChanged;
        /// <summary>
        /// Raised when the DueDate property is changed
        /// </summary>
        public event EventHandler DueDateChanged;
        #endregion

        #region Constructors
        /// <summary>
        /// Instantiate a new Task
        /// </summary>
        public Task()
            : this(IntPtr.Zero)
        {
            // Create a Blank Task
            OutlookSession.app.CreateItem((int)ItemType.Task, ref pointer);
        }

        /// <summary>
        /// Instantiate a new Task given an ItemId
        /// </summary>
        /// <remarks>An ArgumentException exception is thrown if the ItemId refers to a non-task Item</remarks>
        /// <param name="itemId">The ItemId</param>
        public Task(ItemId itemId)
            : this(IntPtr.Zero)
        {
            // Looks the item up by object id whatever its type. The interface query that follows
            // is what rejects ids that belong to non-task items.
            OutlookSession.app.GetItemFromOid(itemId.poomId, ref pointer);
            IntPtr pIPOOMReminder = IntPtr.Zero;
            try
            {
                // Checks for the reminder interface only to confirm the item type; the pointer is
                // released in the finally block and never stored.
                QueryInterface(new Guid("37C78CE0-202C-11d2-8F18-0000F87A4335"), ref pIPOOMReminder);
            }
            catch
            {
                // Any failure of the query is reported as a wrong item type, and the original
                // exception is discarded.
                throw new ArgumentException("Item referred to by ItemId is not a Task");
            }
            finally
            {
                if (pIPOOMReminder != IntPtr.Zero)
                {
                    ComMarshal.Release(pIPOOMReminder);
                }
            }
        }

        /// <summary>
        /// Wraps an item pointer that already exists; Copy uses this constructor for the pointer it
        /// gets back.
        /// </summary>
        internal Task(IntPtr pITask)
            : base(pITask)
        {
        }
        #endregion

        #region Fields
        /// <summary>
        /// Gets or sets the subject of the Task.
        /// </summary>
        public string Subject
        {
            get
            {
                return (string)PropertyGet((int)TaskProperty.Subject, InTheHand.Runtime.InteropServices.VarEnum.VT_BSTR);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetSubject, new object[] { value }));
                // generate the event
                if (SubjectChanged != null) SubjectChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets the body of a Task.
        /// </summary>
        public string Body
        {
            get
            {
                return (string)PropertyGet((int)TaskProperty.Body, InTheHand.Runtime.InteropServices.VarEnum.VT_BSTR);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetBody, new object[] { value }));
                // generate the event
                if (BodyChanged != null) BodyChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets the categories for the Task
        /// </summary>
        public string Categories
        {
            get
            {
                return (string)PropertyGet((int)TaskProperty.Categories, InTheHand.Runtime.InteropServices.VarEnum.VT_BSTR);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetCategories, new object[] { value }));
                // generate the event
                if (CategoriesChanged != null) CategoriesChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets the sensitivity of the Task. NOTE: this uses the native Outlook/Pocket Outlook sensitivity enum values
        /// </summary>
        public Sensitivity Sensitivity
        {
            get
            {
                return (Sensitivity)((int)PropertyGet((int)TaskProperty.Sensitivity, InTheHand.Runtime.InteropServices.VarEnum.VT_I4));
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetSensitivity, new object[] { (int)value }));
                // generate the event
                if (SensitivityChanged != null) SensitivityChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the reminder is enabled for the Task. 
        /// </summary>
        /// <remarks>Note: this is equivalent to the "Prompt" checkbox on the Pocket Outlook UI. If you just want to turn on the reminder feature then you probably don't want
        /// prompt mode. Prompt mode causes a modal dialog to be displayed when the reminder is activated</remarks>
        public bool ReminderSet
        {
            get
            {
                // ReminderSet raises no change event, unlike most of the other setters in this
                // class.
                return (bool)PropertyGet((int)TaskProperty.ReminderSet, InTheHand.Runtime.InteropServices.VarEnum.VT_BOOL);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetReminderSet, new object[] { value }));
            }
        }

        /// <summary>
        /// Gets or sets a value indicating if the Task is a team Task.
        /// </summary>
        public bool TeamTask
        {
            get
            {
                return (bool)PropertyGet((int)TaskProperty.TeamTask, InTheHand.Runtime.InteropServices.VarEnum.VT_BOOL);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetTeamTask, new object[] { value }));
                // generate the event
                if (TeamTaskChanged != null) TeamTaskChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets a value indicating whether the Task is a recurring item
        /// </summary>
        public bool IsRecurring
        {
            get
            {
                return (bool)PropertyGet((int)TaskProperty.IsRecurring, InTheHand.Runtime.InteropServices.VarEnum.VT_BOOL);
            }
        }

        /// <summary>
        /// Gets or sets whether the Task is marked as complete
        /// </summary>
        public bool Complete
        {
            get
            {
                return (bool)PropertyGet((int)TaskProperty.Complete, InTheHand.Runtime.InteropServices.VarEnum.VT_BOOL);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetComplete, new object[] { value }));
                // generate the event
                if (CompleteChanged != null) CompleteChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets the name of the sound file that is played for the Task reminder. Playback of this sound will coincide with the Sound Reminder option. 
        /// When setting this value, you should specify an absolute path to the WAV file. Relative paths may not be handled correctly by Pocket Outlook
        /// </summary>
        public string ReminderSoundFile
        {
            get
            {
                return (string)PropertyGet((int)TaskProperty.ReminderSoundFile, InTheHand.Runtime.InteropServices.VarEnum.VT_BSTR);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetReminderSoundFile, new object[] { value }));
            }
        }

        /// <summary>
        /// Gets or sets a value indicating if the Reminder LED option is enabled
        /// </summary>
        public bool ReminderLed
        {
            get
            {
                // Each reminder flag property reads the full options value and tests only its own
                // bit.
                return ((ReminderOptions & ReminderOptions.Led) == ReminderOptions.Led);
            }
            set
            {
                // Every flag setter reads the options, changes one bit and writes the whole value
                // back, so each change costs two calls to the item.
                if(value)
                {
                    ReminderOptions |= ReminderOptions.Led;
                }
                else
                {
                    // XOR with the masked bit clears it only if it was set; when the bit is
                    // already clear the mask is zero and nothing changes.
                    ReminderOptions ^= (ReminderOptions & ReminderOptions.Led);
                }
                
                // generate the event
                if (ReminderLedChanged != null) ReminderLedChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating if the Reminder Vibrate option is enabled
        /// </summary>
        public bool ReminderVibrate
        {
            get
            {
                return ((ReminderOptions & ReminderOptions.Vibrate) == ReminderOptions.Vibrate);
            }
            set
            {
                if (value)
                {
                    ReminderOptions |= ReminderOptions.Vibrate;
                }
                else
                {
                    ReminderOptions ^= (ReminderOptions & ReminderOptions.Vibrate);
                }

                // generate the event
                if (ReminderVibrateChanged != null) ReminderVibrateChanged(this, EventArgs.Empty);
            }
        }
   		/// <summary>
        /// Gets or sets a value indicating if the Reminder Dialog option is enabled
        /// </summary>
        /// <remarks>Note: this is equivalent to the "Prompt" checkbox on the Pocket Outlook UI. If you just want to turn on the reminder feature then you probably don't want
        /// prompt mode. Prompt mode causes a modal dialog to be displayed when the reminder is activated</remarks>
        public bool ReminderDialog
        {
            get
            {
                return ((ReminderOptions & ReminderOptions.Dialog) == ReminderOptions.Dialog);
            }
            set
            {
                if (value)
                {
                    ReminderOptions |= ReminderOptions.Dialog;
                }
                else
                {
                    ReminderOptions ^= (ReminderOptions & ReminderOptions.Dialog);
                }

                // generate the event
                if (ReminderDialogChanged != null) ReminderDialogChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating if the Reminder Sound option is enabled
        /// </summary>
        public bool ReminderSound
        {
            get
            {
                return ((ReminderOptions & ReminderOptions.Sound) == ReminderOptions.Sound);
            }
            set
            {
                if (value)
                {
                    ReminderOptions |= ReminderOptions.Sound;
                }
                else
                {
                    ReminderOptions ^= (ReminderOptions & ReminderOptions.Sound);
                }

                // generate the event
                if (ReminderSoundChanged != null) ReminderSoundChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating if the Reminder Repeat option is enabled
        /// </summary>
        public bool ReminderRepeat
        {
            get
            {
                return ((ReminderOptions & ReminderOptions.Repeat) == ReminderOptions.Repeat);
            }
            set
            {
                if (value)
                {
                    ReminderOptions |= ReminderOptions.Repeat;
                }
                else
                {
                    ReminderOptions ^= (ReminderOptions & ReminderOptions.Repeat);
                }

                // generate the event
                if (ReminderRepeatChanged != null) ReminderRepeatChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets the importance of the Task. NOTE: this uses the native Outlook/Pocket Outlook importance enum values
        /// </summary>
        public Importance Importance
        {
            get
            {
                return (Importance)((int)PropertyGet((int)TaskProperty.Importance, InTheHand.Runtime.InteropServices.VarEnum.VT_I4));

            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetImportance, new object[] { (int)value }));
                // generate the event
                if (ImportanceChanged != null) ImportanceChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets the date on which the Task should start
        /// </summary>
        public DateTime StartDate
        {
            get
            {
                return (DateTime)PropertyGet((int)TaskProperty.StartDate, InTheHand.Runtime.InteropServices.VarEnum.VT_DATE);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetStartDate, new object[] { value }));
                // generate the event
                if (StartDateChanged != null) StartDateChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets or sets the date on which the Task is due
        /// </summary>
        public DateTime DueDate
        {
            get
            {
                return (DateTime)PropertyGet((int)TaskProperty.DueDate, InTheHand.Runtime.InteropServices.VarEnum.VT_DATE);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetDueDate, new object[] { value }));
                // generate the event
                if (DueDateChanged != null) DueDateChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets the date on which the task was completed. (read-only)
        /// </summary>
        public DateTime DateCompleted
        {
            get
            {
                // this will only be requested if the task is complete, per the MSDN doc, else you will get a COM failure
                if (Complete) return (DateTime)PropertyGet(56, InTheHand.Runtime.InteropServices.VarEnum.VT_DATE);
                else return (DateTime.MinValue);
            }
        }

        /// <summary>
        /// Gets or sets the date and time at which the user will receive reminder notifications
        /// </summary>
        /// <remarks>Note: you must set the ReminderOptions, ReminderSoundFile, and ReminderTime in order for the reminder to work</remarks>
        public DateTime ReminderTime
        {
            get
            {
                return (DateTime)PropertyGet((int)TaskProperty.ReminderTime, InTheHand.Runtime.InteropServices.VarEnum.VT_DATE);
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetReminderTime, new object[] { value }));
            }
        }

        /// <summary>
        /// These are the bit flags behind the ReminderLed, ReminderVibrate, ReminderDialog,
        /// ReminderSound and ReminderRepeat properties. The value is read as VT_UI4 and written as
        /// an int.
        /// </summary>
        internal ReminderOptions ReminderOptions
        {
            get
            {
                return (ReminderOptions)((int)PropertyGet((int)TaskProperty.ReminderOptions, InTheHand.Runtime.InteropServices.VarEnum.VT_UI4));
            }
            set
            {
                ComMarshal.ThrowExceptionForHR(Invoke((int)TaskMethod.SetReminderOptions, new object[] { (int)value }));
            }
        }
        #endregion

        #region Methods of AppointmentPublic interface IDL

        /// <summary>
        /// Removes a recurrence that has been applied with SetRecurrencePattern.
        /// </summary>
        public void ClearRecurrencePattern()
        {
            ClearRecurrence();
        }

        /// <summary>
        /// Gets the recurrence pattern for a task.
        /// </summary>
        /// <remarks>Note: This might not yet be fully implemented</remarks>
        public TaskRecurrence RecurrencePattern
        {
            get
            {
                // Returns null when the item hands back no recurrence interface.
                IntPtr pItem = (IntPtr)PropertyGet(32, InTheHand.Runtime.InteropServices.VarEnum.VT_UNKNOWN);
                if (pItem != IntPtr.Zero) return new TaskRecurrence(this, pItem);
                else return null;
            }
        }

        /// <summary>
        /// Gets or sets the Ink data for the Task's body field
        /// </summary>
        public byte[] BodyInk
        {
            get
            {
                // An 8-byte native block is passed in for the call to fill with blob data, and it
                // is freed once that data has been copied into a CeBlob.
                IntPtr phBytes = ComMarshal.AllocHGlobal(8);
                // A failing HRESULT frees the block and throws before it is read.
                int hr = Invoke((int)TaskMethod.GetBodyInk, (IntPtr)phBytes);
                if (hr < 0) ComMarshal.FreeHGlobal(phBytes);
                ComMarshal.ThrowExceptionForHR(hr);
                CeBlob blob = CeBlob.FromHLocal(phBytes);
                ComMarshal.FreeHGlobal(phBytes);
                
                byte[] myBytes = blob.Data;
                blob.Dispose();
                return myBytes;
            }
            set
            {
                // convert the byte[] to a CeBlob
                CeBlob blob = new CeBlob(value);
                // The native copy must stay allocated until the Invoke call completes, so it is
                // freed only afterwards, before a failing HRESULT throws.
                IntPtr phLocal = blob.ToHLocal();
                int hr = Invoke((int)TaskMethod.SetBodyInk, new object[] { phLocal });
                blob.Dispose();
                ComMarshal.FreeHGlobal(phLocal);
                ComMarshal.ThrowExceptionForHR(hr);
            }
        }
        #endregion

        #region Internal Methods and Properties
        internal override int Oid
        {
            get
            {
                return (int)PropertyGet(168, InTheHand.Runtime.InteropServices.VarEnum.VT_I4);
            }
        }
        #endregion

        #region Methods of TaskPublic interface IDL
        /// <summary>
        /// Commits changes to the item
        /// </summary>
        public override void Update()
        {
            int hr = Invoke(148);
            ComMarshal.ThrowExceptionForHR(hr);
        }

        /// <summary>
        /// Deletes the item
        /// </summary>
        public override void Delete()
        {
            int hr = Invoke(152);
            ComMarshal.ThrowExceptionForHR(hr);
        }

        /// <summary>
        /// Skips a recurring instance
        /// </summary>
        /// <remarks>
        /// Throws InvalidOperationException if IsRecurring is not true
        /// </remarks>
        public void SkipRecurrence()
        {
            // Checks IsRecurring first, so a non-recurring task fails with a managed exception
            // before any native call is made.
            if (IsRecurring)
            {
                int hr = Invoke(156);
                ComMarshal.ThrowExceptionForHR(hr);
            }
            else
            {
                throw new InvalidOperationException("Cannot skip Recurrence on non Recurring item");
            }
        }

        /// <summary>
        /// Makes a copy of an item
        /// </summary>
        /// <returns>An Task of the new item</returns>
        public Task Copy()
        {
            // Returns null if no copy pointer comes back; otherwise the new Task wraps the pointer
            // it was given.
            IntPtr pItem = (IntPtr)PropertyGet(160, InTheHand.Runtime.InteropServices.VarEnum.VT_UNKNOWN);
            if (pItem != IntPtr.Zero) return new Task(pItem);
            else return null;
        }

        /// <summary>
        /// Displays the item in a pop-up window.
        /// </summary>
        public override void ShowDialog()
        {
            int hr = Invoke(164);
            ComMarshal.ThrowExceptionForHR(hr);
        }
        #endregion

        #region overrides of Object
        /// <summary>
        /// Returns the Subject of the Task.
        /// </summary>
        public override string ToString()
        {
            // Returns Subject as it is, so the result can be null or empty.
            return Subject;
        }
        #endregion
    }
}
