' Windows form that, on load, becomes owned by Chargement and resets its inputs: RadioButton1
' selected, TextBox2 enabled, GroupBox2 and Contrôle disabled.
Partial Public Class Grille_géo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton

    Private Sub Grille_géo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Owner = Chargement
        Me.RadioButton1.Checked = True
        Me.TextBox2.Enabled = True
        ' The text box and TrackBar1 both start at 20, so the two controls show the same value
        ' when the form opens.
        Me.TextBox2.Text = "20"
        Me.TrackBar1.Value = 20
        Me.GroupBox2.Enabled = False
        Contrôle.Enabled = False
    End Sub

End Class
