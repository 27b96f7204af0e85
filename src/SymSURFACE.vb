Partial Public Class SymSURFACE
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents ListView1 As ListView
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents Label5 As Label
    Friend WithEvents Button7 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents Button8 As Button

    Private Sub SymSURFACE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Disables the main control panel as soon as this dialog loads, so the user cannot act on
        ' it while editing area symbology.
        Contrôle.Enabled = False

        ' Only the exact value "FR" selects French; any other language value gets the English
        ' labels.
        If LN = "FR" Then

            ' Both branches set the same controls, so a control given a caption in one branch also
            ' needs one in the other, or it keeps its designer text in that language.
            Me.Text = "Symbologie"
            Me.TabPage1.Text = "Remplissage"
            Me.TabPage2.Text = "Contour"
            Me.Label4.Text = "Couleur unique"
            Me.GroupBox1.Text = "Graduations"
            Me.Label1.Text = "Champ"
            Me.Label2.Text = "Méthode de discrétisation"
            Me.Label3.Text = "Classes"
            Me.Button1.Text = "Dégradés"
            Me.Button2.Text = "Stat."
            Me.Button3.Text = "Générer"
            Me.CheckBox2.Text = "Afficher le remplissage"
            Me.CheckBox3.Text = "Afficher le contour"
            Me.Button5.Text = "Fermer"
            GroupBox2.Text = "Parmètres"
            Label5.Text = "Largeur"
            Label6.Text = "Couleur"
            Button7.Text = "Appliquer"
            Button8.Text = "Fermer"
        Else
            Me.Text = "Symbology"
            Me.TabPage1.Text = "Fill"
            Me.TabPage2.Text = "Stroke"
            Me.Label4.Text = "Single Color"
            Me.GroupBox1.Text = "Graduations"
            Me.Label1.Text = "Field"
            Me.Label2.Text = "Discretization Method"
            Me.Label3.Text = "Classes"
            Me.Button1.Text = "Gradients"
            Me.Button2.Text = "Stat."
            Me.Button3.Text = "Generate"
            Me.CheckBox2.Text = "Show Fill"
            Me.CheckBox3.Text = "Show stroke"
            Me.Button5.Text = "Close"
            GroupBox2.Text = "Settings"
            Label5.Text = "Width"
            Label6.Text = "Color"
            Button7.Text = "Apply"
            Button8.Text = "Close"
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Close()
    End Sub

    ''' <summary>
    ''' Show does not block, so this dialog stays usable while the gradient picker is open.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        couleurs_classées.Show()
    End Sub

End Class
