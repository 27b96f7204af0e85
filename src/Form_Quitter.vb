''' <summary>
''' Exit confirmation dialog with captions chosen by LN. Button1 calls enreg() and then runs the
''' same path as Button2. Button2 sets quitta to True, closes the dialog and then closes Principal.
''' Button3 only closes the dialog.
''' </summary>
Public Class Form_Quitter

    Private Sub Form_Quitter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If LN = "FR" Then
            Text = "Quitter"
            Label1.Text = "Voulez-vous quitter MapMorphy ?"
            Button1.Text = "Enregistrer et quitter"
            Button2.Text = "Oui"
            Button3.Text = "Non"
        Else
            Text = "Exit"
            Label1.Text = "Do you want to exit MapMorphy?"
            Button1.Text = "Save and exit"
            Button2.Text = "Yes"
            Button3.Text = "No"
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' enreg() runs before the exit path, so if it throws, nothing is closed.
        enreg()
        Button2_Click(sender, e)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        quitta = True
        Close()
        Principal.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Close()
    End Sub

End Class
