// Stand-in for Resco.Controls' OutlookMonthCalendar and DayCell (the year view's month grid), which
// no registry serves. It hands on to Windows Forms' MonthCalendar, with the "today" line under it.
// Only the members that the year view calls are here.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Resco.Controls
{
    /// <summary>A day to be shown in bold, with its text, image, tooltip and colours.</summary>
    public class DayCell
    {
        public DayCell(DateTime date) { Date = date; }

        public DateTime Date { get; }
        public string Text { get; set; }
        public Image Image { get; set; }
        public string TooltipText { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
    }

    public class OutlookMonthCalendar : UserControl
    {
        readonly MonthCalendar months = new MonthCalendar { ShowToday = false, MaxSelectionCount = 1 };
        readonly Label today = new Label { AutoSize = true };

        public OutlookMonthCalendar()
        {
            Controls.Add(months);
            Controls.Add(today);
            months.DateSelected += (sender, e) => OnClick(EventArgs.Empty);
        }

        /// <summary>The "today" line stands right under the months.</summary>
        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            today.Location = new Point(0, months.Bottom + 2);
        }

        public bool DaysGrid { get; set; }
        public int TitleHeight { get; set; }
        public int TooltipDelay { get; set; }
        public Color WeekendSaturdayBackColor { get; set; }
        public Color WeekendSundayBackColor { get; set; }
        public List<DayCell> CustomBoldedDates { get; } = new List<DayCell>();

        public string TodayText { get => today.Text; set => today.Text = value; }

        /// <summary>The selected date; the grid starts at its month.</summary>
        public DateTime Value { get => months.SelectionStart; set => months.SetDate(value); }

        /// <summary>Months shown, Width as columns and Height as rows.</summary>
        public Size CalendarDimensions
        {
            get => months.CalendarDimensions;
            set { months.CalendarDimensions = value; FitMonths(); }
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            FitMonths();
        }

        /// <summary>
        /// Lets the months take the size that they and their font need: Mono's MonthCalendar sizes
        /// itself to its months only when it is given a new size.
        /// </summary>
        void FitMonths() => months.Size = Size.Empty;

        /// <summary>Shows the added cells' dates in bold.</summary>
        public void UpdateBoldedDates() => months.BoldedDates = CustomBoldedDates.Select(c => c.Date).ToArray();
    }
}
