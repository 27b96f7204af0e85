''' <summary>
''' Shows the About box, titled in French when LN is "FR" and in English otherwise, with the product
''' name and assembly version, and closes on OK.
''' </summary>
Public Class A_propos

    Private Sub A_propos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim v As Version = GetType(A_propos).Assembly.GetName().Version
        Text = If(LN = "FR", "À propos", "About")
        Label1.Text = "MapMorphy" & vbCrLf & "Version " & v.ToString()
        Button1.Text = "OK"
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Close()
    End Sub

End Class
