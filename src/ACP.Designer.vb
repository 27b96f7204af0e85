<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ACP
    Inherits System.Windows.Forms.Form

    Friend WithEvents SaveFileDialog1 As SaveFileDialog
End Class
