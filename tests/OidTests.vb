''' <summary>oid.exe (Project1): the routines of oid.ini, through its own Main.</summary>
Public Class OidTests
    Private Shared Sub WriteIni(ParamArray lines() As String)
        ' The ini goes into the folder of the Project1 assembly, where main is expected to look
        ' for it.
        Dim folder = Path.GetDirectoryName(GetType(Project1.Module1).Assembly.Location)
        File.WriteAllLines(Path.Combine(folder, "oid.ini"), lines)
    End Sub

    <Fact>
    Public Sub NewCreatesAndDisplaysAnEntryFromEightToFour()
        FreshStore()
        ' With "new", the entry runs from 8:00 on the start date to 16:00 on the end date. Its
        ' subject is "Neu..." or "New..." depending on Project1's Sprache.
        WriteIni("new", "0", #12/14/2026#.ToShortDateString(), #12/16/2026#.ToShortDateString())
        Dim shown = Output(AddressOf Project1.Module1.main)
        Dim made = Assert.Single(Appointments())
        Assert.Equal(If(Project1.Module1.Sprache = 0, "Neu...", "New..."), made.Subject)
        Assert.Equal(#12/14/2026 8:00:00 AM#, made.Start)
        Assert.Equal(#12/16/2026 4:00:00 PM#, made.End)
        ' The captured output must contain main's line "Appointment <oid>: <subject>".
        Assert.Contains("Appointment " & made.Oid & ": " & made.Subject, shown)
    End Sub

    <Fact>
    Public Sub OpenDisplaysTheEntryWithThatOid()
        FreshStore()
        Seed("Dentist", #12/15/2026 9:00:00 AM#, #12/15/2026 10:00:00 AM#)
        Dim oid = Seed("Meeting", #12/17/2026 2:00:00 PM#, #12/17/2026 3:00:00 PM#)
        ' "open" takes the oid from the second line, so only the Meeting is displayed, not the
        ' Dentist seeded before it.
        WriteIni("open", oid.ToString())
        Dim shown = Output(AddressOf Project1.Module1.main)
        Assert.StartsWith("Appointment " & oid & ": Meeting", shown)
        Assert.DoesNotContain("Dentist", shown)
    End Sub

    <Fact>
    Public Sub IrBeamsTheEntry()
        Dim store = FreshStore()
        Dim oid = Seed("Meeting", #12/17/2026 2:00:00 PM#, #12/17/2026 3:00:00 PM#)
        WriteIni("ir", oid.ToString())
        Project1.Module1.main()
        ' The beamed entry is expected in infrared.xml beside the store file.
        Dim beamed = File.ReadAllText(Path.Combine(Path.GetDirectoryName(store), "infrared.xml"))
        Assert.Contains("Subject=""Meeting""", beamed)
    End Sub

    <Fact>
    Public Sub UnknownRoutineOrMissingIniDoesNothing()
        FreshStore()
        Seed("Meeting", #12/17/2026 2:00:00 PM#, #12/17/2026 3:00:00 PM#)
        ' An unknown routine such as "print" writes nothing. After the ini is deleted, main still
        ' writes nothing, and the one seeded entry stays.
        WriteIni("print", "1")
        Assert.Equal("", Output(AddressOf Project1.Module1.main))
        File.Delete(Path.Combine(Path.GetDirectoryName(GetType(Project1.Module1).Assembly.Location), "oid.ini"))
        Assert.Equal("", Output(AddressOf Project1.Module1.main))
        Assert.Single(Appointments())
    End Sub
End Class
