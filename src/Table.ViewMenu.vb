' Handles the table window's view menu: pinning columns on the left, releasing them, showing only
' the selected shapes, showing every shape, and jumping to the top or bottom of the grid. Both
' view handlers read a MapWinGIS shapefile's field list and rows into a fresh DataTable, then bind
' it to a grid. When the window caption is "Images_EM" or "images_EG" and Interfacex is 3, they
' instead fill the two Table windows found in tables under cletabsel3 and cletabsel2, from
' selshapefile2 and selshapefile3. Shared module state links the handlers: table_vuesel records
' which view is on, nomtable takes the caption, and shapes and rowsel give the rows to reselect
' and scroll to.
Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pins columns 0 through the combo box's selected index. It relies on the DataGridView rule
    ''' that freezing a column also freezes every column displayed to its left.
    ''' </summary>
    Private Sub FigerÀGaucheToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FigerÀGaucheToolStripMenuItem.Click
        Dim y As Integer
        Dim myi, j As Integer

        ' A SelectedIndex of -1 means nothing is picked, so the current freeze and header colours
        ' are left as they are.
        If ToolStripComboBox1.SelectedIndex < 0 Then Exit Sub

        ' Every column is unfrozen and every header colour cleared first, so picking a smaller
        ' index than last time unpins the columns further right.
        For Each col As DataGridViewColumn In DataGridView1.Columns
            col.Frozen = False
        Next

        For k As Integer = 0 To DataGridView1.Columns.Count - 1
            DataGridView1.Columns(k).HeaderCell.Style.BackColor = Color.Empty
        Next

        ' A custom header BackColor only shows once visual styles are turned off.
        DataGridView1.EnableHeadersVisualStyles = False
        y = ToolStripComboBox1.SelectedIndex

        DataGridView1.Columns(y).Frozen = True

        ' This colours the pinned block. For example, index 2 gives orchid headers on columns 0, 1
        ' and 2. Columns(i).Index is i itself, so j always equals i.
        myi = ToolStripComboBox1.SelectedIndex
        For i As Integer = 0 To ToolStripComboBox1.Items.Count - 1
            If i <= myi Then
                j = DataGridView1.Columns(i).Index
                DataGridView1.Columns(j).HeaderCell.Style.BackColor = Color.Orchid
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reverses the freeze using the same reset steps. EnableHeadersVisualStyles stays False, and
    ''' Color.Empty lets each header fall back to its inherited colour.
    ''' </summary>
    Private Sub LibérerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LibérerToolStripMenuItem.Click
        For Each col As DataGridViewColumn In DataGridView1.Columns
            col.Frozen = False
        Next
        For k As Integer = 0 To DataGridView1.Columns.Count - 1
            DataGridView1.Columns(k).HeaderCell.Style.BackColor = Color.Empty
        Next
    End Sub

    Private Sub LimiterÀLaSélectionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LimiterÀLaSélectionToolStripMenuItem.Click

        ' table_vuesel True marks the selection view. ToolStripButton2 is checked and
        ' ToolStripButton3 unchecked to match, and blue cells tell this view apart from the white
        ' full view.
        table_vuesel = True
        nomtable = Text
        ToolStripButton2.Checked = True
        ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = True
        ToolStripButton3.Checked = False
        ToolStripButton5.Enabled = True
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
        DataGridView1.DefaultCellStyle.BackColor = Color.Blue
        DataGridView1.DefaultCellStyle.ForeColor = Color.White

        Principal.Enabled = True
        Call layactif()
        Call tabact()

        Dim i As Long
        Dim dtX As DataTable = New DataTable()
        Dim dtX1 As DataTable = New DataTable()
        Dim dtX2 As DataTable = New DataTable()
        Dim shp As New MapWinGIS.Shapefile
        Dim newRow As DataRow

        ' Image tables under Interfacex 3 fill the two windows from tables instead. This window's
        ' own grid is only rebound if it is one of those two entries.
        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then
            tablex = tables.Item(cletabsel3)

            ' Columns are added in field order, with INTEGER_FIELD as Int64, DOUBLE_FIELD as
            ' Double and any other type as String. This lets the row copy below fill newRow by
            ' field position.
            For i = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dtX1.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dtX1.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Double"))
                Else : dtX1.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.String"))
                End If
            Next

            ' Only shapes flagged by ShapeSelected are copied, in shape order. Grid row k is
            ' therefore the k-th selected shape, not shape k. For example, with shapes 3 and 7
            ' selected, they become rows 0 and 1.
            For j = 0 To selshapefile2.NumShapes - 1
                If selshapefile2.ShapeSelected(j) Then

                    newRow = dtX1.NewRow()
                    For x = 0 To selshapefile2.NumFields - 1
                        newRow(x) = selshapefile2.CellValue(x, j)
                    Next
                    dtX1.Rows.Add(newRow)
                End If
            Next
            tablex.DataGridView1.DataSource = dtX1
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.White
            ' Every row here is a selected shape, so the whole grid is highlighted.
            tablex.DataGridView1.SelectAll()
            tablex.ToolStripButton2.Checked = True
            tablex.ToolStripButton3.Checked = False
            tablex.ToolStripButton3.Enabled = True
            table_vuesel = True

            ' The same build is repeated for the second window, reading selshapefile3 into dtX2.
            tablex = tables.Item(cletabsel2)
            For i = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dtX2.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dtX2.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Double"))
                Else : dtX2.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.String"))
                End If
            Next

            For j = 0 To selshapefile3.NumShapes - 1
                If selshapefile3.ShapeSelected(j) Then
                    newRow = dtX2.NewRow()
                    For x = 0 To selshapefile3.NumFields - 1
                        newRow(x) = selshapefile3.CellValue(x, j)
                    Next
                    dtX2.Rows.Add(newRow)
                End If
            Next
            tablex.DataGridView1.DataSource = dtX2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.White
            tablex.DataGridView1.SelectAll()
            tablex.ToolStripButton2.Checked = True
            tablex.ToolStripButton3.Checked = False
            tablex.ToolStripButton3.Enabled = True
            table_vuesel = True
        Else
            ' Outside the image case, the columns come from selshapefile and are added before the
            ' selection test. The early exit therefore still shows the field headers.
            For i = 0 To selshapefile.NumFields - 1
                If selshapefile.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dtX.Columns.Add(selshapefile.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dtX.Columns.Add(selshapefile.Field(i).Name, Type.GetType("System.Double"))
                Else : dtX.Columns.Add(selshapefile.Field(i).Name, Type.GetType("System.String"))
                End If
            Next

            ' This tests the shapefile's selection on this table's layer. With none
            ' selected, the grid gets the empty, columns-only table and the handler exits, keeping
            ' the blue styling and button states set above.
            If selshapefile.NumSelected = 0 Or codeselect <> codeactiv Then
                DataGridView1.DataSource = (dtX)
                Exit Sub
            End If

            ' Selected shapes are copied in shape order, just as in the image branch.
            For j = 0 To selshapefile.NumShapes - 1
                If selshapefile.ShapeSelected(j) Then

                    newRow = dtX.NewRow()
                    For x = 0 To selshapefile.NumFields - 1
                        newRow(x) = selshapefile.CellValue(x, j)
                    Next
                    dtX.Rows.Add(newRow)
                End If
            Next
            DataGridView1.DataSource = (dtX)
            DataGridView1.SelectAll()
        End If
    End Sub

    Private Sub ToutVoirToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ToutVoirToolStripMenuItem.Click
        ' table_vuesel False marks the full view. White cells with black text, with
        ' ToolStripButton3 checked, distinguish it from the blue selection view.
        table_vuesel = False
        nomtable = Text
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
        Call layactif()

        Dim i As Long
        Dim dtx As DataTable = New DataTable()
        Dim dtx1 As DataTable = New DataTable()
        Dim dtx2 As DataTable = New DataTable()
        Dim newRow As DataRow
        Dim shp As New MapWinGIS.Shapefile

        ' Here every shape is copied in order, so grid row i is shape i. That is what lets each
        ' entry of shapes serve directly as a row index below.
        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then
            tablex = tables.Item(cletabsel3)
            For i = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dtx1.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dtx1.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Double"))
                Else : dtx1.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.String"))
                End If
            Next

            For i = 0 To selshapefile2.NumShapes - 1
                newRow = dtx1.NewRow()
                For j = 0 To selshapefile2.NumFields - 1
                    newRow(j) = selshapefile2.CellValue(j, i)
                Next
                dtx1.Rows.Add(newRow)
            Next
            tablex.DataGridView1.DataSource = dtx1
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            ' Binding can leave a default selection, so it is cleared before the shapes entries
            ' are reselected.
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            If selshapefile2.NumSelected <> 0 Then
                ' The same shapes array and rowsel are applied to both windows.
                For y = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(y)).Selected = True
                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If

            tablex = tables.Item(cletabsel2)
            For i = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dtx2.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dtx2.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Double"))
                Else : dtx2.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.String"))
                End If
            Next

            For i = 0 To selshapefile3.NumShapes - 1
                newRow = dtx2.NewRow()
                For j = 0 To selshapefile3.NumFields - 1
                    newRow(j) = selshapefile3.CellValue(j, i)
                Next
                dtx2.Rows.Add(newRow)
            Next
            tablex.DataGridView1.DataSource = dtx2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            If selshapefile3.NumSelected <> 0 Then
                For y = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(y)).Selected = True
                Next
            End If
            ' This runs even when nothing is selected, as long as rowsel is a row of this grid.
            If rowsel >= 0 AndAlso rowsel < tablex.DataGridView1.RowCount Then
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
        Else
            ' The layer lay is read from whichever map control tabactif points to. Interfacex 3
            ' allows AxMap1 to AxMap3, 2 allows AxMap1 and AxMap2, and 1 allows only AxMap1. With
            ' no match, shp stays the Shapefile created in its declaration.
            If Interfacex = 3 Then
                If tabactif = 0 Then
                    shp = Principal.AxMap1.GetObject(lay)
                Else : If tabactif = 1 Then
                        shp = Principal.AxMap2.GetObject(lay)
                    Else : If tabactif = 2 Then
                            shp = Principal.AxMap3.GetObject(lay)
                        End If
                    End If
                End If
            End If

            If Interfacex = 2 Then
                If tabactif = 0 Then
                    shp = Principal.AxMap1.GetObject(lay)
                Else : If tabactif = 1 Then
                        shp = Principal.AxMap2.GetObject(lay)
                    End If
                End If
            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then
                    shp = Principal.AxMap1.GetObject(lay)
                End If
            End If


            ' The columns are built with the same type mapping as the other branches, then every
            ' shape becomes a row in shape order.
            For i = 0 To shp.NumFields - 1
                If shp.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dtx.Columns.Add(shp.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf shp.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dtx.Columns.Add(shp.Field(i).Name, Type.GetType("System.Double"))
                Else : dtx.Columns.Add(shp.Field(i).Name, Type.GetType("System.String"))
                End If
            Next
            For i = 0 To shp.NumShapes - 1
                newRow = dtx.NewRow()
                For j = 0 To shp.NumFields - 1
                    newRow(j) = shp.CellValue(j, i)
                Next
                dtx.Rows.Add(newRow)
            Next
            DataGridView1.DataSource = (dtx)
            ' The default selection from binding is cleared. Then only the shapes entries are
            ' selected and rowsel is scrolled into view.
            DataGridView1.ClearSelection()
            If shp.NumSelected <> 0 Then
                For y = 0 To shapes.Length - 1
                    DataGridView1.Rows(shapes(y)).Selected = True
                Next
                DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
        End If

        ' Every open table's columns switch to programmatic sorting, so a header click no longer
        ' reorders rows. This keeps rows in shape order, which the index-based selection above
        ' relies on.
        For Each tbl As Table In tables
            For Each col As DataGridViewColumn In tbl.DataGridView1.Columns
                col.SortMode = DataGridViewColumnSortMode.Programmatic
            Next
        Next
    End Sub

    Private Sub AllerEnHautToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AllerEnHautToolStripMenuItem.Click
        ' On an empty grid, setting row 0 as first displayed raises an error; On Error Resume Next
        ' ignores it.
        On Error Resume Next
        DataGridView1.FirstDisplayedScrollingRowIndex = 0
    End Sub

    Private Sub AllerEnBasToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AllerEnBasToolStripMenuItem.Click
        On Error Resume Next
        ' Rows.Count - 1 is the last row. On an empty grid it is -1, and the resulting error is
        ' skipped.
        DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.Rows.Count - 1
    End Sub

End Class
