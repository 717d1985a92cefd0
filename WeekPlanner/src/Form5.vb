''' <summary>The legend: the marks that the panes put on their entries, and what they mean.</summary>
Public Class Form5
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As New Label With {.Dock = System.Windows.Forms.DockStyle.Fill}

    Public Sub New()
        Controls.Add(Label1)
        If Sprache = 0 Then
            Text = "Legende"
            Label1.Text = erledigt & " Erledigt" & vbCrLf & bodyx & " Notizen" & vbCrLf & klingel & " Erinnerung" & vbCrLf & wieder & " Serientermin"
        Else
            Text = "Legend"
            Label1.Text = erledigt & " Done" & vbCrLf & bodyx & " Notes" & vbCrLf & klingel & " Reminder" & vbCrLf & wieder & " Recurring"
        End If
    End Sub
End Class
