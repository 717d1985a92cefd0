''' <summary>The year view jahrx.exe, through the form Jahrx as its start builds it.</summary>
<Collection("WeekPlanner")>
Public Class JahrxTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own shown Jahrx form and
    ''' disposes it afterwards.
    ''' </summary>
    Private ReadOnly year As New Jahrx.Jahrx

    Public Sub New()
        year.Show()
        ' The short pump lets the form finish layout before any test reads sizes.
        Pump(milliseconds:=100)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        year.Dispose()
    End Sub

    <Fact>
    Public Sub MonthsGridIsSizedByTheWindowShape()
        ' Each shape is window width and height, then the expected columns and rows of months; for
        ' example, 300×200 gives 2×2, while 500×700 gives 3×4.
        For Each shape In {({300, 200, 2, 2}), ({500, 300, 4, 3}), ({200, 300, 2, 3}), ({500, 700, 3, 4}), ({300, 300, 2, 1}), ({500, 500, 3, 3})}
            year.Size = New Size(shape(0), shape(1))
            Pump(milliseconds:=50)
            Assert.Equal(New Size(shape(2), shape(3)), year.OutlookMonthCalendar1.CalendarDimensions)
            Dim months = year.OutlookMonthCalendar1.Controls.OfType(Of System.Windows.Forms.MonthCalendar).Single()
            ' The inner MonthCalendar must be at least columns × one month's width wide and rows ×
            ' one month's height high, so that every month fits.
            Assert.True(months.Width >= shape(2) * months.SingleMonthSize.Width AndAlso months.Height >= shape(3) * months.SingleMonthSize.Height)
            Assert.Equal(New Date(Today.Year, 1, 1), year.OutlookMonthCalendar1.Value)
        Next
    End Sub

    <Fact>
    Public Sub TextsFollowTheDeviceLanguage()
        ' Under LC_ALL=C the device language is 1, which gives the English texts.
        Assert.Equal(1, Jahrx.symeno.Sprache)
        Assert.Equal("Year View", year.Text)
        Assert.Equal("Go to", year.MenuItem1.Text)
        Assert.Equal("Today:", year.OutlookMonthCalendar1.TodayText)
        Environment.SetEnvironmentVariable("LC_ALL", "de_DE.UTF-8")
        Using german As New Jahrx.Jahrx
            german.Show()
            ' LC_ALL is set back to C before the German texts are checked, so the form must keep
            ' the language it was built with.
            Environment.SetEnvironmentVariable("LC_ALL", "C")
            Assert.Equal("Jahresansicht", german.Text)
            Assert.Equal("Gehe zu", german.MenuItem1.Text)
            Assert.Equal("Heute:", german.OutlookMonthCalendar1.TodayText)
        End Using
    End Sub

    <Fact>
    Public Sub ClickOnADayPutsTheDateIntoTodayText()
        year.OutlookMonthCalendar1.Value = #3/3/2027#
        ' After the simulated click, TodayText is expected to show the calendar's value as CStr
        ' formats it in the current culture.
        Raise(year.OutlookMonthCalendar1, "OnClick", EventArgs.Empty)
        Assert.Equal(CStr(#3/3/2027#), year.OutlookMonthCalendar1.TodayText)
    End Sub

    <Fact>
    Public Sub GoToBringsARunningWeekPlannerToThatWeek()
        FreshStore()
        WriteSettings()
        ' Wednesday, March 3, 2027 falls in the week whose Monday is March 1. That week is where
        ' the running planner is expected to move after Go to.
        Seed("Fair", #3/3/2027 10:00:00 AM#, #3/3/2027 11:00:00 AM#)
        Dim planner = Start()
        Try
            year.OutlookMonthCalendar1.Value = #3/3/2027#
            ' Go to closes the year view and stores the date in the Datum registry value, which
            ' the running planner picks up.
            year.MenuItem1.PerformClick()
            Assert.True(year.IsDisposed)
            Using key = WeekPlannerKey()
                Assert.Equal(CStr(#3/3/2027#), key.GetValue("Datum"))
            End Using
            Pump(Function() CDate(montag) = #3/1/2027#)
            ' ListBox4 is the Wednesday pane, in the same pane order PaneTests uses: ListBox3 for
            ' Tuesday and ListBox5 for Thursday.
            Assert.Equal({"10:00 Fair"}, Entries(planner.ListBox4))
        Finally
            Finish(planner)
        End Try
    End Sub

    <Fact>
    Public Sub TestIconMarksTheSixthToTheTwentyFifthOfJuly2006()
        year.testicon()
        Dim cells = year.OutlookMonthCalendar1.CustomBoldedDates
        ' testicon marks 20 days from July 6 to July 25, 2006: the first 10 carry an image whose
        ' pixel at (5,5) is purple, the next 6 are yellow, and the last 4 are tomato.
        Assert.Equal(Enumerable.Range(6, 20).Select(Function(d) New Date(2006, 7, d)), cells.Select(Function(c) c.Date))
        Assert.All(cells.Take(10), Sub(c) Assert.NotNull(c.Image))
        Assert.Equal(Color.Purple.ToArgb(), DirectCast(cells(0).Image, Bitmap).GetPixel(5, 5).ToArgb())
        Assert.All(cells.Skip(10).Take(6), Sub(c) Assert.Equal(Color.Yellow, c.BackColor))
        Assert.All(cells.Skip(16), Sub(c) Assert.Equal(Color.Tomato, c.BackColor))
    End Sub
End Class
