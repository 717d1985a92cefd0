' Handles the week view's menus, toolbar, month-calendar panel and blink timers, and loads the
' view's settings and colours. A pasted or cut appointment is copied from the Pocket Outlook store
' into the selected day column, after which the view is rebuilt by calling cacheinit, dayX and
' readAll in that order. The selected column LF and the week's first day montag set the target
' day, and the navigation handlers set datex before calling readAll or opening the day dialog. The
' settings come from color.ini and the list colours from color.dat, both in the folder held by
' Pfad, which the screen-rotation handlers also use.
Imports Microsoft.WindowsCE.Forms
Imports OpenNETCF.Windows.Forms
Imports OpenNETCF.Drawing
Imports InTheHand.PocketOutlook

Partial Public Class Form1
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Pastes the appointment whose id is in oidx into the selected day column. The new item copies
  ''' the source's text and reminder fields and keeps its times of day, but gets new dates.
  ''' </summary>
  Private Sub cmenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    On Error Resume Next
    ' An empty oidx means nothing has been copied or cut yet, so there is nothing to paste.
    If oidx = "" Then Exit Sub
    Dim oa As New OutlookApplication
    Dim ap As Appointment = CType(oa.GetItemFromOid(oidx, ItemType.Appointment), Appointment)
    Dim df, dl As Object
    Dim starttimex, endtimex, xn, L As Object
    Dim nappointment As Appointment
    dl = 0

    ' df and dl are day offsets from montag for the new start and end dates. LF 2 to 8 give the
    ' same offset LF minus 2 for both, so LF = 4 puts the whole item on montag plus two days. LF 1
    ' stretches the item from montag to montag plus six days.
    If LF = 1 Then df = 0 : dl = 6 'end
    If LF = 2 Then df = 0 : dl = 0 'start
    If LF = 3 Then df = 1 : dl = 1
    If LF = 4 Then df = 2 : dl = 2
    If LF = 5 Then df = 3 : dl = 3
    If LF = 6 Then df = 4 : dl = 4
    If LF = 7 Then df = 5 : dl = 5
    If LF = 8 Then df = 6 : dl = 6
    ' Only the time of day is taken from the source. It is joined to the target date with a space,
    ' giving a date-and-time string that CDate parses back below.
    starttimex = FormatDateTime(ap.Start, DateFormat.LongTime) : endtimex = FormatDateTime(ap.End, DateFormat.LongTime)
    If starttimex <> "" Then starttimex = " " & starttimex
    If endtimex <> "" Then endtimex = " " & endtimex
    xn = FormatDateTime(DateAdd(DateInterval.Day, df, montag), DateFormat.ShortDate) & starttimex
    L = FormatDateTime(DateAdd(DateInterval.Day, dl, montag), DateFormat.ShortDate) & endtimex
    nappointment = oa.CreateAppointment
    nappointment.Subject = ap.Subject
    nappointment.Location = ap.Location
    nappointment.Body = ap.Body
    nappointment.ReminderSet = ap.ReminderSet
    nappointment.ReminderMinutesBeforeStart = ap.ReminderMinutesBeforeStart
    nappointment.ReminderOptions = ap.ReminderOptions
    nappointment.AllDayEvent = ap.AllDayEvent
    ' Under On Error Resume Next, a parse or save failure sets Err.Number without stopping. The
    ' check below relies on that to keep the source appointment when the copy fails.
    nappointment.Start = CDate(xn) : nappointment.End = CDate(L) : nappointment.Save()
    ' The source is deleted only after the new item is built and saved without an error. Clearing
    ' cut and oidx stops a second paste from deleting again.
    If cut = True And Err.Number = 0 Then
      ap.Delete()
      cut = False : oidx = ""
    End If
    nappointment.Dispose() : nappointment = Nothing
    ap.Dispose() : oa.Dispose()
    ap = Nothing : oa = Nothing
    ' Hides the soft input panel, then rebuilds the cache and day layout and reloads appointments
    ' so the pasted item shows.
    InputPanel1.Enabled = False : cacheinit() : dayX() : readAll()
  End Sub

  ''' <summary>
  ''' Opens the day dialog for the currently selected column, as toolbar image 0 does.
  ''' </summary>
  Private Sub cmenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    showday()
  End Sub

  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    ' Sizes the date-picker panel from the calendar's width plus a 16-pixel margin, then centres
    ' it on the form.
    Panel1.Height = MonthCalendar1.Width + 16
    Panel1.Left = (Me.Width - Panel1.Width) / 2
    Panel1.Top = (Me.Height - Panel1.Height) / 2 : Panel1.Visible = True
  End Sub

  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    Panel1.Visible = False
  End Sub

  Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
    ' On systems where VersionOS reports 2005 or later, this opens a control-panel page through
    ' ControlPanel. Older systems receive data over infrared through the Pocket Outlook
    ' application object.
    If VersionOS() >= 2005 Then
      ControlPanel(15, 0)
    Else
      Dim oa As New OutlookApplication : oa.ReceiveFromInfrared() : oa.Dispose()
    End If
  End Sub

  Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
    Me.Close()
  End Sub

  Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
    BeendenXP()
  End Sub

  Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
    Programminfo2()
  End Sub

  Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
    mailTorvirel()
  End Sub

  Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
    wwwTorvirel()
  End Sub

  ''' <summary>
  ''' Re-lays out the view after every size change, including screen rotation.
  ''' </summary>
  Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    display()
  End Sub

  ''' <summary>
  ''' Reads color.ini one line per setting in a fixed order. The order must match whatever writes
  ''' the file: six colour components, then the option flags, the text fields, the font size and the
  ''' colour mode. On Error Resume Next skips any line that fails instead of aborting the form.
  ''' </summary>
  Public Sub lesen()
    On Error Resume Next
    Pfad = apath()
    Dim sr As IO.StreamReader
    sr = IO.File.OpenText(Pfad & "color.ini")
    Dim ffrh, ffgh, ffbh, ffrv, ffgv, ffbv
    ffrh = sr.ReadLine() : ffgh = sr.ReadLine()
    ffbh = sr.ReadLine() : ffrv = sr.ReadLine()
    ffgv = sr.ReadLine() : ffbv = sr.ReadLine()
    first = sr.ReadLine() : ampm = sr.ReadLine()
    m27 = sr.ReadLine() : m33 = sr.ReadLine()
    ttime = sr.ReadLine() : zv = sr.ReadLine()
    zb = sr.ReadLine() : batts = sr.ReadLine()
    weck = sr.ReadLine() : mehr = sr.ReadLine()
    grx = sr.ReadLine() : flash = sr.ReadLine()
    colory = sr.ReadLine() : sr.Close()
    ' The two radio buttons stay exclusive because RadioButton2 is always set to the opposite of
    ' RadioButton1.
    RadioButton1.Checked = colory : RadioButton2.Checked = Not RadioButton1.Checked
    ' The first three values are the red, green and blue parts of ffh, and the next three are the
    ' parts of ffv.
    ffh = Color.FromArgb(ffrh, ffgh, ffbh)
    ffv = Color.FromArgb(ffrv, ffgv, ffbv)
    Button17.BackColor = ffh : Button18.BackColor = ffv
    ' On a one-line If, every colon-joined call before Else belongs to the Then branch. So when
    ' colory is True, the list colours are loaded and ffh and ffv are then applied. Otherwise only
    ' the list colours are loaded.
    If colory = True Then lesenfarben() : farbeh(ffh) : farbev(ffv) Else lesenfarben()
    ' m27 is always reset to False after loading, whatever the file held.
    m27 = False
    CheckBox1.Checked = ampm : CheckBox2.Checked = first
    CheckBox3.Checked = m33 : CheckBox4.Checked = ttime
    CheckBox5.Checked = batts : CheckBox6.Checked = weck
    CheckBox7.Checked = mehr : TextBox1.Text = zv : TextBox2.Text = zb
    ' m33 switches between two displays: ListBox1 with Label1, or Panel6 with its timer Timer3.
    ListBox1.Visible = Not m33 : Label1.Visible = Not m33 : Panel6.Visible = m33 : Timer3.Enabled = m33
    schrift(grx)
  End Sub

  ''' <summary>
  ''' Reads eight RGB triples (24 lines) from color.dat. Colours co1 to co7 become the backgrounds
  ''' of the seven day lists and their swatch buttons, and co8 becomes the text colour of all seven
  ''' lists and Button16's background.
  ''' </summary>
  Public Sub lesenfarben()
    On Error Resume Next
    Pfad = apath()
    Dim sr As IO.StreamReader
    sr = IO.File.OpenText(Pfad & "color.dat")
    Dim rr, gg, bb
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co1 = Color.FromArgb(rr, gg, bb)
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co2 = Color.FromArgb(rr, gg, bb)
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co3 = Color.FromArgb(rr, gg, bb)
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co4 = Color.FromArgb(rr, gg, bb)
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co5 = Color.FromArgb(rr, gg, bb)
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co6 = Color.FromArgb(rr, gg, bb)
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co7 = Color.FromArgb(rr, gg, bb)
    rr = sr.ReadLine() : gg = sr.ReadLine() : bb = sr.ReadLine()
    co8 = Color.FromArgb(rr, gg, bb) : sr.Close()

    ListBox2.BackColor = co1 : ListBox3.BackColor = co2
    ListBox4.BackColor = co3 : ListBox5.BackColor = co4
    ListBox6.BackColor = co5 : ListBox7.BackColor = co6
    ListBox8.BackColor = co7 : ListBox2.ForeColor = co8
    ListBox3.ForeColor = co8 : ListBox4.ForeColor = co8
    ListBox5.ForeColor = co8 : ListBox6.ForeColor = co8
    ListBox7.ForeColor = co8 : ListBox8.ForeColor = co8
    Button19.BackColor = co1 : Button20.BackColor = co2
    Button21.BackColor = co3 : Button22.BackColor = co4
    ' The swatch buttons are not numbered in day order: Button25, Button24 and Button23 show co5,
    ' co6 and co7.
    Button25.BackColor = co5 : Button24.BackColor = co6
    Button23.BackColor = co7 : Button16.BackColor = co8
  End Sub

  ''' <summary>
  ''' When flash is on, each tick toggles the label of today's weekday, making it blink.
  ''' </summary>
  Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    On Error Resume Next
    If flash = True Then
      ' Weekday with FirstDayOfWeek.Sunday numbers Sunday 1 through Saturday 7.
      Dim n As Integer = Weekday(Now, FirstDayOfWeek.Sunday)
      ' With first False, the columns start on Monday, so Monday (2) maps to Label2 and Sunday (1)
      ' to Label8. With first True, the columns start on Sunday, so Sunday (1) maps to Label2.
      If first = False Then
        Select Case n
          Case 2
            Label2.Visible = Not (Label2.Visible)
          Case 3
            Label3.Visible = Not (Label3.Visible)
          Case 4
            Label4.Visible = Not (Label4.Visible)
          Case 5
            Label5.Visible = Not (Label5.Visible)
          Case 6
            Label6.Visible = Not (Label6.Visible)
          Case 7
            Label7.Visible = Not (Label7.Visible)
          Case 1
            Label8.Visible = Not (Label8.Visible)
        End Select
      Else
        Select Case n
          Case 1
            Label2.Visible = Not (Label2.Visible)
          Case 2
            Label3.Visible = Not (Label3.Visible)
          Case 3
            Label4.Visible = Not (Label4.Visible)
          Case 4
            Label5.Visible = Not (Label5.Visible)
          Case 5
            Label6.Visible = Not (Label6.Visible)
          Case 6
            Label7.Visible = Not (Label7.Visible)
          Case 7
            Label8.Visible = Not (Label8.Visible)
        End Select
      End If
    Else
      ' Turning flash off forces every label visible, so a label hidden mid-blink does not stay
      ' hidden.
      Label2.Visible = True
      Label3.Visible = True
      Label4.Visible = True
      Label5.Visible = True
      Label6.Visible = True
      Label7.Visible = True
      Label8.Visible = True
    End If
  End Sub

  ''' <summary>
  ''' Reloads the view with the same three-step sequence that follows a paste.
  ''' </summary>
  Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
    cacheinit()
    dayX()
    readAll()
  End Sub

  Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
    On Error Resume Next
    ' Four rotation handlers share one pattern. VersionOS 2004 rotates the screen through
    ' OpenNETCF, below 2004 a message appears in the language chosen by Sprache, and 2005 or later
    ' runs a helper program from Pfad.
    If VersionOS() = 2004 Then OpenNETCF.WindowsCE.Forms.SystemSettings.ScreenOrientation = OpenNETCF.WindowsCE.Forms.ScreenOrientation.Angle0
    If VersionOS() < 2004 Then
      If Sprache = 0 Then MsgBox("Diese Funktion funktioniert nur bei Pocket PC 2003 SE und WM 5.0")
      If Sprache = 1 Then MsgBox("Only for Pocket PC 2003 SE and WM 5.0")
      Exit Sub
    End If
    If VersionOS() >= 2005 Then Shellx(Pfad & "angel0.exe", "")
  End Sub

  Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
    On Error Resume Next
    If VersionOS() = 2004 Then OpenNETCF.WindowsCE.Forms.SystemSettings.ScreenOrientation = OpenNETCF.WindowsCE.Forms.ScreenOrientation.Angle90
    If VersionOS() < 2004 Then
      If Sprache = 0 Then MsgBox("Diese Funktion funktioniert nur bei Pocket PC 2003 SE und WM 5.0")
      If Sprache = 1 Then MsgBox("Only for Pocket PC 2003 SE and WM 5.0")
      Exit Sub
    End If
    If VersionOS() >= 2005 Then Shellx(Pfad & "angel90.exe", "")
  End Sub

  Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
    On Error Resume Next
    If VersionOS() = 2004 Then OpenNETCF.WindowsCE.Forms.SystemSettings.ScreenOrientation = OpenNETCF.WindowsCE.Forms.ScreenOrientation.Angle180
    If VersionOS() < 2004 Then
      If Sprache = 0 Then MsgBox("Diese Funktion funktioniert nur bei Pocket PC 2003 SE und WM 5.0")
      If Sprache = 1 Then MsgBox("Only for Pocket PC 2003 SE and WM 5.0")
      Exit Sub
    End If
    If VersionOS() >= 2005 Then Shellx(Pfad & "angel180.exe", "")
  End Sub

  Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
    On Error Resume Next
    If VersionOS() = 2004 Then OpenNETCF.WindowsCE.Forms.SystemSettings.ScreenOrientation = OpenNETCF.WindowsCE.Forms.ScreenOrientation.Angle270
    If VersionOS() < 2004 Then
      If Sprache = 0 Then MsgBox("Diese Funktion funktioniert nur bei Pocket PC 2003 SE und WM 5.0")
      If Sprache = 1 Then MsgBox("Only for Pocket PC 2003 SE and WM 5.0")
      Exit Sub
    End If
    If VersionOS() >= 2005 Then Shellx(Pfad & "angel270.exe", "")
  End Sub

  ''' <summary>
  ''' The panel is hidden and the form repainted before the reload, so the calendar is gone while
  ''' appointments are read.
  ''' </summary>
  Private Sub MonthCalendar1_DateSelected(ByVal sender As System.Object, ByVal e As OpenNETCF.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
    Panel1.Visible = False
    Me.Refresh()
    ' While Share is set, a message is shown instead of navigating to the chosen date.
    If Share = True Then
      msgShare()
    Else
      datex = e.Start : readAll()
    End If
  End Sub

  Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Shellx(Pfad & "monatx.exe", "")
  End Sub

  Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
    ' The toolbar button is identified by its image index: 0 opens the day dialog, 1 runs the
    ' month program and 2 runs the year program.
    If e.Button.ImageIndex = 0 Then showday()
    If e.Button.ImageIndex = 1 Then Shellx(Pfad & "monatx.exe", "")
    If e.Button.ImageIndex = 2 Then Shellx(Pfad & "jahrx.exe", "")
  End Sub

  ''' <summary>
  ''' Sets datex to the date of the selected column and opens the day dialog modally, disposing it
  ''' once it closes.
  ''' </summary>
  Public Sub showday()
    Dim datum As Object = ""
    ' LF 1 and 2 both start at montag. They differ only in dateM, which is montag plus six days
    ' for LF 1 and montag itself for LF 2.
    If LF = 1 Then datum = montag : dateM = DateAdd(DateInterval.Day, 6, montag)
    If LF = 2 Then datum = montag : dateM = CDate(datum)
    If LF = 3 Then datum = DateAdd(DateInterval.Day, 1, montag)
    If LF = 4 Then datum = DateAdd(DateInterval.Day, 2, montag)
    If LF = 5 Then datum = DateAdd(DateInterval.Day, 3, montag)
    If LF = 6 Then datum = DateAdd(DateInterval.Day, 4, montag)
    If LF = 7 Then datum = DateAdd(DateInterval.Day, 5, montag)
    If LF = 8 Then datum = DateAdd(DateInterval.Day, 6, montag)
    ' If LF is outside 1 to 8, datum stays an empty string, fails IsDate, and datex falls back to
    ' montag.
    If IsDate(datum) = True Then datex = CDate(datum) Else datex = CDate(montag)
    Dim DayX1 As New Form2
    DayX1.ShowDialog()
    DayX1.Dispose()
  End Sub

  Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
    ' Each tick toggles Label1, making it blink for as long as Timer2 runs.
    Label1.Visible = Not (Label1.Visible)
  End Sub

  ''' <summary>
  ''' Jumps to today, unless Share is set, in which case the share message is shown instead.
  ''' </summary>
  Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click, Button2.Click
    If Share = True Then
      msgShare()
    Else
      datex = Now : Me.Refresh() : readAll()
    End If
  End Sub

End Class
