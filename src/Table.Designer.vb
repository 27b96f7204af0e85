<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Table
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents EditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjouterUnChampToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupprimerUnChampToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenommerUnChampToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SélectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutilsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tout_selToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Inverser_selToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Annuler_selToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Expression_selToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalculerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JoindreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents VueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FigerÀGaucheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LibérerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LimiterÀLaSélectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToutVoirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllerEnHautToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllerEnBasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExporterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TriAscendantDuChampToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TriDescendantDuChampToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ModifierLeTypeDunChampToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RéorganiserLesChampsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents CopierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FonctionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents GéométrieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSplitButton2 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SeDéplacerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SituerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PointageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeDéplacerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SituerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RéorganisationDesChampsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
End Class
