' Handlers and helpers for Form1's settings and keyboard input. They turn a seven-bit weekday mask
' into a line of day abbreviations and map arrow and Enter keys to navigation. They apply a chosen
' font size or colour to all eight list boxes, save eight indexed colours to color.dat, label the
' weekday rows and edit the note body of a Pocket Outlook appointment. Form-level state is shared
' throughout: Sprache picks German (0) or English text, LF tracks the focused list box, and grx,
' ffh, ffv and co1–co8 hold settings that speichern is called to save.
Imports System.IO
Imports System.Media
Imports OpenNETCF.Media
Imports OpenNETCF
Imports InTheHand.PocketOutlook
Imports System.Threading
Imports OpenNETCF.Windows.Forms
Imports Microsoft.WindowsCE.Forms


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a space-separated list of two-letter day abbreviations from a bitmask, with Monday
    ''' first and Sunday last. As a side effect it fills wdy(1..7) with 0/1 flags. Only bits 0–6 are
    ''' read, and higher bits are ignored.
    ''' </summary>
    Function WeekDays3(ByVal value As Object)
        Dim i, wde As Object
        ' wdy is a form-level array, and the ReDim resets it on every call. Index 7 stands for
        ' Monday and index 1 for Sunday; index 0 is not used.
        ReDim wdy(7)
        Dim te(7)

        ' Counting down from 7 emits Monday first. Bit (7 - i) maps i=7 to bit 0 (value 1) for
        ' Monday and i=1 to bit 6 (value 64) for Sunday.
        For i = 7 To 1 Step -1
            If value And 2 ^ (7 - i) Then
                wdy(i) = 1
            Else
                wdy(i) = 0
            End If
            ' Sprache 0 gives German abbreviations, and any other value gives English. Only te(i)
            ' for the current i is appended afterwards.
            If Sprache = 0 Then
                If wdy(7) = 1 Then te(7) = "Mo "
                If wdy(6) = 1 Then te(6) = "Di "
                If wdy(5) = 1 Then te(5) = "Mi "
                If wdy(4) = 1 Then te(4) = "Do "
                If wdy(3) = 1 Then te(3) = "Fr "
                If wdy(2) = 1 Then te(2) = "Sa "
                If wdy(1) = 1 Then te(1) = "So "
            Else

                If wdy(7) = 1 Then te(7) = "Mo "
                If wdy(6) = 1 Then te(6) = "Tu "
                If wdy(5) = 1 Then te(5) = "We "
                If wdy(4) = 1 Then te(4) = "Th "
                If wdy(3) = 1 Then te(3) = "Fr "
                If wdy(2) = 1 Then te(2) = "Sa "
                If wdy(1) = 1 Then te(1) = "Su "

            End If
            ' te(i) stays Nothing for an unset day and adds nothing, so a mask of 0 returns an
            ' empty string.
            wde = wde & te(i)
        Next
        ' For example, value 65 = 1 + 64 sets only i=7 and i=1, which gives "Mo So " in German or
        ' "Mo Su " in English, with a trailing space.
        WeekDays3 = wde

    End Function

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Panel2.Visible = False
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        ControlPanel(16, 1)
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        wecker()

    End Sub

    Private Sub MenuItem16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        Dim yx As New Form5
        yx.Show()
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Rounds the battery percentage to a multiple of ten. CInt rounds halves to even, so 47
        ' becomes 50 and 45 becomes 40.
        Dim bx As Object = CInt(BatteryLife1.BatteryLifePercent / 10) * 10
        ' Only Sprache 0 and 1 play a sound; any other value plays nothing.
        If Sprache = 0 Then BattSound(bx, 0)
        If Sprache = 1 Then BattSoundEN(bx, 0)


    End Sub

    Private Sub Button15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' weck is assigned before speichern runs, so the save sees the new checkbox state. The
        ' three calls after hiding the panel then run in this fixed order.
        weck = CheckBox6.Checked
        speichern()
        Panel2.Visible = False
        cacheinit()
        dayX()
        readAll()
    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Up and Down are caught but do nothing. Left, Right and Enter go to back, vor and todayx.
        If e.KeyCode = Keys.Up Then
        End If

        If e.KeyCode = Keys.Down Then

        End If


        If e.KeyCode = Keys.Left Then
            back()
        End If


        If e.KeyCode = Keys.Right Then
            vor()

        End If

        If e.KeyCode = Keys.Enter Then
            todayx()

        End If
    End Sub

    Private Sub ListBox2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.GotFocus
        ' Each list box writes its own number, 1 to 8, into LF when it gets focus, so LF always
        ' names the last focused list box.
        LF = 2
    End Sub

    Private Sub ListBox3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox3.GotFocus
        LF = 3
    End Sub

    Private Sub ListBox4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox4.GotFocus
        LF = 4
    End Sub

    Private Sub ListBox5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox5.GotFocus
        LF = 5
    End Sub

    Private Sub ListBox6_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox6.GotFocus
        LF = 6
    End Sub

    Private Sub ListBox7_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox7.GotFocus
        LF = 7
    End Sub

    Private Sub ListBox8_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox8.GotFocus
        LF = 8
    End Sub

    Private Sub ListBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.GotFocus
        LF = 1
    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As Object, ByVal e As OpenNETCF.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged

    End Sub

    ''' <summary>
    ''' Applies one Tahoma font of gr points to all eight list boxes and records the size in grx. It
    ''' then ticks the matching size menu item, saves and redraws.
    ''' </summary>
    Sub schrift(ByVal gr)
        Dim f As New System.Drawing.Font("Tahoma", gr, FontStyle.Regular)
        grx = gr
        ListBox1.Font = f
        ListBox2.Font = f
        ListBox3.Font = f
        ListBox4.Font = f
        ListBox5.Font = f
        ListBox6.Font = f
        ListBox7.Font = f
        ListBox8.Font = f
        ' All eight size items are cleared first, so at most one stays ticked. A size outside 4–11
        ' leaves none ticked.
        MenuItem38.Checked = False
        MenuItem39.Checked = False
        MenuItem40.Checked = False
        MenuItem28.Checked = False
        MenuItem33.Checked = False
        MenuItem34.Checked = False
        MenuItem35.Checked = False
        MenuItem36.Checked = False


        ' Sizes map to menu items in this order: 4→38, 5→39, 6→40, 7→28, 8→33, 9→34, 10→35, 11→36.
        ' The click handlers below use the same mapping.
        If gr = 4 Then MenuItem38.Checked = True
        If gr = 5 Then MenuItem39.Checked = True
        If gr = 6 Then MenuItem40.Checked = True
        If gr = 7 Then MenuItem28.Checked = True
        If gr = 8 Then MenuItem33.Checked = True
        If gr = 9 Then MenuItem34.Checked = True
        If gr = 10 Then MenuItem35.Checked = True
        If gr = 11 Then MenuItem36.Checked = True
        speichern()
        display()

    End Sub

    Private Sub MenuItem28_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        schrift(7)

    End Sub

    Private Sub MenuItem33_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem33.Click
        schrift(8)

    End Sub

    Private Sub MenuItem34_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem34.Click
        schrift(9)
    End Sub

    Private Sub MenuItem35_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        schrift(10)
    End Sub

    Private Sub MenuItem36_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem36.Click
        schrift(11)
    End Sub

    Private Sub MenuItem38_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem38.Click
        schrift(4)
    End Sub

    Private Sub MenuItem40_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem40.Click
        schrift(6)
    End Sub

    Private Sub MenuItem39_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem39.Click
        schrift(5)

    End Sub

    Private Sub Button9_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        Panel8.Visible = False
        ' colory stores whether RadioButton1 is selected. It is saved before lesen is called.
        colory = RadioButton1.Checked
        speichern()
        lesen()
    End Sub

    Private Sub MenuItem37_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem37.Click
        ' Centres Panel8 on the form. A 240-wide form and a 200-wide panel give Left = 20, and the
        ' Double result of "/" is rounded when assigned.
        Panel8.Left = (Me.Width - Panel8.Width) / 2
        Panel8.Top = (Me.Height - Panel8.Height) / 2
        Panel8.Visible = True
    End Sub

    Private Sub Button17_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button17.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        ' A cancelled dialog leaves the colour as it was.
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        ' Only ffh and the button swatch change here; the list boxes keep their current background
        ' until farbeh applies a colour.
        ffh = ColorDialog1.Color
        Button17.BackColor = ffh
        speichern()
    End Sub

    Private Sub Button18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button18.Click
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = True
        ' A cancelled dialog leaves the colour as it was.
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        ' Unlike Button17, this handler has no On Error Resume Next, so an error from the dialog
        ' is not suppressed.
        ffv = ColorDialog1.Color
        Button18.BackColor = ffv
        speichern()
    End Sub

    ''' <summary>
    ''' Sets the background of all eight list boxes, then stores the colour in ffh and saves. Errors
    ''' on any step are skipped silently because of On Error Resume Next.
    ''' </summary>
    Sub farbeh(ByVal colorx As Color)
        On Error Resume Next
        ListBox1.BackColor = colorx
        ListBox2.BackColor = colorx
        ListBox3.BackColor = colorx
        ListBox4.BackColor = colorx
        ListBox5.BackColor = colorx
        ListBox6.BackColor = colorx
        ListBox7.BackColor = colorx
        ListBox8.BackColor = colorx
        ffh = colorx
        speichern()
    End Sub


    ''' <summary>
    ''' Sets the text colour of all eight list boxes and the Button18 swatch, then stores the colour
    ''' in ffv and saves.
    ''' </summary>
    Sub farbev(ByVal colorx As Color)
        Button18.BackColor = colorx
        ListBox1.ForeColor = colorx
        ListBox2.ForeColor = colorx
        ListBox3.ForeColor = colorx
        ListBox4.ForeColor = colorx
        ListBox5.ForeColor = colorx
        ListBox6.ForeColor = colorx
        ListBox7.ForeColor = colorx
        ListBox8.ForeColor = colorx

        ffv = colorx
        speichern()
    End Sub

    ''' <summary>
    ''' Stores colour number index (1–8) in co1–co8 and in its swatch button, then rewrites
    ''' color.dat with all eight colours. The index-to-button mapping is 1→19, 2→20, 3→21, 4→22,
    ''' 5→25, 6→24, 7→23, 8→16. Any other index changes no colour but still rewrites the file.
    ''' </summary>
    Sub farbei(ByVal colorx As Color, ByVal index As Integer)
        If index = 1 Then
            Button19.BackColor = colorx
            co1 = colorx
        End If
        If index = 2 Then
            Button20.BackColor = colorx
            co2 = colorx
        End If
        If index = 3 Then
            Button21.BackColor = colorx
            co3 = colorx
        End If
        If index = 4 Then
            Button22.BackColor = colorx
            co4 = colorx
        End If
        If index = 5 Then
            Button25.BackColor = colorx
            co5 = colorx
        End If
        If index = 6 Then
            Button24.BackColor = colorx
            co6 = colorx
        End If
        If index = 7 Then
            Button23.BackColor = colorx
            co7 = colorx
        End If
        If index = 8 Then
            Button16.BackColor = colorx
            co8 = colorx
        End If


        ' Errors from here on are skipped silently. If the file cannot be created, each later
        ' write fails too and nothing is saved.
        On Error Resume Next
        Pfad = apath()
        Dim strVar As StreamWriter
        ' CreateText replaces any existing color.dat in the folder returned by apath.
        strVar = File.CreateText(Pfad & "color.dat")
        ' The file has 24 lines, each a decimal byte from 0 to 255. They hold R, G, B for co1,
        ' then co2, and so on through co8. Whatever reads the file must use this same order.
        strVar.WriteLine(co1.R)
        strVar.WriteLine(co1.G)
        strVar.WriteLine(co1.B)
        strVar.WriteLine(co2.R)
        strVar.WriteLine(co2.G)
        strVar.WriteLine(co2.B)
        strVar.WriteLine(co3.R)
        strVar.WriteLine(co3.G)
        strVar.WriteLine(co3.B)
        strVar.WriteLine(co4.R)
        strVar.WriteLine(co4.G)
        strVar.WriteLine(co4.B)
        strVar.WriteLine(co5.R)
        strVar.WriteLine(co5.G)
        strVar.WriteLine(co5.B)
        strVar.WriteLine(co6.R)
        strVar.WriteLine(co6.G)
        strVar.WriteLine(co6.B)
        strVar.WriteLine(co7.R)
        strVar.WriteLine(co7.G)
        strVar.WriteLine(co7.B)
        strVar.WriteLine(co8.R)
        strVar.WriteLine(co8.G)
        strVar.WriteLine(co8.B)
        strVar.Flush()
        strVar.Close()
    End Sub
    Private Sub Button19_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button19.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        ' A cancelled dialog exits before farbei runs, so neither the colour nor color.dat
        ' changes. Each swatch button below follows this pattern with its own index.
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 1)


    End Sub

    Private Sub Button20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button20.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 2)


    End Sub

    Private Sub Button21_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button21.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 3)


    End Sub

    Private Sub Button22_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button22.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 4)

    End Sub

    Private Sub Button25_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button25.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 5)

    End Sub


    Private Sub Button24_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button24.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 6)
    End Sub

    Private Sub Button23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button23.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 7)
    End Sub

    Private Sub Button16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button16.Click
        On Error Resume Next
        ColorDialog1.AllowFullOpen = True
        ColorDialog1.AnyColor = False
        If ColorDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        farbei(ColorDialog1.Color, 8)
    End Sub
    ''' <summary>
    ''' Sets the seven weekday row labels in the language chosen by Sprache. When first is set, the
    ''' labels start on Sunday; otherwise they start on Monday.
    ''' </summary>
    Sub mofr()
        If first Then
            If Sprache = 0 Then
                ' The rows are in the order Label25, 26, 27, 28, 31, 30, 29, so Label31 holds the
                ' fifth day and Label29 the last.
                Label25.Text = "So:"
                Label26.Text = "Mo:"
                Label27.Text = "Di:"
                Label28.Text = "Mi:"
                Label31.Text = "Do:"
                Label30.Text = "Fr:"
                Label29.Text = "Sa:"
            Else
                Label25.Text = "Su:"
                Label26.Text = "Mo:"
                Label27.Text = "Tu:"
                Label28.Text = "We:"
                Label31.Text = "Th:"
                Label30.Text = "Fr:"
                Label29.Text = "Sa:"


            End If
        Else
            If Sprache = 0 Then
                Label25.Text = "Mo:"
                Label26.Text = "Di:"
                Label27.Text = "Mi:"
                Label28.Text = "Do:"
                Label31.Text = "Fr:"
                Label30.Text = "Sa:"
                Label29.Text = "So:"
            Else
                Label25.Text = "Mo:"
                Label26.Text = "Tu:"
                Label27.Text = "We:"
                Label28.Text = "Th:"
                Label31.Text = "Fr:"
                Label30.Text = "Sa:"
                Label29.Text = "Su:"


            End If


        End If


    End Sub

    Private Sub Button26_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button26.Click
        Panel12.Visible = False
        ' Turning off InputPanel1 hides the on-screen keyboard along with the note panel.
        InputPanel1.Enabled = False
    End Sub

    Private Sub Button27_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button27.Click
        On Error Resume Next
        Dim ol As New OutlookApplication
        ' Looks up the appointment by the numeric object id held in oidx. If the id fails to
        ' convert or no item is found, the Body and Save lines fail and are skipped silently.
        Dim app As Appointment = CType(ol.GetItemFromOid(CInt(oidx), ItemType.Appointment), Appointment)
        app.Body = TextBox3.Text
        app.Save()
        ' Panel12 stays visible after saving; only the keyboard is turned off.
        InputPanel1.Enabled = False

    End Sub

    Private Sub MenuItem11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        On Error Resume Next
        ' With no selected appointment id there is nothing to load, so the panel is not shown.
        If oidx = "" Then Exit Sub
        Timer5.Enabled = False
        Dim ol As New OutlookApplication
        Dim app As Appointment = CType(ol.GetItemFromOid(CInt(oidx), ItemType.Appointment), Appointment)
        ' The box is cleared first so that, if the load fails and later lines are skipped, the box
        ' shows no text instead of the previous note.
        TextBox3.Text = ""
        TextBox3.Text = app.Body
        ' The note panel opens over the top-left corner of ListBox1, and the keyboard is enabled
        ' so the body can be typed.
        Panel12.Left = ListBox1.Left
        Panel12.Top = ListBox1.Top
        Panel12.Visible = True
        TextBox3.Focus()
        InputPanel1.Enabled = True

    End Sub
End Class
