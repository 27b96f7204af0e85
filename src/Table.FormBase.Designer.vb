Partial Class Table
    Inherits System.Windows.Forms.Form

End Class
