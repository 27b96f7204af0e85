' Rebuilds attribute grids from map shapefiles when the field-reorder menu item is clicked, after
' showing Réorganiserchamps. The window title is stored in Module1.nomtable and decides the path.
' For the Images_EM or images_EG tables with Interfacex = 3, the two table windows taken from the
' tables collection are refilled from selshapefile2 and selshapefile3. Otherwise the layer lay is
' fetched from the map that tabactif selects and loaded into this window's own grid. Each path
' turns shapefile fields into typed DataTable columns, copies every shape as one row, then
' reselects the rows listed in shapes.
Imports MapWinGIS
Partial Public Class Table
    Inherits Form

    Private Sub RéorganisationDesChampsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RéorganisationDesChampsToolStripMenuItem.Click

        Module1.nomtable = Me.Text
        Réorganiserchamps.Show()
        Module1.table_vuesel = False
        Module1.nomtable = Me.Text
        ' Sets this window's toolbar to button 3 checked and button 2 unchecked but enabled, and
        ' gives the grid blue selection on white cells.
        ToolStripButton2.Enabled = True
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = True
        ToolStripButton3.Enabled = True
        ToolStripButton5.Enabled = True
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
        DataGridView1.DefaultCellStyle.BackColor = Color.White
        DataGridView1.DefaultCellStyle.ForeColor = Color.Black
        Principal.Enabled = True
        ' Called before the map lookup further down, which reads lay and tabactif.
        layactif()
        Dim tablechamps As New DataTable
        Dim ta11 As New DataTable  'Dim table = new data
        Dim ta13 As New DataTable  'Dim table = new data
        Dim r1 As DataRow ' r = datarow
        ' Starts as a new Shapefile, so unshape is not Nothing when Interfacex and tabactif match
        ' none of the map branches below.
        Dim unshape As Shapefile : unshape = New Shapefile 'Dim unshape As shapefile
        ' The comparison is case-sensitive, so the window title must match one of these two
        ' strings exactly to take the two-table path.
        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then
            ' The window keyed by cletabsel3 receives selshapefile2's attributes, and the one
            ' keyed by cletabsel2 later receives selshapefile3's.
            tablex = tables(cletabsel3)
            For i = 0 To selshapefile2.NumFields - 1
                ' Maps INTEGER_FIELD to Int64, DOUBLE_FIELD to Double and any other type to
                ' String. For fields ID (integer), AREA (double) and NAME (string), the DataTable
                ' gets Int64, Double and String columns in that order, so column index c matches
                ' field index c.
                If selshapefile2.Field(i).Type = FieldType.INTEGER_FIELD Then
                    ta11.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Int64")) 'Add fields
                Else
                    If selshapefile2.Field(i).Type = FieldType.DOUBLE_FIELD Then
                        ta11.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Double")) 'Add fields
                    Else
                        ta11.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.String")) 'Add fields
                    End If
                End If
            Next
            'Add attributes
            For x = 0 To selshapefile2.NumShapes - 1
                ' Adds one row per shape in shape order, so grid row x holds shape x, and the
                ' reselection loops use entries of shapes directly as row indices.
                r1 = ta11.NewRow 'r1 = newrow
                For c = 0 To selshapefile2.NumFields - 1 'loop for the coolumn
                    r1(c) = selshapefile2.CellValue(c, x) 'r1(c) = cellvalue(c, x )
                Next
                ta11.Rows.Add(r1) 'add row
            Next
            tablex.DataGridView1.DataSource = ta11
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            Module1.table_vuesel = False
            ' Rows are reselected only when the shapefile has a selection, and each entry of
            ' shapes selects the grid row with that index.
            If selshapefile2.NumSelected <> 0 Then
                For v = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(v)).Selected = True
                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = Module1.rowsel
            End If

            tablex = tables(cletabsel2)
            For i = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(i).Type = FieldType.INTEGER_FIELD Then
                    ta13.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Int64")) 'Add fields
                Else
                    If selshapefile3.Field(i).Type = FieldType.DOUBLE_FIELD Then
                        ta13.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Double")) 'Add fields
                    Else
                        ta13.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.String")) 'Add fields
                    End If
                End If
            Next
            'Add attributes
            For x = 0 To selshapefile3.NumShapes - 1
                r1 = ta13.NewRow 'r1 = newrow
                For c = 0 To selshapefile3.NumFields - 1 'loop for the coolumn
                    r1(c) = selshapefile3.CellValue(c, x) 'r1(c) = cellvalue(c, x )
                Next
                ta13.Rows.Add(r1) 'add row
            Next
            tablex.DataGridView1.DataSource = ta13
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            Module1.table_vuesel = False
            If selshapefile3.NumSelected <> 0 Then
                For v = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(v)).Selected = True
                Next
            End If

            ' Setting FirstDisplayedScrollingRowIndex outside 0 to RowCount - 1 throws
            ' ArgumentOutOfRangeException, so the scroll happens only when rowsel lies in that
            ' range.
            If Module1.rowsel >= 0 AndAlso Module1.rowsel < tablex.DataGridView1.RowCount Then
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = Module1.rowsel
            End If
        Else
            ' With Interfacex = 3, tabactif 0, 1 or 2 picks AxMap1, AxMap2 or AxMap3. With 2, only
            ' 0 or 1 is honoured, and with 1 only 0. Other combinations leave unshape as the new
            ' Shapefile.
            If Interfacex = 3 Then
                If tabactif = 0 Then unshape = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then unshape = Principal.AxMap2.GetObject(lay)
                If tabactif = 2 Then unshape = Principal.AxMap3.GetObject(lay)
            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then unshape = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then unshape = Principal.AxMap2.GetObject(lay)
            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then unshape = Principal.AxMap1.GetObject(lay)
            End If
            ' Uses the same type mapping and row copy as the two-table path, here writing into
            ' this window's own table.
            For i = 0 To unshape.NumFields - 1
                If unshape.Field(i).Type = FieldType.INTEGER_FIELD Then
                    tablechamps.Columns.Add(unshape.Field(i).Name, Type.GetType("System.Int64")) 'Add fields
                Else
                    If unshape.Field(i).Type = FieldType.DOUBLE_FIELD Then
                        tablechamps.Columns.Add(unshape.Field(i).Name, Type.GetType("System.Double")) 'Add fields
                    Else
                        tablechamps.Columns.Add(unshape.Field(i).Name, Type.GetType("System.String")) 'Add fields
                    End If
                End If
            Next
            'Add attributes
            For x = 0 To unshape.NumShapes - 1
                r1 = tablechamps.NewRow 'r1 = newrow
                For c = 0 To unshape.NumFields - 1 'loop for the coolumn
                    r1(c) = unshape.CellValue(c, x) 'r1(c) = cellvalue(c, x )
                Next
                tablechamps.Rows.Add(r1) 'add row
            Next
            ' Binding replaces any earlier DataSource. ClearSelection then drops whatever
            ' selection the grid holds, so only the rows listed in shapes end up selected.
            DataGridView1.DataSource = tablechamps
            DataGridView1.ClearSelection()
            If unshape.NumSelected <> 0 Then
                For v = 0 To shapes.Length - 1
                    DataGridView1.Rows(shapes(v)).Selected = True
                Next
                DataGridView1.FirstDisplayedScrollingRowIndex = Module1.rowsel
            End If
        End If
    End Sub
End Class
