''' <summary>
''' Renames the Legend3 group identified by m_GroupHandle. Load shows the group's current text, and
''' OK writes TextBox1 back only if the handle is still valid.
''' </summary>
Public Class RenommerGroupe

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        If Contrôle.Legend3.Groups.IsValidHandle(m_GroupHandle) = True Then
            Contrôle.Legend3.Groups.ItemByHandle(m_GroupHandle).Text = TextBox1.Text
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RenommerGroupe_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Owner = Principal
        ' Unlike OK, this does not check the handle, so m_GroupHandle must be set before the
        ' dialog opens.
        Dim text_ As String = Contrôle.Legend3.Groups.ItemByHandle(m_GroupHandle).Text.ToString
        TextBox1.Text = text_
    End Sub
End Class
