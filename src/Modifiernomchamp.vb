''' <summary>
''' Renames a field of the layer of the open attribute table; its values are kept.
''' </summary>
Public Class Modifiernomchamp

    ''' <summary>
    ''' sf is the layer that couchetable returns for cle, and the same cle goes to majtable after
    ''' the rename.
    ''' </summary>
    Private sf As MapWinGIS.Shapefile
    Private cle As String

    Private Sub Modifiernomchamp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        sf = Ajouter_un_champ.couchetable(cle)
        If LN = "FR" Then
            Me.Text = "Renommer un champ"
            Label1.Text = "Champ"
            Label2.Text = "Nouveau nom"
            Button1.Text = "OK"
            Button2.Text = "Annuler"
        Else
            Me.Text = "Rename a field"
            Label1.Text = "Field"
            Label2.Text = "New name"
            Button1.Text = "OK"
            Button2.Text = "Cancel"
        End If
        ' Fields are listed in index order, so ComboBox1's selected index is the field index used
        ' in Button1_Click.
        For j As Integer = 0 To sf.NumFields - 1
            ComboBox1.Items.Add(sf.Field(j).Name)
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim n As Integer = ComboBox1.SelectedIndex
        Dim nomchamp As String = Trim(TextBox1.Text)
        If n < 0 Then
            MsgBox(If(LN = "FR", "Choisissez le champ à renommer", "Choose the field to rename"))
            Exit Sub
        End If
        If nomchamp = "" Then
            MsgBox(If(LN = "FR", "Saisissez le nouveau nom du champ", "Enter the new name of the field"))
            Exit Sub
        End If
        If Ajouter_un_champ.champexiste(sf, nomchamp) Then
            MsgBox(If(LN = "FR", "Le champ " & nomchamp & " existe déjà", "The field " & nomchamp & " already exists"))
            Exit Sub
        End If
        ' The column's values are copied out before remplacerchamp swaps the field, then handed
        ' back to it. The clone carries only the field definition under its new name.
        Dim valeurs(sf.NumShapes) As Object
        For r As Integer = 0 To sf.NumShapes - 1
            valeurs(r) = sf.CellValue(n, r)
        Next
        Dim f As MapWinGIS.Field = sf.Field(n).Clone
        f.Name = nomchamp
        Ajouter_un_champ.remplacerchamp(sf, n, f, valeurs)
        Ajouter_un_champ.majtable(sf, cle)
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
