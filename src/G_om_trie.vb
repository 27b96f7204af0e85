''' <summary>
''' Computes the area, perimeter, length or centroid x/y of the features of the layer of the open
''' attribute table into one of its fields.
''' </summary>
Public Class Géométrie

    ''' <summary>
    ''' The layer of the open attribute table, and the key passed to couchetable at load and to
    ''' majtable after writing.
    ''' </summary>
    Private sf As MapWinGIS.Shapefile
    Private cle As String
    ' What each entry of ComboBox1 computes: A area, P perimeter, L length, X and Y centroid.
    Private mesures As New List(Of String)

    Private Sub Géométrie_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        sf = Ajouter_un_champ.couchetable(cle)
        Dim fr As Boolean = (LN = "FR")
        Me.Text = If(fr, "Géométrie", "Geometry")
        Label1.Text = If(fr, "Calculer", "Compute")
        Label2.Text = If(fr, "Dans le champ", "Into the field")
        RadioButton1.Text = If(fr, "Toutes les entités", "All the features")
        RadioButton2.Text = If(fr, "Entités sélectionnées", "Selected features")
        Button1.Text = If(fr, "Calculer", "Compute")
        Button2.Text = If(fr, "Fermer", "Close")
        ' ComboBox1 and mesures are filled in step, so a ComboBox1 index selects its letter.
        ' Polygons list A, P, X, Y; polylines list L, X, Y; any other type, points included, lists
        ' only X and Y. On a polyline, Centroid Y at index 2 gives "Y".
        Select Case sf.ShapefileType
            Case MapWinGIS.ShpfileType.SHP_POLYGON, MapWinGIS.ShpfileType.SHP_POLYGONM, MapWinGIS.ShpfileType.SHP_POLYGONZ
                mesures.AddRange(New String() {"A", "P"})
                ComboBox1.Items.AddRange(New Object() {If(fr, "Surface", "Area"), If(fr, "Périmètre", "Perimeter")})
            Case MapWinGIS.ShpfileType.SHP_POLYLINE, MapWinGIS.ShpfileType.SHP_POLYLINEM, MapWinGIS.ShpfileType.SHP_POLYLINEZ
                mesures.Add("L")
                ComboBox1.Items.Add(If(fr, "Longueur", "Length"))
        End Select
        mesures.AddRange(New String() {"X", "Y"})
        ComboBox1.Items.AddRange(New Object() {If(fr, "X du centroïde", "Centroid X"), If(fr, "Y du centroïde", "Centroid Y")})
        For j As Integer = 0 To sf.NumFields - 1
            ComboBox2.Items.Add(sf.Field(j).Name)
        Next
        ' The scope defaults to the selection when there is one, and to all features otherwise.
        If sf.NumSelected > 0 Then
            RadioButton2.Checked = True
        Else
            RadioButton1.Checked = True
        End If
    End Sub

    Private Sub Géométrie_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' activmenutable() runs on every close, whether the form is closed by Button2 or by the
        ' window box.
        Call activmenutable()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim dst As Integer = ComboBox2.SelectedIndex
        If ComboBox1.SelectedIndex < 0 Or dst < 0 Then
            MsgBox(If(LN = "FR", "Choisissez la mesure et le champ où l'écrire", "Choose the measure and the field to write it into"))
            Exit Sub
        End If
        If RadioButton2.Checked And sf.NumSelected = 0 Then
            MsgBox(If(LN = "FR", "La sélection est vide", "The selection is empty"))
            Exit Sub
        End If
        Dim m As String = mesures(ComboBox1.SelectedIndex)
        sf.StartEditingTable()
        For i As Integer = 0 To sf.NumShapes - 1
            If RadioButton2.Checked And Not sf.ShapeSelected(i) Then Continue For
            Dim shp As MapWinGIS.Shape = sf.Shape(i)
            Dim r As Double
            Select Case m
                Case "A"
                    r = shp.Area
                Case "P"
                    r = shp.Perimeter
                Case "L"
                    r = shp.Length
                Case "X"
                    r = shp.Centroid.x
                Case "Y"
                    r = shp.Centroid.y
            End Select
            ' The measure is fitted to the destination type. Text fields get CStr in the current
            ' culture. Integer fields are rounded half to even, so an area of 12.5 stores 12.
            ' Other numeric fields take the Double as it is.
            If sf.Field(dst).Type = MapWinGIS.FieldType.STRING_FIELD Then
                sf.EditCellValue(dst, i, CStr(r))
            ElseIf sf.Field(dst).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                sf.EditCellValue(dst, i, CInt(Math.Round(r)))
            Else
                sf.EditCellValue(dst, i, r)
            End If
        Next
        sf.StopEditingTable()
        ' The table is saved before the layer and key are handed to majtable, as in Fonctions.
        sf.Save()
        Ajouter_un_champ.majtable(sf, cle)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
