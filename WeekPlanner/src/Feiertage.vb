''' <summary>
''' Builds yearly lists of holidays and moon phases for a ListView. feiertageX fills the shared
''' termine table with a name and a rule text per row for the table chosen by land. It turns each
''' rule into a date with fDatum, which measures Easter-based rules from Ostern, then calls GetMin
''' once per row to list the rows in date order, using the ix flags to skip rows already listed.
''' mondphase starts from the date returned by osterMond and steps in quarter lunar cycles, writing
''' the phases that fall in the year to the list and to termine. Both read the year from Jahr and
''' report progress on the ProgressBars held in PX and PX2.
''' </summary>
Module Feiertage
    Public Holidays() As Object

    ''' <summary>
    ''' Shared row table. Column 1 holds the display name, column 2 the rule text that fDatum
    ''' parses, column 4 the computed date, column 3 that date as yyyymmdd text used for sorting,
    ''' and column 0 a two-letter weekday. Row 0 is not filled by the holiday code. mondphase reuses
    ''' columns 1 and 2 for date text and phase label. Every ReDim of it here discards the previous
    ''' rows.
    ''' </summary>
    Public termine(512, 5) As Object
    ''' <summary>
    ''' Per-row listed flag for the sort in feiertageX: each row is set to 0 after its date is
    ''' computed, and GetMin sets the row it returns to 1, so no row is picked twice.
    ''' </summary>
    Public ix(64) As Object

    Public yearL As Object
    Public lx As Object
    ''' <summary>
    ''' Highest filled row of the holiday table; each land branch sets it, and it is lowered to 5
    ''' when Share is True.
    ''' </summary>
    Public maxx As Object
    ''' <summary>
    ''' Row bound for mondphase: 50 while the phases are generated, afterwards the number of rows
    ''' actually written.
    ''' </summary>
    Public maxy As Object

    ''' <summary>
    ''' Selects which holiday table feiertageX builds, 0 to 5; any other value leaves termine and
    ''' maxx as they were.
    ''' </summary>
    Public land As Object

    ''' <summary>
    ''' Progress bar for feiertageX. The date pass writes values up to 50 and the listing pass up to
    ''' 100; at the end it is set to its Maximum.
    ''' </summary>
    Public PX As ProgressBar
    ''' <summary>
    ''' Progress bar for mondphase: reset to 0 and shown at the start, advanced per pass, then set
    ''' to 100.
    ''' </summary>
    Public PX2 As ProgressBar

    ''' <summary>
    ''' Returns the first character, lower-cased, of the current culture's month-day pattern. A
    ''' pattern starting with the day gives "d", and mondphase treats every other result as
    ''' month-first.
    ''' </summary>
    Public Function getFirstDayFormat() As Object
        'gets whether day or month comes first (d or m) by system culture
        Dim tempx As Object
        Dim tempy As System.Globalization.DateTimeFormatInfo
        tempx = System.Globalization.CultureInfo.CurrentCulture.Name
        ' Passing False builds the culture from its defaults, so custom regional settings of the
        ' user do not change the result.
        tempy = New System.Globalization.CultureInfo(CType(tempx, String), False).DateTimeFormat
        getFirstDayFormat = LCase(Mid(tempy.MonthDayPattern, 1, 1))
    End Function

    ''' <summary>
    ''' Returns a "MM/DD" text for the land 3 row labelled Orthodox Easter, built from the year's
    ''' remainders by 4, 7 and 19. Example 2024: remainders 0, 1 and 10 give mondx = 205 Mod 30 = 25
    ''' and einer = 160 Mod 7 = 6. So Ostersontagx = 25 + 6 + 13 = 44, which is above 39 and becomes
    ''' 44 - 39 = 5 in May, giving "05/05".
    ''' </summary>
    Function OSTERORTHO(ByVal Jahr As Object) As Object
        On Error Resume Next
        'Funktion zur Berechnung der Ostertage
        ' die Rechtfertigung zur Anwendung dieser
        ' Formel beruht auf der Vorschrift, die
        ' Ostern folgendermaßen zu bestimmen:
        '    "Ostern ist der erste Sonntag, der
        ' auf den ersten Vollmond im Frühlingsanfang
        ' folgt."
        Dim Ostersontagx, tausendender, hunderter, zehner, einer, mondx
        tausendender = Jahr Mod 4
        hunderter = Jahr Mod 7
        zehner = Jahr Mod 19

        mondx = ((19 * zehner) + 15) Mod 30

        einer = ((2 * tausendender) + (4 * hunderter) + (6 * mondx) + 6) Mod 7

        ' Ostersontagx is a single day count: up to 9 maps into March as value + 22, 10 to 39 into
        ' April as value - 9, and above 39 into May as value - 39.
        Ostersontagx = (einer + mondx) + 13
        'Funktion zur Feststellung des Osterdatums
        If Ostersontagx > 39 Then
            Ostersontagx = Ostersontagx - 39
            Monat = "05"
        ElseIf Ostersontagx > 9 Then
            Ostersontagx = Ostersontagx - 9
            Monat = "04"
        Else
            Ostersontagx = Ostersontagx + 22
            Monat = "03"
        End If
        ' Pads a one-digit day so the text keeps the day at positions 4 and 5, where fDatum reads
        ' it with Mid(w, 4, 2).
        If Len(Ostersontagx) = 1 Then Ostersontagx = "0" & Ostersontagx
        OSTERORTHO = CStr(Monat & "/" & Ostersontagx)
    End Function

    ''' <summary>
    ''' Turns one rule text from column 2 of termine into a date. Texts starting with OSTERN are
    ''' measured from Osterdatum: "OSTERN" alone, "OSTERN±NN" for a day offset, or "OSTERN±NN±WD"
    ''' with a two-letter weekday code. All other texts start with "MM/DD" in year Jahrx and may add
    ''' a signed offset "±NN", a direction character "+", "-" or "&amp;", and a weekday code, as in
    ''' "05/01+07+SO".
    ''' </summary>
    Public Function fDatum(ByVal Osterdatum As Date, ByVal Jahrx As Integer, ByVal w As String) As Date
        Dim datex As Date
        Dim wochentag As Object
        Dim wochentagneu As Object
        Dim wochentagDiff As Object
        Dim wochentagx As Object


        'Übergabeparameter müssen an dieser Stelle als Anweisung vorliegen
        If Mid(w, 1, 6) = "OSTERN" Then
            'falls Offset angegeben
            If Len(w) = 9 Then
                ' Position 7 holds the sign and positions 8 and 9 the day count, so "OSTERN-02"
                ' gives Easter Sunday minus 2 days.
                If Mid(w, 7, 1) = "-" Then
                    datex = DateAdd("d", Int(Mid(w, 8, 2)) * -1, Osterdatum)
                Else
                    datex = DateAdd("d", Int(Mid(w, 8, 2)), Osterdatum)
                End If
            End If
            'Wochendifferenz abarbeiten
            If Len(w) > 9 Then
                If Mid(w, 7, 1) = "-" Then
                    datex = DateAdd("d", Int(Mid(w, 8, 2)) * (-1), Osterdatum)
                Else
                    datex = DateAdd("d", Int(Mid(w, 8, 2)), Osterdatum)
                End If
                ' Maps the weekday code to Weekday() numbering with Sunday = 1, using its position
                ' in the string. SO at 1 gives Int(0.5) + 1 = 1, MO at 3 gives 2, and so on up to
                ' SA at 13 giving 7. An unknown code gives InStr 0 and so Sunday.
                wochentagneu = Int(InStr("SOMODIMIDOFRSA", Mid(w, 11, 2)) / 2) + 1
                wochentagx = Weekday(datex)
                ' Position 10 picks the direction. Example 2024, Easter 31 March: "OSTERN-42-MO"
                ' first reaches Sunday 18 February (weekday 1), then -7 + (2 - 1) = -6 days lands
                ' on Monday 12 February.
                If Mid(w, 10, 1) = "+" Then
                    ' Here the shift 7 + (target - current) is always 1 to 13 days, so a date
                    ' already on the target weekday moves a full week ahead.
                    datex = DateAdd("d", CDbl((7 + (wochentagneu - wochentagx))), datex)
                Else
                    ' The backward shift is always -13 to -1 days; a date already on the target
                    ' weekday moves a full week back.
                    datex = DateAdd("d", CDbl((-7 + (wochentagneu - wochentagx))), datex)
                End If
                'falls kein Offset angegeben
            ElseIf Len(w) = 6 Then
                ' A bare "OSTERN" of length 6 is Easter Sunday itself. OSTERN texts of length 7 or
                ' 8 match no branch and leave datex at the default Date value.
                datex = Osterdatum
            End If
            fDatum = datex
        Else

            ' Characters 1 and 2 are the month and 4 and 5 the day. DateSerial rolls an
            ' out-of-range day into the next month, so "02/29" in a year without 29 February gives
            ' 1 March.
            datex = DateSerial(Jahrx, CInt(Int(Mid(w, 1, 2))), CInt(Int(Mid(w, 4, 2))))

            'Wochendifferenz abarbeiten
            If Len(w) > 5 Then
                ' In this format the signed offset sits at positions 6 to 8, the direction at 9
                ' and the weekday code at 10 and 11.
                wochentagneu = Int(InStr("SOMODIMIDOFRSA", Mid(w, 10, 2)) / 2) + 1
                wochentagx = Weekday(datex)
                wochentag = Mid(w, 9, 1)

                ' When the date already falls on the target weekday, no shift is made, also for
                ' "&", and only the offset below applies; "03/31-00-SO" in 2024 stays on Sunday 31
                ' March.
                If wochentagneu <> wochentagx Then
                    ' "&" first finds the next target weekday and then steps back a week, giving
                    ' the last one before the date. In 2024, "11/01+21&MI" goes from Friday 1
                    ' November to Wednesday 30 October, and with +21 to 20 November.
                    If Mid(w, 9, 1) = "+" Or wochentag = "&" Then
                        'Es wird der kürzere Weg zur nächsten Folgewoche gewählt
                        wochentagDiff = wochentagneu - wochentagx

                        ' Moves forward to the next target weekday. In 2024, 1 May is a Wednesday
                        ' (4), so "05/01+07+SO" first moves 1 - 4 = -3 days to 28 April. The
                        ' negative difference adds 7 to reach 5 May, and the +07 offset later
                        ' gives 12 May.
                        datex = DateAdd("d", CDbl(wochentagDiff), datex)

                        If wochentagDiff < 0 Then
                            datex = DateAdd("d", 7, datex)
                        End If

                        'bei "&" wird eine Woche zurückgegangen
                        If wochentag = "&" Then datex = DateAdd("d", -7, datex)


                    Else
                        'Es wird der kürzere Weg zur vorherigen Woche gewählt
                        wochentagDiff = (wochentagx - wochentagneu)

                        ' Moves back to the previous target weekday. For Tuesday 24 December 2024
                        ' (3), "12/24-21-SO" has wochentagDiff = 3 - 1 = 2 and goes back to Sunday
                        ' 22 December; a negative difference goes back difference + 7 days
                        ' instead.
                        If wochentagDiff < 0 Then
                            datex = DateAdd("d", (wochentagDiff + 7) * (-1), datex)
                        Else
                            datex = DateAdd("d", -wochentagDiff, datex)
                        End If
                    End If

                End If
                ' The signed offset is added after the weekday step, so "12/24-21-SO" ends three
                ' weeks before that Sunday, on 1 December 2024.
                datex = DateAdd("d", CDbl(Int(Mid(w, 6, 3))), datex)
            End If
        End If

        fDatum = datex

    End Function

    ''' <summary>
    ''' Returns the anchor date for mondphase. It runs the same year remainders as Ostern and then
    ''' subtracts tagkorr + 1 from the resulting day number. Example 2024: jahrM = 10, jahrN = 0 and
    ''' jahrNx = 1 give ostervt = 214 Mod 30 = 4 and tagkorr = 33 Mod 7 = 5.
    ''' </summary>
    Public Function osterMond(ByVal jahr As Object) As Object
        On Error Resume Next
        'Funktion zur Feststellung des Ostervollmonds;
        'davon ausgehend wird errechnet,
        'wann Vollmond, Neumond sowie abnehmender und zunehmender Halbmond sind.

        Dim endung As Object
        Dim jahrM, jahrN, ostervt, jahrNx, tagkorr
        jahrM = jahr Mod 19
        jahrN = jahr Mod 4
        jahrNx = jahr Mod 7

        ostervt = ((19 * jahrM) + 24) Mod 30

        tagkorr = ((2 * jahrN) + (4 * jahrNx) + (6 * ostervt) + 5) Mod 7


        ' For 2024, 22 + 4 + 5 = 31 is below 32, so the month is March; the last step turns 31
        ' into 31 - 5 - 1 = 25, giving 25 March 2024.
        endung = 22 + ostervt + tagkorr
        If endung < 32 Then
            Monat = 3
        Else
            endung = ostervt + tagkorr - 9
            If endung = 26 And ostervt = 28 And tagkorr = 6 And jahrM > 10 Then endung = 18
            If endung = 26 Then endung = 19
            Monat = 4

        End If
        ' Applied in both months. In the April branch the day can drop to 0 or below, and
        ' DateSerial then counts back into March.
        endung = endung - tagkorr - 1
        osterMond = DateSerial(jahr, Monat, endung)
    End Function

    ''' <summary>
    ''' Returns Easter Sunday of the given year as a Date. feiertageX computes it once per run and
    ''' passes it to fDatum for every OSTERN rule.
    ''' </summary>
    Public Function Ostern(ByVal Jahr As Object) As Object

        '###################################################
        'Funktion zur Berechnung der Ostertage
        ' die Tagesangabe wird abhängig gemacht von
        ' der Gaußschen Osterformel
        ' und kann somit endlos oft erneut
        ' aufgerufen werden
        ' die Rechtfertigung zur Anwendung dieser
        ' Formel beruht auf der Vorschrift, die
        ' Ostern folgendermaßen zu bestimmen:
        ' "Ostern ist der erste Sonntag, der
        '  auf den ersten Vollmond im Frühlingsanfang
        '       folgt."
        Dim jahrM, jahrN, ostervt, jahrNx, endung, tagkorr
        jahrM = Jahr Mod 19

        jahrN = Jahr Mod 4

        jahrNx = Jahr Mod 7

        ostervt = ((19 * jahrM) + 24) Mod 30

        tagkorr = ((2 * jahrN) + (4 * jahrNx) + (6 * ostervt) + 5) Mod 7

        ' For 2024 (ostervt 4, tagkorr 5) this is 31, which stays in March and gives 31 March.
        endung = 22 + ostervt + tagkorr
        If endung < 32 Then
            Monat = 3
        Else
            ' Example 2025: jahrM = 11, jahrN = 1 and jahrNx = 2 give ostervt = 233 Mod 30 = 23
            ' and tagkorr = 153 Mod 7 = 6. Then 22 + 23 + 6 = 51 is not below 32, so this line
            ' gives 23 + 6 - 9 = 20, i.e. 20 April.
            endung = ostervt + tagkorr - 9
            ' Two fixed exceptions pull late April results back: 26 always becomes 19, and 25
            ' becomes 18 only under the listed ostervt, tagkorr and jahrM conditions.
            If endung = 25 And ostervt = 28 And tagkorr = 6 And jahrM > 10 Then endung = 18
            If endung = 26 Then endung = 19
            Monat = 4

        End If
        Ostern = DateSerial(Jahr, Monat, endung)
    End Function

    ''' <summary>
    ''' Returns the row of termine with the earliest yyyymmdd stamp that ix still marks as unlisted,
    ''' and flags it. Calling it maxx times after the date pass therefore yields every row in
    ''' ascending date order, as a selection sort.
    ''' </summary>
    Function GetMin() As Object
        Dim ld As Object
        ' Sentinel above every stamp of the year: for 2024 it is 20243112, greater than the latest
        ' stamp 20241231. A row dated in the following year, such as 2025xxxx, is never below it
        ' and so is never picked.
        Dim mincount As Long = CInt(Jahr & "3112")
        Dim minx As Integer
        ' Scanning from maxx down with a strict comparison keeps the first row met among equal
        ' stamps. Of two rows on the same day, the higher row number is therefore returned first.
        For ld = maxx To 1 Step -1
            If ix(ld) = 0 Then
                If CInt(termine(ld, 3)) < mincount Then
                    mincount = CLng(termine(ld, 3))
                    minx = CInt(ld)
                End If
            End If
        Next ld
        ' If no unlisted row is below the sentinel, minx stays 0, so row 0 is flagged and 0 is
        ' returned.
        ix(minx) = 1
        GetMin = minx

    End Function

    ''' <summary>
    ''' Builds the table for land and computes each row's date for the year in Jahr. It then shows
    ''' the rows sorted by date in listview with weekday, date and name, and selects the rows dated
    ''' today. It runs under On Error Resume Next, so a statement that fails on one row is skipped
    ''' and the loops go on.
    ''' </summary>
    Sub feiertageX(ByVal listview As ListView)
        On Error Resume Next
        Dim td As Object, tagx As Object, monatx, timeline, ld As Object

        Dim itemX As ListViewItem, prozent As Object, mod2 As Object

        mouse(11)
        ' The ListView stays hidden while it is cleared and refilled, so it is not redrawn for
        ' each added item; it is shown again at the end.
        listview.Visible = False


        ' Each land branch ReDims termine and ix to maxx rows, discarding earlier rows. It then
        ' fills column 1 with the display name and column 2 with a rule text for fDatum.
        If land = 0 Then
            maxx = 49 'Array-Anzahl

            ReDim termine(maxx, 5)
            ReDim ix(maxx)

            'Feste Tage
            termine(1, 1) = "Neujahr"
            termine(1, 2) = "01/01"
            termine(2, 1) = "Heilige 3 Könige"
            termine(2, 2) = "01/06"
            termine(3, 1) = "Valentinstag"
            termine(3, 2) = "02/14"
            'variable Tage (Ostern)
            termine(4, 1) = "Rosenmontag"
            ' The Monday before the Sunday 42 days ahead of Easter; for 2024 this is 12 February.
            termine(4, 2) = "OSTERN-42-MO"

            termine(5, 1) = "Fastnacht"
            termine(5, 2) = "OSTERN-41-DI"

            termine(6, 1) = "Aschermittwoch"
            termine(6, 2) = "OSTERN-40-MI"

            termine(7, 1) = "Palmsonntag"
            termine(7, 2) = "OSTERN-07"

            termine(8, 1) = "Karfreitag"
            termine(8, 2) = "OSTERN-02"

            termine(9, 1) = "Ostersonntag"
            termine(9, 2) = "OSTERN"

            termine(10, 1) = "Ostermontag"
            termine(10, 2) = "OSTERN+01"
            termine(11, 1) = "Weißer Sonntag"
            termine(11, 2) = "OSTERN+07"
            termine(12, 1) = "Tag der Arbeit"
            termine(12, 2) = "05/01"
            termine(13, 1) = "Muttertag"
            ' First Sunday on or after 1 May, plus one week.
            termine(13, 2) = "05/01+07+SO"
            termine(14, 1) = "Himmelfahrt"
            termine(14, 2) = "OSTERN+39"
            termine(15, 1) = "Pfingstsonntag"
            termine(15, 2) = "OSTERN+49"
            termine(16, 1) = "Pfingstmontag"
            termine(16, 2) = "OSTERN+50"
            termine(17, 1) = "Fronleichnam"
            termine(17, 2) = "OSTERN+60"

            termine(18, 1) = "Maria Himmelfahrt"
            termine(18, 2) = "08/15"

            termine(19, 1) = "Tag der Einheit"
            termine(19, 2) = "10/03"
            termine(20, 1) = "Erntedankfest"
            termine(20, 2) = "09/30+00+SO"
            termine(21, 1) = "Reformationsfest"
            termine(21, 2) = "10/31"
            termine(22, 1) = "Allerheiligen"
            termine(22, 2) = "11/01"
            termine(23, 1) = "Buß und Bettag"
            ' Last Wednesday before 1 November, or 1 November itself if it is a Wednesday, then
            ' three weeks later.
            termine(23, 2) = "11/01+21&MI"
            '** weihnachtszeit
            termine(24, 1) = "Volkstrauertag"
            ' Sunday on or before 24 December, then 35 days earlier; rows 25 to 29 use the same
            ' anchor with smaller offsets.
            termine(24, 2) = "12/24-35-SO"

            termine(25, 1) = "Totensonntag"
            termine(25, 2) = "12/24-28-SO"

            termine(26, 1) = "1. Advent"
            termine(26, 2) = "12/24-21-SO"

            termine(27, 1) = "2. Advent"
            termine(27, 2) = "12/24-14-SO"

            termine(28, 1) = "3. Advent"
            termine(28, 2) = "12/24-07-SO"

            termine(29, 1) = "4. Advent"
            termine(29, 2) = "12/24-00-SO"

            termine(30, 1) = "Maria Empfängnis"
            termine(30, 2) = "12/08"
            termine(31, 1) = "Heiligabend"
            termine(31, 2) = "12/24"
            termine(32, 1) = "1.Weihnachtstag"
            termine(32, 2) = "12/25"
            termine(33, 1) = "2.Weihnachtstag"
            termine(33, 2) = "12/26"
            termine(34, 1) = "Silvester"
            termine(34, 2) = "12/31"

            'Astronomische Tage
            termine(35, 1) = "Beginn Sommerzeit (+1h)"
            ' Last Sunday on or before 31 March; row 36 does the same for 31 October.
            termine(35, 2) = "03/31-00-SO"
            termine(36, 1) = "Ende Sommerzeit (-1h)"
            termine(36, 2) = "10/31-00-SO"

            termine(37, 1) = "Frühlingsanfang"
            termine(37, 2) = "03/20"

            termine(38, 1) = "Sommeranfang"
            termine(38, 2) = "06/21"
            termine(39, 1) = "Herbstanfang"
            termine(39, 2) = "09/23"
            termine(40, 1) = "Winteranfang"
            termine(40, 2) = "12/21"

            'Sonstige Tage
            termine(41, 1) = "Nikolaus"
            termine(41, 2) = "12/06"

            termine(42, 1) = "Europatag"
            termine(42, 2) = "05/05"

            termine(43, 1) = "intern. Frauentag"
            termine(43, 2) = "03/08"

            termine(44, 1) = "Kindertag"
            termine(44, 2) = "06/01"
            termine(45, 1) = "Siebenschläfer"
            termine(45, 2) = "06/27"
            termine(46, 1) = "Schafskälte"
            termine(46, 2) = "06/09"
            termine(47, 1) = "Eisheilige"
            termine(47, 2) = "05/11"
            termine(48, 1) = "Hundstage"
            termine(48, 2) = "07/23"
            termine(49, 1) = "Walpurgisnacht"
            termine(49, 2) = "04/30"

        End If

        If land = 1 Then
            ' Repeats the land 0 rows except row 19 and adds rows 50 and 51, hence 51 rows.
            maxx = 51
            ReDim termine(maxx, 5)
            ReDim ix(maxx)
            'Feste Tage
            termine(1, 1) = "Neujahr"
            termine(1, 2) = "01/01"
            termine(2, 1) = "3 Könige"
            termine(2, 2) = "01/06"
            termine(3, 1) = "Valentinstag"
            termine(3, 2) = "02/14"
            'variable Tage (Ostern)
            termine(4, 1) = "Rosenmontag"
            termine(4, 2) = "OSTERN-42-MO"

            termine(5, 1) = "Fastnacht"
            termine(5, 2) = "OSTERN-41-DI"

            termine(6, 1) = "Aschermittwoch"
            termine(6, 2) = "OSTERN-40-MI"

            termine(7, 1) = "Palmsonntag"
            termine(7, 2) = "OSTERN-07"

            termine(8, 1) = "Karfreitag"
            termine(8, 2) = "OSTERN-02"

            termine(9, 1) = "Ostersonntag"
            termine(9, 2) = "OSTERN"

            termine(10, 1) = "Ostermontag"
            termine(10, 2) = "OSTERN+01"
            termine(11, 1) = "Weißer Sonntag"
            termine(11, 2) = "OSTERN+07"
            termine(12, 1) = "Tag der Arbeit"
            termine(12, 2) = "05/01"
            termine(13, 1) = "Muttertag"
            termine(13, 2) = "05/01+07+SO"
            termine(14, 1) = "Himmelfahrt"
            termine(14, 2) = "OSTERN+39"
            termine(15, 1) = "Pfingstsonntag"
            termine(15, 2) = "OSTERN+49"
            termine(16, 1) = "Pfingstmontag"
            termine(16, 2) = "OSTERN+50"
            termine(17, 1) = "Fronleichnam"
            termine(17, 2) = "OSTERN+60"

            termine(18, 1) = "Maria Himmelfahrt"
            termine(18, 2) = "08/15"
            termine(19, 1) = "Nationalfeiertag"
            termine(19, 2) = "08/01"

            termine(20, 1) = "Erntedankfest"
            termine(20, 2) = "09/30+00+SO"
            termine(21, 1) = "Reformationsfest"
            termine(21, 2) = "10/31"
            termine(22, 1) = "Allerheiligen"
            termine(22, 2) = "11/01"
            termine(23, 1) = "Buß und Bettag"
            termine(23, 2) = "11/01+21&MI"
            '** weihnachtszeit
            termine(24, 1) = "Volkstrauertag"
            termine(24, 2) = "12/24-35-SO"

            termine(25, 1) = "Totensonntag"
            termine(25, 2) = "12/24-28-SO"

            termine(26, 1) = "1. Advent"
            termine(26, 2) = "12/24-21-SO"

            termine(27, 1) = "2. Advent"
            termine(27, 2) = "12/24-14-SO"

            termine(28, 1) = "3. Advent"
            termine(28, 2) = "12/24-07-SO"

            termine(29, 1) = "4. Advent"
            termine(29, 2) = "12/24-00-SO"

            termine(30, 1) = "Maria Empfängnis"
            termine(30, 2) = "12/08"
            termine(31, 1) = "Heiligabend"
            termine(31, 2) = "12/24"
            termine(32, 1) = "1.Weihnachtstag"
            termine(32, 2) = "12/25"
            termine(33, 1) = "2.Weihnachtstag"
            termine(33, 2) = "12/26"
            termine(34, 1) = "Silvester"
            termine(34, 2) = "12/31"

            'Astronomische Tage
            termine(35, 1) = "Beginn Sommerzeit (+1h)"
            termine(35, 2) = "03/31-00-SO"
            termine(36, 1) = "Ende Sommerzeit (-1h)"
            termine(36, 2) = "10/31-00-SO"

            termine(37, 1) = "Frühlingsanfang"
            termine(37, 2) = "03/20"

            termine(38, 1) = "Sommeranfang"
            termine(38, 2) = "06/21"
            termine(39, 1) = "Herbstanfang"
            termine(39, 2) = "09/23"
            termine(40, 1) = "Winteranfang"
            termine(40, 2) = "12/21"

            'Sonstige Tage
            termine(41, 1) = "Nikolaus"
            termine(41, 2) = "12/06"

            termine(42, 1) = "Europatag"
            termine(42, 2) = "05/05"

            termine(43, 1) = "intern. Frauentag"
            termine(43, 2) = "03/08"

            termine(44, 1) = "Kindertag"
            termine(44, 2) = "06/01"
            termine(45, 1) = "Siebenschläfer"
            termine(45, 2) = "06/27"
            termine(46, 1) = "Schafskälte"
            termine(46, 2) = "06/09"
            termine(47, 1) = "Eisheilige"
            termine(47, 2) = "05/11"
            termine(48, 1) = "Hundstage"
            termine(48, 2) = "07/23"
            termine(49, 1) = "Walpurgisnacht"
            termine(49, 2) = "04/30"
            termine(50, 1) = "Berchtoldstag"
            termine(50, 2) = "01/02"
            termine(51, 1) = "Josefstag"
            termine(51, 2) = "03/19"
        End If

        If land = 2 Then
            ' This table uses its own order: the Easter rows start at row 3, and further rows
            ' follow at 32 to 41.
            maxx = 41 'Array-Anzahl
            ReDim termine(maxx, 5)
            ReDim ix(maxx)
            'feste Tage
            termine(1, 1) = "Neujahr"
            termine(1, 2) = "01/01"
            termine(2, 1) = "Heilige 3 Könige"
            termine(2, 2) = "01/06"
            'variable Tage (Ostern)
            termine(3, 1) = "Ostersonntag"
            termine(3, 2) = "OSTERN"
            termine(4, 1) = "Ostermontag"
            termine(4, 2) = "OSTERN+01"
            termine(5, 1) = "Staatsfeiertag (Tag der Arbeit)"
            termine(5, 2) = "05/01"
            termine(6, 1) = "Muttertag"
            termine(6, 2) = "05/01+07+SO"
            termine(7, 1) = "Himmelfahrt"
            termine(7, 2) = "OSTERN+39"
            termine(8, 1) = "Pfingstsonntag"
            termine(8, 2) = "OSTERN+49"
            termine(9, 1) = "Pfingstmontag"
            termine(9, 2) = "OSTERN+50"
            termine(10, 1) = "Fronleichnam"
            termine(10, 2) = "OSTERN+60"
            'feste Tage   1. Teil
            termine(11, 1) = "Allerheiligen"
            termine(11, 2) = "11/01"
            '<Weihnachtszeit>
            termine(12, 1) = "1. Advent"
            termine(12, 2) = "12/24-21-SO"
            termine(13, 1) = "2. Advent"
            termine(13, 2) = "12/24-14-SO"
            termine(14, 1) = "3. Advent"
            termine(14, 2) = "12/24-07-SO"
            termine(15, 1) = "4. Advent"
            termine(15, 2) = "12/24-00-SO"
            termine(16, 1) = "Maria Empfängnis"
            termine(16, 2) = "12/08"
            termine(17, 1) = "Heiligabend"
            termine(17, 2) = "12/24"
            termine(18, 1) = "Christtag"
            termine(18, 2) = "12/25"
            termine(19, 1) = "Stefanitag"
            termine(19, 2) = "12/26"
            '<Weihnachtszeit/>
            termine(20, 1) = "Silvester"
            termine(20, 2) = "12/31"

            'Astronomische Tage
            termine(21, 1) = "Beginn Sommerzeit"
            termine(21, 2) = "03/31-00-SO"
            termine(22, 1) = "Ende Sommerzeit"
            termine(22, 2) = "10/31-00-SO"

            termine(23, 1) = "Frühlingsanfang"
            termine(23, 2) = "03/20"
            termine(24, 1) = "Sommeranfang"
            termine(24, 2) = "06/21"
            termine(25, 1) = "Herbstanfang"
            termine(25, 2) = "09/23"
            termine(26, 1) = "Winteranfang"
            termine(26, 2) = "12/21"

            'Sonstige Tage
            termine(27, 1) = "Nikolaus"
            termine(27, 2) = "12/06"
            termine(28, 1) = "Europatag"
            termine(28, 2) = "05/05"
            termine(29, 1) = "intern. Frauentag"
            termine(29, 2) = "03/08"
            termine(30, 1) = "intern. Kindertag"
            termine(30, 2) = "06/01"
            termine(31, 1) = "Nationalfeiertag"
            termine(31, 2) = "10/26"

            termine(32, 1) = "Osterdienstag"
            termine(32, 2) = "OSTERN+02"

            termine(33, 1) = "Siebenschläfer"
            termine(33, 2) = "06/27"

            termine(34, 1) = "Hundstage"
            termine(34, 2) = "07/23"

            termine(35, 1) = "Walpurgisnacht"
            termine(35, 2) = "04/30"

            termine(36, 1) = "Weißer Sonntag"
            termine(36, 2) = "OSTERN+07"

            'feste Tage     2.Teil
            termine(37, 1) = "Reformationsfest"
            termine(37, 2) = "10/31"

            termine(38, 1) = "Buß und Bettag"
            termine(38, 2) = "11/01+21&MI"

            termine(39, 1) = "Volkstrauertag"
            termine(39, 2) = "12/24-35-SO"
            termine(40, 1) = "Totensonntag"
            termine(40, 2) = "12/24-28-SO"

            termine(41, 1) = "Faschingsdienstag"
            termine(41, 2) = "OSTERN-41-DI"

        End If

        If land = 3 Then

            maxx = 40
            ' Only columns 0 to 4 are allocated here, which still covers every column written
            ' later (0 to 4).
            ReDim termine(maxx, 4)
            ReDim ix(maxx)

            termine(1, 1) = "New Year's Day"
            termine(1, 2) = "01/01"

            termine(2, 1) = "Martin Luther King Jr.'s Birthday"
            ' First Monday on or after 15 January; the +00 offset adds nothing after the weekday
            ' step.
            termine(2, 2) = "01/15+00+MO"

            termine(3, 1) = "Groundhog Day"
            termine(3, 2) = "02/02"

            termine(4, 1) = "Lincoln's Birthday"
            termine(4, 2) = "02/12"

            termine(5, 1) = "Valentine's Day"
            termine(5, 2) = "02/14"

            termine(6, 1) = "President's Day"
            termine(6, 2) = "02/15+00+MO"

            termine(7, 1) = "Saint Patrick's Day"
            termine(7, 2) = "03/17"

            termine(8, 1) = "Easter Sunday"
            termine(8, 2) = "OSTERN"

            termine(9, 1) = "Tax Day"
            termine(9, 2) = "04/15"

            termine(10, 1) = "Mother's Day"
            termine(10, 2) = "05/01+07+SO"

            termine(11, 1) = "Memorial Day"
            termine(11, 2) = "05/25+00+MO"

            termine(12, 1) = "Flag Day"
            termine(12, 2) = "06/14"

            termine(13, 1) = "Father's Day"
            ' First Sunday on or after 1 June, plus two weeks.
            termine(13, 2) = "06/01+14+SO"

            termine(14, 1) = "Independence Day"
            termine(14, 2) = "07/04"

            termine(15, 1) = "Labor Day"
            termine(15, 2) = "09/01+00+MO"

            termine(16, 1) = "Columbus Day"
            termine(16, 2) = "10/08+00+MO"

            termine(17, 1) = "Halloween"
            termine(17, 2) = "10/31"

            termine(18, 1) = "Election Day"
            ' First Tuesday on or after 2 November.
            termine(18, 2) = "11/02+00+DI"

            termine(19, 1) = "Veteran's Day"
            termine(19, 2) = "11/11"

            termine(20, 1) = "Thanksgiving Day"
            termine(20, 2) = "11/22+00+DO"


            termine(21, 1) = "Christmas Eve"
            termine(21, 2) = "12/24"

            termine(22, 1) = "Christmas Day"
            termine(22, 2) = "12/25"

            termine(23, 1) = "New Year's Eve"
            termine(23, 2) = "12/31"

            termine(24, 1) = "Good Friday"
            termine(24, 2) = "OSTERN-02"

            termine(25, 1) = "Washington's Birthday"
            termine(25, 2) = "01/22"

            termine(26, 1) = "Ash Wednesday"
            termine(26, 2) = "OSTERN-40-MI"

            termine(27, 1) = "First Day of Spring"
            termine(27, 2) = "03/21"

            termine(28, 1) = "Daylight Summer Time Begins (+1h)"
            termine(28, 2) = "04/01+00+SO"

            termine(29, 1) = "Palm Sunday"
            termine(29, 2) = "OSTERN-07"

            termine(30, 1) = "National Secretary's Day"
            termine(30, 2) = "04/23"

            termine(31, 1) = "Orthodox Easter"
            ' OSTERORTHO returns a fixed "MM/DD" text for the year in Jahr, which fDatum then
            ' reads like any other fixed date.
            termine(31, 2) = OSTERORTHO(Jahr)

            termine(32, 1) = "Armed Forces Day"
            termine(32, 2) = "05/17"

            termine(33, 1) = "First Day of Summer"
            termine(33, 2) = "06/21"

            termine(34, 1) = "Grandparent's Day"
            termine(34, 2) = "09/07+00+SO"

            termine(35, 1) = "Patriot Day"
            termine(35, 2) = "09/11"

            termine(36, 1) = "First Day of Autumn"
            termine(36, 2) = "09/23"

            termine(37, 1) = "Children's Day"
            termine(37, 2) = "10/12"

            termine(38, 1) = "Daylight Summer Time Ends (-1h)"
            termine(38, 2) = "10/31-00-SO"

            termine(39, 1) = "Pearl Harbor Day"
            termine(39, 2) = "12/07"

            termine(40, 1) = "First day of Winter"
            termine(40, 2) = "12/22"

        End If

        If land = 4 Then
            maxx = 23
            ReDim termine(maxx, 5)
            ReDim ix(maxx)
            'Französisch

            termine(1, 1) = "Jour de l'An (New year's day)"
            termine(1, 2) = "01/01"


            termine(2, 1) = "St Valentin (Valentines's Day)"
            termine(2, 2) = "02/14"


            termine(3, 1) = "Pâques  (Easter Sunday)"
            termine(3, 2) = "OSTERN"


            termine(4, 1) = "Lundi de Pâques (Easter Monday)"
            termine(4, 2) = "OSTERN+01"


            termine(5, 1) = "Fête du Travail (Labor Day)"
            termine(5, 2) = "05/01"


            termine(6, 1) = "Anniversaire 1945   (1945 Anniversary)"
            termine(6, 2) = "05/08"


            termine(7, 1) = "Ascension   (Ascension Day)"
            termine(7, 2) = "OSTERN+39"


            termine(8, 1) = "Fête des Mères  (Mothers' day)"
            ' Last Sunday on or before 31 May.
            termine(8, 2) = "05/31-00-SO"


            termine(9, 1) = "Pentecôte   (Pentecost)"
            termine(9, 2) = "OSTERN+49"


            termine(10, 1) = "Lundi de Pentecôte  (Pentecost Monday)"
            termine(10, 2) = "OSTERN+50"

            termine(11, 1) = "Fête des Pères  (Fathers' Day)"
            termine(11, 2) = "06/15+00+SO"


            termine(12, 1) = "Fête Nationale  (Bastille Day)"
            termine(12, 2) = "07/14"

            termine(13, 1) = "Assomption  (Assomption Day)"
            termine(13, 2) = "08/15"

            termine(14, 1) = "Toussaint   (All Saint's Day)"
            termine(14, 2) = "11/01"

            termine(15, 1) = "Armistice 1918  (1918 Armistice)"
            termine(15, 2) = "11/11"

            termine(16, 1) = "Noël    (Christmas Day)"
            termine(16, 2) = "12/25"

            termine(17, 1) = "Heure d'été (Daylight Summer Time Begins (+1h))"
            termine(17, 2) = "03/31-00-SO"

            termine(18, 1) = "Heure d'hiver (Daylight Summer Time Ends (-1h))"
            termine(18, 2) = "10/31-00-SO"

            termine(19, 1) = "Printemps (First Day of Spring)"
            termine(19, 2) = "03/21"
            termine(20, 1) = "Eté (First Day of Summer)"
            termine(20, 2) = "06/21"
            termine(21, 1) = "Automne (First Day of Autumn)"
            termine(21, 2) = "09/23"
            termine(22, 1) = "Hiver (First day of Winter)"
            termine(22, 2) = "12/22"
            termine(23, 1) = "International Children's Day"
            termine(23, 2) = "10/12"

        End If
        If land = 5 Then
            maxx = 32
            ' Like land 3, this table allocates only columns 0 to 4.
            ReDim termine(maxx, 4)
            ReDim ix(maxx)
            'Spanisch
            termine(1, 1) = "AÑO NUEVO (NEW YEAR)"
            termine(1, 2) = "01/01"

            termine(2, 1) = "DIA DE REYES (CHILDRENS DAY)"
            termine(2, 2) = "01/06"

            termine(3, 1) = "SAN JOSE (SAINT JOSEPH / FATHERS' DAY)"
            termine(3, 2) = "03/19"

            termine(4, 1) = "VIERNES SANTO (DEATH OF CHRISTO)"
            termine(4, 2) = "OSTERN-02"

            termine(5, 1) = "DIA DEL TRABAJADOR (WORKERS DAY)"
            termine(5, 2) = "05/01"

            termine(6, 1) = "ASUNCION DE LA VIRGEN (MARIA VIRGIN DAY)"
            termine(6, 2) = "08/15"

            termine(7, 1) = "DIA DE LA HISPANIDAD (DISCOVER OF AMERICA)"
            termine(7, 2) = "10/12"

            termine(8, 1) = "TODOS LOS SANTOS (ALL THE SAINTS / HALLOWEN)"
            termine(8, 2) = "11/01"

            termine(9, 1) = "DIA DE LA CONSTITUCION (CONSTITUTION'S DAY)"
            termine(9, 2) = "12/06"

            termine(10, 1) = "DIA DE LA VIRGEN INMACULADA (DAY OF THE IMMACULATE VIRGIN)"
            termine(10, 2) = "12/08"

            termine(11, 1) = "NAVIDAD (CHRISTIMAS DAY)"
            termine(11, 2) = "12/25"

            termine(12, 1) = "DIA DE ANDALUCIA  (ANDALUSIAN PARTY)"
            termine(12, 2) = "02/28"

            termine(13, 1) = "DIA DE BALEARES (BALEARS PARTY)"
            termine(13, 2) = "03/01"

            termine(14, 1) = "DIA DE EUSKADI  (EUSKAL (BASCONIA) PARTY)"
            termine(14, 2) = "04/20"

            termine(15, 1) = "DIA DE ARAGON   (ARAGON'S PARTY)"
            termine(15, 2) = "04/23"

            termine(16, 1) = "DIA DE CASTILLA-LEON    (CASTILLA-LEON PARTY)"
            termine(16, 2) = "04/23"

            termine(17, 1) = "DIA DE MADRID   (MADRID PARTY)"
            termine(17, 2) = "05/02"

            termine(18, 1) = "DIA DE CANARIAS (CANARY ISLANDS PARTY)"
            termine(18, 2) = "05/30"

            termine(19, 1) = "DIA DE LA MANCHA    (LA MANCHA'S PARTY)"
            termine(19, 2) = "05/31"

            termine(20, 1) = "DIA DE MURCIA   (MURCIA'S DAY)"
            termine(20, 2) = "06/09"

            termine(21, 1) = "DIA DE LA RIOJA (RIOJA'S DAY)"
            termine(21, 2) = "06/09"

            termine(22, 1) = "DIA DE GALICIA  (GALICIAN'S DAY)"
            termine(22, 2) = "07/25"

            termine(23, 1) = "DIA DE ASTURIAS (ASTURIAN'S DAY)"
            termine(23, 2) = "09/08"

            termine(24, 1) = "DIA DE EXTREMADURA  (EXTREMADURA'S DAY)"
            termine(24, 2) = "09/08"

            termine(25, 1) = "DIA DE CATALUÑA (CATALUNYA'S DAY)"
            termine(25, 2) = "09/11"

            termine(26, 1) = "DIA DE CANTABRIA    (CANTABRIAN'S DAY)"
            termine(26, 2) = "09/15"

            termine(27, 1) = "DIA DE VALENCIA (VALENCIA'S DAY)"
            termine(27, 2) = "10/09"

            termine(28, 1) = "DIA DE NAVARRA  (NAVARRA'S DAY)"
            termine(28, 2) = "12/03"

            termine(29, 1) = "MIERCOLES DE CENIZA (ASH WEDNESDAY)"
            ' A plain day offset of 46 days before Easter Sunday, with no weekday step.
            termine(29, 2) = "OSTERN-46"

            termine(30, 1) = "DOMINGO DE RESURRECCION (EASTER SUNDAY)"
            termine(30, 2) = "OSTERN"

            termine(31, 1) = "LUNES DE PASCUA (EASTER MONDAY)"

            termine(31, 2) = "OSTERN+01"

            termine(32, 1) = "PENTECOSTES SAINT (SPIRIT OF CHRISTO DAY)"
            termine(32, 2) = "OSTERN+49"

        End If

        ' Easter is computed once per run and shared by every OSTERN rule in the first pass.
        Dim _OsternX As Object = Ostern(Jahr)
        Dim ddX As Object = getFirstDayFormat()

        ' With Share True, only rows 1 to 5 of the table just built are dated and listed, and
        ' msgShare is called.
        If Share = True Then maxx = 5 : msgShare()

        ' First pass: compute each row's date and derived columns, in table order.
        For ld = 1 To maxx

            td = termine(ld, 2)
            ' CInt(Jahr) is the year for "MM/DD" rules; OSTERN rules ignore it and use the passed
            ' Easter date.
            timeline = fDatum(CDate(_OsternX), CInt(Jahr), td)
            yearL = Len(timeline)
            monatx = ""
            tagx = ""

            ' Month and day are padded to two digits so the column 3 stamp compares correctly as a
            ' number; 12 May 2024 gives "20240512".
            monatx = CStr(Month(CDate(timeline)))
            tagx = CStr(Day(CDate(timeline)))

            If Len(monatx) = 1 Then monatx = "0" & monatx
            If Len(tagx) = 1 Then tagx = "0" & tagx

            termine(ld, 4) = timeline

            termine(ld, 3) = Year(CDate(timeline)) & monatx & tagx
            ' Column 0 keeps the first two letters of the current culture's weekday name.
            termine(ld, 0) = Mid(WeekdayName(Weekday(CDate(timeline), FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), 1, 2)
            ' Clears the listed flag so that GetMin considers every row in the second pass.
            ix(ld) = 0

            ' The first pass covers 0 to 50 percent, and only even values are written; with maxx =
            ' 49 and ld = 10, CInt(10.2) = 10 is written.
            prozent = CInt((ld * 50) / maxx)
            mod2 = prozent Mod 2
            If mod2 = 0 Then PX.Value = prozent
        Next
        listview.Items.Clear()
        listview.ContextMenu = Nothing
        Dim selx As Object = False
        Dim minItemC
        ' Second pass: each GetMin call returns the earliest row not yet listed, so the items
        ' arrive in date order.
        For ld = 1 To maxx
            minItemC = GetMin()

            itemX = New ListViewItem
            listview.Items.Add(itemX)

            itemX.ImageIndex = 0
            itemX.Text = Mid(WeekdayName(Weekday(CDate(termine(minItemC, 4)), FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), 1, 2)
            ' CStr of a Date formats it with the current culture's short date pattern.
            itemX.SubItems.Add(CStr(termine(minItemC, 4)))
            itemX.SubItems.Add(CStr(termine(minItemC, 1)))
            'ProgressBar
            prozent = CInt(50 + (ld * 50) / maxx)
            mod2 = prozent Mod 2
            If mod2 = 0 Then PX.Value = prozent
            ' DateDiff by day counts calendar-day boundaries, so 0 means the row falls on today;
            ' every such row is selected.
            If DateDiff(DateInterval.Day, CDate(termine(minItemC, 4)), Now) = 0 Then


                itemX.Selected = True
                selx = True

            End If
        Next
        PX.Value = PX.Maximum
        ' When no row falls on today, the first item is selected instead.
        If selx = False Then listview.Items(0).Selected = True
        listview.Visible = True
        mouse(0)
    End Sub

    ''' <summary>
    ''' Lists the year's moon phases in quarter-cycle steps, counted from the paschal full moon. The
    ''' rows are also written into termine, in place of the holiday rows, from row 1 upward.
    ''' </summary>
    Sub mondphase(ByVal listview As ListView)
        On Error Resume Next

        Dim vollmond, abnehmend, neumond, zunehmend As String
        ' The labels follow Sprache = 0 (German) or not (English), while the date text below
        ' follows Sprache = 1. Any other value therefore combines English labels with the dotted
        ' day-first format.
        If Sprache = 0 Then
            vollmond = "Vollmond"
            abnehmend = "Abnehmend"
            neumond = "Neumond"
            zunehmend = "Zunehmend"
        Else
            'English language
            vollmond = "Full moon"
            abnehmend = "Last Quarter"
            neumond = "New moon"
            zunehmend = "First Quarter"

        End If


        listview.Items.Clear()
        listview.Refresh()
        listview.Visible = False
        ' The moon list reports on PX2, not on the PX bar used by feiertageX.
        PX2.Value = 0
        PX2.Visible = True
        mouse(11)
        Dim newmoonX As Date

        ' hier wird das Datum des Ostervollmonds im aktuellen Jahr festgestellt
        Dim osterdatexxx = osterMond(Jahr)

        ' A quarter of 29.53 days is 7.3825 days, about 177 hours; each pass has one station plus
        ' three more at one, two and three quarters after it.
        Dim mondViertel As Double = 29.53 / 4    ' ein Viertel des Mondzyklus
        ' Running count of rows written to termine and items added; it starts at 0, so the first
        ' row is 1.
        Dim newmoon As Object = 0

        maxy = 50
        ' A year has at most 50 quarter phases; termine is sized for them, whichever holiday
        ' table was built before.
        ReDim termine(maxy, 5)
        ' dd is "d" when the culture's month-day pattern starts with the day; it selects the
        ' day-first slash format below.
        Dim dd = getFirstDayFormat()

        ' Fourteen passes with mondStr from -118.12 to 265.77 days: four cycles before the anchor
        ' up to nine after it. With the anchor in March or April, the stations start before 1
        ' January and end after 31 December, and the checks below keep only dates inside Jahr.
        For mondStr As Double = -(4 * 29.53) To 276.41 Step 29.53

            ' DateAdd in hours keeps fractions of a day that whole days would lose. On the pass
            ' where mondStr is 0, the later stations lie about 177, 354 and 532 hours after the
            ' anchor, so for 2024 the four dates are 25 March, 1 April, 8 April and 16 April.
            newmoonX = DateAdd("h", (mondStr) * 24, osterdatexxx)

            Dim mondspalte_2 As Date = DateAdd("h", ((mondViertel) + mondStr) * 24, osterdatexxx)
            Dim mondspalte_3 As Date = DateAdd("h", ((mondViertel * 2) + mondStr) * 24, osterdatexxx)
            Dim mondspalte_4 As Date = DateAdd("h", ((mondViertel * 3) + mondStr) * 24, osterdatexxx)

            Dim datum1, datum2, datum3, datum4 As String

            ' For Sprache = 1 the date text is slash-separated in the culture's day and month
            ' order; otherwise it is dotted and day-first. Every text ends with Jahr rather than
            ' the date's own year, which agrees with the date because only dates inside Jahr are
            ' kept.
            If Sprache = 1 Then
                ' breaking the day and the month and creating Output
                If dd = "d" Then
                    'first station
                    datum1 = lenX(Day(newmoonX)) & "/" & lenX(Month(newmoonX)) & "/" & Jahr

                    'second station
                    datum2 = lenX(Day(mondspalte_2)) & "/" & lenX(Month(mondspalte_2)) & "/" & Jahr

                    'third station
                    datum3 = lenX(Day(mondspalte_3)) & "/" & lenX(Month(mondspalte_3)) & "/" & Jahr

                    'fourth station
                    datum4 = lenX(Day(mondspalte_4)) & "/" & lenX(Month(mondspalte_4)) & "/" & Jahr


                Else
                    'muster: mm/dd/yyyy -> Standard
                    'first station
                    datum1 = lenX(Month(newmoonX)) & "/" & lenX(Day(newmoonX)) & "/" & Jahr

                    'second station
                    datum2 = lenX(Month(mondspalte_2)) & "/" & lenX(Day(mondspalte_2)) & "/" & Jahr

                    'third station
                    datum3 = lenX(Month(mondspalte_3)) & "/" & lenX(Day(mondspalte_3)) & "/" & Jahr

                    'fourth station
                    datum4 = lenX(Month(mondspalte_4)) & "/" & lenX(Day(mondspalte_4)) & "/" & Jahr

                End If



            Else
                ' muster: dd.mm.yyyy
                datum1 = lenX(Day(newmoonX)) & "." & lenX(Month(newmoonX)) & "." & Jahr
                'second station
                datum2 = lenX(Day(mondspalte_2)) & "." & lenX(Month(mondspalte_2)) & "." & Jahr
                'third station
                datum3 = lenX(Day(mondspalte_3)) & "." & lenX(Month(mondspalte_3)) & "." & Jahr
                'fourth station
                datum4 = lenX(Day(mondspalte_4)) & "." & lenX(Month(mondspalte_4)) & "." & Jahr
            End If

            'listview   wochentage aus dem jeweiligen Datum ermitteln
            Dim weektag As String = Mid(WeekdayName(Weekday(newmoonX, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), 1, 2)
            ' Weekday abbreviations of the second, third and fourth stations, taken as the first
            ' two letters of the culture's weekday name.
            Dim zunehmendX As String = Mid(WeekdayName(Weekday(mondspalte_2, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), 1, 2)
            Dim vollmondX As String = Mid(WeekdayName(Weekday(mondspalte_3, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), 1, 2)
            Dim abnehmendX As String = Mid(WeekdayName(Weekday(mondspalte_4, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), 1, 2)

            'RestTage ermitteln
            Dim dx1 As String = CStr(DateDiff(DateInterval.Day, newmoonX, DateSerial(CInt(Jahr), 12, 31)))

            'listview
            Dim zuneh_2 As String = CStr(DateDiff(DateInterval.Day, mondspalte_2, DateSerial(CInt(Jahr), 12, 31)))
            ' Like dx1 and zuneh_2, the days left from a station to 31 December of Jahr; the value
            ' is negative once the station lies in the following year.
            Dim voll_3 As String = CStr(DateDiff(DateInterval.Day, mondspalte_3, DateSerial(CInt(Jahr), 12, 31)))
            Dim abnehmend_4 As String = CStr(DateDiff(DateInterval.Day, mondspalte_4, DateSerial(CInt(Jahr), 12, 31)))

            'listview   erste Station
            If DateDiff(DateInterval.Day, newmoonX, CDate("01/01/" & Jahr)) <= 0 And CDbl(dx1) >= 0 Then
                ' Only dates from 1 January to 31 December reach this point. "01/01/" & Jahr reads
                ' the same whether the culture puts the day or the month first.
                newmoon += 1
                ' Row newmoon gets the date text in column 1 and the phase label in column 2;
                ' columns 3 and 4 stay empty after the ReDim.
                termine(newmoon, 1) = datum1
                termine(newmoon, 2) = vollmond


                Dim itemX As New ListViewItem

                listview.Items.Add(itemX)


                ' Item Symbol isolieren
                If DateDiff("d", osterdatexxx, termine(newmoon, 1)) = 0 Then
                    ' Image 4 marks the anchor date itself. The stored date text is converted back
                    ' to a Date under the current culture and compared by day with osterdatexxx.
                    itemX.ImageIndex = 4
                Else
                    itemX.ImageIndex = 0
                End If
                itemX.Text = weektag
                itemX.SubItems.Add(datum1)
                itemX.SubItems.Add(vollmond)
            End If


            'listview   zuneh_2
            If DateDiff(DateInterval.Day, mondspalte_2, CDate("01/01/" & Jahr)) <= 0 And CDbl(zuneh_2) >= 0 Then
                ' The second station is stored with the abnehmend label and image 1; zunehmendX
                ' holds this station's weekday.
                newmoon += 1
                termine(newmoon, 1) = datum2
                termine(newmoon, 2) = abnehmend

                Dim itemX As New ListViewItem

                listview.Items.Add(itemX)

                ' Item Symbol isolieren
                itemX.ImageIndex = 1
                itemX.Text = zunehmendX
                itemX.SubItems.Add(datum2)
                itemX.SubItems.Add(abnehmend)
            End If


            'listview  voll_3
            If DateDiff(DateInterval.Day, mondspalte_3, CDate("01/01/" & Jahr)) <= 0 And CDbl(voll_3) >= 0 Then

                ' The third station gets the neumond label and image 2; the fourth below gets
                ' zunehmend and image 3.
                newmoon += 1
                termine(newmoon, 1) = datum3
                termine(newmoon, 2) = neumond
                Dim itemX As New ListViewItem

                listview.Items.Add(itemX)

                itemX.ImageIndex = 2
                itemX.Text = vollmondX
                itemX.SubItems.Add(datum3)
                itemX.SubItems.Add(neumond)
            End If

            'listview   abnehmend_4
            If DateDiff(DateInterval.Day, mondspalte_4, CDate("01/01/" & Jahr)) <= 0 And CDbl(abnehmend_4) >= 0 Then
                newmoon += 1
                termine(newmoon, 1) = datum4
                termine(newmoon, 2) = zunehmend
                Dim itemX As New ListViewItem

                listview.Items.Add(itemX)

                itemX.ImageIndex = 3
                itemX.Text = abnehmendX
                itemX.SubItems.Add(datum4)
                itemX.SubItems.Add(zunehmend)
            End If

            ' Progress is the share of the 50 expected rows written so far; 25 rows give 50.
            Dim prozent As Object = CInt((newmoon * 100) / maxy)
            Dim mod2 As Object = prozent Mod 1
            If mod2 = 0 Then PX2.Value = prozent

        Next mondStr


        ' maxy now holds the number of moon rows in termine, rows 1 to maxy.
        maxy = newmoon
        listview.Visible = True
        PX2.Value = 100
        mouse(0)

    End Sub


End Module
