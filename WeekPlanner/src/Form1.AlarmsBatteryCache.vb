' Reads the device clock's alarm entries from the registry and adds each enabled alarm as a text
' line to the LX day lists. It also shows battery percentage, charging state, temperature and
' voltage in two labels, plays a sound at certain charge levels, and keeps the last level in the
' registry. It totals the items in ListBox1 to ListBox8 and can store or restore their contents
' per week in two arrays. cacheinit must run before cacheset or cacheread, because it is what
' sizes those arrays.
Imports System.collections
Imports OutlookControls
Imports System.io
Imports Microsoft.VisualBasic
Imports OpenNETCF.Windows.Forms
Imports InTheHand.Win32
Imports InTheHand.Win32.Registry

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Public Sub readweck()
        Dim z, y, x, xx
        Dim a As Date
        Dim b
        On Error Resume Next
        a = CDate("00:00:00")
        Dim key As RegistryKey
        Dim ss
        key = LocalMachine.OpenSubKey("Software\Microsoft\Clock\", True)
        ' Each key is closed before the next one is opened, the last one after the loop.
        For y = 0 To key.SubKeyCount - 1
            key.Close()
            key = LocalMachine.OpenSubKey("Software\Microsoft\Clock\" & y, True)
            Dim c() As Byte
            Dim d() As Byte
            Dim e() As Byte
            Dim tx As String
            c = key.GetValue("AlarmTime")
            d = key.GetValue("AlarmFlags")
            e = key.GetValue("AlarmDays")
            tx = CStr(key.GetValue("AlarmText"))
            Dim t
            t = Int("&H" & Hex(c(1).ToString) & Strings.Right("0" & Hex(c(0).ToString), 2))
            x = Int("&H" & Hex(d(0).ToString))
            If x = 1 Then b = klingel & " " Else b = "   "
            ss = ""
            ' The AlarmDays bytes are joined from the last to the first, so the highest-order byte
            ' comes first in the hex string.
            For z = e.Length - 1 To 0 Step -1
                ss = ss & Hex(e(z).ToString)
            Next
            ss = Int("&H" & ss)
            xx = " " & WeekDays3(ss)
            t = DateAdd(DateInterval.Minute, Int(t), a)
            t = Format(t, "HH:mm")
            b = t & " Alarm#" & y + 1 & " (" & b & tx & ")" & sp & "Ø"
            If x = 1 Then
                ' The same alarm text can go into several lists, one for each day z where wdy(z)
                ' is 1.
                For z = 7 To 1 Step -1
                    xx = wdy(z)
                    If first = False Then

                        ' When first is False, day 7 goes to LX2 and day 1 to LX8. Otherwise the
                        ' mapping shifts by one, with day 1 going to LX2 and days 7 to 2 going to
                        ' LX3 to LX8.
                        If z = 7 And xx = 1 Then LX2.Items.Add(b)
                        If z = 6 And xx = 1 Then LX3.Items.Add(b)
                        If z = 5 And xx = 1 Then LX4.Items.Add(b)
                        If z = 4 And xx = 1 Then LX5.Items.Add(b)
                        If z = 3 And xx = 1 Then LX6.Items.Add(b)
                        If z = 2 And xx = 1 Then LX7.Items.Add(b)
                        If z = 1 And xx = 1 Then LX8.Items.Add(b)
                    Else
                        If z = 1 And xx = 1 Then LX2.Items.Add(b)
                        If z = 7 And xx = 1 Then LX3.Items.Add(b)
                        If z = 6 And xx = 1 Then LX4.Items.Add(b)
                        If z = 5 And xx = 1 Then LX5.Items.Add(b)
                        If z = 4 And xx = 1 Then LX6.Items.Add(b)
                        If z = 3 And xx = 1 Then LX7.Items.Add(b)
                        If z = 2 And xx = 1 Then LX8.Items.Add(b)
                    End If
                Next
            End If
        Next
        key.Close()
    End Sub
    Public Sub battery()
        On Error Resume Next
        Dim psta
        Dim batti
        Dim lade
        Dim t, t2, t3, volt
        Dim Charger
        Charger = ""
        batti = BatteryLife1.BatteryLifePercent
        lade = BatteryLife1.ACPowerStatus
        If lade = 1 Then
            If sprache = 0 Then Charger = "wird geladen..."
            If sprache = 1 Then Charger = "charging..."
        End If
        ' A level of 100 sets "full" even while charging, because this check comes after the
        ' charging check and overwrites it.
        If batti = 100 Then
            If sprache = 0 Then Charger = "voll"
            If sprache = 1 Then Charger = "full"
        End If
        t = eintraege()
        Label9.Text = t
        ' The raw value is in tenths and is rounded to whole degrees, so 287 gives 29.
        t3 = CInt(GetSystemPowerStatusEx3(45) / 10)

        If t3 = 0 Then t2 = ""
        If t3 <> 0 Then
            t2 = t3 & "°C "
            ' When Sprache3 is &H409, the reading is shown in Fahrenheit instead, so 30 gives 86.
            If Sprache3 = &H409 Then t2 = CStr(CInt(t3 * 9 / 5 + 32)) & "°F "
        End If
        volt = FormatNumber(GetSystemPowerStatusEx3(25) / 1000, 1)
        t = " (" & t2 & volt & "V)"
        If volt = 0 Then t = ""
        If sprache = 0 Then Label11.Text = "Akku: " & batti & "% " & Charger & t
        If sprache = 1 Then Label11.Text = "Battery: " & batti & "% " & Charger & t
        If batts = False Then Exit Sub
        Dim key As RegistryKey = LocalMachine.OpenSubKey("Software\Telvotra", True)
        Dim o
        o = key.GetValue("Batt")
        If (batti Mod 10 = 0 Or batti Mod 25 = 0) And o <> batti Then
            If sprache = 0 Then Call BattSound(batti, lade)
            If sprache = 1 Then Call BattSoundEN(batti, lade)
        End If
        key.SetValue("Batt", batti, RegistryValueKind.DWord)
        key.Close()
    End Sub
    ''' <summary>
    ''' The count is followed by a German or an English phrase. If sprache is any other value,
    ''' nothing is returned.
    ''' </summary>
    Public Function eintraege()
        Dim t = 0
        Dim xx
        For xx = 1 To 8
            Dim list As ListBox
            If xx = 1 Then list = ListBox1
            If xx = 2 Then list = ListBox2
            If xx = 3 Then list = ListBox3
            If xx = 4 Then list = ListBox4
            If xx = 5 Then list = ListBox5
            If xx = 6 Then list = ListBox6
            If xx = 7 Then list = ListBox7
            If xx = 8 Then list = ListBox8
            t = t + list.Items.Count
        Next
        If sprache = 0 Then Return t & " Einträge diese Woche"
        If sprache = 1 Then Return t & " Entries this week"
    End Function

    Public Sub cacheinit()
        ' Index 1 to 8 is the list and the second index is the week number. The last index holds
        ' up to 101 items, 0 to 100.
        ReDim cachex(8, 53, 100)
        ReDim cachec(8, 53)
    End Sub

    Public Sub cacheset()
        Dim list As ListBox
        On Error Resume Next
        Dim a1
        Dim a2
        Dim mm
        Dim i
        mm = WocheX(montag)
        For i = 1 To 8
            If i = 1 Then list = ListBox1
            If i = 2 Then list = ListBox2
            If i = 3 Then list = ListBox3
            If i = 4 Then list = ListBox4
            If i = 5 Then list = ListBox5
            If i = 6 Then list = ListBox6
            If i = 7 Then list = ListBox7
            If i = 8 Then list = ListBox8
            a2 = list.Items.Count - 1

            For a1 = 0 To a2
                Dim t
                t = list.Items(a1)
                cachex(i, mm, a1) = t
            Next
            ' The stored value is the last item index, not the count, so an empty list stores -1
            ' and cacheread then reads nothing back for it.
            cachec(i, mm) = a2
        Next
    End Sub
    ''' <summary>
    ''' Items are added to whatever the lists already hold. The result is True only if at least one
    ''' restored entry is non-empty.
    ''' </summary>
    Public Function cacheread() As Boolean
        Dim list As ListBox
        On Error Resume Next

        Dim a1
        Dim a2
        Dim mm
        Dim i
        Dim ok
        mm = WocheX(montag)
        ok = False
        For i = 1 To 8
            If i = 1 Then list = ListBox1
            If i = 2 Then list = ListBox2
            If i = 3 Then list = ListBox3
            If i = 4 Then list = ListBox4
            If i = 5 Then list = ListBox5
            If i = 6 Then list = ListBox6
            If i = 7 Then list = ListBox7
            If i = 8 Then list = ListBox8

            For a1 = 0 To cachec(i, mm)
                Dim t
                t = cachex(i, mm, a1)
                list.Items.Add(t)
                If t <> "" Then ok = True
            Next
        Next
        Return ok
    End Function

End Class
