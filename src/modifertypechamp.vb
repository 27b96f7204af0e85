''' <summary>
''' Changes the type of a field of the layer of the open attribute table, converting its values.
''' </summary>
Public Class modifertypechamp

    Private sf As MapWinGIS.Shapefile
    ''' <summary>
    ''' Key of the attribute table's layer. It is used both to fetch sf and to refresh the table
    ''' after the change.
    ''' </summary>
    Private cle As String

    Private Sub modifertypechamp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        sf = Ajouter_un_champ.couchetable(cle)
        If LN = "FR" Then
            Me.Text = "Modifier le type d'un champ"
            Label1.Text = "Champ"
            Label2.Text = "Type actuel"
            Label4.Text = "Nouveau type"
            Button1.Text = "OK"
            Button2.Text = "Annuler"
            ' The item order matters. On OK the combo index is cast straight to FieldType, and a
            ' field's current type indexes this list.
            ComboBox2.Items.AddRange(New Object() {"Texte", "Entier", "Réel"})
        Else
            Me.Text = "Change the type of a field"
            Label1.Text = "Field"
            Label2.Text = "Current type"
            Label4.Text = "New type"
            Button1.Text = "OK"
            Button2.Text = "Cancel"
            ComboBox2.Items.AddRange(New Object() {"Text", "Integer", "Double"})
        End If
        ' The label stays blank until a field is picked.
        Label3.Text = ""
        ' Fields are listed in table order, so a ComboBox1 index is also the field index.
        For j As Integer = 0 To sf.NumFields - 1
            ComboBox1.Items.Add(sf.Field(j).Name)
        Next
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' ComboBox2 follows FieldType: 0 text, 1 integer, 2 double.
        Label3.Text = ComboBox2.Items(CInt(sf.Field(ComboBox1.SelectedIndex).Type)).ToString
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim n As Integer = ComboBox1.SelectedIndex
        If n < 0 Or ComboBox2.SelectedIndex < 0 Then
            MsgBox(If(LN = "FR", "Choisissez le champ et son nouveau type", "Choose the field and its new type"))
            Exit Sub
        End If
        Dim t As MapWinGIS.FieldType = CType(ComboBox2.SelectedIndex, MapWinGIS.FieldType)
        ' Picking the current type again only shows a message, and the data is untouched.
        If sf.Field(n).Type = t Then
            MsgBox(If(LN = "FR", "Le champ est déjà de ce type", "The field already has this type"))
            Exit Sub
        End If
        ' VB bounds give NumShapes + 1 slots. Only 0 to NumShapes - 1 are filled.
        Dim valeurs(sf.NumShapes) As Object
        Dim perdues As Integer = 0
        For r As Integer = 0 To sf.NumShapes - 1
            Dim v As Object = sf.CellValue(n, r)
            ' Text conversion keeps every value, with Nothing becoming "". Numeric targets keep
            ' only values that pass IsNumeric. Integers are rounded with Math.Round's default
            ' to-even rule, so 2.5 becomes 2 and 3.5 becomes 4.
            If t = MapWinGIS.FieldType.STRING_FIELD Then
                valeurs(r) = If(v Is Nothing, "", CStr(v))
            ElseIf IsNumeric(v) Then
                If t = MapWinGIS.FieldType.INTEGER_FIELD Then valeurs(r) = CInt(Math.Round(CDbl(v))) Else valeurs(r) = CDbl(v)
            Else
                valeurs(r) = Nothing
                ' Only non-blank values that could not be converted are counted as lost; Nothing
                ' and whitespace are not.
                If v IsNot Nothing AndAlso Trim(CStr(v)) <> "" Then perdues += 1
            End If
        Next
        ' The clone keeps the field's other settings, and only its type is changed before it and
        ' the converted values are handed to remplacerchamp.
        Dim f As MapWinGIS.Field = sf.Field(n).Clone
        f.Type = t
        Ajouter_un_champ.remplacerchamp(sf, n, f, valeurs)
        Ajouter_un_champ.majtable(sf, cle)
        If perdues > 0 Then
            MsgBox(If(LN = "FR", perdues & " valeur(s) non numérique(s) laissée(s) vide(s)", perdues & " non-numeric value(s) left empty"))
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
