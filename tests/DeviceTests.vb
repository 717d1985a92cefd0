''' <summary>symeno's calls into the device (the stand-in libdevice.so): language, starting programs.</summary>
<Collection("WeekPlanner")>
Public Class DeviceTests
    ''' <summary>
    ''' Each row pairs an LC_ALL locale with the Sprache index and the Sprache3 id that readSprache
    ''' is expected to derive from it; for example, de_DE.UTF-8 gives 0 and &amp;H407.
    ''' </summary>
    <Theory>
    <InlineData("de_DE.UTF-8", 0, &H407)>
    <InlineData("en_US.UTF-8", 1, &H409)>
    Public Sub ReadSpracheTakesTheLanguageOfTheLocale(locale As String, sprache As Integer, id As Integer)
        ' The locale reaches readSprache only through this process's LC_ALL. The Finally sets C
        ' and rereads, so the chosen language does not carry over into later tests that share the
        ' WeekPlanner collection.
        Environment.SetEnvironmentVariable("LC_ALL", locale)
        Try
            readSprache()
            Assert.Equal(sprache, WeekPlanner.symeno.Sprache)
            Assert.Equal(id, Sprache3)
        Finally
            Environment.SetEnvironmentVariable("LC_ALL", "C")
            readSprache()
        End Try
    End Sub

    <Fact>
    Public Sub ShellxStartsOidExeOnTheOidIniWritten()
        ' The oid.ini lines are the routine, an oid of 0, then start and end dates in short date
        ' form. The started oid.exe is then given up to 20000 ms to create its single entry, which
        ' should start at 8:00 on the start date.
        FreshStore()
        File.WriteAllLines(Path.Combine(Folder, "oid.ini"), {"new", "0", #12/15/2026#.ToShortDateString(), #12/15/2026#.ToShortDateString()})
        Assert.NotEqual(0, Shellx(apath() & "oid.exe", ""))
        Pump(Function() Appointments().Count = 1, 20000)
        Assert.Equal(#12/15/2026 8:00:00 AM#, Appointments().Single().Start)
    End Sub

    <Fact>
    Public Sub ShellxOnAProgramThatIsNotThereGivesZero()
        ' Shellx reports a program that cannot be started as 0, both for a full path and for a
        ' bare name with an argument.
        Assert.Equal(0, Shellx(apath() & "about.exe", ""))
        Assert.Equal(0, Shellx("iexplore.exe", "http://localhost/"))
    End Sub

    <Fact>
    Public Sub DayViewNewGoesThroughOidExeOnAHighResolutionScreen()
        FreshStore()
        WriteSettings()
        Dim planner = Start()
        ' MenuBarHeight is set to 30 under HKCU\ControlPanel\Sip before vga is asked, and vga is
        ' then expected to report a high-resolution screen. The Finally deletes the whole
        ' ControlPanel tree so the value does not reach other tests.
        Dim sip = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("ControlPanel\Sip")
        sip.SetValue("MenuBarHeight", 30, Microsoft.Win32.RegistryValueKind.DWord)
        sip.Close()
        Dim day As Form2 = Nothing
        Try
            Assert.True(WeekPlanner.symeno.vga())
            datex = #12/16/2026#
            day = New Form2
            day.Show()
            Pump(Function() Power = True)
            ' Context item 0 of the day list is New. It must write "new" as the first line of
            ' oid.ini, and the process must then create an entry at 8:00 on datex.
            day.ListView1.ContextMenu.MenuItems(0).PerformClick()
            Assert.Equal("new", File.ReadAllLines(Path.Combine(Folder, "oid.ini"))(0))
            Pump(Function() Appointments().Count = 1, 20000)
            Assert.Equal(#12/16/2026 8:00:00 AM#, Appointments().Single().Start)
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("ControlPanel")
            If day IsNot Nothing Then day.Dispose()
            Finish(planner)
        End Try
    End Sub
End Class
