// Stand-ins for the OpenNETCF controls of the device (OpenNETCF.Windows.Forms and
// OpenNETCF.WindowsCE.Forms), which no registry serves. They hand on to Windows Forms' own controls
// where it has the same thing. Only the members that the week planner calls are here.
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace OpenNETCF.Windows.Forms
{
    /// <summary>The first day of the week; the week planner sets only -1, the culture's own first day.</summary>
    public enum Day { }

    public enum DateTimePickerFormat { Long = 1 }

    public class DateRangeEventArgs : System.Windows.Forms.DateRangeEventArgs
    {
        public DateRangeEventArgs(DateTime start, DateTime end) : base(start, end) { }
    }

    public delegate void DateRangeEventHandler(object sender, DateRangeEventArgs e);

    public class MonthCalendar : System.Windows.Forms.MonthCalendar
    {
        public new Day FirstDayOfWeek
        {
            get => base.FirstDayOfWeek == System.Windows.Forms.Day.Default ? (Day)(-1) : (Day)base.FirstDayOfWeek;
            set => base.FirstDayOfWeek = (int)value == -1 ? System.Windows.Forms.Day.Default : (System.Windows.Forms.Day)value;
        }

        public new event DateRangeEventHandler DateSelected;
        public new event DateRangeEventHandler DateChanged;

        protected override void OnDateSelected(System.Windows.Forms.DateRangeEventArgs e)
        {
            base.OnDateSelected(e);
            DateSelected?.Invoke(this, new DateRangeEventArgs(e.Start, e.End));
        }

        protected override void OnDateChanged(System.Windows.Forms.DateRangeEventArgs e)
        {
            base.OnDateChanged(e);
            DateChanged?.Invoke(this, new DateRangeEventArgs(e.Start, e.End));
        }
    }

    /// <summary>
    /// The device's picker raises CloseUp when its drop-down closes on a picked date; Mono's raises
    /// only DropDown, and gives the focus back to the picker when the drop-down closes.
    /// </summary>
    public class DateTimePicker : System.Windows.Forms.DateTimePicker
    {
        bool dropped;

        public DateTimePicker() { DropDown += (sender, e) => dropped = true; }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (!dropped) return;
            dropped = false;
            OnCloseUp(EventArgs.Empty);
        }

        public new DateTimePickerFormat Format
        {
            get => (DateTimePickerFormat)base.Format;
            set => base.Format = (System.Windows.Forms.DateTimePickerFormat)value;
        }
    }

    public class ColorDialog : System.Windows.Forms.ColorDialog { }

    /// <summary>
    /// A small bar showing the device's battery level. The battery is read from the machine's power
    /// supply (Linux sysfs); where there is none it reports what Windows reports for unknown: 255
    /// percent and AC status 255.
    /// </summary>
    public class BatteryLife : Control
    {
        const string PowerSupply = "/sys/class/power_supply";

        public Color StatusBarColor { get; set; } = Color.Lime;

        static string Read(string supply, string name)
        {
            var file = Path.Combine(supply, name);
            return File.Exists(file) ? File.ReadAllText(file).Trim() : "";
        }

        static string[] Supplies(string type) =>
            Directory.Exists(PowerSupply)
                ? Directory.GetDirectories(PowerSupply).Where(s => Read(s, "type") == type).ToArray()
                : new string[0];

        public int BatteryLifePercent
        {
            get
            {
                var battery = Supplies("Battery").FirstOrDefault();
                return battery != null && int.TryParse(Read(battery, "capacity"), out var percent) ? percent : 255;
            }
        }

        /// <summary>1 on mains power, 0 on battery, 255 unknown.</summary>
        public int ACPowerStatus
        {
            get
            {
                var mains = Supplies("Mains");
                if (mains.Length > 0) return mains.Any(s => Read(s, "online") == "1") ? 1 : 0;
                var battery = Supplies("Battery").FirstOrDefault();
                if (battery == null) return 255;
                return Read(battery, "status") == "Discharging" ? 0 : 1;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var percent = BatteryLifePercent;
            var width = percent > 100 ? 0 : (Width - 2) * percent / 100;
            using (var brush = new SolidBrush(StatusBarColor)) e.Graphics.FillRectangle(brush, 1, 1, width, Height - 2);
            e.Graphics.DrawRectangle(Pens.Black, 0, 0, Width - 1, Height - 1);
        }
    }
}

namespace OpenNETCF.WindowsCE.Forms
{
    public enum ScreenOrientation { Angle0 = 0, Angle90 = 90, Angle180 = 180, Angle270 = 270 }

    /// <summary>A plain stand-in for the device's display rotation: it keeps the value set.</summary>
    public static class SystemSettings
    {
        public static ScreenOrientation ScreenOrientation { get; set; }
    }
}

namespace Microsoft.WindowsCE.Forms
{
    /// <summary>A plain stand-in for the device's soft keyboard: it keeps whether it is shown.</summary>
    public class InputPanel : System.ComponentModel.Component
    {
        public bool Enabled { get; set; }
    }
}
