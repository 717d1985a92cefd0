Imports Forms = System.Windows.Forms

''' <summary>WeekPlanner's main window (Form1): the jobs that read and show the week.</summary>
<Collection("WeekPlanner")>
Public Class WeekTests
    Implements IDisposable

    ''' <summary>
    ''' Each test assigns this through Start so that Dispose can close it and stop its timers;
    ''' Finish does nothing while it is still Nothing.
    ''' </summary>
    Private planner As Form1

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty store file and
    ''' freshly written color.ini and color.dat before any window starts.
    ''' </summary>
    Public Sub New()
        FreshStore()
        WriteSettings()
    End Sub

    ''' <summary>
    ''' Runs after each test, whether it passed or failed, so no window or timer outlives its test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Finish(planner)
    End Sub

    <Fact>
    Public Sub FirstStartWithoutSettingsFilesShowsTheWeek()
        ' With both settings files gone, the window starts without saved settings. The entry is
        ' placed today because this Start does not move to 16 December.
        File.Delete(Path.Combine(Folder, "color.ini"))
        File.Delete(Path.Combine(Folder, "color.dat"))
        Seed("Dentist", Today.AddHours(9), Today.AddHours(10))
        planner = Start(atWednesday:=False)
        ' The panes run Monday to Sunday as ListBox2 to ListBox8, so Weekday with Monday first,
        ' minus one, picks today's pane: on a Wednesday 3 - 1 = 2 gives ListBox4.
        Dim panes = {planner.ListBox2, planner.ListBox3, planner.ListBox4, planner.ListBox5, planner.ListBox6, planner.ListBox7, planner.ListBox8}
        Assert.Equal({"09:00 Dentist"}, Entries(panes((Weekday(Today, FirstDayOfWeek.Monday) - 1))))
    End Sub

    <Fact>
    Public Sub WeekShowsEntriesWithTimeLocationMarksAndSeries()
        ' Built by hand rather than with Seed so that the location, body and reminder can be set.
        Dim o As New OutlookApplication
        Dim a = o.CreateAppointment()
        a.Subject = "Dentist" : a.Location = "Town" : a.Body = "card" : a.ReminderSet = True
        a.Start = #12/15/2026 9:00:00 AM# : a.End = #12/15/2026 10:00:00 AM#
        a.Save()
        Seed(erledigt & "Shopping", #12/19/2026 11:00:00 AM#, #12/19/2026 12:00:00 PM#)
        Seed("Trip", #12/17/2026#, #12/19/2026#)
        Seed("Next week", #12/21/2026 9:00:00 AM#, #12/21/2026 10:00:00 AM#)
        SeedSeries("Team", #11/2/2026 2:00:00 PM#, RecurrenceType.olRecursWeekly)
        planner = Start()
        ' The weekly series began on Monday 2 November, so it also falls on Monday 14 December and
        ' carries the (≈) series mark.
        Assert.Equal({"14:00 Team (≈)"}, Entries(planner.ListBox2))
        ' The location follows in parentheses, and the marks after it come from the body and
        ' reminder set above.
        Assert.Equal({"09:00 Dentist  (Town)(Ξ●)"}, Entries(planner.ListBox3))
        ' The erledigt prefix on the subject shows as √ before the time, on Saturday's pane
        ' ListBox7.
        Assert.Equal({"√ 11:00 Shopping"}, Entries(planner.ListBox7))
        ' An entry spanning several days goes to ListBox1 with its day range 17.-19., and not into
        ' the day panes.
        Assert.Equal({"17.-19. Trip"}, Entries(planner.ListBox1))
        ' Thursday's pane stays empty despite the trip, and Sunday's pane stays empty because the
        ' 21 December entry belongs to the next week.
        Assert.Empty(planner.ListBox5.Items)
        Assert.Empty(planner.ListBox8.Items)
        Assert.Equal("Mo 14", planner.Label2.Text)
        Assert.Equal("Su 20", planner.Label8.Text)
    End Sub

    <Fact>
    Public Sub SeveralDayEntriesGoToEachDayWithTheClockInPaneOne()
        ' With m33 true in color.ini, several-day entries go into each day pane, and Panel6 shows
        ' in place of ListBox1.
        WriteSettings(m33:=True)
        Seed("Trip", #12/18/2026#, #12/22/2026#)
        planner = Start()
        Assert.True(planner.Panel6.Visible)
        Assert.False(planner.ListBox1.Visible)
        ' The trip runs from Friday 18 to Tuesday 22, so this week Friday, Saturday and Sunday
        ' carry it and Thursday does not.
        For Each pane In {planner.ListBox6, planner.ListBox7, planner.ListBox8}
            Assert.Contains("18.-22. Trip", Entries(pane))
        Next
        Assert.DoesNotContain("18.-22. Trip", Entries(planner.ListBox5))
        ' The next week runs from 21 to 27 December, so the trip reaches Monday and Tuesday but
        ' not Wednesday.
        planner.Button1.PerformClick()
        Assert.Contains("18.-22. Trip", Entries(planner.ListBox2))
        Assert.Contains("18.-22. Trip", Entries(planner.ListBox3))
        Assert.DoesNotContain("18.-22. Trip", Entries(planner.ListBox4))
    End Sub

    <Fact>
    Public Sub WeekBackCurrentAndForwardByMenuButtonsAndKeys()
        planner = Start()
        ' montag holds the shown Monday as a short date string, hence the CDate. MenuItem30,
        ' Button1 and Right each go one week on; MenuItem29, Button3 and Left each go one week
        ' back.
        planner.MenuItem30.PerformClick()
        Assert.Equal(#12/21/2026#, CDate(montag))
        planner.Button3.PerformClick()
        Assert.Equal(#12/14/2026#, CDate(montag))
        planner.Button1.PerformClick()
        Assert.Equal(#12/21/2026#, CDate(montag))
        ' Raise calls the form's protected OnKeyDown, the path a real key press would take.
        Raise(planner, "OnKeyDown", New Forms.KeyEventArgs(Forms.Keys.Left))
        Assert.Equal(#12/14/2026#, CDate(montag))
        Raise(planner, "OnKeyDown", New Forms.KeyEventArgs(Forms.Keys.Right))
        Assert.Equal(#12/21/2026#, CDate(montag))
        planner.MenuItem29.PerformClick()
        Assert.Equal(#12/14/2026#, CDate(montag))
        ' This is the Monday of the running week: on a Wednesday, Weekday gives 3, so Today goes
        ' back 2 days.
        Dim thisMonday = Today.AddDays(1 - Weekday(Today, FirstDayOfWeek.Monday))
        planner.Button2.PerformClick()
        Assert.Equal(thisMonday, CDate(montag))
        ' datex is the date the week is built around. It is put back at 16 December before
        ' MenuItem31 and again before Enter, so each is checked going back to the current week
        ' from there.
        datex = Wednesday
        planner.MenuItem31.PerformClick()
        Assert.Equal(thisMonday, CDate(montag))
        datex = Wednesday
        Raise(planner, "OnKeyDown", New Forms.KeyEventArgs(Forms.Keys.Enter))
        Assert.Equal(thisMonday, CDate(montag))
    End Sub

    <Fact>
    Public Sub DatePanelJumpsToThePickedWeek()
        Seed("Fair", #3/3/2027 10:00:00 AM#, #3/3/2027 11:00:00 AM#)
        planner = Start()
        ' Button4 opens the date panel. Picking 3 March 2027 closes the panel and moves to the
        ' week of Monday 1 March, where the Fair lands on Wednesday's pane ListBox4.
        planner.Button4.PerformClick()
        Assert.True(planner.Panel1.Visible)
        ' OnDateSelected is raised with a one-day range, as the calendar would raise it on a pick.
        Raise(planner.MonthCalendar1, "OnDateSelected", New Forms.DateRangeEventArgs(#3/3/2027#, #3/3/2027#))
        Assert.False(planner.Panel1.Visible)
        Assert.Equal(#3/1/2027#, CDate(montag))
        Assert.Equal({"10:00 Fair"}, Entries(planner.ListBox4))
    End Sub

    <Fact>
    Public Sub SundayAsFirstDayShiftsThePanes()
        ' With first set in color.ini, weeks start on Sunday: 16 December belongs to Sunday 13 to
        ' Saturday 19, with ListBox2 as Sunday and ListBox8 as Saturday.
        WriteSettings(first:=True)
        Seed("Brunch", #12/13/2026 10:00:00 AM#, #12/13/2026 11:00:00 AM#)
        Seed("Party", #12/19/2026 8:00:00 PM#, #12/19/2026 11:00:00 PM#)
        planner = Start()
        Assert.Equal(#12/13/2026#, CDate(montag))
        Assert.Equal({"10:00 Brunch"}, Entries(planner.ListBox2))
        Assert.Equal({"20:00 Party"}, Entries(planner.ListBox8))
        Assert.Equal("Su 13", planner.Label2.Text)
        ' Eight weeks forward and back again must land on a Sunday at every step, across the new
        ' year.
        For i = 1 To 8
            planner.Button1.PerformClick()
            Assert.Equal(#12/13/2026#.AddDays(7 * i), CDate(montag))
        Next
        For i = 7 To 0 Step -1
            planner.Button3.PerformClick()
            Assert.Equal(#12/13/2026#.AddDays(7 * i), CDate(montag))
        Next
        ' Picking Sunday 17 January 2027 makes that same day the week's first day.
        Raise(planner.MonthCalendar1, "OnDateSelected", New Forms.DateRangeEventArgs(#1/17/2027#, #1/17/2027#))
        Assert.Equal(#1/17/2027#, CDate(montag))
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndReadBackAtTheNextStart()
        planner = Start()
        ' MenuItem27 opens the settings panel, and Button11 saves the settings and closes it.
        planner.MenuItem27.PerformClick()
        Assert.True(planner.Panel4.Visible)
        planner.CheckBox2.Checked = True
        planner.CheckBox8.Checked = True
        planner.TextBox1.Text = "09:30"
        planner.Button11.PerformClick()
        Assert.False(planner.Panel4.Visible)
        Assert.True(planner.Timer1.Enabled)
        Dim saved = File.ReadAllLines(Path.Combine(Folder, "color.ini"))
        ' In color.ini, index 6 holds first, index 11 the start time zv, and index 17 the value
        ' WriteSettings calls flash.
        Assert.Equal({"True", "09:30", "True"}, {saved(6), saved(11), saved(17)})
        Finish(planner)
        ' first and zv are cleared between the two starts, so the second start is seen reading
        ' them back from color.ini rather than keeping the old values.
        first = False : zv = ""
        planner = Start()
        Assert.True(planner.CheckBox2.Checked)
        Assert.Equal("09:30", planner.TextBox1.Text)
        Assert.True(first)
    End Sub

    <Fact>
    Public Sub ColoursPanelSetsUniformOrDailyColours()
        planner = Start()
        planner.MenuItem37.PerformClick()
        Assert.True(planner.Panel8.Visible)
        ' color.dat holds one red, green, blue triple per three lines, the first triple going with
        ' ListBox2; only that pane turns red, and ListBox3 stays white.
        planner.farbei(Color.Red, 1)
        planner.Button9.PerformClick()
        Assert.Equal({"255", "0", "0"}, File.ReadAllLines(Path.Combine(Folder, "color.dat")).Take(3))
        Assert.Equal(Color.Red.ToArgb(), planner.ListBox2.BackColor.ToArgb())
        Assert.Equal(Color.White.ToArgb(), planner.ListBox3.BackColor.ToArgb())
        ' A cancelled colour dialog keeps the colour, whatever the dialog held from before. Modal
        ' answers Mono's dialog window only the first time it shows, so the second is a new one's.
        planner.MenuItem37.PerformClick()
        planner.ColorDialog1.Color = Color.Green
        ' Modal answers the colour dialog with Cancel, and the second triple in color.dat stays
        ' white although ColorDialog1 was preset to green.
        Modal(Sub() planner.Button20.PerformClick(), Function(window) Forms.DialogResult.Cancel)
        Assert.Equal({"255", "255", "255"}, File.ReadAllLines(Path.Combine(Folder, "color.dat")).Skip(3).Take(3))
        Finish(planner)
        planner = Start()
        planner.MenuItem37.PerformClick()
        planner.ColorDialog1.Color = Color.Green
        ' After the Button17 dialog is cancelled, ffh still holds white rather than the green
        ' preset in the dialog.
        Modal(Sub() planner.Button17.PerformClick(), Function(window) Forms.DialogResult.Cancel)
        Assert.Equal(Color.White.ToArgb(), ffh.ToArgb())
        ' With ffh set to yellow and RadioButton1 checked, Button9 applies ffh to the panes as one
        ' colour; the first, second and last panes are checked.
        ffh = Color.Yellow
        planner.MenuItem37.PerformClick()
        planner.RadioButton1.Checked = True
        planner.Button9.PerformClick()
        For Each pane In {planner.ListBox1, planner.ListBox2, planner.ListBox8}
            Assert.Equal(Color.Yellow.ToArgb(), pane.BackColor.ToArgb())
        Next
    End Sub

    <Fact>
    Public Sub FontSizeMenuSetsThePanesFont()
        planner = Start()
        ' MenuItem35 sets the panes to 10 points, checks itself, unchecks MenuItem28, and saves 10
        ' at index 16 of color.ini, where WriteSettings had written 7.
        planner.MenuItem35.PerformClick()
        Assert.Equal(10, planner.ListBox5.Font.Size)
        Assert.True(planner.MenuItem35.Checked)
        Assert.False(planner.MenuItem28.Checked)
        Assert.Equal("10", File.ReadAllLines(Path.Combine(Folder, "color.ini"))(16))
    End Sub

    <Fact>
    Public Sub RefreshByMenuOrRegistryRereadsTheWeek()
        planner = Start()
        ' Seeded after the start, so only the MenuItem19 refresh can bring it into the week.
        Seed("Late", #12/16/2026 6:00:00 PM#, #12/16/2026 7:00:00 PM#)
        planner.MenuItem19.PerformClick()
        Assert.Equal({"18:00 Late"}, Entries(planner.ListBox4))
        Seed("Later", #12/16/2026 8:00:00 PM#, #12/16/2026 9:00:00 PM#)
        ' Setting Refresh to 1 under the WeekPlanner key asks the running window to reread the
        ' week. Pump keeps messages flowing so the window's timers can act on it.
        Using key = WeekPlannerKey()
            key.SetValue("Refresh", 1, Microsoft.Win32.RegistryValueKind.DWord)
        End Using
        ' Pump returns once both entries show, or after its 3 second limit, so a slow reread fails
        ' the assertion rather than hanging the test.
        Pump(Function() planner.ListBox4.Items.Count = 2)
        Assert.Equal({"18:00 Late", "20:00 Later"}, Entries(planner.ListBox4))
        Using key = WeekPlannerKey()
            ' The window sets Refresh back to 0 once it has reread the week.
            Assert.Equal(0, key.GetValue("Refresh"))
            ' Datum together with Jahrx set to 1 moves the window to the week of 3 March 2027,
            ' that is Monday 1 March, after which Jahrx reads 0 again.
            key.SetValue("Datum", #3/3/2027#.ToString())
            key.SetValue("Jahrx", 1, Microsoft.Win32.RegistryValueKind.DWord)
        End Using
        Pump(Function() CDate(montag) = #3/1/2027#)
        Assert.Equal(#3/1/2027#, CDate(montag))
        Using key = WeekPlannerKey()
            Assert.Equal(0, key.GetValue("Jahrx"))
        End Using
    End Sub

    <Fact>
    Public Sub CategoryPanelListsCategoriesAndFiltersTheWeek()
        Dim o As New OutlookApplication
        ' Work is used twice, so the category list is seen without duplicates and sorted, after
        ' the *.* entry.
        For Each c In {"Work", "Home", "Work"}
            Dim a = o.CreateAppointment()
            a.Subject = c & " task" : a.Categories = c
            a.Start = #12/16/2026 9:00:00 AM# : a.End = #12/16/2026 10:00:00 AM#
            a.Save()
        Next
        planner = Start()
        planner.MenuItem14.PerformClick()
        Assert.True(planner.Panel7.Visible)
        planner.Button14.PerformClick()
        Assert.Equal({"*.*", "Home", "Work"}, planner.ComboBox4.Items.Cast(Of String))
        ' Choosing Home and pressing Button12 filters the week down to the entries of that
        ' category.
        planner.ComboBox4.Text = "Home"
        planner.Button12.PerformClick()
        Assert.Equal({"09:00 Home task"}, Entries(planner.ListBox4))
        ' Deleting the only Home entry and listing again shows that the categories are read from
        ' the store anew.
        Appointments().Single(Function(a) a.Categories = "Home").Delete()
        planner.MenuItem14.PerformClick()
        planner.Button14.PerformClick()
        Assert.Equal({"*.*", "Work"}, planner.ComboBox4.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub AlarmsAreListedAndShownInTheWeek()
        ' Two alarms are written under the Clock key for the window to list; the whole key tree is
        ' deleted in Finally so that other tests see no alarms.
        Using clock = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Clock\0")
            clock.SetValue("AlarmTime", New Byte() {5, 1}, Microsoft.Win32.RegistryValueKind.Binary)
            clock.SetValue("AlarmFlags", New Byte() {1}, Microsoft.Win32.RegistryValueKind.Binary)
            clock.SetValue("AlarmDays", New Byte() {5}, Microsoft.Win32.RegistryValueKind.Binary)
            clock.SetValue("AlarmText", "Wake")
        End Using
        Using clock = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Clock\1")
            clock.SetValue("AlarmTime", New Byte() {&H2D, 5}, Microsoft.Win32.RegistryValueKind.Binary)
            clock.SetValue("AlarmFlags", New Byte() {1}, Microsoft.Win32.RegistryValueKind.Binary)
            clock.SetValue("AlarmDays", New Byte() {1}, Microsoft.Win32.RegistryValueKind.Binary)
            clock.SetValue("AlarmText", "Sleep")
        End Using
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is fixed to en-US for the expected strings and is restored in Finally.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            planner = Start()
            planner.MenuItem15.PerformClick()
            Assert.Equal({klingel & " #1 04:21 Mo We ", klingel & " #2 22:05 Mo "}, planner.ListBox10.Items.Cast(Of String))
            ' With CheckBox6 checked, Button15 puts the alarms into the week's panes: alarm 1 on
            ' Monday and Wednesday, alarm 2 on Monday, and Tuesday stays empty.
            planner.CheckBox6.Checked = True
            planner.Button15.PerformClick()
            Assert.Contains("04:21 Alarm#1 (" & klingel & " Wake)", Entries(planner.ListBox2))
            Assert.Contains("22:05 Alarm#2 (" & klingel & " Sleep)", Entries(planner.ListBox2))
            Assert.Contains("04:21 Alarm#1 (" & klingel & " Wake)", Entries(planner.ListBox4))
            Assert.Empty(planner.ListBox3.Items)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Microsoft\Clock")
        End Try
    End Sub

    <Fact>
    Public Sub StatusLineCountsTheEntriesAndBatteryLineShowsTheLevel()
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        Seed("Lunch", #12/20/2026 12:00:00 PM#, #12/20/2026 1:00:00 PM#)
        planner = Start()
        bxx = 9
        ' Pump waits until Label9 is filled; it then counts the Tuesday and Sunday entries, and
        ' Label11 starts with BatteryLife1's percent.
        Pump(Function() planner.Label9.Text <> "")
        Assert.Equal("2 Entries this week", planner.Label9.Text)
        Assert.StartsWith("Battery: " & planner.BatteryLife1.BatteryLifePercent & "% ", planner.Label11.Text)
    End Sub

    <Fact>
    Public Sub TextsFollowTheDeviceLanguage()
        planner = Start()
        ' Under the default locale Sprache is 1 and the texts are English.
        Assert.Equal(1, Sprache)
        Assert.Equal("File", planner.MenuItem1.Text)
        Assert.Equal("Sunday as first day", planner.CheckBox2.Text)
        Assert.Equal("Tu:", planner.Label26.Text)
        Finish(planner)
        ' With LC_ALL set to de_DE.UTF-8 at start, Sprache is 0, the texts are German, and Label3
        ' reads Di 15 for Tuesday 15 December.
        Environment.SetEnvironmentVariable("LC_ALL", "de_DE.UTF-8")
        Try
            planner = Start()
        Finally
            ' LC_ALL goes back to C in Finally, so later tests start in the default locale even if
            ' Start throws.
            Environment.SetEnvironmentVariable("LC_ALL", "C")
        End Try
        Assert.Equal(0, Sprache)
        Assert.Equal("Datei", planner.MenuItem1.Text)
        Assert.Equal("Sonntag als 1. Tag", planner.CheckBox2.Text)
        Assert.Equal("Di:", planner.Label26.Text)
        Assert.Equal("Di 15", planner.Label3.Text)
    End Sub

    <Fact>
    Public Sub TapOnTheBatteryBarSpeaksAndKeepsTheBatteryLine()
        planner = Start()
        ' Raise calls BatteryLife1's protected OnClick as a tap would, and afterwards the battery
        ' line must still start with the percent.
        Raise(planner.BatteryLife1, "OnClick", EventArgs.Empty)
        Assert.StartsWith("Battery: " & planner.BatteryLife1.BatteryLifePercent & "% ", planner.Label11.Text)
    End Sub
End Class
