Partial Public Class Jahrx
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents OutlookMonthCalendar1 As Resco.Controls.OutlookMonthCalendar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Jahrx))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.OutlookMonthCalendar1 = New Resco.Controls.OutlookMonthCalendar
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.OutlookMonthCalendar1.DaysGrid = True
        Me.OutlookMonthCalendar1.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.OutlookMonthCalendar1.Size = New System.Drawing.Size(236, 260)
        Me.OutlookMonthCalendar1.TitleHeight = 12
        Me.OutlookMonthCalendar1.TodayText = "Heute:"
        Me.OutlookMonthCalendar1.TooltipDelay = 1
        Me.OutlookMonthCalendar1.Value = New Date(2006, 1, 1, 0, 0, 0, 0)
        Me.OutlookMonthCalendar1.WeekendSaturdayBackColor = System.Drawing.Color.LightSteelBlue
        Me.OutlookMonthCalendar1.WeekendSundayBackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(296, 76)
        Me.PictureBox1.Size = New System.Drawing.Size(22, 17)
        Me.PictureBox1.Visible = False
        Me.MenuItem1.Text = "Gehe zu"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ClientSize = New System.Drawing.Size(388, 286)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.OutlookMonthCalendar1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "Jahresansicht"

    End Sub

End Class
