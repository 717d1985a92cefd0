' Reads appointments from the Pocket Outlook calendar through InTheHand.PocketOutlook and turns
' each one into a text line for the week view's list boxes; it also computes week numbers,
' converts times to a 12-hour form and saves display settings. The Public fields below are the
' shared state: montag and sonntag bound the week, cat filters by category, first picks a Sunday
' or Monday start, and ampm, ttime and m33 shape each line. readCalendarX fills the day columns
' LX2 to LX8, readTodayX adds multi-day entries to the same columns one day at a time, and
' readTodayAll lists multi-day entries in a single list box. montag, sonntag and cat must hold
' usable values before any of these runs, because each one builds its Restrict filters from them.
Option Strict Off
Option Explicit On

Imports InTheHand.PocketOutlook

Module Module1

    Public ID, Jahr, Monat As Object
    ''' <summary>
    ''' With As New, each of the four names gets its own Button instance.
    ''' </summary>
    Public Bx1, Bx2, Bx3, Bx4 As New Button
    ''' <summary>
    ''' The bound 7 gives eight elements, indices 0 to 7.
    ''' </summary>
    Public wdy(7) As Object
    Public datex As Date
    Public ffh, ffv As Color
    Public datey, ampm, dateR As Object
    ''' <summary>
    ''' first True makes Sunday the first display column, ampm turns on 12-hour times, ttime shows
    ''' start and end times, and m33 True stops an overnight entry from being listed a second time
    ''' on its end day.
    ''' </summary>
    Public first, m27, m33, ttime, weck, mehr As Boolean
    Public CM As New System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Lower and upper bounds of the displayed week; they are concatenated into Restrict filters
    ''' and passed to CDate, so they must hold date-convertible values.
    ''' </summary>
    Public montag, sonntag As Object
    ''' <summary>
    ''' cat is the category filter; an empty value or "*.*" means no category restriction.
    ''' </summary>
    Public cat, grx As Object
    ''' <summary>
    ''' LX2 to LX8 are the seven day columns in display order; LX1 receives the multi-day list
    ''' through ThreadWork.DoWork1.
    ''' </summary>
    Public LX1, LX2, LX3, LX4, LX5, LX6, LX7, LX8 As ListBox
    Public colory, flash As Boolean
    Public co1, co2, co3, co4, co5, co6, co7, co8 As Color
    Public PX3 As ProgressBar
    Public TX2, TX5 As Timer
    Public LB1 As Label
    Public TXX As Object


    ''' <summary>
    ''' Fills the seven day columns with appointments that start between montag and sonntag, one
    ''' formatted line per entry, and advances PX3 as columns receive items.
    ''' </summary>
    Sub readCalendarX()
        On Error Resume Next
        Dim olApp As New OutlookApplication
        Dim oAppointment As Appointment
        Dim outlookCal As OutlookItemCollection
        Dim z, u, stt, dateStr, dateEnd, subject, nr, wochentag, dayt, ort, bt, kk, dday, w As Object
        outlookCal = olApp.Calendar.Items
        ' Recurring appointments are expanded into separate occurrences, so each occurrence in the
        ' week gets its own line.
        outlookCal.IncludeRecurrences = True
        outlookCal.Sort("[Start]", False)
        mouse(11)
        outlookCal = outlookCal.Restrict("[Start] >= " & chr(34) & montag & chr(34) & " AND [Start] <= " & chr(34) & sonntag & chr(34))
        ' The category filter is applied on top of the date filter, so both must match.
        If cat <> "" And cat <> "*.*" Then outlookCal = outlookCal.Restrict("[Categories] = " & chr(34) & cat & chr(34))
        dateStr = datex
        dday = VersionOS()
        For Each oAppointment In outlookCal
            nr = nr + 1
            subject = oAppointment.Subject
            ' Appointments with an empty subject are never listed.
            If subject <> "" Then
                dateStr = ""
                dateStr = FormatDateTime((oAppointment.Start), DateFormat.ShortDate) '29.04.2003
                dateEnd = FormatDateTime((oAppointment.End), DateFormat.ShortDate) '29.04.2003
                ' kk counts calendar days from the start date to the end date: 0 when both fall on
                ' the same day, 1 when the entry ends the next day.
                kk = DateDiff(DateInterval.Day, dateStr, dateEnd)
                ' Entries spanning one or more days are skipped here when VersionOS returns 2003
                ' or 2004, and those spanning more than one day when it returns 2005 or later;
                ' readTodayX lists multi-day entries separately.
                If Not (kk >= 1 And (dday = 2003 Or dday = 2004)) AndAlso Not (kk > 1 And dday >= 2005) Then
                    dayt = FormatDateTime((oAppointment.Start), DateFormat.ShortTime)
                    u = FormatDateTime((oAppointment.End), DateFormat.ShortTime)
                    ' All-day entries keep their 24-hour strings, so their "00:00" start still
                    ' matches the blanking test below.
                    If ampm = True And oAppointment.AllDayEvent = False Then
                        dayt = convertUSTime(dayt)
                        u = convertUSTime(u)
                    End If
                    ' With ttime on, a 09:00 to 10:30 entry shows as "09:00-10:30", and an entry
                    ' whose start and end times are equal shows one time.
                    If ttime = True Then
                        If dayt <> u Then
                            z = dayt & "-" & u
                        Else
                            z = dayt
                        End If
                    Else
                        z = dayt
                    End If
                    wochentag = " "
                    ' A midnight time, as with all-day entries, or an end time of 00:01 clears
                    ' both the time and the separator space, so the line begins with the subject.
                    If z = "00:00" Then z = "" : wochentag = ""
                    If u = "00:01" Then z = "" : wochentag = ""
                    ort = ""
                    ort = oAppointment.Location
                    If ort <> "" Then ort = " (" & ort & ")"
                    bt = ""
                    stt = oAppointment.Body
                    ' dayt is reused here to hold the reminder flag.
                    dayt = oAppointment.ReminderSet
                    If stt <> "" Then bt = pOutlook.bodyx
                    If dayt = True Then bt = bt & pOutlook.klingel
                    ' Any of the six recurrence types sets u to 1 and adds the wieder marker; u is
                    ' reused later for the end weekday.
                    w = oAppointment.RecurrencePattern.RecurrenceType
                    Select Case w
                        Case RecurrenceType.olRecursDaily : u = 1
                        Case RecurrenceType.olRecursWeekly : u = 1
                        Case RecurrenceType.olRecursMonthly : u = 1
                        Case RecurrenceType.olRecursMonthNth : u = 1
                        Case RecurrenceType.olRecursYearly : u = 1
                        Case RecurrenceType.olRecursYearNth : u = 1
                        Case Else : u = 0
                    End Select
                    If u = 1 Then bt = bt & pOutlook.wieder
                    If Len(bt) > 0 Then bt = "(" & bt & ")"
                    ' Line layout: time, space, subject, location in parentheses, markers in
                    ' parentheses, pOutlook.sp, then a Ø character followed by the appointment's
                    ' Oid.
                    stt = z & wochentag & subject & " " & ort & bt & pOutlook.sp & "Ø" & oAppointment.Oid
                    ' Replace with count -1 removes every erledigt marker, and one marker is then
                    ' placed at the front of the line.
                    If InStr(stt, pOutlook.erledigt) Then stt = Replace(stt, pOutlook.erledigt, "", 1, -1) : stt = pOutlook.erledigt & stt
                    ' Weekday uses the default Sunday = 1, so Monday is 2 and Saturday is 7.
                    wochentag = Weekday(dateStr)
                    ' With a Monday start, weekday 2 goes to LX2 and Sunday (1) to LX8; with a
                    ' Sunday start, every value shifts one column, so Sunday goes to LX2. PX3 is
                    ' set to a fixed step per column.
                    If first = False Then
                        If wochentag = 2 Then LX2.Items.Add(stt) : PX3.Value = 15
                        If wochentag = 3 Then LX3.Items.Add(stt) : PX3.Value = 30
                        If wochentag = 4 Then LX4.Items.Add(stt) : PX3.Value = 45
                        If wochentag = 5 Then LX5.Items.Add(stt) : PX3.Value = 60
                        If wochentag = 6 Then LX6.Items.Add(stt) : PX3.Value = 75
                        If wochentag = 7 Then LX7.Items.Add(stt) : PX3.Value = 90
                        If wochentag = 1 Then LX8.Items.Add(stt) : PX3.Value = 100
                    Else
                        If wochentag = 1 Then LX2.Items.Add(stt) : PX3.Value = 15
                        If wochentag = 2 Then LX3.Items.Add(stt) : PX3.Value = 30
                        If wochentag = 3 Then LX4.Items.Add(stt) : PX3.Value = 45
                        If wochentag = 4 Then LX5.Items.Add(stt) : PX3.Value = 60
                        If wochentag = 5 Then LX6.Items.Add(stt) : PX3.Value = 75
                        If wochentag = 6 Then LX7.Items.Add(stt) : PX3.Value = 90
                        If wochentag = 7 Then LX8.Items.Add(stt) : PX3.Value = 100
                    End If
                    ' An entry that is not all-day and ends on the following day is also added to
                    ' its end day's column, using the same column mapping as above.
                    If kk = 1 And oAppointment.AllDayEvent = False And m33 = False Then ' 23.04 anzeigen && 24.04 am 23.04
                        u = Weekday(dateEnd)
                        If first = False Then
                            If u = 2 Then LX2.Items.Add(stt) : PX3.Value = 15
                            If u = 3 Then LX3.Items.Add(stt) : PX3.Value = 30
                            If u = 4 Then LX4.Items.Add(stt) : PX3.Value = 45
                            If u = 5 Then LX5.Items.Add(stt) : PX3.Value = 60
                            If u = 6 Then LX6.Items.Add(stt) : PX3.Value = 75
                            If u = 7 Then LX7.Items.Add(stt) : PX3.Value = 90
                            If u = 1 Then LX8.Items.Add(stt) : PX3.Value = 100
                        Else
                            If u = 1 Then LX2.Items.Add(stt) : PX3.Value = 15
                            If u = 2 Then LX3.Items.Add(stt) : PX3.Value = 30
                            If u = 3 Then LX4.Items.Add(stt) : PX3.Value = 45
                            If u = 4 Then LX5.Items.Add(stt) : PX3.Value = 60
                            If u = 5 Then LX6.Items.Add(stt) : PX3.Value = 75
                            If u = 6 Then LX7.Items.Add(stt) : PX3.Value = 90
                            If u = 7 Then LX8.Items.Add(stt) : PX3.Value = 100
                        End If
                    End If
                End If
            End If
