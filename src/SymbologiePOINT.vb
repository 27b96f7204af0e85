' Drives the point-symbology tab of the form for the shapefile held in activshapefile. Entering
' the tab reads the shapefile back into the controls: field names go into ComboBox1, the matching
' symbol into ListView2, point size, outline and collision mode into their controls, and each
' category into a grid row with its visibility, symbol image, fill colour, name, expression and
' shape count. Button4_Click regenerates unique-value categories from the field named in
' champqual, recolours them and calls the tab-entry handler again to rebuild the grid. Clicking a
' symbol or colour cell stores the row in the shared rowindex and opens the Symboles form.
Imports MapWinGIS
Partial Public Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the symbol images by index. Image n pairs with ListView2 item n, and the tab-entry
    ''' handler addresses both with the same numbers, 0 to 13.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Symbol picker whose items 0 to 13 are marked selected to match the shape patterns read from
    ''' the drawing options, so it must hold at least fourteen items.
    ''' </summary>
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    ''' <summary>
    ''' Category grid. Its six columns are dropped and rebuilt on every tab entry, and that rebuild
    ''' order fixes the column positions 0 to 5.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button4 As System.Windows.Forms.Button
    ''' <summary>
    ''' Set on each tab entry to reflect whether the shapefile's collision mode is AllowCollisions.
    ''' </summary>
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Shows the default point size. Its Minimum and Maximum bound which sizes can be loaded into
    ''' it.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown

    ''' <summary>
    ''' Reloads every control on the tab from activshapefile each time the tab gains focus, so it
    ''' also serves as the refresh routine called by Button4_Click. Its only writes to the shapefile
    ''' are FillVisible and, on the first entry, CollisionMode.
    ''' </summary>
    Private Sub TabPage2_Enter(sender As Object, e As EventArgs) Handles TabPage2.Enter
        DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.FillVisible = True
        ' CheckBox5 is checked and CheckBox6 cleared on each entry, whatever the shapefile holds.
        CheckBox5.Checked = True
        CheckBox6.Checked = False
        Button4.Enabled = False
        Dim [resume] As New MapWinGIS.FieldClass

        Dim variable As String
        ' The list is cleared first so that repeated entries do not append duplicate field names.
        ' Names are added in field index order, 0 to NumFields - 1.
        ComboBox1.Items.Clear()
        For ind As Integer = 0 To DirectCast(activshapefile, MapWinGIS.IShapefile).NumFields - 1
            variable = DirectCast(activshapefile, MapWinGIS.IShapefile).Field(ind).Name
            ComboBox1.Items.Add(variable)
        Next

        If DirectCast(activshapefile, MapWinGIS.IShapefile).Categories.Count > 0 Then
            ' The classification field is recovered from the serialized category text rather than
            ' from a property: the code takes the text between the first "Expression=" and the
            ' first "]".
            Dim serializedCategories As String = DirectCast(activshapefile, MapWinGIS.IShapefile).Categories.Serialize.ToString
            Dim start As Integer = serializedCategories.IndexOf("Expression=")
            Dim endp As Integer = serializedCategories.IndexOf("]")
            Dim diff As Integer = endp - start
            ' A name is extracted only when "]" is found after the marker position. Otherwise the
            ' combo is left with no selection, for example when neither string occurs and both
            ' IndexOf calls return -1.
            If endp > start Then
                ' The offset 13 skips the 11 characters of "Expression=" plus two more, and the
                ' length diff - 13 stops just before "]". Example: with "Expression=" at 10 and
                ' "]" at 40, diff is 30 and the call is Substring(23, 17), which takes characters
                ' 23 to 39.
                Dim varia As String = (serializedCategories.Substring(start + 13, diff - 13))
                ComboBox1.SelectedItem = varia
            Else : ComboBox1.SelectedIndex = -1
            End If
        Else : ComboBox1.SelectedIndex = -1
        End If

        ' Each symbol pattern is tested by its own If rather than ElseIf, so every check runs and
        ' options that fit several patterns mark several ListView2 items. VB's And does not
        ' short-circuit, so every property in a condition is read.
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 4 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 45 Then
            ' Item 0 is a regular shape with four sides at rotation 45. Item 2 below is the same
            ' shape at rotation 0.
            ListView2.Items(0).Selected = True
        End If

        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle Then
            ListView2.Items(1).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 4 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 0 Then
            ListView2.Items(2).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 3 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 90 Then
            ListView2.Items(3).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 3 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 30 Then
            ListView2.Items(4).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 3 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 60 Then
            ListView2.Items(5).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 3 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 0 Then
            ListView2.Items(6).Selected = True
        End If

        ' Patterns 7 to 13 compare PointShape with the raw codes 1 and 2 and also test
        ' PointSidesRatio. A ratio of exactly 0.5 or below 0.2 separates the variants, so a ratio
        ' such as 0.3 matches none of them.
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = 1 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 4 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 0 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            ListView2.Items(7).Selected = True
        End If

        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = 1 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 4 And
            DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 45 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            ListView2.Items(8).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = 2 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 5 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 18 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            ListView2.Items(9).Selected = True
        End If

        ' This test ignores side count and rotation. Any options with shape code 1 and a ratio
        ' below 0.2 therefore select item 10, including those that also fit item 11 or 13. For
        ' example, four sides, rotation 45 and ratio 0.1 mark both item 10 and item 11.
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = 1 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesRatio < 0.2 Then
            ListView2.Items(10).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = 1 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 4 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 45 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesRatio < 0.2 Then
            ListView2.Items(11).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = 1 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 6 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 0 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            ListView2.Items(12).Selected = True
        End If
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointShape = 1 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesCount = 6 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointRotation = 0 And
           DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSidesRatio < 0.2 Then
            ListView2.Items(13).Selected = True
        End If

        ' The size passes through a string before CDec. NumericUpDown throws if the value falls
        ' outside its Minimum and Maximum.
        NumericUpDown1.Value = CDec(DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.PointSize.ToString)

        ' CheckBox7 mirrors whether outlines are drawn for the default options.
        If DirectCast(activshapefile, MapWinGIS.IShapefile).DefaultDrawingOptions.LineVisible Then
            CheckBox7.Checked = True
        Else : CheckBox7.Checked = False
        End If
        ' firstcollision is shared state. On the first entry only, the collision mode is forced to
        ' AllowCollisions and the flag is cleared, so later entries show whatever mode has been
        ' set since.
        If firstcollision Then DirectCast(activshapefile, MapWinGIS.IShapefile).CollisionMode = tkCollisionMode.AllowCollisions : firstcollision = False
        If DirectCast(activshapefile, MapWinGIS.IShapefile).CollisionMode = tkCollisionMode.AllowCollisions Then CheckBox4.Checked = True Else CheckBox4.Checked = False

        ' Existing columns are removed by the names used for the current LN value, so they must
        ' have been created under the same language. The removal runs only when the grid already
        ' has columns, which is from the second entry on.
        If LN = "FR" Then
            If DataGridView1.Columns.Count > 0 Then
                DataGridView1.Columns.Remove("Vis.")
                DataGridView1.Columns.Remove("Symb.")
                DataGridView1.Columns.Remove("Coul.")
                DataGridView1.Columns.Remove("Libellé")
                DataGridView1.Columns.Remove("Expression")
                DataGridView1.Columns.Remove("Compt.")
            End If
        Else
            If DataGridView1.Columns.Count > 0 Then
                DataGridView1.Columns.Remove("Dis.")
                DataGridView1.Columns.Remove("Symb.")
                DataGridView1.Columns.Remove("Col.")
                DataGridView1.Columns.Remove("Label")
                DataGridView1.Columns.Remove("Expression")
                DataGridView1.Columns.Remove("Count.")
            End If
        End If

        ' Columns are re-added in a fixed order: 0 visibility, 1 symbol image, 2 colour, 3 label,
        ' 4 expression, 5 count. The cell writes below and the column test in
        ' DataGridView1_CellClick rely on these indexes.
        Dim resist As New DataGridViewImageColumn
        Dim visibi As New DataGridViewCheckBoxColumn
        visibi.Width = 40
        If LN = "FR" Then visibi.Name = "Vis." Else visibi.Name = "Dis."
        DataGridView1.Columns.Add(visibi)
        DataGridView1.Columns.Item(0).Width = 40
        DataGridView1.Columns.Item(0).Resizable = DataGridViewTriState.False

        resist.Width = 60
        resist.Name = "Symb."
        DataGridView1.Columns.Add(resist)
        DataGridView1.Columns.Item(1).Resizable = DataGridViewTriState.False
        DataGridView1.Columns.Item(1).ReadOnly = True
        ' Freezing column 1 keeps it and column 0 in view when the grid scrolls sideways.
        DataGridView1.Columns.Item(1).Frozen = True
        ' The colour column holds no value. Each category colour is painted as that cell's back
        ' colour.
        If LN = "FR" Then DataGridView1.Columns.Add("Coul.", "Coul.") Else DataGridView1.Columns.Add("Col.", "Col.")
        DataGridView1.Columns.Item(2).Resizable = DataGridViewTriState.False
        DataGridView1.Columns.Item(2).Width = 40
        DataGridView1.Columns.Item(2).ReadOnly = True
        If LN = "FR" Then DataGridView1.Columns.Add("Libellé", "Libellé") Else DataGridView1.Columns.Add("Label", "Label")
        DataGridView1.Columns.Item(3).Width = 150
        DataGridView1.Columns.Add("Expression", "Expression")
        DataGridView1.Columns.Item(4).Width = 240
        DataGridView1.Columns.Item(4).ReadOnly = True
        If LN = "FR" Then DataGridView1.Columns.Add("Compt.", "Compt.") Else DataGridView1.Columns.Add("Count.", "Count.")
        DataGridView1.Columns.Item(5).Width = 60
        DataGridView1.Columns.Item(5).ReadOnly = True
        DataGridView1.Columns.Item(5).Resizable = DataGridViewTriState.False
        ' The template height applies to rows added after this point, which covers all the
        ' category rows below.
        DataGridView1.RowTemplate.Height = 25


        Dim frequency As Integer
        Dim catImage As System.Drawing.Image
        ' Shape counts per category, indexed by category number. The array has 100001 slots,
        ' indexes 0 to 100000.
        Dim tab(100000) As Integer
        If (DirectCast(activshapefile, MapWinGIS.IShapefile).Categories.Count > 0) Then
            ' Rows are built only when the first category's expression contains a double-quote
            ' character. InStr returns 0 when it is absent, and then the grid keeps its headers
            ' only.
            If (InStr(DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(0).Expression.ToString, """") > 0) Then
                ' Counting scans every shape once per category, so the cost is categories times
                ' shapes. Example: if five shapes have ShapeCategory values 0, 1, 0, 2, 0, then
                ' tab becomes 3, 1, 1 for categories 0 to 2. A shape whose value lies outside 0 to
                ' Count - 1 is counted nowhere.
                For k As Integer = 0 To DirectCast(activshapefile, MapWinGIS.IShapefile).Categories.Count - 1 Step 1
                    For p As Integer = 0 To DirectCast(activshapefile, MapWinGIS.IShapefile).NumShapes - 1 Step 1
                        If (DirectCast(activshapefile, MapWinGIS.IShapefile).ShapeCategory(p) = k) Then
                            frequency = frequency + 1
                        End If
                    Next
                    tab(k) = frequency
                    ' Reset after each category so counts do not carry over to the next one.
                    frequency = 0
                Next
                For j As Integer = 0 To DirectCast(activshapefile, MapWinGIS.IShapefile).Categories.Count - 1 Step 1
                    Dim namecat As String = DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).Name
                    Dim exprcat As String = DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).Expression
                    ' FillColor is stored as a Win32 colour value with red in the low byte, which
                    ' is why FromWin32 is used rather than FromArgb.
                    Dim catColor As Color = ColorTranslator.FromWin32(CType(DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.FillColor, Integer))
                    Dim visib As Boolean
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.Visible) Then visib = True Else visib = False
                    ' The map is redrawn once per category here and once more after the loop.
                    Principal.AxMap1.Redraw()
                    ' The same fourteen pattern tests used for the default options choose catImage
                    ' and also set ListView2 selections, so selection marks build up from the
                    ' defaults and from every category. catImage is not reset per category, so a
                    ' category that matches no pattern shows the previous row's image, or none on
                    ' the first row.
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 4 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 45) Then catImage = ImageList1.Images(0) : ListView2.Items(0).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = tkPointShapeType.ptShapeCircle) Then catImage = ImageList1.Images(1) : ListView2.Items(1).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 4 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 0) Then catImage = ImageList1.Images(2) : ListView2.Items(2).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 3 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 90) Then catImage = ImageList1.Images(3) : ListView2.Items(3).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 3 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 30) Then catImage = ImageList1.Images(4) : ListView2.Items(4).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 3 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 60) Then catImage = ImageList1.Images(5) : ListView2.Items(5).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 3 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 0) Then catImage = ImageList1.Images(6) : ListView2.Items(6).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = 1 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 4 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 0 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesRatio = 0.5) Then catImage = ImageList1.Images(7) : ListView2.Items(7).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = 1 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 4 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 45 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesRatio = 0.5) Then catImage = ImageList1.Images(8) : ListView2.Items(8).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = 2 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 5 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 18 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesRatio = 0.5) Then catImage = ImageList1.Images(9) : ListView2.Items(9).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = 1 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesRatio < 0.2) Then catImage = ImageList1.Images(10) : ListView2.Items(10).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = 1 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 4 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 45 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesRatio < 0.2) Then catImage = ImageList1.Images(11) : ListView2.Items(11).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = 1 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 6 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 0 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesRatio = 0.5) Then catImage = ImageList1.Images(12) : ListView2.Items(12).Selected = True
                    If (DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointShape = 1 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesCount = 6 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointRotation = 0 And DirectCast(DirectCast(activshapefile, MapWinGIS.IShapefile).Categories, MapWinGIS.IShapefileCategories).Item(j).DrawingOptions.PointSidesRatio < 0.2) Then catImage = ImageList1.Images(13) : ListView2.Items(13).Selected = True
                    ' Rows(j) assumes the grid held no rows when the loop began, so the row just
                    ' added has index j. Button4_Click clears the rows before calling this
                    ' handler.
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(j).Cells(0).Value = visib
                    DataGridView1.Rows(j).Cells(1).Value = catImage
                    DataGridView1.Rows(j).Cells(2).Style.BackColor = catColor
                    DataGridView1.Rows(j).Cells(3).Value = namecat
                    DataGridView1.Rows(j).Cells(4).Value = exprcat
                    ' tab(j) is the count computed above for category j.
                    DataGridView1.Rows(j).Cells(5).Value = tab(j)
                Next
            End If
        End If
        Principal.AxMap1.Redraw()
        ' insertSTART is shared state that is reset to -1 on every entry.
        insertSTART = -1
    End Sub

    ''' <summary>
    ''' Rebuilds the categories from scratch and refreshes the tab. Generate makes unique-value
    ''' categories from the field named in champqual, and ApplyExpressions assigns the shapes to
    ''' them, which gives the grid its counts.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        activshapefile.Categories.Generate(champqual, tkClassificationType.ctUniqueValues, 0)
        activshapefile.Categories.ApplyExpressions()
        ' scheme is a shared colour scheme reused on every click, so it is cleared before its two
        ' breaks are added. RGB gives red + green*256 + blue*65536, so the breaks are 65535 for
        ' yellow and 16711680 for blue. The graduated scheme then colours the categories between
        ' these two ends.
        scheme.Clear()
        scheme.AddBreak(0, Convert.ToUInt32(RGB(255, 255, 0)))
        scheme.AddBreak(1, Convert.ToUInt32(RGB(0, 0, 255)))
        activshapefile.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeGraduated, scheme)
        ' Rows are cleared first because the tab handler adds rows by index starting at 0.
        ' Re-entering the handler also rebuilds the columns and recounts the shapes.
        DataGridView1.Rows.Clear()
        TabPage2_Enter(sender, e)
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Only clicks on the symbol cell (column 1) or colour cell (column 2) of a data row
        ' continue. The header row reports RowIndex -1 and is excluded.
        If e.RowIndex < 0 Or (e.ColumnIndex <> 1 And e.ColumnIndex <> 2) Then Exit Sub
        ' rowindex is shared state. It is set before Symboles.Show so the clicked row is already
        ' stored when that form opens.
        rowindex = e.RowIndex
        Symboles.Show()
    End Sub

End Class
