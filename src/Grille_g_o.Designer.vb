<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Grille_géo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents ComboBox4 As ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As RadioButton
End Class
