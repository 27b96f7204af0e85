' Clicking Button3 calls Show on couleurs_classées.
Partial Public Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        couleurs_classées.Show()
    End Sub
End Class
