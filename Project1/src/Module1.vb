' Reads a routine name, an appointment oid and two dates from oid.ini beside the program, then
' acts on a Pocket Outlook appointment. The "new" routine creates and shows an appointment, "open"
' shows an existing one, and "ir" beams one over infrared. readSprache runs first so that Sprache
' is set before any text is chosen.
Imports InTheHand.PocketOutlook
Imports System.IO

Module Module1
    Public Declare Function GetUserDefaultLangID Lib "Coredll" () As Integer
    ''' <summary>
    ''' 0 selects German texts, 1 English.
    ''' </summary>
    Public Sprache%

    Sub main()
        Dim a As String, o As OutlookApplication
        ' Any failure, such as a missing oid.ini or an unknown oid, is skipped and execution
        ' continues.
        On Error Resume Next
        Dim x$
        Dim m As Appointment
        Dim infraredFolder As Folder
        Dim oid%
        Dim croutine As String, cstart As Date, cende As Date
        Dim sr As StreamReader
        readSprache()
        a = apath()

        ' oid.ini must hold four lines in order: routine, oid, start date, end date.
        sr = File.OpenText(a + "oid.ini")
        croutine = sr.ReadLine()
        oid = sr.ReadLine()
        cstart = sr.ReadLine()
        cende = sr.ReadLine()
        sr.Close()

        o = New OutlookApplication
        Select Case croutine
            Case "new"
                If Sprache = 0 Then x = "Neu..." Else x = "New..."
                ' Only the date part is kept. The time becomes 8 AM here and 4 PM for the end,
                ' written in 24 hours, which every culture reads.
                Dim start As Date = FormatDateTime(cstart, DateFormat.ShortDate) + " 08:00:00"
                Dim ende As Date = FormatDateTime(cende, DateFormat.ShortDate) + " 16:00:00"
                m = o.CreateAppointment()
                m.Subject = x
                m.Start = start
                m.End = ende
                m.Save()
                m.Display()
            Case "open"
                m = o.GetItemFromOid(oid, ItemType.Appointment)
                m.Display()
            Case "ir"
                m = o.GetItemFromOid(oid, ItemType.Appointment)
                infraredFolder = o.GetDefaultFolder(Folders.Infrared)
                infraredFolder.AddItemToInfraredFolder(ItemType.Appointment, m)
                infraredFolder.SendToInfrared()
                infraredFolder.Dispose()
        End Select
        m.Dispose()
        o.Dispose()
    End Sub

    Function apath() As String
        Dim a$
        a$ = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' Mid$ from position Len gives the last character, so "\Program Files\App" becomes
        ' "\Program Files\App\".
        If Mid$(a$, Len(a$)) <> "\" Then a = a + "\"
        Return a
    End Function

    Sub readSprache()
        On Error Resume Next
        Dim x%

        ' Masking keeps the primary-language part of the ID.
        x = GetUserDefaultLangID() And 255  ' 7 = Deutsch   9 = Englisch
        If x = 7 Then Sprache = 0 Else Sprache = 1

    End Sub
End Module
