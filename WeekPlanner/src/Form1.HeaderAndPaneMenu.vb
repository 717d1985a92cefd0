Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets montag and sonntag for the week of datex and the header labels: Label2 to Label8 the
    ''' weekday and day of the month of each pane's day, Label10 the month, year and week number.
    ''' </summary>
    Public Sub dayX()
        wochenGrenzen()
        Dim labels() As Label = {Label2, Label3, Label4, Label5, Label6, Label7, Label8}
        For i = 0 To 6
            Dim tag As Date = DateAdd(DateInterval.Day, i, CDate(montag))
            labels(i).Text = Mid(WeekdayNameB(Weekday(tag)), 1, 2) & " " & Day(tag)
        Next
        Label10.Text = MonthName(Month(montag)) & " " & Year(montag) & " (" & WocheX(montag) & ")"
    End Sub

    ''' <summary>
    ''' Gives each day label its pane's colours, and starts Timer1, which blinks today's label, when
    ''' flash is set.
    ''' </summary>
    Public Sub colorX()
        Dim panes() As ListBox = {ListBox1, ListBox2, ListBox3, ListBox4, ListBox5, ListBox6, ListBox7, ListBox8}
        Dim labels() As Label = {Label1, Label2, Label3, Label4, Label5, Label6, Label7, Label8}
        For i = 0 To 7
            labels(i).BackColor = panes(i).BackColor
            labels(i).ForeColor = panes(i).ForeColor
        Next
        If flash Then Timer1.Enabled = True
    End Sub

    Sub vor()
        MenuItem30_Click(Me, EventArgs.Empty)
    End Sub

    Sub todayx()
        MenuItem31_Click(Me, EventArgs.Empty)
    End Sub

    Sub back()
        MenuItem29_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Fills the pane context menu CM and gives it to the eight panes. The empty cmenuItem4 and the
    ''' gaps in the numbering (6, 10) are separators.
    ''' </summary>
    Sub AddContextmenu()
        Dim texte() As String
        If Sprache = 0 Then
            texte = {"Neu", "Öffnen", "Löschen", "Erledigt", "-", "Per IR senden", "-", "Ausschneiden", "Kopieren", "Einfügen", "-", "Tagesansicht"}
        Else
            texte = {"New", "Open", "Delete", "Done", "-", "Send by IR", "-", "Cut", "Copy", "Paste", "-", "Day view"}
        End If
        Dim handler() As EventHandler = {AddressOf cmenuItem1_Click, AddressOf cmenuItem2_Click, AddressOf cmenuItem3_Click,
            AddressOf cmenuItem3a_Click, AddressOf cmenuItem4_Click, AddressOf cmenuItem5_Click, Nothing,
            AddressOf cmenuItem7_Click, AddressOf cmenuItem8_Click, AddressOf cmenuItem9_Click, Nothing, AddressOf cmenuItem11_Click}
        CM.MenuItems.Clear()
        For i = 0 To texte.Length - 1
            CM.MenuItems.Add(texte(i), handler(i))
        Next
        For Each pane As ListBox In New ListBox() {ListBox1, ListBox2, ListBox3, ListBox4, ListBox5, ListBox6, ListBox7, ListBox8}
            pane.ContextMenu = CM
        Next
        RemoveHandler CM.Popup, AddressOf CM_Popup
        AddHandler CM.Popup, AddressOf CM_Popup
    End Sub

    ''' <summary>
    ''' The device's tap-and-hold first taps the pane and the entry under the stylus: the pane that
    ''' CM pops up on takes the focus (its GotFocus sets LF) and the entry under the pointer is
    ''' selected.
    ''' </summary>
    Private Shared Sub CM_Popup(ByVal sender As Object, ByVal e As EventArgs)
        Dim pane As ListBox = CM.SourceControl
        pane.Focus()
        Dim n = pane.IndexFromPoint(pane.PointToClient(System.Windows.Forms.Control.MousePosition))
        If n >= 0 Then pane.SelectedIndex = n
    End Sub

End Class
