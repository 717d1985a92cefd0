' Shows a month-grid calendar for the current year, laid out according to the window's shape and
' width. Load and every resize call display, which sets the grid size, font and start date. On
' load, initsprache then swaps the captions to English. The menu handler writes the selected date
' and a flag into a registry key and closes the form. testicon separately marks twenty days with
' custom cells built from an image file.
Imports System.Resources
Imports Resco.Controls.OutlookMonthCalendar

Public Class Jahrx
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " allgemeine Einstellungen "

    ''' <summary>
    ''' display runs before initsprache, so the layout is in place before any captions change.
    ''' </summary>
    Private Sub Jahrx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        display()
        initsprache()
    End Sub

#End Region

#Region " Icon "


    Public Sub testicon()
        ' Any failing step is skipped and the rest still runs; for example, a missing image file
        ' leaves neupunkt empty and PictureBox1 without an image.
        On Error Resume Next

        Dim neupunkt As Bitmap
        Dim pen As New Pen(Color.Violet)
        Dim farbe As New System.Drawing.SolidBrush(Color.Purple)

        symeno.Pfad = symeno.apath()


        ' The name is joined by plain concatenation, so Pfad must already end with a path
        ' separator.
        Dim dateiname As String = symeno.Pfad & "punkt.gif"

        ' Wrapping the loaded bitmap in a new Bitmap gives a separate image to draw on instead of
        ' the one read from the file.
        neupunkt = New Bitmap(New Bitmap(dateiname))


        ' The picture box holds the same bitmap that is drawn on below, so it shows the line and
        ' the dot.
        PictureBox1.Image = neupunkt


        Dim g As Graphics = Graphics.FromImage(neupunkt)


        ' topleft topright bottom right
        g.DrawLine(pen, 0, 0, 22, 17)

        g.FillEllipse(farbe, 3, 3, 5, 5)
        g.Dispose() : pen.Dispose() : farbe.Dispose()


        Dim n1, n2 As Object


        ' Days 1 to 10 after the start date get the image, and days 11 to 20 get yellow. Days 17
        ' to 20 are then turned tomato, and the date is appended to their tooltip a second time.
        For n1 = 1 To 20 Step 1

            n2 = DateAdd(DateInterval.Day, n1, DateSerial(2006, 7, 5))


            Dim odc As New Resco.Controls.DayCell(n2)

            If n1 <= 10 Then
                odc.Text = ""
                odc.Image = PictureBox1.Image
                odc.TooltipText = n1 & " " & n2
            Else
                odc.ForeColor = Color.Black
                odc.BackColor = Color.Yellow
                odc.TooltipText = n1 & " " & n2
            End If

            If n1 > 16 Then
                odc.BackColor = Color.Tomato
                odc.TooltipText = odc.TooltipText & ", " & n2
            End If

            Me.OutlookMonthCalendar1.CustomBoldedDates.Add(odc)

        Next

        ' Called once after the loop so the calendar applies all twenty added cells.
        Me.OutlookMonthCalendar1.UpdateBoldedDates()

    End Sub

#End Region

#Region " Sprachset "

    Public Sub initsprache()
        symeno.readSprache()

        ' A value of 0 keeps the designer's captions; any other value switches to English.
        If symeno.Sprache = 0 Then

        Else
            Me.Text = "Year View"
            Me.MenuItem1.Text = "Go to"
            Me.OutlookMonthCalendar1.TodayText = "Today:"
        End If

    End Sub

#End Region

#Region " Anzeige "

    Public Sub display()
        On Error Resume Next

        ' The width-to-height ratio picks the grid. For example, 240×320 gives 0.75, so the grid
        ' is 2 wide and 3 high, or 3 wide and 4 high with the small font once the width exceeds
        ' 400.
        Dim myRatio = Me.Width / Me.Height

        Me.OutlookMonthCalendar1.Width = Me.Width
        Me.OutlookMonthCalendar1.Height = Me.Height

        ' Held as Object, so the comparisons with 400 are late-bound.
        Dim a As Object = Me.Width

        Dim newDimensions As New Size

        Dim newFont = New Font("Tahoma", 4, FontStyle.Regular)

        If myRatio < 1 Then

            newDimensions.Height = 3
            newDimensions.Width = 2

            If a > 400 Then
                newDimensions.Height = 4
                newDimensions.Width = 3
                Me.OutlookMonthCalendar1.Font = newFont

                Me.OutlookMonthCalendar1.Value = DateSerial(Year(Now()), 1, 1)

            Else
                Me.OutlookMonthCalendar1.Value = DateSerial(Year(Now()), 1, 1)
            End If

            Me.OutlookMonthCalendar1.CalendarDimensions = newDimensions

        ElseIf myRatio > 1 Then
            newDimensions.Height = 2
            newDimensions.Width = 2

            If a > 400 Then
                newDimensions.Height = 3
                newDimensions.Width = 4
                Me.OutlookMonthCalendar1.Font = newFont
                Me.OutlookMonthCalendar1.Value = DateSerial(Year(Now()), 1, 1)

            Else
                Me.OutlookMonthCalendar1.Value = DateSerial(Year(Now()), 1, 1)
            End If

            Me.OutlookMonthCalendar1.CalendarDimensions = newDimensions


        ElseIf myRatio = 1 Then

            newDimensions.Height = 1
            newDimensions.Width = 2

            If a > 400 Then
                newDimensions.Height = 3
                newDimensions.Width = 3

                Me.OutlookMonthCalendar1.Font = newFont
                Me.OutlookMonthCalendar1.Value = DateSerial(Year(Now()), 1, 1)

            Else
                Me.OutlookMonthCalendar1.Value = DateSerial(Year(Now()), 1, 1)
            End If

            Me.OutlookMonthCalendar1.CalendarDimensions = newDimensions

        End If
        ' The small font is kept only where the calendar took it.
        If Me.OutlookMonthCalendar1.Font IsNot newFont Then newFont.Dispose()

    End Sub

    Private Sub Jahrx_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        display()
    End Sub

#End Region

#Region " Buttons  "

    Private Sub OutlookMonthCalendar1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutlookMonthCalendar1.Click

        ' The selected date is converted implicitly to text for the Today label.
        Me.OutlookMonthCalendar1.TodayText = Me.OutlookMonthCalendar1.Value

    End Sub

#End Region

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        On Error Resume Next

        ' The implicit date-to-string conversion follows the current culture's format.
        Dim datum As String = OutlookMonthCalendar1.Value

        Dim bkey As InTheHand.Win32.RegistryKey

        ' The key is opened writable. If it does not exist, the writes fail silently and the form
        ' still closes.
        bkey = InTheHand.Win32.Registry.LocalMachine.OpenSubKey("Software\Telvotra\WeekPlanner", True)

        bkey.SetValue("Datum", datum, InTheHand.Win32.RegistryValueKind.String)
        bkey.SetValue("Jahrx", 1)

        bkey.Close()

        Me.Close()
    End Sub


End Class
