' Shows the calendar entries of one day, datex, from the Pocket Outlook store in ListView1, and
' lets the user step between days, pick a date, and create, open or delete entries through a
' context menu. Each reload runs readCalendar, which clears the list and lets readTodayAll add the
' multi-day entries covering that day before adding the day's own entries. Every row keeps the
' entry's Oid in its third column, which the open and delete handlers read back. The first read is
' deferred to a one-shot timer. datex is shared state: it is saved in dateR on load and put back
' on close, so the day changes made here are undone when the form closes.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem

Imports Microsoft.VisualBasic.DateAndTime
Imports InTheHand.PocketOutlook
Imports InTheHand.PocketOutlook.Appointment
Imports InTheHand.PocketOutlook.OutlookApplication
Imports InTheHand.PocketOutlook.GlobalEnums


Public Class Form2

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets up language, colours, size and the context menu, and records the starting date in
    ''' dateR. Timer1 is started so the calendar is read after loading rather than here, and
    ''' symeno.Power stays False until that first read finishes.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        symeno.Power = False
        initsprache()
        With ListView1
            .BackColor = Color.White
            .ForeColor = Color.Black
        End With
        Me.BackColor = ffh
        display()
        DateTimePicker1.Value = datex
        DateTimePicker1.Visible = True
        ListView1.BackColor = Color.White
        dateR = datex
        AddContextmenu()
        Me.Refresh()
        Timer1.Enabled = True
        TX5.Enabled = False
    End Sub
    Sub initsprache()
        Dim Font As New Font("Tahoma", 8, FontStyle.Regular)
        ListView1.Font = Font
        ' Sprache 0 keeps the texts set in the designer; any other value switches the captions to
        ' English.
        If Sprache = 0 Then
            Exit Sub
        End If
        Me.Text = "Day View"
        MenuItem1.Text = "Close"
        MenuItem2.Text = "Refresh"
        ListView1.Columns(0).Text = "Time"
        ListView1.Columns(1).Text = "Subject"
    End Sub

    Sub display()
        ' Keeps equal left and right margins: with Left 4 on a 240-wide form the list is 232 wide.
        ' The height runs to 4 pixels above the form's bottom.
        ListView1.Width = Me.Width - ListView1.Left * 2
        ListView1.Height = Me.Height - ListView1.Top - 4
    End Sub
    ''' <summary>
    ''' Refills liste for the range chosen by was (1 day, 2 Monday–Sunday week around datex, 3 month
    ''' Jahr/Monat), though the Restrict filter below compares only [Start] with von. Multi-day rows
    ''' from readTodayAll come first, then one row per single-day entry in start order.
    ''' </summary>
    Sub readCalendar(ByVal liste As ListView, ByVal was As Integer)
        ' With On Error Resume Next in force, a failing statement is skipped and execution
        ' continues with the next one.
        On Error Resume Next
        liste.Items.Clear()
        readTodayAll(liste)
        mouse(11)
        Dim n As Object = 0
        Dim MyApplication As New OutlookApplication()
        Dim current, betreff As Object
        Dim myitem As Appointment
        Dim Appointments As OutlookItemCollection
        Dim item, zeitraum As Object
        Dim Monatsende As Object
        Dim von As Object
        Dim datumbis As Object
        Dim cur, datumzeit, bildindex, dark, darkd, darkb As Object
        ' Last day of month Monat, taken as the day before day 1 of the next month: Monat 4 gives
        ' 30. DateSerial rolls Monat 13 into January of the next year.
        Monatsende = VB.Day(DateAdd("d", -1, DateSerial(Jahr, Monat + 1, 1)))
        Select Case was
            Case 1
                von = FormatDateTime(datex, DateFormat.ShortDate)
                datumbis = FormatDateTime(datex, DateFormat.ShortDate)
            Case 2
                ' Weekday counts from Sunday = 1, so for a Wednesday (4) z is 4 and datumbis is
                ' the following Sunday, with von the Monday 6 days earlier. A Sunday gives z 0, so
                ' the week ends on that day.
                Dim wochentag As Object = Weekday(datex, FirstDayOfWeek.Sunday)
                Dim z As Object = 8 - wochentag
                If wochentag = 1 Then
                    z = 0
                End If
                datumbis = FormatDateTime(DateAdd("d", z, datex), DateFormat.ShortDate)
                von = FormatDateTime(DateAdd("d", -6, datumbis), DateFormat.ShortDate)
            Case 3
                von = DateSerial(Jahr, Monat, 1)
                datumbis = DateSerial(Jahr, Monat, Monatsende)
        End Select
        Appointments = MyApplication.Calendar.Items
        With Appointments
            ' Recurring entries are expanded into occurrences, so a series shows on each day it
            ' falls; readTodayAll reads with this off.
            .IncludeRecurrences = True
            .Sort("[Start]", False)
            ' An empty cat or "*.*" means no category filter; otherwise only entries whose
            ' category equals cat are kept.
            If cat = "" Or cat = "*.*" Then
                Appointments = .Restrict("[Start] = " & Chr(34) & von & Chr(34))
            Else
                Appointments = .Restrict("[Start] = " & Chr(34) & von & Chr(34) & " AND [Categories] = " & Chr(34) & cat & Chr(34))
            End If
            pOutlook.counterA = Appointments.Count
        End With

        liste.Visible = False
        On Error Resume Next
        item = 0
        dark = "-1"
        darkd = "-1"
        darkb = "-1"
        Dim dateiv As Object = DateSerial(Jahr, Monat, 1)
        datey = DateSerial(Jahr, Monat, Monatsende)
        current = datex
        For Each myitem In Appointments
            current = ""
            current = FormatDateTime(myitem.Start, DateFormat.ShortDate)
            cur = FormatDateTime(myitem.End, DateFormat.ShortDate)
            Dim days As Object = DateDiff("d", current, cur)
            betreff = myitem.Subject
            ' Entries with an empty subject, or spanning more than one calendar day, get no row
            ' here, nor timed entries that end on the next day. Multi-day entries of the week come
            ' from readTodayAll instead.
            If betreff = "" Or days > 1 Or (days = 1 And myitem.AllDayEvent = False) Then
            Else
                If current <> cur Then
                    zeitraum = VB.Day(current) & "-" & VB.Day(cur)
                Else
                    zeitraum = VB.Day(current)
                End If
                Dim Anfangszeit As Object = FormatDateTime(myitem.Start, DateFormat.ShortTime)
                Dim Endezeit As Object = FormatDateTime(myitem.End, DateFormat.ShortTime)
                ' Time column: "start-end", or just the start when both times match, e.g. 09:00 to
                ' 10:30 gives "09:00-10:30".
                If Anfangszeit <> Endezeit Then
                    datumzeit = Anfangszeit & "-" & Endezeit
                Else
                    datumzeit = Anfangszeit
                End If
                ' An entry whose time reads "00:00", or that ends at "00:01", gets an empty time
                ' column. These checks depend on the short-time format giving exactly those
                ' strings.
                If datumzeit = "00:00" Then
                    datumzeit = ""
                End If
                If Endezeit = "00:01" Then
                    datumzeit = ""
                End If
                item = item + 1
                Dim Location As Object = ""
                Location = myitem.Location
                If Location <> "" Then
                    Location = " (" & Location & ")"
                End If
                ' Row layout shared with readTodayAll and the context menu: column 0 time, column
                ' 1 subject with location in parentheses, column 2 the entry's Oid as text.
                Dim lvi As New ListViewItem()
                liste.Items.Add(lvi)
                lvi.Text = datumzeit
                lvi.SubItems.Add(betreff & Location)
                lvi.SubItems.Add(CStr(myitem.Oid))
                ' Icon by recurrence type: 0 gives 0, 1 gives 1, 2 and 3 give 2, 5 and 6 give 3,
                ' any other type gives 5. All-day entries override this with 4, and readTodayAll's
                ' rows use 6.
                Select Case myitem.RecurrencePattern.RecurrenceType
                    Case 0
                        bildindex = 0
                    Case 1
                        bildindex = 1
                    Case 2, 3
                        bildindex = 2
                    Case 5, 6
                        bildindex = 3
                    Case Else
                        bildindex = 5
                End Select
                If myitem.AllDayEvent = True Then
                    bildindex = 4
                End If
                lvi.ImageIndex = bildindex
            End If
20:         darkd = zeitraum
            darkb = betreff
            dark = datumzeit
        Next
        liste.Visible = True
        liste.Focus()
        ' Releases the last enumerated item, the collection and the application object. The
        ' mouse(11) at the start is matched by mouse(0) here.
        myitem.Dispose()
        Appointments.Dispose()
        MyApplication.Dispose()
        myitem = Nothing
        Appointments = Nothing
        MyApplication = Nothing
        mouse(0)
    End Sub
    ''' <summary>
    ''' Adds one row for each entry that spans several days and covers the weekday of datex within
    ''' the week ending sonntag. montag and sonntag are read after wochenGrenzen() runs.
    ''' </summary>
    Sub readTodayAll(ByVal liste As ListView)
        On Error Resume Next
        mouse(11)
        Dim osVersion, betreff As Object
        Dim myitem As Appointment
        Dim Appointments As OutlookItemCollection
        Dim item, zeitraum As Object
        Dim zeile As Object = vbCrLf
        Dim current, za As Date
        Dim laenge As Object
        Dim dateiv, darkd, darkb, dark As Object
        wochenGrenzen()
        Dim MyApplication As New OutlookApplication()
        Dim anfang As Object
        ' Entries starting before the week can still reach into it, so the search starts 31 days
        ' before montag, or 365 days when VersionOS() returns 2005. Longer entries that start
        ' earlier are not found.
        If VersionOS() = 2005 Then
            anfang = FormatDateTime(DateAdd(DateInterval.Day, -365, montag), DateFormat.ShortDate)
        Else
            anfang = FormatDateTime(DateAdd(DateInterval.Day, -31, montag), DateFormat.ShortDate)
        End If
        Dim enddatum As Object = FormatDateTime(sonntag, DateFormat.ShortDate)
        Appointments = MyApplication.Calendar.Items
        With Appointments
            ' Recurrences are not expanded here, so each entry is seen once with its own start and
            ' end.
            .IncludeRecurrences = False
            .Sort("[Start]", False)
            Appointments = .Restrict("[Start] >= " & Chr(34) & anfang & Chr(34) & " AND [Start] <= " & Chr(34) & enddatum & Chr(34))
        End With
        darkd = "-1"
        darkb = "-1"
        dark = "-1"
        dateiv = sonntag
        zeitraum = sonntag
        current = sonntag
        item = 0
        osVersion = VersionOS()
        For Each myitem In Appointments
            current = ""
            za = ""
            current = FormatDateTime(myitem.Start, DateFormat.ShortDate)
            za = FormatDateTime(myitem.End, DateFormat.ShortDate)
            ' When VersionOS() returns 2005 or later, the end date of an all-day entry is moved back
            ' one day. A one-day all-day entry then gives za = current and tage 0, so it is not
            ' listed as multi-day.
            If (osVersion >= 2005) And (myitem.AllDayEvent = True) Then
                za = DateAdd(DateInterval.Day, -1, za)
            End If
            ' The range label takes the first 6 characters of each short date when Sprache is 0,
            ' else 5. The label is empty when start and end dates match.
            If Sprache = 0 Then
                laenge = 6
            Else
                laenge = 5
            End If
            Dim days1 As Object = Mid(current, 1, laenge)
            Dim days2 As Object = Mid(za, 1, laenge)
            If current <> za Then
                zeitraum = days1 & "-" & days2
            Else
                zeitraum = ""
            End If
            Dim tage As Object = DateDiff("d", current, za)
            Dim wocheaktuell As Object = WocheX(sonntag)
            Dim IDA As Object = WocheX(current)
            Dim IDB As Object = WocheX(za)
            ' The entry must start in or before the current week number and end in or after it.
            ' The extra case lets an entry ending in week 1 match while the current week is 52 or
            ' 53, across the change of year.
            If tage > 0 And ((IDA <= wocheaktuell And IDB >= wocheaktuell) Or (IDB = 1 And (wocheaktuell = 52 Or wocheaktuell = 53))) Then
                Dim zz As Object
                ' Walks each day of the entry. A day inside sonntag's week with the same weekday
                ' as datex gives one row, and Exit For stops further rows for that entry. For
                ' example, an entry from Monday to Wednesday with datex a Tuesday has tage 2 and
                ' matches at zz 1.
                For zz = 0 To tage

                    Dim gesucht1
                    gesucht1 = DateAdd(DateInterval.Day, zz, current)
                    If WocheX(gesucht1) = WocheX(sonntag) Then
                        Dim GesuchterTag As Object
                        Dim AktuellerTag As Object
                        GesuchterTag = Weekday(gesucht1, FirstDayOfWeek.Sunday)
                        AktuellerTag = Weekday(datex, FirstDayOfWeek.Sunday)
                        If GesuchterTag = AktuellerTag Then
                            betreff = myitem.Subject
                            Dim Location As Object = " (" & myitem.Location & ")"
                            ' An empty location yields " ()" and is dropped.
                            If Location = " ()" Then
                                Location = ""
                            End If
                            Dim lvi As New ListViewItem()
                            liste.Items.Add(lvi)
                            lvi.Text = zeitraum
                            lvi.SubItems.Add(betreff & Location)
                            lvi.SubItems.Add(CStr(myitem.Oid))
                            lvi.ImageIndex = 6
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        myitem.Dispose()
        Appointments.Dispose()
        MyApplication.Dispose()
        mouse(0)
    End Sub
    Private Sub Form2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        display()

    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        datex = dateR
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' symeno.Power is held False while the date moves and the list reloads, and is set True
        ' afterwards; Button2 does the same one day forward.
        symeno.Power = False
        datex = DateAdd(DateInterval.Day, -1, datex)
        DateTimePicker1.Value = datex
        readCalendar(ListView1, 1)
        symeno.Power = True


    End Sub
    Sub AddContextmenu() ' Kontextmenu Day
        ' A new ContextMenu is made on each call, so its item count is 0 and the three items are
        ' always added. The handlers are wired to the items made in this call.
        Dim cmenu As New ContextMenu()
        ListView1.ContextMenu = cmenu

        ' Add menu items to the ContextMenu.
        Dim cItem1 As New System.Windows.Forms.MenuItem()
        Dim cItem2 As New System.Windows.Forms.MenuItem()
        Dim cItem3 As New System.Windows.Forms.MenuItem()
        If Sprache = 0 Then
            cItem1.Text = "Neu"
            cItem2.Text = "Öffnen"
            cItem3.Text = "Löschen"
        Else
            cItem1.Text = "New"
            cItem2.Text = "Open"
            cItem3.Text = "Delete"
        End If
        If cmenu.MenuItems.Count = 0 Then
            cmenu.MenuItems.Add(cItem1)
            cmenu.MenuItems.Add(cItem2)
            cmenu.MenuItems.Add(cItem3)

        End If
        AddHandler cItem1.Click, AddressOf cmenuItem1_Click
        AddHandler cItem2.Click, AddressOf cmenuItem2_Click
        AddHandler cItem3.Click, AddressOf cmenuItem3_Click

    End Sub

    Private Sub cmenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        pOutlook.dateN = datex
        pOutlook.dateM = datex
        Dim anfangsid As Object = FormatDateTime(pOutlook.dateN, DateFormat.ShortDate) & " " & _
        convertzeit(zv)
        Dim endeid As Object = FormatDateTime(pOutlook.dateM, DateFormat.ShortDate) & " " & _
        convertzeit(zb)
        ' When vga is True, the request goes to oid.exe in apath() through oid.ini, whose lines
        ' are "new", "0", the start date and the end date. Otherwise pOutlook.setNeu creates the
        ' entry with start and end built from datex and convertzeit(zv) and convertzeit(zb). The
        ' list is then reloaded.
        If vga = True Then
            Dim pfad As Object = apath()
            Dim dateinamex As Object = pfad & "oid.ini"
            Dim glist As StreamWriter = File.CreateText(dateinamex)
            glist.WriteLine("new")
            glist.WriteLine("0")
            glist.WriteLine(pOutlook.dateN)
            glist.WriteLine(pOutlook.dateM)
            glist.Flush()
            glist.Close()
            Shellx(pfad & "oid.exe", "")
        Else
            pOutlook.setNeu(1, anfangsid, endeid)
        End If
        InputPanel1.Enabled = False
        Me.Refresh()
        readCalendar(ListView1, 1)
    End Sub

    Private Sub cmenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim i As Object = ListView1.SelectedIndices.Item(0)
        Application.DoEvents()
        Dim eintragtyp As ItemType
        ' The Oid comes from column 2 of the first selected row, as filled by readCalendar and
        ' readTodayAll.
        Dim oid As Object = ListView1.Items.Item(i).SubItems(2).Text
        ' With vga True, oid.ini gets "open" and the Oid, and oid.exe is started. Otherwise the
        ' entry is fetched by Oid and displayed.
        If vga = True Then
            Dim pfad As Object = apath()
            Dim dateinamex As Object = pfad & "oid.ini"
            Dim glist As StreamWriter = File.CreateText(dateinamex)
            glist.WriteLine("open")
            glist.WriteLine(oid)
            glist.Flush()
            glist.Close()
            Shellx(pfad & "oid.exe", "")
            Exit Sub
        Else

            Dim myApplication As New OutlookApplication
            Dim activeItem As Appointment = myApplication.GetItemFromOid(CInt(oid), ItemType.olAppointmentItem)
            activeItem.Display()
            activeItem.Dispose()
            myApplication.Dispose()
            activeItem = Nothing
            eintragtyp = Nothing
            myApplication = Nothing
        End If
        Me.Refresh()

    End Sub

    Private Sub cmenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim res As Object
        On Error Resume Next
        Dim i As Object = ListView1.SelectedIndices.Item(0)
        Dim eintragtyp As ItemType
        Dim oid As String
        Dim myApplication As OutlookApplication
        Dim activeItem As Appointment
        Dim rectype As Object
        Dim pattern As InTheHand.PocketOutlook.RecurrencePattern

        Dim inhalt As Object = ListView1.Items.Item(i).SubItems(1).Text

        ' Only Sprache 0 and 1 ask. With another value res stays Nothing, which does not equal No,
        ' so the deletion goes ahead without a question.
        If Sprache = 0 Then
            res = MsgBox("Wollen Sie diesen Eintrag löschen? " & inhalt, _
            MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Löschen...")
        End If
        If Sprache = 1 Then
            res = MsgBox("Would you like delete this entry? " & inhalt, _
            MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete...")
        End If
        If res = MsgBoxResult.No Then
            Exit Sub
        End If
        oid = ListView1.Items.Item(i).SubItems(2).Text
        myApplication = New OutlookApplication
        activeItem = myApplication.GetItemFromOid(CInt(oid), ItemType.olAppointmentItem)
        pattern = activeItem.RecurrencePattern
        rectype = pattern.RecurrenceType
        ' A recurrence type other than -1 marks a series, and deleting it removes every
        ' occurrence, so a second confirmation is asked. No jumps past Delete to the cleanup.
        If rectype <> (-1) Then
            If Sprache = 0 Then
                res = MsgBox("Dies ist ein Serientermin. Alle Termine " & _
                "dieser Serie werden gelöscht. Wollen Sie diese Serie löschen?", _
                MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Serie löschen...")
            End If
            If Sprache = 1 Then
                res = MsgBox("That is a serial appointment. All appointment " & _
                "of this serial would be delete. Would you like " & _
                "delete this serial?", _
                MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Serial delete...")
            End If
            If res = MsgBoxResult.No Then
                GoTo ende
            End If
        End If

        activeItem.Delete()
' Cleanup runs both after a deletion and after a declined series prompt.
ende:
56:     activeItem.Dispose()
        myApplication.Dispose()
        activeItem = Nothing
        eintragtyp = Nothing
        myApplication = Nothing
        ' The row is removed only when no prompt was answered No, so the list matches the store
        ' without a reload.
        If res <> MsgBoxResult.No Then
            ListView1.Items.RemoveAt(i)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        symeno.Power = False
        datex = DateAdd(DateInterval.Day, 1, datex)
        DateTimePicker1.Value = datex
        readCalendar(ListView1, 1)
        symeno.Power = True
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        readCalendar(ListView1, 1)
    End Sub

    Private Sub DateTimePicker1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.CloseUp
        ' Ignored while Power is False, so a picked date is acted on only after the first list
        ' read.
        If Power = False Then Exit Sub
        datex = DateTimePicker1.Value
        Me.Refresh()
        readCalendar(ListView1, 1)
    End Sub

    Private Sub Form2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Restores the date saved on load and re-enables TX5, which Form2_Load disabled.
        datex = dateR
        TX5.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' One-shot timer: it switches itself off, so the first list read happens once after the
        ' form has loaded, and only then is symeno.Power set True.
        Timer1.Enabled = False
        readCalendar(ListView1, 1)
        symeno.Power = True
    End Sub
End Class