20:
        Next
        ' Progress is set to full after the loop, even when no appointment matched.
        PX3.Value = 100
        oAppointment.Dispose()
        outlookCal.Dispose()
        olApp.Dispose()
        mouse(0)
    End Sub

    ''' <summary>
    ''' Adds to the given list box one line for each appointment whose Start matches datumx, with
    ''' the time range and, for multi-day entries, a day-number range.
    ''' </summary>
    Sub readDay(ByVal listbox As ListBox, ByVal datumx As Date)
        On Error Resume Next
        Dim olApp As New OutlookApplication
        Dim oAppointment As Appointment
        Dim outlookCal As OutlookItemCollection
        Dim dayt, ort, stt, z, u, nr, dat2, wochentag As Object
        Dim d11, d12 As Date
        outlookCal = olApp.Calendar.Items
        outlookCal.IncludeRecurrences = True
        outlookCal.Sort("[Start]", False)
        mouse(11)
        ' The filter compares Start for equality with the string form of datumx.
        outlookCal = outlookCal.Restrict("[Start] = " & chr(34) & datumx & chr(34))
        If cat <> "" And cat <> "*.*" Then outlookCal = outlookCal.Restrict("[Categories] = " & chr(34) & cat & chr(34))
        For Each oAppointment In outlookCal
            nr = nr + 1
            stt = oAppointment.Subject

            d11 = CDate("")
            d12 = CDate("")

            d11 = FormatDateTime((oAppointment.Start), DateFormat.ShortDate) 'Start in Datum 29.04.2003
            d12 = FormatDateTime((oAppointment.End), DateFormat.ShortDate) 'Ende in Datum 29.04.2003

            dayt = FormatDateTime((oAppointment.Start), DateFormat.ShortTime)
            u = FormatDateTime((oAppointment.End), DateFormat.ShortTime)

            ' Unlike readCalendarX, all-day entries are converted here as well.
            If ampm = True Then
                dayt = convertUSTime(dayt)
                u = convertUSTime(u)
            End If
            If dayt <> u Then
                z = dayt & "-" & u
            Else
                z = dayt
            End If

            ' An entry spanning several days gets its start and end day numbers, for example
            ' "29-30", placed right after the time.
            If d11 <> d12 Then
                dat2 = Day(d11) & "-" & Day(d12)
            Else
                dat2 = ""
            End If

            wochentag = " "
            If z = "00:00" Then z = "" : wochentag = ""
            If u = "00:01" Then z = "" : wochentag = ""
            ort = oAppointment.Location
            If ort <> "" Then ort = " (" & ort & ")"
            ' No body, reminder or recurrence markers are added here, only time, day range,
            ' subject, location and the Ø-separated Oid.
            stt = z & dat2 & wochentag & stt & " " & ort & pOutlook.sp & "Ø" & oAppointment.Oid
            listbox.Items.Add(stt)
        Next
        oAppointment.Dispose()
        outlookCal.Dispose()
        olApp.Dispose()
        mouse(0)
    End Sub

    '21:00
    Function convertUSTime(ByVal timex As Object) As Object
        Dim result, ende, an As Object
        an = chr(13) & chr(10)
        ' Converts a time string to "hh:mm" plus "a" or "p" by reading the culture's long time
        ' format. For "9:00:00 PM", the first "m" is at position 10, so the "p" at position 9 is
        ' taken; the first colon is at position 2, so a "0" is prefixed; the next colon found from
        ' position 4 cuts the string to "09:00", giving "09:00p".
        result = FormatDateTime(CDate(timex), DateFormat.LongTime)
        ende = InStr(1, LCase(result), "m") - 1
        ' For a "p.m." style designator, the dot sits between the letter and the "m", so the step
        ' back is two characters.
        If InStr(1, result, ".m") > 0 Then ende = InStr(1, LCase(result), "m") - 2
        an = LCase(Mid(result, ende, 1)) : ' AM PM
        ende = InStr(1, result, ":")
        If ende = 2 Then result = "0" & result
        ende = InStr(4, result, ":") - 1
        result = Mid(result, 1, ende)
        convertUSTime = result & an
    End Function

    ''' <summary>
    ''' Saves the display settings to color.ini, one value per line.
    ''' </summary>
    Sub speichern()
        On Error Resume Next
        Pfad = apath()
        Dim Datei As System.IO.StreamWriter
        Dim dx As Object

        ' "color.ini" is appended directly, so the path from apath must already end with a
        ' separator.
        dx = Pfad & "color.ini"
        ' CreateText replaces any existing color.ini.
        Datei = System.IO.File.CreateText(dx)

        ' Each colour is written as three lines, R, G and B, each in the range 0 to 255. Line
        ' position alone identifies a setting, so anything reading the file back must use this
        ' exact order.
        Datei.WriteLine(ffh.R)  'Background Day
        Datei.WriteLine(ffh.G)
        Datei.WriteLine(ffh.B)

        Datei.WriteLine(ffv.R)  'Background Week
        Datei.WriteLine(ffv.G)
        Datei.WriteLine(ffv.B)

        Datei.WriteLine(first)  'Wochenbeginn
        Datei.WriteLine(ampm)   'Zeiten
        Datei.WriteLine(m27)  'Kalenderwoche
        Datei.WriteLine(m33)  'Ganztägige Termine anzeigen
        Datei.WriteLine(ttime)  'des Tage
        Datei.WriteLine(zv)  'zeit vortag
        Datei.WriteLine(zb)  'zeit nachfolgendem Tag
        Datei.WriteLine(batts)  'Kontakte im Index
        Datei.WriteLine(weck)   'Wiedereinname
        Datei.WriteLine(mehr)   'Numerische Tage anzeigen
        Datei.WriteLine(grx)  'Größe der Baumansicht
        Datei.WriteLine(flash)
        Datei.WriteLine(colory)  'Farben ändern Vortag / nachfolgende Tage
        Datei.Flush()
        Datei.Close()

    End Sub

    ''' <summary>
    ''' Returns the week number of Thisdate. Week 1 is the first week with at least four days in the
    ''' new year, and the week starts on Monday, or on Sunday when Sprache is 1 and first is set.
    ''' </summary>
    Function WocheX(ByVal Thisdate As Date) As Object
        On Error Resume Next
        Dim cal As New System.Globalization.GregorianCalendar
        Dim s As Object
        If Sprache = 0 Then s = DayOfWeek.Monday
        If Sprache = 1 Then s = DayOfWeek.Monday
        If Sprache = 1 And first = True Then s = DayOfWeek.Sunday ' 9.03.2015
        WocheX = cal.GetWeekOfYear(Thisdate, System.Globalization.CalendarWeekRule.FirstFourDayWeek, s)
        ' For Sprache 1 the reported number is one higher than the calendar's own week number.
        If Sprache = 1 Then WocheX += 1
    End Function

    Private Function firstDayofWeek() As Object

        ' DateDiff with "ww" counts week-start days between two fixed dates two days apart, using
        ' the system's first day of the week (0), so the result depends on that system setting.
        firstDayofWeek = DateDiff("ww", DateSerial(2002, 3, 3), DateSerial(2002, 3, 5), 0)
    End Function

    ''' <summary>
    ''' Computes a week number by hand, counting whole weeks from the Monday that begins week 1.
    ''' </summary>
    Function WocheY(ByVal Thisdate As Object) As Object
        On Error Resume Next
        Dim YearStart As Object = 0
        Dim YearStartWeek As Object = 0
        ' This picks the day-of-January of week 1's Monday. Jan 1 on a Friday gives 5 - 6 = -1,
        ' then +5 = 4, so week 1 starts on Jan 4. Jan 1 on a Wednesday gives 1, then -2 = -1, and
        ' DateSerial rolls that back to Dec 30.
        YearStart = 5 - Weekday(DateSerial(Year(Thisdate), 1, 1))
        If YearStart < 0 Then
            YearStart += 5
        Else
            YearStart -= 2
        End If
        ' The number of days from that Monday to Thisdate; a negative count means the date belongs
        ' to the previous year's last week.
        YearStartWeek = DateDiff("d", DateSerial(Year(Thisdate), 1, YearStart), Thisdate)
        If YearStartWeek < 0 Then
            YearStart = 5 - Weekday(DateSerial(Year(Thisdate) - 1, 1, 1))
            If YearStart < 0 Then
                YearStart += 5
            Else
                YearStart -= 2
            End If
            ' Counts from the previous year's week-1 Monday instead, for early January dates that
            ' fall before this year's week 1.
            WocheY = DateDiff(DateInterval.Day, DateSerial(Year(Thisdate) - 1, 1, YearStart), Thisdate) \ 7 + 1
        Else
            ' Days 0 to 6 are week 1 and days 7 to 13 are week 2; with Jan 4 as the start, Jan 10
            ' is 6 days in (week 1) and Jan 11 is 7 days in (week 2).
            WocheY = YearStartWeek \ 7 + 1
        End If
        If WocheY = 0 Then WocheY = 52
    End Function

    ''' <summary>
    ''' Clears the given list box and adds one line for each multi-day appointment that overlaps the
    ''' week containing sonntag; TX2 runs during the read and LB1 is shown when it ends.
    ''' </summary>
    Sub readTodayAll(ByVal Listbox As ListBox)
        On Error Resume Next
        TX2.Enabled = True
        Dim oAppointment As Appointment
        Dim outlookCal As OutlookItemCollection
        Dim subject, anzahl, ort, ortx, idx, dateStr, zz, kk, ww As Object
        Dim d11, d12 As Object
        Dim e4, e4x As Object
        Dim bodytext, reminder, bt, leer As Object
        Dim kkx As Object
        Dim sonntagy, montagy As Object
        Dim lol, x, nrx, gg As Object
        Dim dday, von As Object
        Dim an As Object = chr(13) & chr(10)

        Listbox.Items.Clear()
        Dim olApp As New OutlookApplication
        ' The search starts 31 days before montag, so entries that began up to a month earlier and
        ' still run into the displayed week pass the filter.
        von = FormatDateTime(DateAdd(DateInterval.Day, -31, CDate(montag)), DateFormat.ShortDate)
        sonntagy = FormatDateTime(CDate(sonntag), DateFormat.ShortDate) 'sonntag
        outlookCal = olApp.Calendar.Items
        ' Recurrences are not expanded, so a recurring multi-day entry is considered only through
        ' its stored item.
        outlookCal.IncludeRecurrences = False '25.06.2010
        outlookCal.Sort("[Start]", False) ' new
        outlookCal = outlookCal.Restrict("[Start] >= " & chr(34) & von & chr(34) & " AND [Start] <= " & chr(34) & sonntagy & chr(34))

        If cat <> "" And cat <> "*.*" Then outlookCal = outlookCal.Restrict("[Categories] = " & chr(34) & cat & chr(34))
        ' anzahl is at least 1 whenever the loop body runs, so the percentage division below never
        ' divides by zero.
        anzahl = outlookCal.Count
        kkx = "-1"
        idx = "-1"
        lol = "-1"
        zz = sonntag ' letztes Datensätz Main
        x = sonntag ' letztes Datensätz Day
        dateStr = sonntag ' Datum in Datenbank als String
        leer = Space(100)
        nrx = 0
        dday = VersionOS()
        For Each oAppointment In outlookCal
            dateStr = "" ' Datum in Datenbank als String = oAppointment.Start
            dateStr = FormatDateTime((oAppointment.Start), DateFormat.ShortDate) 'Start in Datum 29.04.2003
            d12 = FormatDateTime((oAppointment.End), DateFormat.ShortDate) 'Ende in Datum 29.04.2003
            ' When VersionOS returns 2005 or later, an all-day entry's end date is moved back one
            ' day, so a one-day all-day entry gets a span of 0 and is left out.
            If dday >= 2005 And oAppointment.AllDayEvent = True Then d12 = DateAdd(DateInterval.Day, -1, d12) ' 4.1.2016

            ' Takes the first 6 characters of the short date (Sprache 0) or 5 otherwise; with a
            ' date like 29.04.2003, six characters give "29.04.".
            If Sprache = 0 Then e4 = 6 Else e4 = 5
            e4x = Mid((dateStr), 1, e4) : ' Startdatum Fragment 16.01.2019
            e4 = Mid((d12), 1, e4) : ' Endedatum fragment

            ' With ttime on, the label is "start-end" as date fragments, or empty for a single
            ' day; otherwise it is day numbers such as "29.-30.".
            If ttime = True Then
                If dateStr <> d12 Then
                    montagy = e4x & "-" & e4
                Else
                    montagy = ""
                End If
            Else
                montagy = Day(dateStr) & ".-" & Day(d12) & "."
            End If

            ort = ""
            kk = DateDiff(DateInterval.Day, dateStr, d12)
            ' d11 and d12 are reused from here on to hold week numbers.
            ww = WocheX(sonntag)
            d11 = WocheX(dateStr)
            d12 = WocheX(d12)
            ' The entry spans at least one night and its start week is at or before the week of
            ' sonntag while its end week is at or after it. The second clause covers the year end,
            ' where an entry ending in week 1 must still show while the displayed week is 52 or
            ' 53.
            If kk >= 1 And (d11 <= ww And d12 >= ww Or (d12 = 1 And (ww = 52 Or ww = 53))) Then ' sonderfall kw 52 , kw1 or kw2
                subject = oAppointment.Subject
                ortx = " (" & oAppointment.Location & ")"
                If ortx = " ()" Then ortx = ""
                bt = ""
                bodytext = oAppointment.Body
                reminder = oAppointment.ReminderSet
                If bodytext <> "" Then bt = pOutlook.bodyx
                If reminder = True Then bt = bt & pOutlook.klingel
                x = oAppointment.RecurrencePattern.RecurrenceType
                Select Case x
                    Case RecurrenceType.olRecursDaily : lol = 1
                    Case RecurrenceType.olRecursWeekly : lol = 1
                    Case RecurrenceType.olRecursMonthly : lol = 1
                    Case RecurrenceType.olRecursMonthNth : lol = 1
                    Case RecurrenceType.olRecursYearly : lol = 1
                    Case RecurrenceType.olRecursYearNth : lol = 1
                    Case Else : lol = 0
                End Select
                If lol = 1 Then bt = bt & pOutlook.wieder
                If Len(bt) > 0 Then bt = "(" & bt & ")"
                ' The 100 spaces push the Ø-separated Oid far to the right of the visible text.
                idx = montagy & " " & subject & " " & ortx & bt & leer & "Ø" & oAppointment.Oid
                If InStr(idx, pOutlook.erledigt) Then idx = Replace(idx, pOutlook.erledigt, "", 1, -1) : idx = pOutlook.erledigt & idx
                Listbox.Items.Add(idx)
            End If

            kkx = montagy
            idx = subject
            lol = ort
            nrx += 1
            ' Progress is the share of items processed: with 4 items, the second one sets PX3 to
            ' 50.
            kk = (((nrx * 100) / anzahl))
            gg = kk Mod 1 : ' Gesamt in Prozent angegeben
            PX3.Value = kk

        Next
        oAppointment.Dispose()
        outlookCal.Dispose()
        olApp.Dispose()
        TX2.Enabled = False
        LB1.Visible = True
    End Sub

    ''' <summary>
    ''' Places multi-day appointments overlapping the displayed week into the day columns, adding
    ''' one copy for each day of the span that falls inside that week.
    ''' </summary>
    Sub readTodayX()
        On Error Resume Next
        Dim oAppointment As Appointment
        Dim outlookCal As OutlookItemCollection
        Dim subject, anzahl, ort, idx, leer, zz, kk, ww, ww2 As Object
        Dim d11, d12 As Date
        Dim kkx, e4, e4x, bt, bodytext, reminder, stt, DateX2, tg, rest As Object
        Dim sonntagy, montagy As Object
        Dim lol, x, nrx, gg As Object
        Dim dday, wochentag, von As Object
        Dim an As Object = chr(13) & chr(10)
        Dim olApp As New OutlookApplication

        ' As in readTodayAll, the range reaches 31 days back from montag so that long entries
        ' which started earlier are found.
        von = FormatDateTime(DateAdd(DateInterval.Day, -31, CDate(montag)), DateFormat.ShortDate)

        sonntagy = FormatDateTime(CDate(sonntag), DateFormat.ShortDate) 'sonntag

        outlookCal = olApp.Calendar.Items
        outlookCal.IncludeRecurrences = False
        outlookCal.Sort("[Start]", False) ' new

        outlookCal = outlookCal.Restrict("[Start] >= " & chr(34) & von & chr(34) & " AND [Start] <= " & chr(34) & sonntagy & chr(34))
        If cat <> "" And cat <> "*.*" Then outlookCal = outlookCal.Restrict("[Categories] = " & chr(34) & cat & chr(34))

        anzahl = outlookCal.Count

        kkx = "-1"
        idx = "-1"
        lol = "-1"
        zz = sonntag ' letztes Datensätz Main
        x = sonntag ' letztes Datensätz Day
        d11 = CDate(sonntag)
        leer = Space(100)
        nrx = 0
        dday = VersionOS()
        ' gg holds the week number of the displayed week and is compared against each entry's
        ' start and end weeks.
        gg = WocheX(sonntag)

        For Each oAppointment In outlookCal
            d11 = CDate("")
            d12 = CDate("")
            d11 = CDate(FormatDateTime((oAppointment.Start), DateFormat.ShortDate)) 'Start in Datum 29.04.2003
            d12 = CDate(FormatDateTime((oAppointment.End), DateFormat.ShortDate)) 'Ende in Datum 29.04.2003

            ' When VersionOS returns 2005 or later, an all-day entry's end date is moved back one
            ' day before the span is counted.
            If dday >= 2005 And oAppointment.AllDayEvent = True Then
                d12 = DateAdd(DateInterval.Day, -1, d12) ' 4.1.2016
            End If

            If Sprache = 0 Then e4 = 6 Else e4 = 5
            e4x = Mid(CStr(d11), 1, e4) : ' Startdatum Fragment 16.01.2019
            e4 = Mid(CStr(d12), 1, e4) : ' Endedatum fragment

            If ttime = True Then
                If d11 <> d12 Then
                    montagy = e4x & "-" & e4
                Else
                    montagy = ""
                End If
            Else
                montagy = Day(d11) & ".-" & Day(d12) & "."
            End If

            kk = DateDiff(DateInterval.Day, d11, d12)
            ww = WocheX(d11)
            ww2 = WocheX(d12)

            bt = ""

            bodytext = oAppointment.Body
            reminder = oAppointment.ReminderSet
            If bodytext <> "" Then bt = pOutlook.bodyx
            If reminder = True Then bt = bt & pOutlook.klingel
            x = oAppointment.RecurrencePattern.RecurrenceType
            Select Case x
                Case RecurrenceType.olRecursDaily : lol = 1
                Case RecurrenceType.olRecursWeekly : lol = 1
                Case RecurrenceType.olRecursMonthly : lol = 1
                Case RecurrenceType.olRecursMonthNth : lol = 1
                Case RecurrenceType.olRecursYearly : lol = 1
                Case RecurrenceType.olRecursYearNth : lol = 1
                Case Else : lol = 0
            End Select
            If lol = 1 Then bt = bt & pOutlook.wieder
            If Len(bt) > 0 Then bt = "(" & bt & ")"
            ' This is the same overlap test as readTodayAll, but kk > 0 is required, so an entry
            ' must span at least one night.
            If kk > 0 And (ww <= gg And ww2 >= gg Or (ww2 = 1 And (gg = 52 Or gg = 53))) Then
                ' Walks every day of the span from the start date. An entry from Friday to Tuesday
                ' yields five days, and only those that fall in the displayed week are listed.
                For tg = 0 To kk
                    DateX2 = DateAdd(DateInterval.Day, tg, d11)
                    If WocheX(DateX2) = gg Then
                        subject = oAppointment.Subject
                        ort = " (" & oAppointment.Location & ")"
                        If ort = " ()" Then ort = ""
                        stt = montagy & " " & subject & " " & ort & bt & leer & "Ø" & oAppointment.Oid
                        ' The column mapping matches readCalendarX: with first False, Monday goes
                        ' to LX2 and Sunday to LX8; with first True, Sunday goes to LX2.
                        wochentag = Weekday(DateX2)
                        If first = False Then
                            If wochentag = 2 Then LX2.Items.Add(stt)
                            If wochentag = 3 Then LX3.Items.Add(stt)
                            If wochentag = 4 Then LX4.Items.Add(stt)
                            If wochentag = 5 Then LX5.Items.Add(stt)
                            If wochentag = 6 Then LX6.Items.Add(stt)
                            If wochentag = 7 Then LX7.Items.Add(stt)
                            If wochentag = 1 Then LX8.Items.Add(stt)
                        Else
                            If wochentag = 1 Then LX2.Items.Add(stt)
                            If wochentag = 2 Then LX3.Items.Add(stt)
                            If wochentag = 3 Then LX4.Items.Add(stt)
                            If wochentag = 4 Then LX5.Items.Add(stt)
                            If wochentag = 5 Then LX6.Items.Add(stt)
                            If wochentag = 6 Then LX7.Items.Add(stt)
                            If wochentag = 7 Then LX8.Items.Add(stt)
                        End If
                    End If
                Next
            End If
            nrx += 1
            ' Progress runs from 0 to 100 in proportion to the items processed; the loop body only
            ' runs when anzahl is at least 1.
            kk = (((nrx * 100) / anzahl))
            rest = kk Mod 1 ' Gesamt in Prozent angegeben
            PX3.Value = kk
        Next
        oAppointment.Dispose()
        outlookCal.Dispose()
        olApp.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a yes or no word in the current language for whether Jahreszahl is a Gregorian leap
    ''' year, rather than a Boolean.
    ''' </summary>
    Function IstSchaltjahr(ByVal Jahreszahl As Integer) As Object
        Dim result As Object
        ' Divisible by 4 and not by 100 unless also by 400: 2000 is a leap year and 1900 is not.
        IstSchaltjahr = Jahreszahl Mod 4 = 0 And (Jahreszahl Mod 100 <> 0 Or Jahreszahl Mod 400 = 0)
        If IstSchaltjahr = True Then
            ' For a Sprache value other than 0 or 1, result stays unassigned and the function
            ' returns Nothing.
            If Sprache = 0 Then result = "Ja"
            If Sprache = 1 Then result = "Yes"
        Else
            If Sprache = 0 Then result = "Nein"
            If Sprache = 1 Then result = "No"
        End If
        IstSchaltjahr = result
    End Function

    ''' <summary>
    ''' Wraps the readers as parameterless shared subs, the shape a ThreadStart delegate needs;
    ''' DoWork1 fills LX1 with the multi-day list and DoWork2 fills the day columns.
    ''' </summary>
    Public Class ThreadWork
        Shared Sub DoWork1()
            readTodayAll(LX1)
        End Sub

        Shared Sub DoWork2()
            readCalendarX()
        End Sub
    End Class

End Module
