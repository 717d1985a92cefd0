// Stand-in for InTheHand.PocketOutlook, the old Pocket Outlook wrapper of the device, which no
// registry serves. Its store stands in for the device's Pocket Outlook database: one XML file that
// every process shares, at $POCKETOUTLOOK_STORE or else pocketoutlook.xml in the user's
// application-data folder. Only the members that the week planner calls are here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml.Linq;

namespace InTheHand.PocketOutlook
{
    public enum ItemType { Appointment = 1, olAppointmentItem = 1 }

    public enum Folders { Infrared }

    public enum RecurrenceType
    {
        olRecursDaily = 0, olRecursWeekly = 1, olRecursMonthly = 2, olRecursMonthNth = 3,
        olRecursYearly = 5, olRecursYearNth = 6
    }

    /// <summary>The store file shared by every process; each item is one element of fields.</summary>
    static class Store
    {
        public static string FilePath
        {
            get
            {
                var path = Environment.GetEnvironmentVariable("POCKETOUTLOOK_STORE");
                if (string.IsNullOrEmpty(path))
                    path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "pocketoutlook.xml");
                return path;
            }
        }

        public static string InfraredPath => Path.Combine(Path.GetDirectoryName(FilePath), "infrared.xml");

        /// <summary>Uses a store file under a lock that all processes share, waiting while another holds it.</summary>
        static T Locked<T>(string path, FileAccess access, FileShare share, Func<FileStream, T> use)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            for (var tries = 0; ; tries++)
            {
                try
                {
                    using (var file = new FileStream(path, FileMode.OpenOrCreate, access, share)) return use(file);
                }
                catch (IOException) when (tries < 500) { Thread.Sleep(20); }
            }
        }

        /// <summary>A read-modify-write of a store file.</summary>
        public static T Change<T>(string path, Func<XElement, T> change) =>
            Locked(path, FileAccess.ReadWrite, FileShare.None, file =>
            {
                var root = file.Length == 0 ? new XElement("store") : XElement.Load(file);
                var result = change(root);
                file.SetLength(0);
                root.Save(file);
                return result;
            });

        public static List<XElement> Read(string path) =>
            Locked(path, FileAccess.Read, FileShare.Read, file =>
                file.Length == 0 ? new List<XElement>() : XElement.Load(file).Elements("item").ToList());

        public static int Add(XElement root, XElement item)
        {
            var oid = (int?)root.Attribute("next") ?? 1;
            root.SetAttributeValue("next", oid + 1);
            item.SetAttributeValue("Oid", oid);
            root.Add(item);
            return oid;
        }

        public static XElement Find(IEnumerable<XElement> items, int oid) =>
            items.FirstOrDefault(e => (int)e.Attribute("Oid") == oid);

        public static OutlookItem Wrap(XElement e)
        {
            switch ((string)e.Attribute("type"))
            {
                case "Task": return new Task(e);
                case "Contact": return new Contact(e);
                default: return new Appointment(e);
            }
        }
    }

    /// <summary>An item of the store: its fields, kept as text, and its Oid once saved.</summary>
    public abstract class OutlookItem : IDisposable
    {
        internal XElement fields;

        internal OutlookItem(string type) { fields = new XElement("item", new XAttribute("type", type)); }

        internal OutlookItem(XElement e) { fields = new XElement(e); }

        internal string Get(string name) => (string)fields.Attribute(name) ?? "";

        internal void Set(string name, object value) =>
            fields.SetAttributeValue(name, Convert.ToString(value, CultureInfo.InvariantCulture));

        internal int GetInt(string name, int empty) =>
            Get(name) == "" ? empty : int.Parse(Get(name), CultureInfo.InvariantCulture);

        internal DateTime GetDate(string name) =>
            Get(name) == "" ? DateTime.MinValue : DateTime.Parse(Get(name), CultureInfo.InvariantCulture);

        internal void SetDate(string name, DateTime value) => Set(name, value.ToString("s", CultureInfo.InvariantCulture));

        public int Oid => GetInt("Oid", 0);

        /// <summary>Writes the item into the store; its first Save gives it a new unique Oid.</summary>
        public void Save()
        {
            var item = new XElement(fields);
            var oid = Store.Change(Store.FilePath, root =>
            {
                var old = Oid == 0 ? null : Store.Find(root.Elements("item"), Oid);
                if (old == null) return Store.Add(root, item);
                old.ReplaceWith(item);
                return Oid;
            });
            Set("Oid", oid);
        }

        /// <summary>Stands in for the device's item window: one line on standard output.</summary>
        public void Display() => Console.WriteLine(Get("type") + " " + Oid + ": " + Describe());

        internal abstract string Describe();

        /// <summary>
        /// Dispose does nothing in this stub, since an item holds only its own XML copy. The real
        /// wrapper releases the item's COM object.
        /// </summary>
        public void Dispose() { }
    }

    public class RecurrencePattern
    {
        internal RecurrencePattern(RecurrenceType type) { RecurrenceType = type; }

        public RecurrenceType RecurrenceType { get; }
    }

    public class Appointment : OutlookItem
    {
        internal Appointment() : base("Appointment") { }

        internal Appointment(XElement e) : base(e) { }

        public string Subject { get => Get("Subject"); set => Set("Subject", value); }
        public DateTime Start { get => GetDate("Start"); set => SetDate("Start", value); }
        public DateTime End { get => GetDate("End"); set => SetDate("End", value); }
        public bool AllDayEvent { get => Get("AllDayEvent") == "True"; set => Set("AllDayEvent", value); }
        public string Location { get => Get("Location"); set => Set("Location", value); }
        public string Body { get => Get("Body"); set => Set("Body", value); }
        public string Categories { get => Get("Categories"); set => Set("Categories", value); }
        public bool ReminderSet { get => Get("ReminderSet") == "True"; set => Set("ReminderSet", value); }
        public int ReminderMinutesBeforeStart { get => GetInt("ReminderMinutesBeforeStart", 0); set => Set("ReminderMinutesBeforeStart", value); }
        public int ReminderOptions { get => GetInt("ReminderOptions", 0); set => Set("ReminderOptions", value); }

        /// <summary>The series' type, or -1 for a single appointment.</summary>
        public RecurrencePattern RecurrencePattern =>
            new RecurrencePattern((RecurrenceType)GetInt("RecurrenceType", -1));

        /// <summary>Removes the appointment, a whole series for a recurring one, from the store.</summary>
        public void Delete() => Store.Change(Store.FilePath, root => { Store.Find(root.Elements("item"), Oid)?.Remove(); return 0; });

        internal override string Describe() =>
            Subject + ", " + Start.ToString("g", CultureInfo.CurrentCulture) + " - " + End.ToString("g", CultureInfo.CurrentCulture);

        /// <summary>The occurrence of this series n steps after its first start, or null where there is none.</summary>
        internal Appointment Occurrence(int n)
        {
            var start = Start;
            DateTime when;
            switch (RecurrencePattern.RecurrenceType)
            {
                case RecurrenceType.olRecursDaily: when = start.AddDays(n); break;
                case RecurrenceType.olRecursWeekly: when = start.AddDays(7 * n); break;
                case RecurrenceType.olRecursMonthly: when = start.AddMonths(n); break;
                case RecurrenceType.olRecursYearly: when = start.AddYears(n); break;
                case RecurrenceType.olRecursMonthNth: when = NthWeekday(start, start.AddMonths(n)); break;
                case RecurrenceType.olRecursYearNth: when = NthWeekday(start, start.AddYears(n)); break;
                default: return n == 0 ? this : null;
            }
            if (when == DateTime.MinValue) return null;
            var occurrence = new Appointment(fields);
            occurrence.Start = when;
            occurrence.End = when + (End - start);
            return occurrence;
        }

        /// <summary>The same week of the month and weekday as first, in the month of month.</summary>
        static DateTime NthWeekday(DateTime first, DateTime month)
        {
            var nth = (first.Day - 1) / 7;
            var day = new DateTime(month.Year, month.Month, 1) + first.TimeOfDay;
            day = day.AddDays(((int)first.DayOfWeek - (int)day.DayOfWeek + 7) % 7 + 7 * nth);
            return day.Month == month.Month ? day : DateTime.MinValue;
        }
    }

    public class Task : OutlookItem
    {
        internal Task() : base("Task") { }

        internal Task(XElement e) : base(e) { }

        public string Subject { get => Get("Subject"); set => Set("Subject", value); }
        public DateTime StartDate { get => GetDate("StartDate"); set => SetDate("StartDate", value); }
        public DateTime DueDate { get => GetDate("DueDate"); set => SetDate("DueDate", value); }

        internal override string Describe() =>
            Subject + ", " + StartDate.ToString("d", CultureInfo.CurrentCulture) + " - " + DueDate.ToString("d", CultureInfo.CurrentCulture);
    }

    public class Contact : OutlookItem
    {
        internal Contact() : base("Contact") { }

        internal Contact(XElement e) : base(e) { }

        public string FileAs { get => Get("FileAs"); set => Set("FileAs", value); }
        public string FirstName { get => Get("FirstName"); set => Set("FirstName", value); }

        internal override string Describe() => FileAs;
    }

    /// <summary>
    /// Appointments of the calendar. Restrict takes the filters the week planner builds, conditions
    /// on [Start] and [Categories] joined by AND; with IncludeRecurrences a series gives one item per
    /// occurrence whose start lies in the [Start] range.
    /// </summary>
    public class OutlookItemCollection : IEnumerable, IDisposable
    {
        readonly List<Appointment> items;
        string sortProperty;
        bool sortDescending;

        internal OutlookItemCollection(List<Appointment> items) { this.items = items; }

        public bool IncludeRecurrences { get; set; }

        public int Count => items.Count;

        public void Sort(string property, bool descending)
        {
            sortProperty = property;
            sortDescending = descending;
        }

        /// <summary>
        /// Only quoted conditions are applied here, and they are always joined as AND. Any OR, NOT
        /// or other text in the filter is skipped without error, whereas Pocket Outlook's
        /// restriction syntax also accepts OR and NOT.
        /// </summary>
        public OutlookItemCollection Restrict(string filter)
        {
            var conditions = Regex.Matches(filter, @"\[(\w+)\]\s*(>=|<=|<>|=|>|<)\s*""([^""]*)""").Cast<Match>()
                .Select(m => new { Property = m.Groups[1].Value, Op = m.Groups[2].Value, Value = m.Groups[3].Value }).ToList();
            var latest = conditions.Where(c => c.Property == "Start" && (c.Op == "=" || c.Op.StartsWith("<")))
                .Select(c => new Bound(c.Value).Day.AddDays(1)).DefaultIfEmpty(DateTime.MaxValue).Min();
            var found = new List<Appointment>();
            foreach (var item in items)
            {
                var recurring = IncludeRecurrences && latest < DateTime.MaxValue && (int)item.RecurrencePattern.RecurrenceType >= 0;
                for (var n = 0; n == 0 || recurring; n++)
                {
                    var occurrence = recurring ? item.Occurrence(n) : item;
                    if (occurrence == null) continue;
                    if (occurrence.Start >= latest) break;
                    if (conditions.All(c => Holds(occurrence, c.Property, c.Op, c.Value))) found.Add(occurrence);
                }
            }
            return new OutlookItemCollection(found) { sortProperty = sortProperty, sortDescending = sortDescending };
        }

        static bool Holds(Appointment item, string property, string op, string value)
        {
            int order;
            if (property == "Start")
            {
                var bound = new Bound(value);
                order = bound.HasTime ? item.Start.CompareTo(bound.Time) : item.Start.Date.CompareTo(bound.Day);
            }
            else
                order = string.Compare(item.Get(property), value, StringComparison.OrdinalIgnoreCase);
            switch (op)
            {
                case ">=": return order >= 0;
                case "<=": return order <= 0;
                case ">": return order > 0;
                case "<": return order < 0;
                case "<>": return order != 0;
                default: return order == 0;
            }
        }

        /// <summary>A date of a filter, in the current culture; without a time it stands for a whole day.</summary>
        class Bound
        {
            public readonly DateTime Time;
            public readonly bool HasTime;
            public DateTime Day => Time.Date;

            public Bound(string text)
            {
                Time = DateTime.Parse(text, CultureInfo.CurrentCulture);
                HasTime = text.Contains(":");
            }
        }

        public IEnumerator GetEnumerator()
        {
            IEnumerable<Appointment> sorted = items;
            if (sortProperty != null)
            {
                var property = sortProperty.Trim('[', ']');
                sorted = property == "Start"
                    ? (sortDescending ? items.OrderByDescending(i => i.Start) : items.OrderBy(i => i.Start))
                    : (sortDescending ? items.OrderByDescending(i => i.Get(property)) : items.OrderBy(i => i.Get(property)));
            }
            return sorted.ToList().GetEnumerator();
        }

        public void Dispose() { }
    }

    /// <summary>The calendar folder (Items) and the infrared folder (its queue of items to beam).</summary>
    public class Folder : IDisposable
    {
        readonly List<OutlookItem> queue = new List<OutlookItem>();

        internal Folder() { }

        /// <summary>
        /// Items is a snapshot read from the store file when the property is read. Later saves,
        /// deletes or received items are not seen by it, unlike Pocket Outlook's item collection,
        /// which reflects the live database.
        /// </summary>
        public OutlookItemCollection Items =>
            new OutlookItemCollection(Store.Read(Store.FilePath).Where(e => (string)e.Attribute("type") == "Appointment")
                .Select(e => new Appointment(e)).ToList());

        public void AddItemToInfraredFolder(ItemType type, OutlookItem item) => queue.Add(item);

        /// <summary>Beams the queued items: they are written to the infrared file beside the store.</summary>
        public void SendToInfrared()
        {
            Store.Change(Store.InfraredPath, root =>
            {
                foreach (var item in queue) root.Add(new XElement(item.fields));
                return 0;
            });
            queue.Clear();
        }

        public void Dispose() { }
    }

    public class OutlookApplication : IDisposable
    {
        public Folder Calendar { get; } = new Folder();

        public Appointment CreateAppointment() => new Appointment();

        public Task CreateTask() => new Task();

        public Contact CreateContact() => new Contact();

        public OutlookItem GetItemFromOid(int oid, ItemType type)
        {
            var e = Store.Find(Store.Read(Store.FilePath), oid);
            return e == null ? null : Store.Wrap(e);
        }

        /// <summary>
        /// The folder argument is ignored, and each call gives a new Folder with an empty infrared
        /// queue. Pocket Outlook returns the folder that is asked for.
        /// </summary>
        public Folder GetDefaultFolder(Folders folder) => new Folder();

        /// <summary>Takes the items of the infrared file into the store as new items and empties the file.</summary>
        public void ReceiveFromInfrared()
        {
            var received = Store.Change(Store.InfraredPath, root =>
            {
                var items = root.Elements("item").ToList();
                root.RemoveAll();
                return items;
            });
            Store.Change(Store.FilePath, root =>
            {
                foreach (var item in received) Store.Add(root, new XElement(item));
                return 0;
            });
        }

        public void Dispose() { }
    }
}
