' Mirrors the track bar position into résolution and its text box, and disables a group box before
' closing the form.
Partial Public Class Grille_géo
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents GroupBox2 As GroupBox

    ''' <summary>
    ''' Scroll fires only when the user moves the bar, so setting TrackBar1.Value from code does not
    ''' run this update.
    ''' </summary>
    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        résolution = TrackBar1.Value
        TextBox2.Text = résolution
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        GroupBox2.Enabled = False
        Me.Close()
    End Sub
End Class
