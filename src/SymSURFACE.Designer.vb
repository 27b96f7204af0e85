<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SymSURFACE
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents ComboBox3 As ComboBox
End Class
