Imports Forms = System.Windows.Forms

''' <summary>WeekPlanner: the pane context menu, the notes field, the day view and the help menu.</summary>
<Collection("WeekPlanner")>
Public Class PaneTests
    Implements IDisposable

    ''' <summary>
    ''' The planner is held in a field so Dispose can finish it even when a test stops halfway; each
    ''' test sets it through Start.
    ''' </summary>
    Private planner As Form1
    ''' <summary>
    ''' Each instance gets a fresh store. The constructor's settings give 09:00 and 11:30 as the
    ''' times that New uses.
    ''' </summary>
    Private ReadOnly store As String = FreshStore()

    Public Sub New()
        WriteSettings(zv:="09:00", zb:="11:30")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Finish(planner)
    End Sub

    ''' <summary>
    ''' Opens the context menu on a pane with the pointer on an entry (or, for -1, below them), as a
    ''' right-click does, closes it and clicks its item.
    ''' </summary>
    Private Function Menu(pane As Forms.ListBox, entry As Integer, item As Integer) As String
        ' The point sits 5 pixels into the entry's rectangle; for -1 it sits 2 pixels above the
        ' bottom of the client area, below any entries.
        Dim at = If(entry >= 0, pane.GetItemRectangle(entry).Location + New Size(5, 5), New Point(5, pane.ClientSize.Height - 2))
        ' The screen cursor is placed on the same point a right-click would leave it.
        Forms.Cursor.Position = pane.PointToScreen(at)
        ' ContextMenu.Show does not return while the menu is open, so a delayed task hides it
        ' through the pane's own thread after 200 ms. Only then does Show return and the item get
        ' clicked.
        Threading.Tasks.Task.Delay(200).ContinueWith(Sub(t) pane.BeginInvoke(New Action(Sub() Raise(CM, "Hide"))))
        CM.Show(pane, at)
        Return Output(Sub() CM.MenuItems(item).PerformClick())
    End Function

    ''' <summary>
    ''' Every dialog raised while the action runs is closed with the same result.
    ''' </summary>
    Private Function Answer(result As Forms.DialogResult) As Func(Of Forms.Form, Forms.DialogResult)
        Return Function(window) result
    End Function

    <Fact>
    Public Sub NewMakesAnEntryOnThePanesDayOrTheWholeWeek()
        planner = Start()
        ' The week starts on Monday, December 14, so ListBox5 is Thursday the 17th. New on its
        ' empty part takes 9:00 to 11:30 from the settings.
        Dim shown = Menu(planner.ListBox5, -1, 0)
        Dim made = Assert.Single(Appointments())
        Assert.Equal("New...", made.Subject)
        Assert.Equal(#12/17/2026 9:00:00 AM#, made.Start)
        Assert.Equal(#12/17/2026 11:30:00 AM#, made.End)
        Assert.Contains("Appointment " & made.Oid & ": New...", shown)
        Assert.Equal({"09:00 New..."}, Entries(planner.ListBox5))
        ' ListBox1 stands for the whole week, so its New spans Monday 9:00 to Sunday 11:30.
        Menu(planner.ListBox1, -1, 0)
        Dim week = Appointments().Single(Function(a) a.Oid <> made.Oid)
        Assert.Equal(#12/14/2026 9:00:00 AM#, week.Start)
        Assert.Equal(#12/20/2026 11:30:00 AM#, week.End)
    End Sub

    <Fact>
    Public Sub OpenDisplaysTheEntryAndAsksToReread()
        Dim oid = Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        planner = Start()
        Dim shown = ""
        ' Item 1 is Open. Modal returns the titles of the dialogs it closed, and "Outlookdata..."
        ' is the reread question, answered No.
        Dim asked = Modal(Sub() shown = Menu(planner.ListBox3, 0, 1), Answer(Forms.DialogResult.No))
        Assert.StartsWith("Appointment " & oid & ": Dentist", shown)
        Assert.Equal({"Outlookdata..."}, asked)
    End Sub

    <Fact>
    Public Sub DeleteRemovesAnEntryAndAsksAgainForASeries()
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        ' The weekly series starts on Tuesday, November 3, 2026, so it also falls on Tuesday,
        ' December 15, beside the Dentist.
        SeedSeries("Team", #11/3/2026 2:00:00 PM#, RecurrenceType.olRecursWeekly)
        planner = Start()
        ' Answering No to Delete leaves both entries. The Dentist's row is then looked up, so the
        ' order of the two rows does not matter.
        Assert.Equal({"Delete..."}, Modal(Sub() Menu(planner.ListBox3, 0, 2), Answer(Forms.DialogResult.No)))
        Assert.Equal(2, Appointments().Count)
        Dim dentist = Array.IndexOf(Entries(planner.ListBox3), "09:00 Dentist")
        Assert.Equal({"Delete..."}, Modal(Sub() Menu(planner.ListBox3, dentist, 2), Answer(Forms.DialogResult.Yes)))
        Assert.Equal({"Team"}, Appointments().Select(Function(a) a.Subject))
        ' The remaining series row carries the recurrence mark (≈).
        Assert.Equal({"14:00 Team (≈)"}, Entries(planner.ListBox3))
        ' A series entry asks twice, Delete and then Serial delete; Yes to both removes the whole
        ' series.
        Assert.Equal({"Delete...", "Serial delete..."}, Modal(Sub() Menu(planner.ListBox3, 0, 2), Answer(Forms.DialogResult.Yes)))
        Assert.Empty(Appointments())
        Assert.Empty(planner.ListBox3.Items)
    End Sub

    <Fact>
    Public Sub DoneMarkTogglesInThePaneAndTheStoredSubject()
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        planner = Start()
        ' Item 3 adds the done mark √ to both the pane row and the stored subject; a second click
        ' removes it from both.
        Menu(planner.ListBox3, 0, 3)
        Assert.Equal({"√ 09:00 Dentist"}, Entries(planner.ListBox3))
        Assert.Equal("√ Dentist", Appointments().Single().Subject)
        Menu(planner.ListBox3, 0, 3)
        Assert.Equal({"09:00 Dentist"}, Entries(planner.ListBox3))
        Assert.Equal("Dentist", Appointments().Single().Subject)
    End Sub

    <Fact>
    Public Sub SendByInfraredBeamsTheEntry()
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        planner = Start()
        ' Item 5 beams the entry into infrared.xml beside the store.
        Menu(planner.ListBox3, 0, 5)
        Assert.Contains("Subject=""Dentist""", File.ReadAllText(Path.Combine(Path.GetDirectoryName(store), "infrared.xml")))
    End Sub

    <Fact>
    Public Sub CopyKeepsAndCutMovesTheEntryToThePastedDay()
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        planner = Start()
        ' Item 8 is Copy, 9 is Paste and 7 is Cut. A copy pasted on Thursday keeps its one hour
        ' and its time, giving 9:00 to 10:00 on December 17.
        Menu(planner.ListBox3, 0, 8)
        Menu(planner.ListBox5, -1, 9)
        Assert.Equal({"09:00 Dentist"}, Entries(planner.ListBox3))
        Assert.Equal({"09:00 Dentist"}, Entries(planner.ListBox5))
        Assert.Contains(Appointments(), Function(a) a.Start = #12/17/2026 9:00:00 AM# AndAlso a.End = #12/17/2026 10:00:00 AM#)
        ' Cutting the Thursday copy and pasting it on Friday, ListBox6, moves it to December 18,
        ' leaving the Tuesday original.
        Menu(planner.ListBox5, 0, 7)
        Menu(planner.ListBox6, -1, 9)
        Assert.Empty(planner.ListBox5.Items)
        Assert.Equal({"09:00 Dentist"}, Entries(planner.ListBox6))
        Assert.Equal({#12/15/2026 9:00:00 AM#, #12/18/2026 9:00:00 AM#}, Appointments().Select(Function(a) a.Start).OrderBy(Function(d) d))
        ' The store is held elsewhere while the copy is saved, so the save gives up after 10
        ' seconds; the cut entry stays.
        Menu(planner.ListBox6, 0, 7)
        ' FileShare.Read lets others read the store but not write it; the lock is released after
        ' 15000 ms.
        Dim held As New FileStream(store, FileMode.Open, FileAccess.Read, FileShare.Read)
        Threading.Tasks.Task.Delay(15000).ContinueWith(Sub(t) held.Dispose())
        Menu(planner.ListBox7, -1, 9)
        ' Saturday, ListBox7, gets nothing, and the two starts are unchanged.
        Assert.Equal({#12/15/2026 9:00:00 AM#, #12/18/2026 9:00:00 AM#}, Appointments().Select(Function(a) a.Start).OrderBy(Function(d) d))
    End Sub

    <Fact>
    Public Sub NotesFieldShowsAndSavesTheBodyOfTheCopiedEntry()
        ' The entry is built by hand so that it has a Body.
        Dim o As New OutlookApplication
        Dim a = o.CreateAppointment()
        a.Subject = "Dentist" : a.Body = "bring card"
        a.Start = #12/15/2026 9:00:00 AM# : a.End = #12/15/2026 10:00:00 AM#
        a.Save()
        planner = Start()
        Menu(planner.ListBox3, 0, 8)
        ' MenuItem11 opens the notes panel for the copied entry. Button27 saves the text into its
        ' Body, and Button26 hides the panel.
        planner.MenuItem11.PerformClick()
        Assert.True(planner.Panel12.Visible)
        Assert.Equal("bring card", planner.TextBox3.Text)
        planner.TextBox3.Text = "bring card and cash"
        planner.Button27.PerformClick()
        Assert.Equal("bring card and cash", Appointments().Single().Body)
        planner.Button26.PerformClick()
        Assert.False(planner.Panel12.Visible)
    End Sub

    <Fact>
    Public Sub DayViewFromThePaneAndTheToolbarShowsTheDayAndGivesTheWeekBack()
        Seed("Trip", #12/14/2026#, #12/17/2026#)
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        planner = Start()
        Dim rows As String() = Nothing
        Dim icons As Integer() = Nothing
        ' The handler waits 500 ms for the day view to fill, records each row as "time|subject"
        ' with its image index, and closes it with Cancel.
        Dim read = Function(window As Forms.Form) As Forms.DialogResult
                       Pump(milliseconds:=500)
                       Dim list = DirectCast(window, Form2).ListView1
                       rows = list.Items.Cast(Of Forms.ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToArray()
                       icons = list.Items.Cast(Of Forms.ListViewItem).Select(Function(i) i.ImageIndex).ToArray()
                       Return Forms.DialogResult.Cancel
                   End Function
        ' Item 11 on the empty part of Tuesday opens the Day View for December 15 and sets datex
        ' to that day.
        Assert.Equal({"Day View"}, Modal(Sub() Menu(planner.ListBox3, -1, 11), read))
        ' The multi-day Trip shows the first five characters of its start and end dates; the
        ' Dentist shows its times.
        Assert.Equal({CStr(#12/14/2026#).Substring(0, 5) & "-" & CStr(#12/17/2026#).Substring(0, 5) & "|Trip", "09:00-10:00|Dentist"}, rows)
        ' Image 6 marks the multi-day entry and image 5 the timed one.
        Assert.Equal({6, 5}, icons)
        Assert.Equal(#12/15/2026#, datex)
        ' Focus on ListBox2, the Monday pane, makes the toolbar's day view open Monday, where only
        ' Trip shows.
        Raise(planner.ListBox2, "OnGotFocus", EventArgs.Empty)
        Modal(Sub() Raise(planner.ToolBar1, "OnButtonClick", New Forms.ToolBarButtonClickEventArgs(planner.ToolBarButton1)), read)
        Assert.Equal("Trip", rows.Single().Split("|"c)(1))
    End Sub

    <Fact>
    Public Sub DayViewStepsDaysRefreshesAndHasItsOwnNewOpenAndDelete()
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        Dim lunch = Seed("Lunch", #12/16/2026 12:00:00 PM#, #12/16/2026 1:00:00 PM#)
        Dim birthday = New OutlookApplication().CreateAppointment()
        birthday.Subject = "Birthday" : birthday.AllDayEvent = True
        birthday.Start = #12/15/2026# : birthday.End = #12/16/2026#
        birthday.Save()
        planner = Start()
        datex = #12/15/2026#
        Dim day As New Form2
        Try
            day.Show()
            ' The view is used only once Power reports True.
            Pump(Function() Power = True)
            Dim subjects = Function() day.ListView1.Items.Cast(Of Forms.ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
            ' The all-day Birthday is listed before the Dentist.
            Assert.Equal({"Birthday", "Dentist"}, subjects())
            ' Button2 steps one day forward and Button1 one day back, each time moving the picker
            ' and the rows with it.
            day.Button2.PerformClick()
            Assert.Equal({"Lunch"}, subjects())
            Assert.Equal(#12/16/2026#, day.DateTimePicker1.Value.Date)
            day.Button1.PerformClick()
            Assert.Equal({"Birthday", "Dentist"}, subjects())
            ' A click on the picker's arrow drops its calendar down (Mono's own, in its field
            ' month_calendar); a click on a day changes the date and selects it.
            Raise(day.DateTimePicker1, "OnMouseDown", New Forms.MouseEventArgs(Forms.MouseButtons.Left, 1, day.DateTimePicker1.Width - 5, 5, 0))
            ' The calendar is read from the picker's non-public field month_calendar.
            Dim calendar = DirectCast(GetType(Forms.DateTimePicker).GetField("month_calendar", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(day.DateTimePicker1), Forms.MonthCalendar)
            Assert.True(calendar.Visible)
            calendar.SetDate(#12/16/2026#)
            Raise(calendar, "OnDateSelected", New Forms.DateRangeEventArgs(#12/16/2026#, #12/16/2026#))
            Assert.Equal({"Lunch"}, subjects())
            Seed("Tea", #12/16/2026 4:00:00 PM#, #12/16/2026 5:00:00 PM#)
            ' MenuItem2 rereads the store, so Tea, seeded after the view filled, appears.
            day.MenuItem2.PerformClick()
            Assert.Equal({"Lunch", "Tea"}, subjects())
            day.ListView1.Items(0).Selected = True
            ' On the selected row, context item 1 opens the entry and item 2 deletes it; item 0
            ' makes New... at 9:00 on the view's date, December 16.
            Assert.StartsWith("Appointment " & lunch & ": Lunch", Output(Sub() day.ListView1.ContextMenu.MenuItems(1).PerformClick()))
            Modal(Sub() day.ListView1.ContextMenu.MenuItems(2).PerformClick(), Answer(Forms.DialogResult.Yes))
            Assert.Equal({"Tea"}, subjects())
            Assert.DoesNotContain(Appointments(), Function(a) a.Subject = "Lunch")
            Dim shown = Output(Sub() day.ListView1.ContextMenu.MenuItems(0).PerformClick())
            Assert.Contains(": New...", shown)
            Assert.Contains(Appointments(), Function(a) a.Subject = "New..." AndAlso a.Start = #12/16/2026 9:00:00 AM#)
            day.MenuItem1.PerformClick()
            ' Even though the view moved to December 16, datex is expected to read December 15
            ' after MenuItem1.
            Assert.Equal(#12/15/2026#, datex)
        Finally
            day.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub HelpMenuShowsTheLegendWritesTheInfoAndExitCloses()
        planner = Start()
        ' MenuItem16 opens the legend, whose text lists the erledigt and wieder marks.
        planner.MenuItem16.PerformClick()
        Dim legend = Forms.Application.OpenForms.OfType(Of Form5).Single()
        Assert.Equal("Legend", legend.Text)
        Assert.Contains(erledigt & " Done", legend.Label1.Text)
        Assert.Contains(wieder & " Recurring", legend.Label1.Text)
        legend.Dispose()
        ' MenuItem5 writes About.ini: the product line, then the version and the creation date of
        ' weekplanner.exe in short form.
        planner.MenuItem5.PerformClick()
        Dim about = File.ReadAllLines(Path.Combine(Folder, "About.ini"))
        Assert.Equal("Week Planner.Net [Full]", about(0))
        Assert.Equal("3.8 Time: " & File.GetCreationTime(Path.Combine(Folder, "weekplanner.exe")).ToShortDateString(), about(1))
        ' MenuItem2 closes the planner.
        planner.MenuItem2.PerformClick()
        Assert.True(planner.IsDisposed)
    End Sub
End Class
