' Handles the week view's context menu, acting on the pane chosen by LF: the whole week for LF 1,
' one day each for LF 2 to 8. Each list row ends in "Ø" followed by an Outlook object id, and most
' handlers take the id from the part after that marker. Handlers that work through oid.exe do so
' when vga() is True and VersionOS() returns 2005: they write a command word and its arguments to
' oid.ini under apath() and then start oid.exe. Otherwise they call Pocket Outlook directly
' through InTheHand and, where they change entries, rebuild the lists with cacheinit, cacheset or
' readAll.
Imports InTheHand.PocketOutlook

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts a new entry for the selected pane and passes its start and end texts either to
    ''' oid.exe or to setNeu.
    ''' </summary>
    Private Sub cmenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' An LF outside 1 to 8 sets no branch, so dateN and dateM keep the values from the
        ' previous call.
        On Error Resume Next
        ' LF 1 spans the whole week, its first day to its last. LF 2 to 8 each pick one day, the
        ' week's first day + (LF - 2), so LF 5 gives the fourth day.
        Dim datex As Date = CDate(montag)
        If LF = 1 Then
            dateN = datex
            ' For a week whose first day is the 3rd, LF 1 gives the 3rd to the 9th.
            dateM = DateAdd(DateInterval.Day, 6, datex)
        End If
        If LF = 2 Then
            dateN = datex
            dateM = dateN
        End If
        If LF = 3 Then
            dateN = DateAdd(DateInterval.Day, 1, datex)
            dateM = dateN
        End If
        If LF = 4 Then
            dateN = DateAdd(DateInterval.Day, 2, datex)
            dateM = dateN
        End If
        If LF = 5 Then
            dateN = DateAdd(DateInterval.Day, 3, datex)
            dateM = dateN
        End If
        If LF = 6 Then
            dateN = DateAdd(DateInterval.Day, 4, datex)
            dateM = dateN
        End If
        If LF = 7 Then
            dateN = DateAdd(DateInterval.Day, 5, datex)
            dateM = dateN
        End If
        If LF = 8 Then
            dateN = DateAdd(DateInterval.Day, 6, datex)
            dateM = dateN
        End If

        Dim dt1, dt2 As Object
        ' Each text is the short date, a space, then the time that convertzeit makes from zv for
        ' the start or zb for the end.
        dt1 = FormatDateTime(dateN, DateFormat.ShortDate) & " " & convertzeit(zv)
        dt2 = FormatDateTime(dateM, DateFormat.ShortDate) & " " & convertzeit(zb)

        If vga() = True And VersionOS() = 2005 Then
            Dim ss As Object = apath()

            Dim sw As IO.StreamWriter
            ' CreateText replaces any earlier oid.ini, so oid.exe only sees the latest command:
            ' "new", "0", start, end.
            sw = IO.File.CreateText(ss & "oid.ini")
            sw.WriteLine("new")
            sw.WriteLine("0")
            sw.WriteLine(dt1)
            sw.WriteLine(dt2)
            sw.Flush()
            sw.Close()
            Shellx(ss & "oid.exe", "")
        Else
            ' Timer5 is paused while setNeu runs and the lists are rebuilt, cacheinit before
            ' readAll, and it is restarted afterwards.
            Timer5.Enabled = False
            setNeu(1, dt1, dt2)
            InputPanel1.Enabled = False
            cacheinit()
            readAll()
            Timer5.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected entry, either through oid.exe with the "open" command or by showing the
    ''' appointment directly.
    ''' </summary>
    Private Sub cmenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim oid, st, o As Object
        Dim ItemType As ItemType
        Dim itm As Windows.Forms.ListBox
        If LF = 1 Then itm = ListBox1
        If LF = 2 Then itm = ListBox2
        If LF = 3 Then itm = ListBox3
        If LF = 4 Then itm = ListBox4
        If LF = 5 Then itm = ListBox5
        If LF = 6 Then itm = ListBox6
        If LF = 7 Then itm = ListBox7
        If LF = 8 Then itm = ListBox8

        st = itm.SelectedItem
        ' For a row "Meeting Ø12345", InStr finds Ø at 9, so o is 10 and Mid returns "12345",
        ' reading at most 30 characters.
        o = InStr(st, "Ø") + 1
        oid = Mid(st, o, 30)
        ' If there is no list or no selection, st stays empty, InStr gives 0, o is 1 and oid is
        ' empty, so the handler stops here.
        If oid = "" Then Exit Sub
        If vga() = True And VersionOS() = 2005 Then
            Dim s As Object = apath()

            Dim sw As IO.StreamWriter
            sw = IO.File.CreateText(s & "oid.ini")
            sw.WriteLine("open")
            sw.WriteLine(oid)
            sw.Flush()
            sw.Close()
            Shellx(s & "oid.exe", "")
        Else
            Timer5.Enabled = False
            Dim myOutlookApp As New OutlookApplication
            Dim appt As Appointment
            ' The appointment is looked up by the id text. Both it and the application object are
            ' disposed right after Display.
            appt = myOutlookApp.GetItemFromOid(oid, ItemType.Appointment)
            appt.Display()
            appt.Dispose() : myOutlookApp.Dispose()
            appt = Nothing
            ItemType = Nothing
            myOutlookApp = Nothing
            InputPanel1.Enabled = False
            Timer5.Enabled = True

            Dim antwort As Object
            If Sprache = 0 Then antwort = MsgBox("Möchten Sie jetzt die Daten neu einlesen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Outlookdaten...")
            If Sprache = 1 Then antwort = MsgBox("Would you like read new the data?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Outlookdata...")
            ' If the user answers No, the lists stay as they are. Otherwise the form is redrawn
            ' and the data is rebuilt with cacheinit, dayX and readAll.
            If antwort = MsgBoxResult.No Then Exit Sub
            Refresh()
            cacheinit() : dayX() : readAll()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected appointment after a confirmation that shows the row's text. Recurring
    ''' items need a second confirmation.
    ''' </summary>
    Private Sub cmenuItem3_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim itm As Windows.Forms.ListBox
        If LF = 1 Then itm = ListBox1
        If LF = 2 Then itm = ListBox2
        If LF = 3 Then itm = ListBox3
        If LF = 4 Then itm = ListBox4
        If LF = 5 Then itm = ListBox5
        If LF = 6 Then itm = ListBox6
        If LF = 7 Then itm = ListBox7
        If LF = 8 Then itm = ListBox8

        Dim st, oid, p, o, myserie, itp As Object
        Dim ItemType As ItemType
        st = itm.SelectedItem
        itp = itm.SelectedIndex
        o = InStr(st, "Ø") + 1
        ' myserie is the part before the marker. With o at 10 this is Mid(st, 1, 8), the eight
        ' characters ahead of Ø.
        myserie = Mid(st, 1, o - 2)
        oid = Mid(st, o, 30)

        If oid = "" Then Exit Sub

        If Sprache = 0 Then p = MsgBox("Wollen Sie diesen Eintrag löschen? " & myserie, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Löschen...")
        If Sprache = 1 Then p = MsgBox("Would you like delete this entry? " & myserie, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete...")
        If p = MsgBoxResult.No Then Exit Sub

        Dim myOutlookApp As New OutlookApplication
        Dim appt As Appointment
        appt = myOutlookApp.GetItemFromOid(oid, ItemType.Appointment)

        Dim serialdel As Object
        Dim rp As RecurrencePattern
        rp = appt.RecurrencePattern
        serialdel = rp.RecurrenceType
        ' A RecurrenceType of -1 is treated as a single appointment. Any other value asks whether
        ' to delete the whole series.
        If serialdel <> -1 Then
            If Sprache = 0 Then p = MsgBox("Dies ist ein Serientermin. Alle Termine dieser Serie werden gelöscht. Wollen Sie diese Serie löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Serie löschen...")
            If Sprache = 1 Then p = MsgBox("That is a serial appointment. All appointment of this serial would be delete. Would you like delete this serial?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Serial delete...")
            ' Declining the series skips both the deletion and the list update and goes straight
            ' to disposal.
            If p = MsgBoxResult.No Then GoTo jump
        End If
        appt.Delete()
        ' An entry that could not be fetched or deleted keeps its row.
        If Err.Number <> 0 Then GoTo jump
        ' The row is removed by the index saved before the dialogs, and then the cache is rebuilt
        ' with cacheinit and cacheset.
        itm.Items.RemoveAt(itp) : cacheinit()
        cacheset()
jump:   appt.Dispose()
        myOutlookApp.Dispose()
        appt = Nothing
        ItemType = Nothing
        myOutlookApp = Nothing
    End Sub

    ''' <summary>
    ''' Toggles the erledigt prefix on the selected appointment, changing both the list row and the
    ''' stored subject.
    ''' </summary>
    Private Sub cmenuItem3a_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim o As Object
        Dim ItemType As ItemType
        Dim itm As Windows.Forms.ListBox
        If LF = 1 Then itm = ListBox1
        If LF = 2 Then itm = ListBox2
        If LF = 3 Then itm = ListBox3
        If LF = 4 Then itm = ListBox4
        If LF = 5 Then itm = ListBox5
        If LF = 6 Then itm = ListBox6
        If LF = 7 Then itm = ListBox7
        If LF = 8 Then itm = ListBox8
        Dim myOutlookApp As New OutlookApplication
        Dim appt As Appointment
        Dim st, myserie, oid, a, ito As Object
        st = itm.SelectedItem
        ito = itm.SelectedIndex
        o = InStr(st, "Ø") + 1
        myserie = Mid(st, 1, o - 2)
        oid = Mid(st, o, 30)

        ' The Outlook application is already open at this point, so it is disposed before the
        ' early exit.
        If oid = "" Then myOutlookApp.Dispose() : Exit Sub
        appt = myOutlookApp.GetItemFromOid(oid, ItemType.Appointment)
        a = appt.Subject

        ' The check compares the subject's first two characters with erledigt. Removing the prefix
        ' keeps the subject from its third character on, up to 255 characters, while the row text
        ' drops every occurrence of erledigt through Replace.
        If Mid(a, 1, 2) = erledigt Then
            itm.Items(ito) = Replace(st, erledigt, "")
            appt.Subject = Mid(a, 3, 255)
            appt.Save()
        Else
            ' Without the prefix, erledigt is put in front of both the row text and the subject,
            ' and each is saved.
            itm.Items(ito) = erledigt & st
            appt.Subject = erledigt & a
            appt.Save()
        End If
        ' cacheset runs after either branch, so the cache matches the changed row.
        cacheset()
        appt.Dispose() : myOutlookApp.Dispose()
    End Sub

    Private Sub cmenuItem4_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Sends the selected appointment over infrared, either through oid.exe with the "ir" command
    ''' or through the device's infrared folder.
    ''' </summary>
    Private Sub cmenuItem5_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim o, oid, a As Object
        Dim ItemType As ItemType
        Dim itm As Windows.Forms.ListBox
        If LF = 1 Then itm = ListBox1
        If LF = 2 Then itm = ListBox2
        If LF = 3 Then itm = ListBox3
        If LF = 4 Then itm = ListBox4
        If LF = 5 Then itm = ListBox5
        If LF = 6 Then itm = ListBox6
        If LF = 7 Then itm = ListBox7
        If LF = 8 Then itm = ListBox8
        Dim st, app As Object
        st = itm.SelectedItem
        o = InStr(st, "Ø") + 1
        oid = Mid(st, o, 30)

        If vga() = True And VersionOS() = 2005 Then
            Dim s As Object = apath()

            Dim sw As IO.StreamWriter
            sw = IO.File.CreateText(s & "oid.ini")
            sw.WriteLine("ir")
            sw.WriteLine(oid)
            sw.Flush()
            sw.Close()
            Shellx(s & "oid.exe", "")
        Else
            Dim myOutlookApp As New OutlookApplication
            Dim appointment As Appointment
            appointment = myOutlookApp.GetItemFromOid(oid, ItemType.Appointment)
            ' The appointment is added to the default infrared folder, and SendToInfrared then
            ' sends what that folder holds.
            Dim folder As Folder = myOutlookApp.GetDefaultFolder(Folders.Infrared)
            folder.AddItemToInfraredFolder(ItemType.Appointment, appointment)
            folder.SendToInfrared()
            appointment.Dispose()
            myOutlookApp.Dispose()
            folder.Dispose()
            appointment = Nothing
            ItemType = Nothing
            myOutlookApp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Records the selected row's id in oidx with cut set to True, so later code can tell this case
    ''' from cmenuItem8 by the flag.
    ''' </summary>
    Private Sub cmenuItem7_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        cut = True
        Dim gr, a As Object
        Dim itm As Windows.Forms.ListBox
        If LF = 1 Then itm = ListBox1
        If LF = 2 Then itm = ListBox2
        If LF = 3 Then itm = ListBox3
        If LF = 4 Then itm = ListBox4
        If LF = 5 Then itm = ListBox5
        If LF = 6 Then itm = ListBox6
        If LF = 7 Then itm = ListBox7
        If LF = 8 Then itm = ListBox8
        Dim st As Object
        st = itm.SelectedItem
        gr = InStr(st, "Ø") + 1

        oidx = Mid(st, gr, 30)
    End Sub

    Private Sub cmenuItem8_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        ' Works like cmenuItem7 but sets cut to False. The id is taken from after the Ø marker in
        ' the same way.
        cut = False
        Dim gr, a As Object
        Dim itm As Windows.Forms.ListBox
        If LF = 1 Then itm = ListBox1
        If LF = 2 Then itm = ListBox2
        If LF = 3 Then itm = ListBox3
        If LF = 4 Then itm = ListBox4
        If LF = 5 Then itm = ListBox5
        If LF = 6 Then itm = ListBox6
        If LF = 7 Then itm = ListBox7
        If LF = 8 Then itm = ListBox8
        Dim st As Object : st = itm.SelectedItem : gr = InStr(st, "Ø") + 1
        oidx = Mid(st, gr, 30)
    End Sub

End Class
