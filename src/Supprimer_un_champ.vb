''' <summary>
''' Deletes the ticked fields from the layer of the open attribute table.
''' </summary>
Public Class Supprimer_un_champ

    Private sf As MapWinGIS.Shapefile
    Private cle As String

    Private Sub Supprimer_un_champ_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        sf = Ajouter_un_champ.couchetable(cle)
        If LN = "FR" Then
            Me.Text = "Supprimer un champ"
            Label1.Text = "Champs à supprimer"
            Button1.Text = "Supprimer"
            Button2.Text = "Fermer"
        Else
            Me.Text = "Delete a field"
            Label1.Text = "Fields to delete"
            Button1.Text = "Delete"
            Button2.Text = "Close"
        End If
        ' List index = field index.
        For j As Integer = 0 To sf.NumFields - 1
            CheckedListBox1.Items.Add(sf.Field(j).Name)
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If CheckedListBox1.CheckedIndices.Count = 0 Then
            MsgBox(If(LN = "FR", "Cochez le ou les champs à supprimer", "Tick the field(s) to delete"))
            Exit Sub
        End If
        sf.StartEditingTable()
        ' From the last one, so that the indexes still to delete do not move.
        For k As Integer = CheckedListBox1.Items.Count - 1 To 0 Step -1
            If CheckedListBox1.GetItemChecked(k) Then sf.EditDeleteField(k)
        Next
        sf.StopEditingTable()
        sf.Save()
        Ajouter_un_champ.majtable(sf, cle)
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
