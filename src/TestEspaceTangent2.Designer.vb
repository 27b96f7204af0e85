<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ExporterLaGrilleToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents FichierToolStripMenuItem As ToolStripMenuItem
End Class
