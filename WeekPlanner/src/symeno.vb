' Shared helpers for a Windows CE forms application: they choose German or English text, split
' file paths, start programs through CreateProcess, play sounds, and show, hide or reorder native
' windows found by class and caption. State lives in module-level variables read by many routines.
' readSprache sets Sprache and should run before any routine that produces text, because an unset
' Sprache compares equal to 0 and so gives German. apath fills Pfad with the executable's folder,
' and Share, buy0, buy1, app, ver and exe feed the demo notice, the About data and the web
' addresses. Native calls go through Declare statements into coredll and aygshell.
Imports System.IO
Imports System.Threading.Thread
Imports System.Reflection
Imports Microsoft.WindowsCE.Forms
Imports System.Windows.Forms.Cursor
Imports InTheHand
Imports System.Windows.Forms.Screen

Module symeno

    ''' <summary>
    ''' Share True marks the demo edition: msgShare then shows its notice and Programminfo2 tags the
    ''' name with [Demo]. buy0 and buy1 hold the German and English texts that Programminfo2 writes
    ''' as the third line of About.ini.
    ''' </summary>
    Public buy0, buy1, Share, cut
    Public oidx, zv, zb, bxx
    Public batts
    Public LF


    '--- MessageBeep ----------------------------------
    Public Const MB_ICONHAND = &H10
    Public Const MB_ICONQUESTION = &H20
    Public Const MB_ICONEXCLAMATION = &H30
    Public Const MB_ICONASTERISK = &H40

    Public Const WM_CLOSE As Integer = 16

    '--- Screen --------------------------------------
    Public Const SM_CXSCREEN As Integer = 0
    Public Const SM_CYSCREEN As Integer = 1
    Public Const SHFS_SHOWSTARTICON As Integer = &H10
    Public Const SHFS_HIDESTARTICON As Integer = &H20

    ''' <summary>
    ''' Sprache is 0 for German and 1 for any other user language, as set by readSprache; Pfad holds
    ''' the folder apath returns, always ending in a separator.
    ''' </summary>
    Public Power, Pfad, Sprache, Sprache2, Sprache3 As Object


    Public Declare Sub BattSound Lib "battsound_net.dll" (ByVal para As Integer, ByVal noch As Integer)
    Public Declare Sub BattSoundEN Lib "battsound_net_en.dll" (ByVal para As Integer, ByVal noch As Integer)

    ''' <summary>
    ''' app, exe and ver are the program name, executable file name and version text used by the
    ''' About routines and the web addresses.
    ''' </summary>
    Public app, exe, ver

    Public Declare Function GetSystemPowerStatusEx3 Lib "telvotra.dll" (ByVal para As Integer) As Integer
    Declare Function GetUserDefaultLangID Lib "Coredll" () As Int32

    Declare Sub keybd_event Lib "Coredll.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    Declare Function CreateProcess Lib "Coredll.dll" Alias "CreateProcessW" (ByVal lpApplicationName As String, ByVal lpCommandLine As String, ByVal lpProcessAttributes As Integer, ByVal lpThreadAttributes As Integer, ByVal bInheritHandles As Integer, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As Integer, ByVal lpCurrentDirectory As Integer, ByVal lpStartupInfo As Integer, ByVal lpProcessInformation As Integer) As Integer
    Declare Function MessageBeep Lib "Coredll" (ByVal wType As Integer) As Integer
    Declare Function SHELLEXECUTEINFO Lib "coredll" (ByVal size As Int32, ByVal hwnd As Int32, ByVal lpverb As String, ByVal lpfile As String, ByVal para As String, ByVal lpdir As String, ByVal show As Int32, ByVal hinst As Int32) As Int32

    ''' <summary>
    ''' w follows the Weekday numbering, with 1 as Sunday and 7 as Saturday, and any other value
    ''' leaves the result unset; for example, w = 3 gives "Dienstag" or "Tuesday".
    ''' </summary>
    Public Function WeekdayNameB(ByVal w) As Object
        If Sprache = 0 Then
            If w = 2 Then WeekdayNameB = "Montag"
            If w = 3 Then WeekdayNameB = "Dienstag"
            If w = 4 Then WeekdayNameB = "Mittwoch"
            If w = 5 Then WeekdayNameB = "Donnerstag"
            If w = 6 Then WeekdayNameB = "Freitag"
            If w = 7 Then WeekdayNameB = "Samstag"
            If w = 1 Then WeekdayNameB = "Sonntag"
        Else
            If w = 2 Then WeekdayNameB = "Monday"
            If w = 3 Then WeekdayNameB = "Tuesday"
            If w = 4 Then WeekdayNameB = "Wednesday"
            If w = 5 Then WeekdayNameB = "Thursday"
            If w = 6 Then WeekdayNameB = "Friday"
            If w = 7 Then WeekdayNameB = "Saturday"
            If w = 1 Then WeekdayNameB = "Sunday"
        End If
    End Function


    Public Function vga()
        On Error Resume Next
        Dim rgkey As InTheHand.Win32.RegistryKey
        rgkey = _
        InTheHand.Win32.Registry.CurrentUser.OpenSubKey("ControlPanel\Sip", False)
        Dim menuBarHeight As Object
        menuBarHeight = rgkey.GetValue("MenuBarHeight")
        rgkey.Close()

        ' A MenuBarHeight above 26 is taken as a high-resolution screen. If the key or value is
        ' missing, menuBarHeight stays unset, compares as zero and gives False.
        If menuBarHeight > 26 Then
            vga = True
        ElseIf menuBarHeight <= 26 Then
            vga = False
        End If

    End Function

    Public Declare Function FindWindow Lib "Coredll" Alias "FindWindowW" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function PostMessage Lib "Coredll" Alias "PostMessageW" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function GetSystemMetrics Lib "Coredll" (ByVal nIndex As Int32) As Integer
    Public Declare Function SHFullScreen Lib "Aygshell" (ByVal hwndRequester As Integer, ByVal dwState As Integer) As Boolean
    Public Declare Function SetWindowPos Lib "Coredll" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Public Declare Function ShowWindow Lib "Coredll" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer

    Public Declare Function SetFocusB Lib "Coredll" Alias "SetFocus" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Starts the control panel host with "cplmain.cpl,Option1,Option2" as its command line, so
    ''' ControlPanel(4, 0) passes "cplmain.cpl,4,0".
    ''' </summary>
    Public Sub ControlPanel(ByVal Option1, ByVal Option2)
        Shellx("ctlpnl.exe", ("cplmain.cpl," & Option1 & "," & Option2))
    End Sub

    ''' <summary>
    ''' Returns at once in the full edition; the two texts cover the only Sprache values readSprache
    ''' sets.
    ''' </summary>
    Public Sub msgShare()
        If Share = False Then Exit Sub
        Dim msg1
        If Sprache = 0 Then msg1 = "Dies ist eine Demoversion, es sind nicht alle Funktionen verfügbar."
        If Sprache = 1 Then msg1 = "This is a Demo version. Not all functions are available."
        MsgBox(msg1, MsgBoxStyle.Information, "Demo...")

    End Sub

    ''' <summary>
    ''' Centres within the screen's working area. For example, a 240 wide area and a 200 wide form
    ''' give Left = 20, and any fractional quotient is rounded when it is assigned to the integer
    ''' position.
    ''' </summary>
    Public Sub center(ByVal m As Form)
        m.Left = (PrimaryScreen.WorkingArea.Width - m.Width) / 2
        m.Top = (PrimaryScreen.WorkingArea.Height - m.Height) / 2
    End Sub
    Public Function get640()
        get640 = GetSystemMetrics(17)
    End Function

    ''' <summary>
    ''' Only the four MB_ICON constants pass through; any other value leaves MB2 unset, so
    ''' MessageBeep receives 0.
    ''' </summary>
    Public Sub msgBeep(ByVal MB As Integer)
        Dim MB2
        If MB = MB_ICONHAND Then MB2 = MB_ICONHAND
        If MB = MB_ICONQUESTION Then MB2 = MB_ICONQUESTION
        If MB = MB_ICONEXCLAMATION Then MB2 = MB_ICONEXCLAMATION
        If MB = MB_ICONASTERISK Then MB2 = MB_ICONASTERISK
        MessageBeep(MB2)
    End Sub

    Public Function datei8(ByVal dateipfad)
        On Error Resume Next
        Dim fu = datei12(dateipfad)
        Dim lv = Len(datei3(dateipfad))
        ' The name is the file part minus the extension and its dot. For example, "Test.exe" gives
        ' fu = "Test.exe" and lv = 3, so "T" & Mid(fu, 2, 3) = "Test"; "Test" has no dot to drop.
        Dim ne = Left(fu, 1) & Mid(fu, 2, Len(fu) - lv - IIf(lv = 0, 1, 2))
        If ne = " " Then ne = ""
        datei8 = ne
    End Function
    ''' <summary>
    ''' Returns the text after the last backslash, so "\Windows\a.txt" gives "a.txt". The loop stops
    ''' before the final character, so a trailing backslash is not taken as a separator, and a path
    ''' with no backslash yields an unset result.
    ''' </summary>
    Public Function datei12(ByVal dateipfad)
        On Error Resume Next
        Dim u
        Dim e
        For u = 1 To (Len(dateipfad) - 1)
            If Mid(dateipfad, u, 1) = "\" Then e = Mid(dateipfad, u + 1, Len(dateipfad))
        Next
        If e = " " Then e = ""
        datei12 = e
    End Function
    ''' <summary>
    ''' Uses the same scan for the last dot and returns the extension without the dot, so "a.b.txt"
    ''' gives "txt". A dot anywhere in the path counts, including one inside a folder name.
    ''' </summary>
    Public Function datei3(ByVal dateipfad)
        On Error Resume Next
        Dim u
        Dim e
        For u = 1 To (Len(dateipfad) - 1)
            If Mid(dateipfad, u, 1) = "." Then e = Mid(dateipfad, u + 1, Len(dateipfad))
        Next
        If e = " " Then e = ""
        datei3 = e
    End Function

    ''' <summary>
    ''' Returns everything up to and including the last backslash, so "\Windows\a.txt" gives
    ''' "\Windows\"; unlike datei12, it also checks the final character.
    ''' </summary>
    Function verz12(ByVal dateipfad As String) As String
        On Error Resume Next
        Dim u, e
        For u = 1 To Len(dateipfad)
            If Mid(dateipfad, u, 1) = "\" Then e = Mid(dateipfad, 1, u)
        Next
        verz12 = Mid(e, 1, Len(e))
    End Function

    Public Sub readSprache()
        On Error Resume Next
        'German_Germany	  = 0	(&H0407)
        Sprache = GetUserDefaultLangID And 255
        ' Masking with 255 keeps the low byte of the language ID, so every German variant whose
        ' low byte is 7, such as &H0407 or &H0807, maps to 0 and every other language maps to 1.
        If Sprache = 7 Then
            Sprache = 0
        Else
            Sprache = 1
        End If
        ' Sprache2 keeps the unmapped low byte and Sprache3 the full language ID, each read by a
        ' fresh call.
        Sprache2 = GetUserDefaultLangID And 255
        Sprache3 = GetUserDefaultLangID
    End Sub

    ''' <summary>
    ''' Writes one line of the form length#"path", where the length counts the path plus its two
    ''' quotes. For example, "\Windows\a.exe" (14 characters) gives 16#"\Windows\a.exe".
    ''' File.CreateText replaces any existing file at Ziel.
    ''' </summary>
    Public Sub shortCUT(ByVal Ziel, ByVal Anwendung)
        Dim Anwendung2 = CStr(Len(Anwendung) + 2) & "#" & """" & Anwendung & Chr(34)

        Dim objWriter2 As StreamWriter
        objWriter2 = File.CreateText(Ziel)
        objWriter2.WriteLine(Anwendung2)
        objWriter2.Flush()
        objWriter2.Close()
    End Sub ' verknüpfung erstellen
    ''' <summary>
    ''' Sends a key-down and then, with flag 2, a key-up for the same virtual key, so the key is not
    ''' left pressed.
    ''' </summary>
    Public Sub turnOFF()
        keybd_event(223, 0, 0, 0)
        keybd_event(223, 0, 2, 0)
    End Sub 'standby
    ' #################################################################
    Public Class Helpers

        <Flags()> _
        Public Enum PlaySoundFlags As Integer
            SND_SYNC = 0
            SND_ASYNC = 1
            SND_NODEFAULT = 2
            SND_MEMORY = 4
            SND_LOOP = 8
            SND_NOSTOP = 16
            SND_NOWAIT = 8192
            SND_ALIAS = 65536
            SND_ALIAS_ID = 1114112
            SND_FILENAME = 131072
            SND_RESOURCE = 262148
        End Enum
        Public Declare Function PlaySound Lib "coredll.dll" (ByVal szSound() As Char, ByVal hMod As IntPtr, ByVal flags As PlaySoundFlags) As Integer

    End Class

    Public Class Sound
        Inherits symeno.Helpers

        ''' <summary>
        ''' SND_FILENAME treats the string as a file path, and SND_SYNC makes Play block until the
        ''' sound has finished.
        ''' </summary>
        Public Sub Play(ByVal strFileName As String)
            Helpers.PlaySound(strFileName, IntPtr.Zero, PlaySoundFlags.SND_FILENAME Or PlaySoundFlags.SND_SYNC)
        End Sub

    End Class
    ' #################################################################

    Public Sub ProgrammInfo()

        Dim MYBOX_W0 = Chr(13) & Chr(10)
        Dim MYBOX_W1 = "Mail: info@planner.example"

        Dim MYBOX_W3 = "Tel: 01234 567890"

        Dim MYBOX_W2, MYBOX As Object
        If Sprache = 0 Then
            MYBOX_W2 = "Internet: www.planner.example"
            MYBOX = "© 2004 Planner.example" & MYBOX_W0 & "Autor: Max Muster" & MYBOX_W0 & "Berlin (Deutschland)" & MYBOX_W0 & "Version: " & ver & MYBOX_W0 & MYBOX_W1 & MYBOX_W0 & MYBOX_W2 & MYBOX_W0 & MYBOX_W3
        Else
            MYBOX_W2 = "Web: www.planner.example/en"
            MYBOX = "© 2004 Planner.example" & MYBOX_W0 & "Author: Max Muster" & MYBOX_W0 & "Berlin (Germany)" & MYBOX_W0 & "Version: " & ver & MYBOX_W0 & MYBOX_W1 & MYBOX_W0 & MYBOX_W2
        End If
        MsgBox(MYBOX, MsgBoxStyle.Exclamation)
    End Sub 'info
    ''' <summary>
    ''' Writes three lines to About.ini in the program folder: the name tagged [Demo] or [Full], the
    ''' version with the executable's creation date, and the purchase text in the user's language.
    ''' It then starts about.exe from the same folder. Errors are skipped, so a failed write does
    ''' not stop the launch.
    ''' </summary>
    Public Sub Programminfo2()
        On Error Resume Next
        Pfad = apath()
        Dim objWriter As StreamWriter
        Dim Datei As Object
        Dim ver2 As Object
        Dim buy As Object
        ' The short date of the executable's creation time.
        ver2 = ver & " Time: " & FormatDateTime(File.GetCreationTime(Pfad & exe), DateFormat.ShortDate)
        Dim app2 = app
        If Sprache = 0 Then buy = buy0
        If Sprache = 1 Then buy = buy1
        If Share = True Then
            app2 = app & " [Demo]"
        Else
            app2 = app & " [Full]"
        End If
        Datei = Pfad & "About.ini"

        objWriter = File.CreateText(Datei)

        'mit WriteLine einen neuen Eintrag einfügen
        'Groß-, Kleinschreibung wird beachtet
        objWriter.WriteLine(app2)
        objWriter.WriteLine(ver2)
        objWriter.WriteLine(buy)

        'Puffer leeren:
        objWriter.Flush()

        'Writer wieder schließen und Speicher freigeben:
        objWriter.Close()

        ' The writer is flushed and closed before about.exe starts, so About.ini is fully written
        ' by the time that program runs.
        Shellx(Pfad & "about.exe", "")
    End Sub 'info

    Public Sub mouse(ByVal strState)
        'Maus-Cursor Form
        On Error Resume Next
        ' A strState of 11 shows the wait cursor; every other value restores the default cursor.
        If strState = 11 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Public Function apath()
        ' The result always ends in a directory separator, so callers can append file names
        ' directly, as with Pfad & exe.
        Dim Pfad = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        If Mid(Pfad, Len(Pfad)) <> Path.DirectorySeparatorChar Then
            apath = Pfad & Path.DirectorySeparatorChar
        Else
            apath = Pfad
        End If
    End Function

    Public Sub Sleep(ByVal zeit)
        System.Threading.Thread.Sleep(zeit)
    End Sub

    ''' <summary>
    ''' Pads a one-character string to two characters, so "5" gives "05"; empty strings and longer
    ''' strings come back unchanged.
    ''' </summary>
    Public Function lenX(ByVal x As String)
        If Len(x) = 1 Then x = "0" & x
        lenX = x
    End Function

    Public Sub BeendenXP()
        Pfad = apath()
        Shellx(Pfad & "TurnOff.net.exe", "")
    End Sub
    ''' <summary>
    ''' The first argument is the program path and the second holds only its arguments; every other
    ''' CreateProcess parameter is zero. The result is CreateProcess's return value, which is
    ''' nonzero on success, and any raised error is skipped, leaving the result at its default.
    ''' </summary>
    Public Function Shellx(ByVal Dateiname As String, ByVal optionx As String)
        On Error Resume Next
        Shellx = CreateProcess(Dateiname, optionx, 0, 0, 0, 0, 0, 0, 0, 0)

    End Function

    Public Sub mailTorvirel()
        If Sprache = 0 Then
            openInternet("http://www.planner.example/asp/emailppc.aspx?" & app)
        Else
            openInternet("http://www.planner.example/asp/en/emailppc.aspx?" & app)
        End If
    End Sub
    Public Sub wwwTorvirel()
        If Sprache = 0 Then
            openInternet("http://www.planner.example")
        Else
            openInternet("http://www.planner.example/asp/en")
        End If
    End Sub

    Public Sub openInternet(ByVal URL As String)
        Shellx("iexplore.exe", URL)
    End Sub
    ''' <summary>
    ''' Prefixes "mailto:" and hands the whole address to iexplore as its command line.
    ''' </summary>
    Public Sub openMail(ByVal URL)
        URL = "mailto:" & URL
        CreateProcess("iexplore", URL, 0, 0, 0, 0, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Each matching test overrides the earlier ones, so the last match wins. For example, Major 5
    ''' with Minor 1 gives 2005, and Major 4 with Minor 21 gives 2004. Minor is compared on its own,
    ''' so Major 5 with Minor 0 matches no test and returns 0.
    ''' </summary>
    Public Function VersionOS() As Integer
        Dim A, Major, Minor, Build As Object
        Major = Environment.OSVersion.Version.Major
        Minor = Environment.OSVersion.Version.Minor
        Build = Environment.OSVersion.Version.Revision
        A = Environment.OSVersion.Version.Build

        VersionOS = 0
        If Major = 3 And Minor = 0 Then VersionOS = 2002
        If Major >= 4 And Minor >= 20 Then VersionOS = 2003
        If Major >= 4 And Minor >= 21 Then VersionOS = 2004
        If Major >= 5 And Minor >= 1 Then VersionOS = 2005
        If Major >= 5 And Minor >= 2 Then VersionOS = 2006
    End Function
    ''' <summary>
    ''' Converts a 24-hour time string to 12-hour text, reading the hour from today's date joined
    ''' with zeit. For example, "14:05" gives "02:05 PM" and "00:30" gives "12:30 AM", while "9:05"
    ''' keeps its own form as "9:05 AM". An empty zeit matches no case and returns an unset result.
    ''' </summary>
    Public Function convertzeit(ByVal zeit)
        Dim xxx = Hour(FormatDateTime(Now, DateFormat.ShortDate) & " " & zeit)
        If xxx = 0 And zeit <> "" Then convertzeit = "12:" & Format(Minute(zeit), "00") & " AM"
        If xxx > 0 And xxx < 12 Then convertzeit = zeit & " AM"
        If xxx = 12 Then convertzeit = "12:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 13 Then convertzeit = "01:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 14 Then convertzeit = "02:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 15 Then convertzeit = "03:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 16 Then convertzeit = "04:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 17 Then convertzeit = "05:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 18 Then convertzeit = "06:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 19 Then convertzeit = "07:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 20 Then convertzeit = "08:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 21 Then convertzeit = "09:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 22 Then convertzeit = "10:" & Format(Minute(zeit), "00") & " PM"
        If xxx = 23 Then convertzeit = "11:" & Format(Minute(zeit), "00") & " PM"
    End Function
    ''' <summary>
    ''' Finds the form's native window by the class "#NETCF_AGL_BASE_" and the form's caption, so
    ''' the caption must identify the window. A Wert of True shows the Start icon through
    ''' SHFullScreen, and False hides it.
    ''' </summary>
    Public Sub showStart(ByVal Wert As Boolean, ByVal Form As Form)
        Dim hndL As Object
        Dim erg As Object
        Dim cs As String
        cs = "#NETCF_AGL_BASE_"
        With Form
            hndL = FindWindow(cs, .Text)
        End With
        If Wert = False Then erg = SHFullScreen(hndL, SHFS_HIDESTARTICON) Else erg = SHFullScreen(hndL, SHFS_SHOWSTARTICON)
    End Sub 'Taskleiste verstecken OK

    Public Sub showDesktop(ByVal form As Form)
        On Error Resume Next
        Dim HWND, aktHWND, erg, pos, zuletzt, hndL As Object
        Dim cs As String
        cs = "#NETCF_AGL_BASE_"
        With form
            HWND = FindWindow(cs, .Text)
        End With

        pos = &H3 ' SWP_NOSIZE Or SWP_NOMOVE: only the windows' order changes.
        ' aktHWND and hndL are never assigned, so they pass 0, the top of the z-order, as the
        ' insert-after window; this call raises the form's window.
        erg = SetWindowPos(HWND, aktHWND, 0, 0, 0, 0, pos)

        ' Looks up the desktop window by class and caption, shows it normally, gives it focus and
        ' raises it with the same flags, which leave position and size alone.
        cs = "DesktopExplorerWindow"
        Dim cs2 As String = "Desktop"
        zuletzt = FindWindow(cs, cs2)
        ShowWindow(zuletzt, 1)
        SetFocusB(zuletzt)
        erg = SetWindowPos(zuletzt, hndL, 0, 0, 0, 0, pos)
        erg = SetWindowPos(zuletzt, aktHWND, 0, 0, 0, 0, pos)

    End Sub 'Desktop oben

End Module
