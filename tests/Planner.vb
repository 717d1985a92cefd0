Imports System.Reflection
Imports Microsoft.Win32
Imports Forms = System.Windows.Forms

''' <summary>
''' Starts the week planner as its Sub Main builds it (a new Form1, shown, whose Timer4 reads the
''' week), on a fresh store and settings written beside weekplanner.exe, then shows the week of
''' Wednesday 16 December 2026 (Monday 14 to Sunday 20).
''' </summary>
Module Planner
    Public ReadOnly Folder As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
    Public ReadOnly Wednesday As Date = #12/16/2026#

    ''' <summary>color.ini as the settings panel writes it: white panes, black text.</summary>
    Public Sub WriteSettings(Optional first As Boolean = False, Optional m33 As Boolean = False,
                             Optional zv As String = "08:00", Optional zb As String = "16:00",
                             Optional weck As Boolean = False, Optional flash As Boolean = False)
        File.WriteAllLines(Path.Combine(Folder, "color.ini"), {"255", "255", "255", "0", "0", "0",
            first.ToString(), "False", "False", m33.ToString(), "False", zv, zb, "False", weck.ToString(),
            "False", "7", flash.ToString(), "False"})
        File.WriteAllLines(Path.Combine(Folder, "color.dat"),
            Enumerable.Repeat("255", 21).Concat({"0", "0", "0"}))
    End Sub

    Public Function Start(Optional atWednesday As Boolean = True) As Form1
        Dim planner As New Form1
        planner.cacheinit()
        cat = ""
        Power = False
        LF = Nothing
        planner.Show()
        Pump(Function() Power = True)
        If atWednesday Then
            datex = Wednesday
            planner.MenuItem19.PerformClick()
        End If
        Return planner
    End Function

    ''' <summary>Closes the window; its timers, which the form does not own, are stopped with it.</summary>
    Public Sub Finish(planner As Form1)
        If planner Is Nothing Then Exit Sub
        For Each clock In {planner.Timer1, planner.Timer2, planner.Timer3, planner.Timer4, planner.Timer5}
            clock.Enabled = False
        Next
        planner.Dispose()
    End Sub

    Public Sub Pump(Optional done As Func(Of Boolean) = Nothing, Optional milliseconds As Integer = 3000)
        Dim watch = Stopwatch.StartNew()
        Do
            Forms.Application.DoEvents()
            If done IsNot Nothing AndAlso done() Then Exit Do
            Threading.Thread.Sleep(10)
        Loop While watch.ElapsedMilliseconds < milliseconds
    End Sub

    ''' <summary>
    ''' Does action; each modal window it opens (a question, the day view) is handed to reply, whose
    ''' answer closes it. Returns the windows' titles in the order they came.
    ''' </summary>
    Public Function Modal(action As Action, reply As Func(Of Forms.Form, Forms.DialogResult)) As List(Of String)
        Dim seen As New List(Of String)
        Dim before = Forms.Application.OpenForms.Cast(Of Forms.Form).ToList()
        Dim watcher As New Forms.Timer With {.Interval = 100}
        AddHandler watcher.Tick,
            Sub()
                For Each window In Forms.Application.OpenForms.Cast(Of Forms.Form).ToList()
                    If Not before.Contains(window) AndAlso window.Modal AndAlso window.Visible AndAlso window.DialogResult = Forms.DialogResult.None Then
                        seen.Add(window.Text)
                        window.DialogResult = reply(window)
                    End If
                Next
            End Sub
        watcher.Start()
        Try
            action()
        Finally
            watcher.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>A pane's entries as they read, without the blanks and the "Ø" oid at their end.</summary>
    Public Function Entries(pane As Forms.ListBox) As String()
        Return pane.Items.Cast(Of Object).Select(Function(i) CStr(i).Split("Ø"c)(0).Trim()).ToArray()
    End Function

    ''' <summary>Calls a protected or private member, as the window system or the program would.</summary>
    Public Sub Raise(target As Object, method As String, ParamArray args() As Object)
        Dim t = target.GetType()
        Dim m As MethodInfo = Nothing
        Do While m Is Nothing
            m = t.GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly).
                FirstOrDefault(Function(c) c.Name = method AndAlso c.GetParameters().Length = args.Length)
            t = t.BaseType
        Loop
        m.Invoke(target, args)
    End Sub

    Public Function WeekPlannerKey() As RegistryKey
        Return Registry.LocalMachine.CreateSubKey("Software\Telvotra\WeekPlanner")
    End Function
End Module
