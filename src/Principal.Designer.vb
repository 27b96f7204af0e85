<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Principal
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents TabControl3 As TabControl
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents AxMap1 As AxMapWinGIS.AxMap
    Friend WithEvents AxMap3 As AxMapWinGIS.AxMap

    ''' <summary>
    ''' retourne un numéro d'appareil
    ''' </summary>
    Public Declare Function GetWindowDC Lib "user32" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' retourne le dpi en ce qui a trait à l'axe des x (GetDeviceCaps(...,88), et à l'axe des y (GetDeviceCaps(...,90))
    ''' </summary>
    Public Declare Function GetDeviceCaps Lib "gdi32" (ByVal hDC As Integer, ByVal nIndex As Integer) As Integer

    Private Const LOGPIXELSX As Double = 88
    Private Const LOGPIXELSY As Double = 90

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FichierToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStrip3 As ToolStrip
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ToolStrip4 As ToolStrip
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStrip5 As ToolStrip
    Friend WithEvents ToolStripButton8 As ToolStripButton
    Friend WithEvents ToolStripButton9 As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripButton7 As ToolStripButton
    Friend WithEvents ToolStripButton10 As ToolStripButton
    Friend WithEvents ToolStripButton12 As ToolStripButton
    Friend WithEvents ToolStripButton13 As ToolStripButton
    Friend WithEvents ToolStripButton14 As ToolStripButton
    Friend WithEvents ToolStripButton15 As ToolStripButton
    Friend WithEvents ToolStripButton16 As ToolStripButton
    Friend WithEvents ToolStripButton17 As ToolStripButton
    Friend WithEvents ToolStripButton18 As ToolStripButton
    Friend WithEvents ToolStripButton19 As ToolStripButton
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents ToolStripTextBox3 As ToolStripTextBox
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton21 As ToolStripButton
    Friend WithEvents ToolStripButton22 As ToolStripButton
    Friend WithEvents ToolStripButton23 As ToolStripButton
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ToolStripButton25 As ToolStripButton
    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents AxMap2 As AxMapWinGIS.AxMap
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents ToolStripButton26 As ToolStripButton
    Friend WithEvents ToolStripButton27 As ToolStripButton
    Friend WithEvents ToolStripButton28 As ToolStripButton
    Friend WithEvents ToolStripButton29 As ToolStripButton
    Friend WithEvents ToolStripButton30 As ToolStripButton
    Friend WithEvents ToolStripButton31 As ToolStripButton
    Friend WithEvents ToolStripTextBox5 As ToolStripTextBox
    Friend WithEvents ToolStripButton32 As ToolStripButton
    Friend WithEvents ToolStripButton33 As ToolStripButton
    Friend WithEvents ToolStripButton34 As ToolStripButton
    Friend WithEvents ToolStripButton35 As ToolStripButton
    Friend WithEvents ToolStripTextBox6 As ToolStripTextBox
    Friend WithEvents ToolStripButton36 As ToolStripButton
    Friend WithEvents ToolStripButton37 As ToolStripButton
    Friend WithEvents ToolStripButton41 As ToolStripButton
    Friend WithEvents ToolStripButton45 As ToolStripButton
    Friend WithEvents ToolStripButton46 As ToolStripButton
    Friend WithEvents ToolStripButton48 As ToolStripButton
    Friend WithEvents ToolStripButton11 As ToolStripButton
    Friend WithEvents ToolStripButton20 As ToolStripButton
    Friend WithEvents ToolStripButton50 As ToolStripButton
    Friend WithEvents QuitterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ToolStripDropDownButton3 As ToolStripDropDownButton
    Friend WithEvents UnePolyligneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UnpolygoneToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripButton53 As ToolStripButton
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripButton61 As ToolStripButton
    Friend WithEvents DataGridView3 As DataGridView
    Friend WithEvents ToolStrip6 As ToolStrip
    Friend WithEvents ToolStripButton62 As ToolStripButton
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents ToolStrip7 As ToolStrip
    Friend WithEvents ToolStripButton63 As ToolStripButton
    Friend WithEvents ToolStripDropDownButton5 As ToolStripDropDownButton
    Friend WithEvents AjustementToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents InterpolationToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents ToolStripButton54 As ToolStripButton
    Friend WithEvents ToolStripButton56 As ToolStripButton
    Friend WithEvents ToolStripButton57 As ToolStripButton
    Friend WithEvents ToolStripDropDownButton8 As ToolStripDropDownButton
    Friend WithEvents ModeIsolationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ModeNavigationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton9 As ToolStripDropDownButton
    Friend WithEvents ModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ModeNavigationToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton10 As ToolStripDropDownButton
    Friend WithEvents ModeIsolationToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ModeNavigationToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ACPToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton55 As ToolStripButton
    Friend WithEvents CartographieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripComboBox1 As ToolStripComboBox
    Friend WithEvents ToolStripComboBox2 As ToolStripComboBox
    Friend WithEvents ToolStripComboBox3 As ToolStripComboBox
    Friend WithEvents NouveauToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton24 As ToolStripButton
    Friend WithEvents ToolStripButton38 As ToolStripButton
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents EnregistrerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveFileDialog2 As SaveFileDialog
    Friend WithEvents ToolStripTextBox7 As ToolStripTextBox
    Friend WithEvents SaveFileDialog3 As SaveFileDialog
    Friend WithEvents EnregistrerToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripTextBox4 As ToolStripTextBox
    Friend WithEvents OuvrirToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TableEsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AProposToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LicenceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ColorDialog1 As ColorDialog
End Class
