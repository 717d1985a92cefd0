Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    'InitializeComponent is required by the Windows Form Designer.
    'Do not modify it ising the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.MenuItem31 = New System.Windows.Forms.MenuItem
        Me.MenuItem30 = New System.Windows.Forms.MenuItem
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem38 = New System.Windows.Forms.MenuItem
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.MenuItem33 = New System.Windows.Forms.MenuItem
        Me.MenuItem34 = New System.Windows.Forms.MenuItem
        Me.MenuItem35 = New System.Windows.Forms.MenuItem
        Me.MenuItem36 = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.MenuItem37 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.ListBox3 = New System.Windows.Forms.ListBox
        Me.ListBox4 = New System.Windows.Forms.ListBox
        Me.ListBox5 = New System.Windows.Forms.ListBox
        Me.ListBox6 = New System.Windows.Forms.ListBox
        Me.ListBox7 = New System.Windows.Forms.ListBox
        Me.ListBox8 = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.BatteryLife1 = New OpenNETCF.Windows.Forms.BatteryLife
        Me.Label11 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.MonthCalendar1 = New OpenNETCF.Windows.Forms.MonthCalendar
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.ColorDialog1 = New OpenNETCF.Windows.Forms.ColorDialog
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.ImageList2 = New System.Windows.Forms.ImageList
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ImageList3 = New System.Windows.Forms.ImageList
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.Timer3 = New System.Windows.Forms.Timer
        Me.Timer4 = New System.Windows.Forms.Timer
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Button10 = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Button11 = New System.Windows.Forms.Button
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button14 = New System.Windows.Forms.Button
        Me.Label18 = New System.Windows.Forms.Label
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.Timer5 = New System.Windows.Forms.Timer
        Me.ListBox9 = New System.Windows.Forms.ListBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Button15 = New System.Windows.Forms.Button
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.ListBox10 = New System.Windows.Forms.ListBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button6 = New System.Windows.Forms.Button
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Button9 = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.Label32 = New System.Windows.Forms.Label
        Me.Button16 = New System.Windows.Forms.Button
        Me.Button23 = New System.Windows.Forms.Button
        Me.Label29 = New System.Windows.Forms.Label
        Me.Button24 = New System.Windows.Forms.Button
        Me.Label30 = New System.Windows.Forms.Label
        Me.Button25 = New System.Windows.Forms.Button
        Me.Label31 = New System.Windows.Forms.Label
        Me.Button22 = New System.Windows.Forms.Button
        Me.Label28 = New System.Windows.Forms.Label
        Me.Button21 = New System.Windows.Forms.Button
        Me.Label27 = New System.Windows.Forms.Label
        Me.Button20 = New System.Windows.Forms.Button
        Me.Label26 = New System.Windows.Forms.Label
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Button19 = New System.Windows.Forms.Button
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button17 = New System.Windows.Forms.Button
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.Button27 = New System.Windows.Forms.Button
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Button26 = New System.Windows.Forms.Button
        Me.Label33 = New System.Windows.Forms.Label
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem10)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem29)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem31)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem30)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem32)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem21)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem26)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.Text = "Datei"
        '
        'MenuItem29
        '
        Me.MenuItem29.Text = "« Woche Zurück"
        '
        'MenuItem31
        '
        Me.MenuItem31.Text = "! Aktuelle Woche"
        '
        'MenuItem30
        '
        Me.MenuItem30.Text = "» Woche Vor"
        '
        'MenuItem32
        '
        Me.MenuItem32.Text = "-"
        '
        'MenuItem21
        '
        Me.MenuItem21.MenuItems.Add(Me.MenuItem22)
        Me.MenuItem21.MenuItems.Add(Me.MenuItem23)
        Me.MenuItem21.MenuItems.Add(Me.MenuItem24)
        Me.MenuItem21.MenuItems.Add(Me.MenuItem25)
        Me.MenuItem21.Text = "Bildschirm drehen"
        '
        'MenuItem22
        '
        Me.MenuItem22.Text = "0°"
        '
        'MenuItem23
        '
        Me.MenuItem23.Text = "90°"
        '
        'MenuItem24
        '
        Me.MenuItem24.Text = "180°"
        '
        'MenuItem25
        '
        Me.MenuItem25.Text = "270°"
        '
        'MenuItem26
        '
        Me.MenuItem26.Text = "-"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "per IR empfangen"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Beenden"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Windows beenden"
        '
        'MenuItem10
        '
        Me.MenuItem10.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem13)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem20)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem27)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem37)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem18)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem19)
        Me.MenuItem10.Text = "Ansicht"
        '
        'MenuItem15
        '
        Me.MenuItem15.Text = "Wecker..."
        '
        'MenuItem14
        '
        Me.MenuItem14.Text = "Kategorie..."
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "Notizfeld..."
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = "-"
        '
        'MenuItem20
        '
        Me.MenuItem20.MenuItems.Add(Me.MenuItem38)
        Me.MenuItem20.MenuItems.Add(Me.MenuItem39)
        Me.MenuItem20.MenuItems.Add(Me.MenuItem40)
        Me.MenuItem20.MenuItems.Add(Me.MenuItem28)
        Me.MenuItem20.MenuItems.Add(Me.MenuItem33)
        Me.MenuItem20.MenuItems.Add(Me.MenuItem34)
        Me.MenuItem20.MenuItems.Add(Me.MenuItem35)
        Me.MenuItem20.MenuItems.Add(Me.MenuItem36)
        Me.MenuItem20.Text = "Schrift"
        '
        'MenuItem38
        '
        Me.MenuItem38.Text = "4 (VGA)"
        '
        'MenuItem39
        '
        Me.MenuItem39.Text = "5"
        '
        'MenuItem40
        '
        Me.MenuItem40.Text = "6"
        '
        'MenuItem28
        '
        Me.MenuItem28.Text = "7 (Standard)"
        '
        'MenuItem33
        '
        Me.MenuItem33.Text = "8"
        '
        'MenuItem34
        '
        Me.MenuItem34.Text = "9"
        '
        'MenuItem35
        '
        Me.MenuItem35.Text = "10"
        '
        'MenuItem36
        '
        Me.MenuItem36.Text = "11"
        '
        'MenuItem27
        '
        Me.MenuItem27.Text = "Einstellungen..."
        '
        'MenuItem37
        '
        Me.MenuItem37.Text = "Farben..."
        '
        'MenuItem18
        '
        Me.MenuItem18.Text = "-"
        '
        'MenuItem19
        '
        Me.MenuItem19.Text = "Aktualisieren"
        '
        'MenuItem4
        '
        Me.MenuItem4.MenuItems.Add(Me.MenuItem16)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem17)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem4.Text = "Hilfe"
        '
        'MenuItem16
        '
        Me.MenuItem16.Text = "Legende"
        '
        'MenuItem17
        '
        Me.MenuItem17.Text = "-"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "Info"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "eMail"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "Internet"
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox1.Location = New System.Drawing.Point(-1, 16)
        Me.ListBox1.Size = New System.Drawing.Size(121, 57)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(78, 60)
        Me.Label1.Size = New System.Drawing.Size(28, 12)
        Me.Label1.Text = "Wo"
        '
        'ListBox2
        '
        Me.ListBox2.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox2.Location = New System.Drawing.Point(-1, 72)
        Me.ListBox2.Size = New System.Drawing.Size(121, 57)
        '
        'ListBox3
        '
        Me.ListBox3.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox3.Location = New System.Drawing.Point(-1, 128)
        Me.ListBox3.Size = New System.Drawing.Size(121, 57)
        '
        'ListBox4
        '
        Me.ListBox4.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox4.Location = New System.Drawing.Point(-1, 184)
        Me.ListBox4.Size = New System.Drawing.Size(121, 57)
        '
        'ListBox5
        '
        Me.ListBox5.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox5.Location = New System.Drawing.Point(119, 16)
        Me.ListBox5.Size = New System.Drawing.Size(122, 57)
        '
        'ListBox6
        '
        Me.ListBox6.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox6.Location = New System.Drawing.Point(119, 72)
        Me.ListBox6.Size = New System.Drawing.Size(122, 57)
        '
        'ListBox7
        '
        Me.ListBox7.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox7.Location = New System.Drawing.Point(119, 128)
        Me.ListBox7.Size = New System.Drawing.Size(122, 57)
        '
        'ListBox8
        '
        Me.ListBox8.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox8.Location = New System.Drawing.Point(119, 184)
        Me.ListBox8.Size = New System.Drawing.Size(122, 57)
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(78, 116)
        Me.Label2.Size = New System.Drawing.Size(28, 12)
        Me.Label2.Text = "Mo"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(78, 172)
        Me.Label3.Size = New System.Drawing.Size(28, 12)
        Me.Label3.Text = "Di"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(78, 228)
        Me.Label4.Size = New System.Drawing.Size(28, 12)
        Me.Label4.Text = "Mi"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(198, 60)
        Me.Label5.Size = New System.Drawing.Size(28, 12)
        Me.Label5.Text = "Do"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(198, 116)
        Me.Label6.Size = New System.Drawing.Size(28, 12)
        Me.Label6.Text = "Fr"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(198, 172)
        Me.Label7.Size = New System.Drawing.Size(28, 12)
        Me.Label7.Text = "Sa"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.Location = New System.Drawing.Point(198, 228)
        Me.Label8.Size = New System.Drawing.Size(28, 12)
        Me.Label8.Text = "So"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Bold)
        Me.Label9.Location = New System.Drawing.Point(0, 244)
        Me.Label9.Size = New System.Drawing.Size(228, 10)
        Me.Label9.Text = "Status"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Button1.Location = New System.Drawing.Point(224, 0)
        Me.Button1.Size = New System.Drawing.Size(16, 16)
        Me.Button1.Text = "»"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Button2.Location = New System.Drawing.Point(208, 0)
        Me.Button2.Size = New System.Drawing.Size(16, 16)
        Me.Button2.Text = "!"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Button3.Location = New System.Drawing.Point(192, 0)
        Me.Button3.Size = New System.Drawing.Size(16, 16)
        Me.Button3.Text = "«"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label10.Size = New System.Drawing.Size(176, 16)
        Me.Label10.Text = "Monat"
        '
        'InputPanel1
        '
        '
        'BatteryLife1
        '
        Me.BatteryLife1.Font = New System.Drawing.Font("Tahoma", 1.0!, System.Drawing.FontStyle.Regular)
        Me.BatteryLife1.ForeColor = System.Drawing.Color.Lime
        Me.BatteryLife1.Location = New System.Drawing.Point(198, 258)
        Me.BatteryLife1.Size = New System.Drawing.Size(28, 8)
        Me.BatteryLife1.StatusBarColor = System.Drawing.Color.Lime
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.Location = New System.Drawing.Point(36, 256)
        Me.Label11.Size = New System.Drawing.Size(160, 10)
        Me.Label11.Text = "Akku:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.Controls.Add(Me.MonthCalendar1)
        Me.Panel1.Controls.Add(Me.Button5)
        Me.Panel1.Location = New System.Drawing.Point(272, 12)
        Me.Panel1.Size = New System.Drawing.Size(204, 172)
        Me.Panel1.Visible = False
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.AnnuallyBoldedDates = New Date() {}
        Me.MonthCalendar1.BoldedDates = New Date() {}
        Me.MonthCalendar1.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.MonthCalendar1.FirstDayOfWeek = CType(-1, OpenNETCF.Windows.Forms.Day)
        Me.MonthCalendar1.Location = New System.Drawing.Point(8, 8)
        Me.MonthCalendar1.MonthlyBoldedDates = New Date() {}
        Me.MonthCalendar1.ShowWeekNumbers = True
        Me.MonthCalendar1.TitleBackColor = System.Drawing.Color.Gray
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button5.Location = New System.Drawing.Point(184, 4)
        Me.Button5.Size = New System.Drawing.Size(16, 16)
        Me.Button5.Text = "x"
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Button4.Location = New System.Drawing.Point(176, 0)
        Me.Button4.Size = New System.Drawing.Size(16, 16)
        Me.Button4.Text = "K"
        '
        'ColorDialog1
        '
        Me.ColorDialog1.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ColorDialog1.CustomColors = New Integer() {-16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216, -16777216}
        '
        'Timer1
        '
        Me.Timer1.Interval = 750
        '
        'ImageList2
        '
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        '
        'ProgressBar3
        '
        Me.ProgressBar3.Location = New System.Drawing.Point(4, 260)
        Me.ProgressBar3.Size = New System.Drawing.Size(28, 8)
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton1)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton2)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton3)
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolBarButton1.ImageIndex = 0
        Me.ToolBarButton2.ImageIndex = 1
        '
        'ImageList3
        '
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImageList3.ImageSize = New System.Drawing.Size(16, 16)
        '
        'Timer2
        '
        Me.Timer2.Interval = 750
        '
        'Timer3
        '
        Me.Timer3.Interval = 1000
        '
        'Timer4
        '
        Me.Timer4.Interval = 200
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Gray
        Me.Panel4.Controls.Add(Me.Button10)
        Me.Panel4.Controls.Add(Me.Label15)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Location = New System.Drawing.Point(488, 12)
        Me.Panel4.Size = New System.Drawing.Size(208, 172)
        Me.Panel4.Visible = False
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(188, 4)
        Me.Button10.Size = New System.Drawing.Size(16, 16)
        Me.Button10.Text = "x"
        '
        'Label15
        '
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(4, 4)
        Me.Label15.Size = New System.Drawing.Size(144, 16)
        Me.Label15.Text = "Einstellungen:"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.Controls.Add(Me.CheckBox8)
        Me.Panel5.Controls.Add(Me.CheckBox7)
        Me.Panel5.Controls.Add(Me.CheckBox5)
        Me.Panel5.Controls.Add(Me.TextBox2)
        Me.Panel5.Controls.Add(Me.Label13)
        Me.Panel5.Controls.Add(Me.TextBox1)
        Me.Panel5.Controls.Add(Me.Label12)
        Me.Panel5.Controls.Add(Me.Button11)
        Me.Panel5.Controls.Add(Me.CheckBox4)
        Me.Panel5.Controls.Add(Me.CheckBox3)
        Me.Panel5.Controls.Add(Me.CheckBox2)
        Me.Panel5.Controls.Add(Me.CheckBox1)
        Me.Panel5.Location = New System.Drawing.Point(4, 24)
        Me.Panel5.Size = New System.Drawing.Size(200, 144)
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(8, 120)
        Me.CheckBox8.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox8.Text = "Blinken ein"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(24, 44)
        Me.CheckBox7.Size = New System.Drawing.Size(168, 16)
        Me.CheckBox7.Text = "Mehrtägige abschalten"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(8, 104)
        Me.CheckBox5.Size = New System.Drawing.Size(108, 16)
        Me.CheckBox5.Text = "Batteriesound"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(132, 80)
        Me.TextBox2.Size = New System.Drawing.Size(40, 21)
        Me.TextBox2.Text = "16:00"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(108, 84)
        Me.Label13.Size = New System.Drawing.Size(20, 16)
        Me.Label13.Text = "bis: "
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(64, 80)
        Me.TextBox1.Size = New System.Drawing.Size(40, 21)
        Me.TextBox1.Text = "08:00"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 84)
        Me.Label12.Size = New System.Drawing.Size(60, 16)
        Me.Label12.Text = "Neu von:"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(152, 120)
        Me.Button11.Size = New System.Drawing.Size(44, 20)
        Me.Button11.Text = "OK"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(8, 60)
        Me.CheckBox4.Size = New System.Drawing.Size(180, 16)
        Me.CheckBox4.Text = "Zwei Zeiten verwenden"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(8, 28)
        Me.CheckBox3.Size = New System.Drawing.Size(188, 16)
        Me.CheckBox3.Text = "Mehrtägige in jedem Tag"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(68, 8)
        Me.CheckBox2.Size = New System.Drawing.Size(128, 16)
        Me.CheckBox2.Text = "Sonntag als 1. Tag"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 8)
        Me.CheckBox1.Size = New System.Drawing.Size(60, 16)
        Me.CheckBox1.Text = "am/pm"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label19)
        Me.Panel6.Controls.Add(Me.Label17)
        Me.Panel6.Controls.Add(Me.Label16)
        Me.Panel6.Controls.Add(Me.Label14)
        Me.Panel6.Location = New System.Drawing.Point(116, 316)
        Me.Panel6.Size = New System.Drawing.Size(120, 56)
        Me.Panel6.Visible = False
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label19.ForeColor = System.Drawing.Color.Green
        Me.Label19.Size = New System.Drawing.Size(12, 16)
        Me.Label19.Text = "K."
        Me.Label19.Visible = False
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label17.Location = New System.Drawing.Point(4, 32)
        Me.Label17.Size = New System.Drawing.Size(112, 16)
        Me.Label17.Text = "Schaltjahr"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label16.Location = New System.Drawing.Point(4, 20)
        Me.Label16.Size = New System.Drawing.Size(112, 16)
        Me.Label16.Text = "Tag"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.Label14.Location = New System.Drawing.Point(4, -4)
        Me.Label14.Size = New System.Drawing.Size(116, 24)
        Me.Label14.Text = "00:00:00"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Gray
        Me.Panel7.Controls.Add(Me.Button12)
        Me.Panel7.Controls.Add(Me.Button13)
        Me.Panel7.Controls.Add(Me.Button14)
        Me.Panel7.Controls.Add(Me.Label18)
        Me.Panel7.Controls.Add(Me.ComboBox4)
        Me.Panel7.Location = New System.Drawing.Point(708, 200)
        Me.Panel7.Size = New System.Drawing.Size(148, 84)
        Me.Panel7.Visible = False
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(104, 56)
        Me.Button12.Size = New System.Drawing.Size(32, 20)
        Me.Button12.Text = "go"
        '
        'Button13
        '
        Me.Button13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Button13.Location = New System.Drawing.Point(128, 4)
        Me.Button13.Size = New System.Drawing.Size(16, 16)
        Me.Button13.Text = "x"
        '
        'Button14
        '
        Me.Button14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Button14.Location = New System.Drawing.Point(12, 56)
        Me.Button14.Size = New System.Drawing.Size(84, 20)
        Me.Button14.Text = "Aktualisieren"
        '
        'Label18
        '
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(12, 8)
        Me.Label18.Size = New System.Drawing.Size(112, 16)
        Me.Label18.Text = "Kategorie/Filter:"
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(12, 24)
        Me.ComboBox4.Size = New System.Drawing.Size(124, 21)
        '
        'Timer5
        '
        Me.Timer5.Enabled = True
        Me.Timer5.Interval = 750
        '
        'ListBox9
        '
        Me.ListBox9.Location = New System.Drawing.Point(900, 16)
        Me.ListBox9.Size = New System.Drawing.Size(160, 119)
        Me.ListBox9.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gray
        Me.Panel2.Controls.Add(Me.Button15)
        Me.Panel2.Controls.Add(Me.CheckBox6)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.Label20)
        Me.Panel2.Controls.Add(Me.Button6)
        Me.Panel2.Location = New System.Drawing.Point(704, 12)
        Me.Panel2.Size = New System.Drawing.Size(184, 132)
        Me.Panel2.Visible = False
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(152, 112)
        Me.Button15.Size = New System.Drawing.Size(28, 16)
        Me.Button15.Text = "ok"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(4, 112)
        Me.CheckBox6.Size = New System.Drawing.Size(140, 16)
        Me.CheckBox6.Text = "In der Woche anzeigen"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gray
        Me.Panel3.Controls.Add(Me.Button8)
        Me.Panel3.Controls.Add(Me.Button7)
        Me.Panel3.Controls.Add(Me.ListBox10)
        Me.Panel3.Location = New System.Drawing.Point(4, 24)
        Me.Panel3.Size = New System.Drawing.Size(176, 84)
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Button8.Location = New System.Drawing.Point(0, 60)
        Me.Button8.Size = New System.Drawing.Size(88, 20)
        Me.Button8.Text = "Aktualisieren"
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Button7.Location = New System.Drawing.Point(92, 60)
        Me.Button7.Size = New System.Drawing.Size(84, 20)
        Me.Button7.Text = "Einstellen..."
        '
        'ListBox10
        '
        Me.ListBox10.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox10.Size = New System.Drawing.Size(176, 57)
        '
        'Label20
        '
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(4, 4)
        Me.Label20.Size = New System.Drawing.Size(144, 16)
        Me.Label20.Text = "Wecker:"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(164, 4)
        Me.Button6.Size = New System.Drawing.Size(16, 16)
        Me.Button6.Text = "x"
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Gray
        Me.Panel8.Controls.Add(Me.Button9)
        Me.Panel8.Controls.Add(Me.Label21)
        Me.Panel8.Controls.Add(Me.Panel9)
        Me.Panel8.Location = New System.Drawing.Point(488, 192)
        Me.Panel8.Size = New System.Drawing.Size(208, 172)
        Me.Panel8.Visible = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(188, 4)
        Me.Button9.Size = New System.Drawing.Size(16, 16)
        Me.Button9.Text = "x"
        '
        'Label21
        '
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(4, 4)
        Me.Label21.Size = New System.Drawing.Size(144, 16)
        Me.Label21.Text = "Farben:"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.White
        Me.Panel9.Controls.Add(Me.Label32)
        Me.Panel9.Controls.Add(Me.Button16)
        Me.Panel9.Controls.Add(Me.Button23)
        Me.Panel9.Controls.Add(Me.Label29)
        Me.Panel9.Controls.Add(Me.Button24)
        Me.Panel9.Controls.Add(Me.Label30)
        Me.Panel9.Controls.Add(Me.Button25)
        Me.Panel9.Controls.Add(Me.Label31)
        Me.Panel9.Controls.Add(Me.Button22)
        Me.Panel9.Controls.Add(Me.Label28)
        Me.Panel9.Controls.Add(Me.Button21)
        Me.Panel9.Controls.Add(Me.Label27)
        Me.Panel9.Controls.Add(Me.Button20)
        Me.Panel9.Controls.Add(Me.Label26)
        Me.Panel9.Controls.Add(Me.RadioButton2)
        Me.Panel9.Controls.Add(Me.RadioButton1)
        Me.Panel9.Controls.Add(Me.Button19)
        Me.Panel9.Controls.Add(Me.Label25)
        Me.Panel9.Controls.Add(Me.Label24)
        Me.Panel9.Controls.Add(Me.Panel10)
        Me.Panel9.Controls.Add(Me.Button18)
        Me.Panel9.Controls.Add(Me.Button17)
        Me.Panel9.Controls.Add(Me.Label23)
        Me.Panel9.Controls.Add(Me.Label22)
        Me.Panel9.Controls.Add(Me.Panel11)
        Me.Panel9.Location = New System.Drawing.Point(4, 24)
        Me.Panel9.Size = New System.Drawing.Size(200, 144)
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(96, 124)
        Me.Label32.Size = New System.Drawing.Size(72, 16)
        Me.Label32.Text = "Vordergrund:"
        '
        'Button16
        '
        Me.Button16.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button16.Location = New System.Drawing.Point(170, 124)
        Me.Button16.Size = New System.Drawing.Size(22, 16)
        Me.Button16.Text = "..."
        '
        'Button23
        '
        Me.Button23.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button23.Location = New System.Drawing.Point(128, 104)
        Me.Button23.Size = New System.Drawing.Size(22, 16)
        Me.Button23.Text = "..."
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(96, 104)
        Me.Label29.Size = New System.Drawing.Size(28, 16)
        Me.Label29.Text = "So:"
        '
        'Button24
        '
        Me.Button24.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button24.Location = New System.Drawing.Point(128, 86)
        Me.Button24.Size = New System.Drawing.Size(22, 16)
        Me.Button24.Text = "..."
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(96, 86)
        Me.Label30.Size = New System.Drawing.Size(28, 16)
        Me.Label30.Text = "Sa:"
        '
        'Button25
        '
        Me.Button25.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button25.Location = New System.Drawing.Point(128, 68)
        Me.Button25.Size = New System.Drawing.Size(22, 16)
        Me.Button25.Text = "..."
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(96, 68)
        Me.Label31.Size = New System.Drawing.Size(28, 16)
        Me.Label31.Text = "Fr:"
        '
        'Button22
        '
        Me.Button22.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button22.Location = New System.Drawing.Point(68, 122)
        Me.Button22.Size = New System.Drawing.Size(22, 16)
        Me.Button22.Text = "..."
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(36, 122)
        Me.Label28.Size = New System.Drawing.Size(28, 16)
        Me.Label28.Text = "Do:"
        '
        'Button21
        '
        Me.Button21.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button21.Location = New System.Drawing.Point(68, 104)
        Me.Button21.Size = New System.Drawing.Size(22, 16)
        Me.Button21.Text = "..."
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(36, 104)
        Me.Label27.Size = New System.Drawing.Size(28, 16)
        Me.Label27.Text = "Mi:"
        '
        'Button20
        '
        Me.Button20.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button20.Location = New System.Drawing.Point(68, 86)
        Me.Button20.Size = New System.Drawing.Size(22, 16)
        Me.Button20.Text = "..."
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(36, 86)
        Me.Label26.Size = New System.Drawing.Size(28, 16)
        Me.Label26.Text = "Di:"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(6, 44)
        Me.RadioButton2.Size = New System.Drawing.Size(18, 20)
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(6, 8)
        Me.RadioButton1.Size = New System.Drawing.Size(18, 20)
        '
        'Button19
        '
        Me.Button19.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button19.Location = New System.Drawing.Point(68, 68)
        Me.Button19.Size = New System.Drawing.Size(22, 16)
        Me.Button19.Text = "..."
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(36, 68)
        Me.Label25.Size = New System.Drawing.Size(28, 16)
        Me.Label25.Text = "Mo:"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(36, 46)
        Me.Label24.Size = New System.Drawing.Size(108, 16)
        Me.Label24.Text = "Individuell:"
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Gray
        Me.Panel10.Location = New System.Drawing.Point(0, 36)
        Me.Panel10.Size = New System.Drawing.Size(200, 4)
        '
        'Button18
        '
        Me.Button18.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button18.Location = New System.Drawing.Point(128, 19)
        Me.Button18.Size = New System.Drawing.Size(22, 16)
        Me.Button18.Text = "..."
        '
        'Button17
        '
        Me.Button17.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button17.Location = New System.Drawing.Point(128, 2)
        Me.Button17.Size = New System.Drawing.Size(22, 16)
        Me.Button17.Text = "..."
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(38, 18)
        Me.Label23.Size = New System.Drawing.Size(80, 16)
        Me.Label23.Text = "Vordergrund:"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(38, 4)
        Me.Label22.Size = New System.Drawing.Size(80, 16)
        Me.Label22.Text = "Hintergrund:"
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Gray
        Me.Panel11.Location = New System.Drawing.Point(26, -4)
        Me.Panel11.Size = New System.Drawing.Size(4, 150)
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.Silver
        Me.Panel12.Controls.Add(Me.Button27)
        Me.Panel12.Controls.Add(Me.TextBox3)
        Me.Panel12.Controls.Add(Me.Button26)
        Me.Panel12.Controls.Add(Me.Label33)
        Me.Panel12.Location = New System.Drawing.Point(272, 204)
        Me.Panel12.Size = New System.Drawing.Size(120, 57)
        Me.Panel12.Visible = False
        '
        'Button27
        '
        Me.Button27.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button27.Location = New System.Drawing.Point(88, 0)
        Me.Button27.Size = New System.Drawing.Size(16, 12)
        Me.Button27.Text = "s"
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.TextBox3.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox3.Location = New System.Drawing.Point(0, 12)
        Me.TextBox3.Multiline = True
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox3.Size = New System.Drawing.Size(120, 45)
        Me.TextBox3.Text = ""
        '
        'Button26
        '
        Me.Button26.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Button26.Location = New System.Drawing.Point(104, 0)
        Me.Button26.Size = New System.Drawing.Size(16, 12)
        Me.Button26.Text = "x"
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label33.Size = New System.Drawing.Size(68, 12)
        Me.Label33.Text = "Notizen:"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(1078, 497)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.ListBox9)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.BatteryLife1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListBox8)
        Me.Controls.Add(Me.ListBox6)
        Me.Controls.Add(Me.ListBox5)
        Me.Controls.Add(Me.ListBox4)
        Me.Controls.Add(Me.ListBox3)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.ProgressBar3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ListBox7)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.MainMenu1
        Me.KeyPreview = True
        Me.Text = "Wochenplaner"

    End Sub

#End Region

End Class
