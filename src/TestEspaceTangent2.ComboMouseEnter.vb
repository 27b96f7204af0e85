' Form part that reacts when the pointer enters ToolStripComboBox1.
Partial Public Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Handles clause subscribes this method to the event automatically.
    ''' </summary>
    Private Sub ToolStripComboBox1_MouseEnter(sender As Object, e As EventArgs) Handles ToolStripComboBox1.MouseEnter
    End Sub
End Class
