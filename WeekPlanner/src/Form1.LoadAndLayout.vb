' Startup and layout code for the main form. The Load handler sets the program's identity strings
' and path, reads settings and the language, sizes the controls, picks the week's date, and copies
' the controls into shared fields before enabling Timer4. display computes an eight-box grid from
' the form's aspect ratio, and initsprache swaps in English captions. readAll relies on the shared
' LX, Bx and TX fields, so it works only after Load has assigned them. It either restores the week
' from the cache or reads the calendar, and then refills the cache.
Imports InTheHand.Windows.Forms
Imports OpenNETCF.Windows.Forms
Imports InTheHand.Win32
Imports System.IO
Imports System.Media
Imports System.Runtime.InteropServices
Imports InTheHand.PocketOutlook
Imports OpenNETCF.Drawing
Imports System.Threading
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer erzeugter Code "

#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With On Error Resume Next, a failing step is skipped and the rest of the startup still
        ' runs, so later steps may see defaults where an earlier read failed.
        On Error Resume Next
        app = "Wochenplaner.Net"
        exe = "weekplanner.exe"
        ver = "3.8"
        ' Pfad has to be set before lesen and initsprache, because initsprache looks for pl.dat
        ' under this path.
        Pfad = apath()
        lesen() 'Einstellungen lesen
        initsprache()
        ' display runs before Show so the first paint already uses the computed layout.
        display() 'Display Positionen
        colorX()
        ToolBar1.ImageList = ImageList3
        ToolBarButton1.ImageIndex = 0
        ToolBarButton2.ImageIndex = 1
        ToolBarButton3.ImageIndex = 2
        datex = Date.Now
        Jahr = Year(datex)
        ' In the Share case the date jumps to the 15th of a random month of the current year. For
        ' example, Rnd() = 0.5 gives Int(12 * 0.5 + 1) = 7, which is 15 July.
        If Share = True Then
            Randomize()

            Dim d As Object = 15
            Dim m As Object = CInt(Int(((12 - 1 + 1) * Rnd()) + 1))
            Dim y As Object = Year(Now)
            datex = DateSerial(y, m, d)
        End If
        Show()
        Refresh()
        ' These fields are what readAll and other shared code use. Anything that fills the lists
        ' has to run after this block, or it works on unset references.
        LX1 = ListBox1
        LX2 = ListBox2
        LX3 = ListBox3
        LX4 = ListBox4
        LX5 = ListBox5
        LX6 = ListBox6
        LX7 = ListBox7
        LX8 = ListBox8

        PX3 = ProgressBar3
        TX2 = Timer2
        TX5 = Timer5
        LB1 = Label1
        Bx1 = Button1
        Bx2 = Button2
        Bx3 = Button3
        Bx4 = Button4
        AddContextmenu()
        reg()
        msgShare()
        Timer4.Enabled = True
    End Sub

    ''' <summary>
    ''' Ensures Software\Telvotra\WeekPlanner exists and resets its flags to 0 at every start.
    ''' </summary>
    Public Sub reg()
        On Error Resume Next
        Dim key As RegistryKey
        Dim m As RegistryKey
        ' Each open is done with write access so that CreateSubKey and SetValue can succeed. If
        ' the key is missing, the error is skipped rather than raised.
        m = Registry.LocalMachine.OpenSubKey("Software", True)
        m.CreateSubKey("Telvotra")
        Dim companyKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Telvotra", True)
        companyKey.CreateSubKey("WeekPlanner")
        ' Batt is written on the Telvotra key itself, not on the WeekPlanner subkey where Refresh
        ' goes.
        companyKey.SetValue("Batt", CInt(0), InTheHand.Win32.RegistryValueKind.DWord)
        key = Registry.LocalMachine.OpenSubKey("Software\Telvotra\WeekPlanner", True)
        key.SetValue("Refresh", CInt(0), InTheHand.Win32.RegistryValueKind.DWord)
        key.Close()
        companyKey.Close()
        m.Close()
    End Sub

    Public Sub initsprache()
        On Error Resume Next
        ' readSprache has to fill Sprache before the check below.
        readSprache()
        ' Menu items 6 and 7 are turned off only when both hold: Share is set and pl.dat exists in
        ' the program folder.
        If Share = True And File.Exists(Pfad & "pl.dat") Then
            MenuItem6.Enabled = False : MenuItem7.Enabled = False
        End If
        ' Sprache 0 keeps the designer captions. Any other value overwrites them with the English
        ' texts below and renames the window.
        If Sprache = 0 Then
            Exit Sub
        End If
        Button4.Text = "C"
        Label9.Text = "State"
        MenuItem1.Text = "File"
        MenuItem2.Text = "Exit"
        MenuItem3.Text = "Exit Windows"
        MenuItem9.Text = "IR Receive"
        MenuItem4.Text = "Help"
        MenuItem10.Text = "View"
        MenuItem37.Text = "Colors..."
        MenuItem11.Text = "Notefield..."
        MenuItem19.Text = "Refresh"
        MenuItem21.Text = "Rotate Screen"
        MenuItem29.Text = "« Week back"
        MenuItem31.Text = "! Actual week"
        MenuItem30.Text = "» Week forward"
        Label15.Text = "Settings:"
        MenuItem27.Text = "Settings"
        CheckBox2.Text = "Sunday as first day"
        CheckBox3.Text = "Lasting several days in any day"
        CheckBox4.Text = "Use two times"
        CheckBox8.Text = "Flashing on"
        MenuItem20.Text = "Font Size"
        MenuItem28.Text = "7 (default)"
        Label11.Text = "Battery:"
        Label1.Text = "Week"
        app = "Week Planner.Net"
        Me.Text = app
        MenuItem14.Text = "Category..."
        Label18.Text = "Category/Filter:"
        Button14.Text = "Refresh"
        Label19.Text = "C."
        Label12.Text = "New from:"
        Label13.Text = "to"
        Label20.Text = "Alarm-Timer:"
        Button8.Text = "Refresh"
        Button7.Text = "Settings..."
        MenuItem15.Text = "Alarm-Timer..."
        MenuItem16.Text = "Legend"
        CheckBox5.Text = "Batterysound"
        CheckBox6.Text = "Show in the week"
        CheckBox7.Text = "Show not lasting several days"
        CheckBox6.ForeColor = Color.White
        Label21.Text = "Colors:"
        Label22.Text = "Backcolor:"
        Label23.Text = "Forecolor:"
        Label24.Text = "Individual:"
        Label32.Text = "Forecolor:"
        ' mofr is called once the labels are set, and Label33 is captioned after it returns.
        mofr()
        Label33.Text = "Notes:"
    End Sub

    Public Sub display()
        On Error Resume Next
        Dim width, height, ratio As Object
        ' A ratio above 1 means a portrait form. That case shows the battery progress bar and
        ' gives every box a height of 57. Landscape uses 46 for the top and bottom rows and 35 for
        ' the two middle rows. Here the variable named width carries the middle-row height.
        ratio = CDbl(Me.Height) / CDbl(Me.Width)
        If ratio > 1 Then
            ProgressBar3.Visible = True
            width = 57
            height = 57
        Else
            ProgressBar3.Visible = False
            width = 35
            height = 46
        End If
        ListBox1.Height = height
        ListBox2.Height = width
        ListBox3.Height = width
        ListBox4.Height = height
        ListBox5.Height = height
        ListBox6.Height = width
        ListBox7.Height = width
        ListBox8.Height = height
        ' Dividing by / gives a Double, which is rounded when assigned to the integer Width. A
        ' 240-wide form gives left boxes 120 wide, and the right column gets 122.
        width = Me.Width / 2
        ListBox1.Width = width
        ListBox2.Width = width
        ListBox3.Width = width
        ListBox4.Width = width
        ListBox5.Width = width + 2
        ListBox6.Width = width + 2
        ListBox7.Width = width + 2
        ListBox8.Width = width + 2
        ' Each box starts 1 pixel above the previous box's bottom edge so the borders overlap. The
        ' -2 and -3 terms add up those overlaps down the column.
        ListBox2.Top = ListBox1.Top + ListBox1.Height - 1
        ListBox3.Top = ListBox1.Top + ListBox1.Height + ListBox2.Height - 2
        ListBox4.Top = ListBox1.Top + ListBox1.Height + ListBox2.Height + ListBox3.Height - 3
        ListBox6.Top = ListBox1.Top + ListBox1.Height - 1
        ListBox7.Top = ListBox1.Top + ListBox1.Height + ListBox6.Height - 2
        ListBox8.Top = ListBox1.Top + ListBox1.Height + ListBox6.Height + ListBox7.Height - 3
        ' The right column starts 2 pixels left of the left column's right edge, which is 118 for
        ' a 120-wide box.
        width = ListBox1.Width - 2
        ListBox5.Left = width
        ListBox6.Left = width
        ListBox7.Left = width
        ListBox8.Left = width
        ' Each day label sits at the bottom of its box, 15 pixels in from the right. The
        ' right-column labels measure from twice the matching left box's width, plus 1.
        Label1.Top = ListBox1.Top + ListBox1.Height - Label1.Height
        Label2.Top = ListBox2.Top + ListBox2.Height - Label2.Height
        Label3.Top = ListBox3.Top + ListBox3.Height - Label3.Height
        Label4.Top = ListBox4.Top + ListBox4.Height - Label4.Height
        Label5.Top = ListBox5.Top + ListBox5.Height - Label5.Height
        Label6.Top = ListBox6.Top + ListBox6.Height - Label6.Height
        Label7.Top = ListBox7.Top + ListBox7.Height - Label7.Height
        Label8.Top = ListBox8.Top + ListBox8.Height - Label8.Height
        height = 15
        Label1.Left = ListBox1.Width - Label1.Width - height
        Label2.Left = ListBox2.Width - Label2.Width - height
        Label3.Left = ListBox3.Width - Label3.Width - height
        Label4.Left = ListBox4.Width - Label4.Width - height
        Label5.Left = ListBox1.Width * 2 - Label5.Width - height + 1
        Label6.Left = ListBox2.Width * 2 - Label6.Width - height + 1
        Label7.Left = ListBox3.Width * 2 - Label7.Width - height + 1
        Label8.Left = ListBox4.Width * 2 - Label8.Width - height + 1
        ' In portrait, Label9 spans the full width and the battery gauge drops below it. In
        ' landscape, Label9 is narrowed so the gauge and its caption fit on the same line.
        If ratio > 1 Then
            Label9.Top = ListBox4.Top + ListBox4.Height + 1
            Label9.Width = Me.Width
            BatteryLife1.Left = Me.Width - BatteryLife1.Width - 5
            BatteryLife1.Top = Label9.Top + BatteryLife1.Height + 5
            Label11.Left = BatteryLife1.Left - Label11.Width - 5
            Label11.Top = Label9.Top + BatteryLife1.Height + 3
        Else
            Label9.Top = ListBox4.Top + ListBox4.Height + 1
            Label9.Width = Me.Width - Label11.Width - BatteryLife1.Width
            BatteryLife1.Left = Me.Width - BatteryLife1.Width - 5
            BatteryLife1.Top = Label9.Top + 2
            Label11.Left = BatteryLife1.Left - Label11.Width - 5
            Label11.Top = Label9.Top
        End If
        ' The four navigation buttons are packed from the right edge leftwards, and Label10 fills
        ' the space left of Button4.
        Button1.Left = Me.Width - Button1.Width
        Button2.Left = Button1.Left - Button2.Width
        Button3.Left = Button2.Left - Button3.Width
        Button4.Left = Button3.Left - Button4.Width
        Label10.Width = Button4.Left
        Panel4.Left = (Me.Width - Panel4.Width) / 2
        Panel4.Top = (Me.Height - Panel4.Height) / 2
        ' Panel6 exactly covers the first list box. readAll shows it there in place of the Label1
        ' caption.
        Panel6.Left = ListBox1.Left : Panel6.Top = ListBox1.Top : Panel6.Width = ListBox1.Width : Panel6.Height = ListBox1.Height
        Label14.Left = (Panel6.Width - Label14.Width) / 2
        Label16.Left = (Panel6.Width - Label16.Width) / 2
        Label17.Left = (Panel6.Width - Label17.Width) / 2
        Panel7.Left = (Me.Width - Panel7.Width) / 2
        Panel7.Top = (Me.Height - Panel7.Height) / 2
        ProgressBar3.Top = BatteryLife1.Top
        Panel2.Left = (Me.Width - Panel2.Width) / 2
        Panel2.Top = (Me.Height - Panel2.Height) / 2
        Panel8.Left = (Me.Width - Panel8.Width) / 2
        Panel8.Top = (Me.Height - Panel8.Height) / 2
        Panel12.Width = ListBox1.Width - 1
        Panel12.Height = ListBox1.Height
        TextBox3.Width = Panel12.Width + 1
        TextBox3.Height = Panel12.Height - Button26.Height
        Button26.Left = Panel12.Width - Button26.Width
        Button27.Left = Panel12.Width - Button26.Width * 2
    End Sub

    Public Sub readAll()
        On Error Resume Next
        Dim stime1, time2, ci As Object
        stime1 = Date.Now
        ' Space(100) is a string of 100 spaces.
        pOutlook.sp = Space(100)
        Label9.Text = ""
        dayX()
        ' The navigation buttons stay disabled while the lists are cleared and refilled, and they
        ' are re-enabled at the end whichever path runs.
        Bx1.Enabled = False : Bx2.Enabled = False : Bx3.Enabled = False : Bx4.Enabled = False
        LX1.Items.Clear() : LX2.Items.Clear() : LX3.Items.Clear() : LX4.Items.Clear() : LX5.Items.Clear()
        LX6.Items.Clear() : LX7.Items.Clear() : LX8.Items.Clear()
        Refresh()
        ' cacheread returns False when the week must be read afresh. In that case the calendar is
        ' read and cacheset stores the result, so a cache hit never rewrites the cache.
        ci = cacheread()
        If ci = False Then
            If weck = True Then readweck() : Refresh()
            ' When m33 is set, Timer2 is stopped and readTodayX fills the Panel6 view. Otherwise
            ' Timer2 runs and readTodayAll fills the first list box. Either today reader is
            ' skipped when mehr is True.
            If m33 = True Then
                TX2.Enabled = False
                Label1.Visible = False
                Panel6.Visible = True
                readCalendarX()
                If mehr = False Then
                    readTodayX()
                End If
            Else
                TX2.Enabled = True
                Panel6.Visible = False
                readCalendarX()
                Refresh()
                If mehr = False Then
                    readTodayAll(LX1)
                End If
            End If
            ProgressBar3.Value = 100
        End If
        time2 = Date.Now
        If ci = False Then cacheset()
        Bx1.Enabled = True : Bx2.Enabled = True : Bx3.Enabled = True : Bx4.Enabled = True
    End Sub

End Class
