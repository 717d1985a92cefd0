' Wires the planner form's buttons, menus, timers and settings, option, category and alarm panels
' to shared form state. The week handlers move the date that readAll reloads from. In Share mode,
' they jump to a random month instead. The settings and category panels copy their controls into
' fields and then rebuild the view with cacheinit, dayX and readAll. One timer polls registry
' flags that other code sets, and reloads when they are set. Done items are kept in ListBox9,
' saved to erledigt.ini, and shown by toggling a mark on matching entries in ListBox1 to ListBox8.
Imports InTheHand.Win32
Imports InTheHand.PocketOutlook
Imports OutlookControls
Imports System.Threading
Imports System.Globalization
Imports InTheHand

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Goes back one week, or in Share mode jumps to the 15th of a random month of the current
    ''' year; Int(12 * Rnd() + 1) always falls in 1 to 12, since Rnd is below 1.
    ''' </summary>
    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click, Button3.Click
        If Share = True Then
            msgShare()
            Randomize()
            Dim t, m
            t = 15
            m = CInt(Int(12 * Rnd() + 1))
            Dim y = Year(Now)
            datex = DateSerial(y, m, t)
        Else
            If first = False Then datex = DateAdd(DateInterval.Day, -7, datex)
            If first = True Then datex = DateAdd(DateInterval.Day, -7, datex)
        End If
        Me.Refresh()
        readAll()
    End Sub

    ''' <summary>
    ''' Same as the back handler, but moves the date forward seven days.
    ''' </summary>
    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click, Button1.Click
        If Share = True Then
            msgShare()
            Randomize()
            Dim t, m
            t = 15
            m = CInt(Int(12 * Rnd() + 1))
            Dim y = Year(Now)
            datex = DateSerial(y, m, t)
        Else
            If first = False Then datex = DateAdd(DateInterval.Day, 7, datex)
            If first = True Then datex = DateAdd(DateInterval.Day, 7, datex)
        End If
        Me.Refresh()
        readAll()
    End Sub

    Private Sub MenuItem33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Clock panel tick. The day number is the day count since 31 December of the previous year, so
    ''' 1 February gives 32. Sprache 0 and other values differ only in label text.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Label14.Text = FormatDateTime(Now, DateFormat.LongTime)
        Dim xxx As DateTime = Now
        If Sprache = 0 Then
            Label16.Text = Mid(WeekdayNameB(Weekday(xxx, FirstDayOfWeek.Sunday)), 1, 2) & ", " & FormatDateTime(xxx, DateFormat.ShortDate) & ", Tag: " & DateDiff(DateInterval.Day, DateSerial(xxx.Year - 1, 12, 31), Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Label17.Text = ("Schaltjahr: " & IstSchaltjahr(xxx.Year))
        Else
            Label16.Text = Mid(WeekdayNameB(Weekday(xxx, FirstDayOfWeek.Sunday)), 1, 2) & ", " & FormatDateTime(xxx, DateFormat.ShortDate) & ", Day: " & DateDiff(DateInterval.Day, DateSerial(xxx.Year - 1, 12, 31), Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Label17.Text = ("Leap Year: " & IstSchaltjahr(xxx.Year))
        End If
    End Sub

    ''' <summary>
    ''' One-shot timer: it turns itself off first so readAll runs once, then sets Power.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Timer4.Enabled = False
        readAll()
        Power = True
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Panel4.Visible = False
    End Sub

    ''' <summary>
    ''' Centres the options panel; a 240-wide form and a 200-wide panel give Left 20.
    ''' </summary>
    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        Panel4.Left = (Me.Width - Panel4.Width) / 2
        Panel4.Top = (Me.Height - Panel4.Height) / 2
        Panel4.Visible = True
    End Sub

    ''' <summary>
    ''' Copies the option checkboxes into the shared fields, then rebuilds everything in this order.
    ''' With m33 set, Panel6 and its clock timer replace ListBox1 and Label1. Outside Share mode,
    ''' the shown date is reset to today.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ampm = CheckBox1.Checked
        first = CheckBox2.Checked
        m33 = CheckBox3.Checked
        ttime = CheckBox4.Checked
        batts = CheckBox5.Checked
        mehr = CheckBox7.Checked
        flash = CheckBox8.Checked
        ListBox1.Visible = Not (m33)
        Label1.Visible = Not (m33)
        Panel6.Visible = (m33)
        Timer3.Enabled = m33
        zv = TextBox1.Text
        zb = TextBox2.Text
        Panel4.Visible = False
        Me.Refresh()
        If Share = False Then datex = Now
        colorX()
        cacheinit()
        dayX()
        readAll()
        speichern()
        mofr()
    End Sub

    ''' <summary>
    ''' Fills ComboBox4 with each distinct category string found on calendar appointments, after a
    ''' "*.*" entry for all. Errors are skipped by On Error Resume Next.
    ''' </summary>
    Public Sub readcat3()
        On Error Resume Next
        mouse(11)
        ' ------------------------------ Termine --------------------------------------------------------
        Dim Olx As New InTheHand.PocketOutlook.OutlookApplication
        Dim Appointments As OutlookItemCollection
        Dim Appointment As InTheHand.PocketOutlook.Appointment
        Appointments = Olx.Calendar.Items
        Appointments = Appointments.Restrict("[Categories] <> """"")

        Dim ttx As String
        Dim ttx2 As String
        Appointments.Sort("[Categories]", False)
        ' Slot 0 is never filled. It stays Nothing, which sorts first, so after Array.Sort the
        ' categories sit in 1 to vcx.
        Dim vc(Appointments.Count)
        Dim vcx As Object = 0
        For Each Appointment In Appointments
            ttx = Appointment.Categories
            vcx = vcx + 1
            vc(vcx) = ttx
            ttx2 = ttx
        Next Appointment
        Array.Sort(vc)
        ComboBox4.Items.Clear()
        ComboBox4.Items.Add("*.*")
        Dim ix As Object
        ttx2 = ""
        ' The array is sorted, so equal strings are adjacent and comparing with the previous one
        ' drops duplicates: Work, Home, Work becomes Home, Work.
        For ix = 1 To vcx Step 1
            ttx = vc(ix)
            If ttx <> ttx2 Then
                ComboBox4.Items.Add(ttx)
                ttx2 = ttx
            End If
        Next
        Appointment.Dispose()
        Appointments.Dispose()
        Olx.Dispose()
        ComboBox4.Text = "*.*"
        mouse(0)
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        readcat3()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Applies the chosen category to cat and rebuilds the cache before reading again.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        cat = ComboBox4.Text
        Panel7.Visible = False
        Me.Refresh()
        cacheinit()
        readAll()
    End Sub

    ''' <summary>
    ''' The category list is built only the first time, while ComboBox4 is still empty.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Me.Refresh()
        If ComboBox4.Items.Count = 0 Then readcat3()
        Panel7.Visible = True
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Panel7.Visible = False
    End Sub

    ''' <summary>
    ''' Blinks Label19 while a category filter is active in clock mode, and polls the registry for
    ''' requests from outside the form.
    ''' </summary>
    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        On Error Resume Next
        If (cat <> "") And (cat <> "*.*") And m33 = True Then
            Label19.Visible = Not (Label19.Visible)
        Else
            Label19.Visible = False
        End If

        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Telvotra\WeekPlanner", True)
        Dim refreshRequest = key.GetValue("Refresh")
        ' The Refresh flag is cleared before reloading, so each request is handled once.
        If refreshRequest = 1 Then
            key.SetValue("Refresh", 0, RegistryValueKind.DWord)
            InputPanel1.Enabled = False
            Me.Refresh()
            cacheinit()
            dayX()
            readAll()
        End If

        ' Jahrx asks to jump to the date stored in Datum; it is ignored in Share mode.
        If key.GetValue("Jahrx") = 1 And Share = False Then
            key.SetValue("Jahrx", 0)
            datex = key.GetValue("Datum")
            cacheinit()
            dayX()
            readAll()
        End If
        key.Close()

        ' bxx counts ticks, so battery() runs on every tenth tick.
        bxx = bxx + 1
        If bxx >= 10 Then
            bxx = 0
            battery()
            Me.Focus()
        End If
    End Sub
 
    ''' <summary>
    ''' With index 1, adds oid to the done list unless it is already there; with any other index,
    ''' removes its first match. It then rewrites erledigt.ini as a count line followed by one id
    ''' per line. Last, it toggles the mark in every day list.
    ''' </summary>
    Public Sub oidsave(ByVal oid, ByVal index)
        On Error Resume Next
        Dim i, n, m, zz, zx
        Dim isset = False

        If index = 1 Then
            For i = 0 To ListBox9.Items.Count - 1
                m = ListBox9.Items(i)
                If m = oid Then
                    isset = True
                    Exit For
                End If
            Next
            If isset = False Then
                ListBox9.Items.Add(oid)
            End If

        End If

        If index <> 1 Then
            For i = 0 To ListBox9.Items.Count - 1
                n = ListBox9.Items(i)
                If n = oid Then
                    ListBox9.Items.RemoveAt(i)
                    Exit For
                End If
            Next
        End If

        Pfad = apath()
        zx = Pfad & "erledigt.ini"
        zz = ListBox9.Items.Count
        Dim sw As IO.StreamWriter = IO.File.CreateText(zx)
        sw.WriteLine(zz)
        For i = 0 To zz - 1
            n = ListBox9.Items(i)
            sw.WriteLine(n)
        Next i
        sw.Flush()
        sw.Close()

        oidlist(oid, ListBox1)
        oidlist(oid, ListBox2)
        oidlist(oid, ListBox3)
        oidlist(oid, ListBox4)
        oidlist(oid, ListBox5)
        oidlist(oid, ListBox6)
        oidlist(oid, ListBox7)
        oidlist(oid, ListBox8)
    End Sub

    ''' <summary>
    ''' Reloads the done list from the format oidsave writes, and applies the toggle for each id. A
    ''' missing file is skipped by On Error Resume Next.
    ''' </summary>
    Public Sub oidread()
        On Error Resume Next
        ListBox9.Items.Clear()
        Dim i, n, zx, y
        Pfad = apath()
        zx = Pfad & "erledigt.ini"
        Dim sr As IO.StreamReader = IO.File.OpenText(zx)
        y = sr.ReadLine()
        For i = 0 To y - 1
            ListBox9.Items.Add(sr.ReadLine())
        Next
        sr.Close()
        For i = 0 To y - 1
            n = ListBox9.Items(i)
            oidlist(n, ListBox1)
            oidlist(n, ListBox2)
            oidlist(n, ListBox3)
            oidlist(n, ListBox4)
            oidlist(n, ListBox5)
            oidlist(n, ListBox6)
            oidlist(n, ListBox7)
            oidlist(n, ListBox8)
        Next
    End Sub

    ''' <summary>
    ''' Entries carry their id after "Ø". For "10:00 MeetingØ123", InStr gives 14, so x is 15 and id
    ''' is "123", with at most 30 characters read. Only the first match is changed. The mark is
    ''' added if absent and removed if present, and the return value tells whether a match was
    ''' found.
    ''' </summary>
    Public Function oidlist(ByVal oid As String, ByVal LB As ListBox)
        Dim n
        Dim m, pp, id
        Dim x
        Dim y = False
        Dim zz = LB.Items.Count
        For n = 0 To zz - 1
            m = LB.Items(n)
            x = InStr(m, "Ø", 0) + 1
            pp = Mid((m), 1, x - 2)
            id = Mid((m), x, 30)
            If id = oid Then
                If Mid(LB.Items(n), 1, 2) <> erledigt Then
                    LB.Items(n) = erledigt & LB.Items(n)
                Else
                    ' Drops the two-character mark, keeping up to 255 characters of the rest.
                    LB.Items(n) = Mid(LB.Items(n), 3, 255)
                End If

                y = True
                Exit For
            End If
        Next
        oidlist = y
    End Function

    Private Sub BatteryLife1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatteryLife1.Click
        ' Rounds the charge to tens; 67 gives 70. CInt rounds halves to even, so 45 gives 40.
        Dim aa = CInt(BatteryLife1.BatteryLifePercent / 10) * 10
        If Sprache = 0 Then BattSound(aa, 0)
        If Sprache = 1 Then BattSoundEN(aa, 0)
        battery()
    End Sub

    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        On Error Resume Next
        Panel2.Left = (Me.Width - Panel2.Width) / 2
        Panel2.Top = (Me.Height - Panel2.Height) / 2
        Panel2.Visible = True
        wecker()
    End Sub

    ''' <summary>
    ''' Lists each clock alarm as its bell marker, its number, its HH:mm time and its days.
    ''' </summary>
    Public Sub wecker()
        ListBox10.Items.Clear()
        ' Midnight base; the alarm time is added to it as minutes.
        Dim zeit As DateTime = "00:00:00"
        Dim i
        ' This key is opened only to count subkeys; the loop closes it before opening the first
        ' numbered one.
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Clock\", True)
        Dim y = key.SubKeyCount - 1
        ' Clock subkeys are named 0 to SubKeyCount - 1 and opened by that number. The list numbers
        ' them from 1. Each key is closed before the next one is opened.
        For i = 0 To y
            key.Close()
            key = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Clock\" & i, True)
            Dim alarmTime As Byte() = CType(key.GetValue("AlarmTime"), Byte())
            Dim status As Byte() = CType(key.GetValue("AlarmFlags"), Byte())
            Dim tag As Byte() = CType(key.GetValue("AlarmDays"), Byte())
            ' Joins the two bytes as a 16-bit minute count with byte 1 high. Bytes 30 and 2 give
            ' &H021E, which is 542 minutes, or 09:02.
            Dim x = Int("&H" & Hex(alarmTime(1).ToString) & Strings.Right("0" & Hex(alarmTime(0).ToString), 2))
            Dim y2 = Int("&H" & Hex(status(0).ToString))
            ' A flag byte of 1 shows the bell; otherwise three spaces keep the columns lined up.
            If y2 = 1 Then
                y2 = klingel & " "
            Else
                y2 = "   "
            End If
            Dim xx, xxx, xxx2
            xx = ""
            ' Day bytes are read from the last one to the first into one hex number, which
            ' WeekDays3 turns into text.
            For xxx = tag.Length - 1 To 0 Step -1
                xx = xx & Hex(tag(xxx).ToString)
            Next
            xx = Int("&H" & xx)
            xxx2 = " " & WeekDays3(xx)
            x = DateAdd(DateInterval.Minute, Int(x), zeit)
            ' Keeps the hour and minute of the time.
            x = Format(x, "HH:mm")
            Dim t = y2 & "#" & (i + 1) & " " & x & xxx2
            ListBox10.Items.Add(t)
        Next
        key.Close()
    End Sub

End Class
