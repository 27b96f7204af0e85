' Rebuilds an attribute grid after a sort request. The chosen shapefile is sorted on the field
' picked in a tool-strip combo box, its attributes are copied into a new DataTable, and that table
' is bound to a DataGridView. The handler first splits on LN, where "FR" gives French status text
' and any other value gives English. Each half then picks the shapefile and the Table form to work
' on from nomtable and Interfacex. table_vuesel chooses between showing all rows and only selected
' rows, and the selection held in selshapefile, selshapefile2 or selshapefile3 is re-marked on the
' grid by matching values in the column named "ID".
Imports MapWinGIS

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the sort button click. dt and dr are locals created on each click, so every branch
    ''' fills a new empty table. nomtable is refreshed from the form caption first because every
    ''' branch test below reads it.
    ''' </summary>
    Private Sub ToolStripButton13_Click(sender As Object, e As EventArgs) Handles ToolStripButton13.Click
        '     Sort Table
        nomtable = Me.Text
        Dim dt As New DataTable
        Dim dr As DataRow

        ' Only the exact value "FR" selects this half. Any other value goes to the English half,
        ' which repeats the same steps with "Images_MS" in place of "Images_EM".
        If LN = "FR" Then
            ' This covers the active layer shown in this window. It applies when Interfacex is 1,
            ' when the table is not an image table, or when Interfacex is 2 and the table is
            ' Images_EM.
            If Interfacex = 1 Or (Not nomtable = "images_EG" And Not nomtable = "Images_EM") Or
                ((nomtable = "Images_EM") And Interfacex = 2) Then
                Dim sf As New MapWinGIS.Shapefile
                sf = activshapefile
                ' Sort is called on activshapefile with this form's combo box index and True, and
                ' the shapefile it returns replaces sf. Every row read below follows that order,
                ' while selection flags are still read from selshapefile.
                sf = sf.Sort(ToolStripComboBox1.SelectedIndex, True)
                ' When table_vuesel is False every shape becomes a row; otherwise only shapes
                ' whose selection flag is set are copied.
                If table_vuesel = False Then
                    ' Field types map to column types: INTEGER_FIELD gives Int64, DOUBLE_FIELD
                    ' gives Double, and any other type gives String. For example, fields (ID
                    ' integer, AREA double, NAME string) give columns Int64, Double, String in
                    ' that order, so column k of dt matches field k of sf.
                    For i As Integer = 0 To sf.NumFields - 1
                        If sf.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Row i of dt is filled from shape i of the sorted shapefile, one field index
                    ' at a time. CellValue takes the field index first and the shape index second.
                    For i As Integer = 0 To sf.NumShapes - 1
                        dr = dt.NewRow
                        For k As Integer = 0 To sf.NumFields - 1
                            dr(k) = sf.CellValue(k, i)
                        Next
                        dt.Rows.Add(dr)
                    Next i
                    ' Binding replaces the table the grid showed before; the highlight pass
                    ' further down scans the rows of this new binding.
                    DataGridView1.DataSource = dt
                Else
                    ' The schema is built the same way here so the filtered table has every column
                    ' even when it ends up with no rows.
                    For k As Integer = 0 To sf.NumFields - 1
                        If sf.Field(k).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(k).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Not applies before And here, so the test reads: at least one shape is
                    ' selected and codeselect equals codeactiv. When it fails, the grid is bound
                    ' to dt with columns but no rows.
                    If Not selshapefile.NumSelected = 0 And codeselect = codeactiv Then
                        Dim clns As Integer
                        Dim cle As Integer
                        ' The "ID" column index is read from the grid as it was bound before this
                        ' click, because dt is not yet assigned. If no column has that name, cle
                        ' stays 0 and the first column is used.
                        For k As Integer = 0 To DataGridView1.ColumnCount - 1
                            If DataGridView1.Columns(k).Name = "ID" Then
                                cle = k
                            End If
                        Next
                        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        ' Each sorted row's value in column cle is passed to ShapeSelected as a
                        ' shape index. For example, if sorted row 0 has ID 7 and shape 7 of
                        ' selshapefile is selected, row 0 is copied. Copied rows keep the sorted
                        ' order.
                        For i As Integer = 0 To sf.NumShapes - 1
                            ' Assigning the cell value to the Integer clns converts it; a value
                            ' that cannot convert raises an exception.
                            clns = sf.CellValue(cle, i)
                            If selshapefile.ShapeSelected(clns) = True Then
                                dr = dt.NewRow
                                For k As Integer = 0 To sf.NumFields - 1
                                    dr.Item(k) = sf.CellValue(k, i)
                                Next
                                dt.Rows.Add(dr)
                            End If
                        Next
                        DataGridView1.DataSource = dt
                    Else
                        ' Clearing before rebinding drops the highlighted rows of the previous
                        ' view.
                        DataGridView1.ClearSelection()
                        DataGridView1.DataSource = dt
                    End If
                End If
                ' Runs after both paths so the selection is re-marked on whatever rows the grid
                ' now holds, whether all rows or only the filtered ones, under the same gate as
                ' above.
                If Not selshapefile.NumSelected = 0 And codeselect = codeactiv Then
                    Dim clns As Integer
                    Dim cle As Integer
                    For k As Integer = 0 To DataGridView1.ColumnCount - 1
                        If DataGridView1.Columns(k).Name = "ID" Then
                            cle = k
                        End If
                    Next
                    ' The selection mode is switched to RowHeaderSelect after clearing. In the
                    ' filtered path this replaces the FullRowSelect mode set earlier.
                    DataGridView1.ClearSelection()
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' For each selected shape i, its value in column cle is compared with that
                    ' column in every grid row, and each match is selected. The cost is selected
                    ' shapes times grid rows; for example, 5 selected shapes over 1,000 rows makes
                    ' 5,000 comparisons. Duplicate ID values select every matching row.
                    For i As Integer = 0 To selshapefile.NumShapes - 1
                        If selshapefile.ShapeSelected(i) = True Then
                            clns = selshapefile.CellValue(cle, i)
                            For j As Integer = 0 To DataGridView1.Rows.Count - 1
                                ' The cell value is an Object, so this = against the Integer clns
                                ' is resolved at run time by VB's late-bound comparison.
                                If DataGridView1.Rows(j).Cells(cle).Value = clns Then
                                    DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If
                    Next
                    ' The label is written only when a selection was re-marked; otherwise it keeps
                    ' its earlier text. For example, 3 selected out of 12 shapes reads "3 sur 12
                    ' sélectionné(s)".
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " sur " & selshapefile.NumShapes.ToString & " sélectionné(s)"
                Else
                    DataGridView1.ClearSelection()
                End If


            ElseIf nomtable = "Images_EM" Then
                Dim sf As New MapWinGIS.Shapefile
                ' tablex is shared state; after this click it still refers to the form chosen
                ' here.
                tablex = tables(cletabsel2)
                tablex.Focus()
                sf = selshapefile3
                ' The sort column comes from tablex's combo box, not this form's, and the
                ' shapefile sorted is selshapefile3.
                sf = sf.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)
                ' Same choice between all rows and selected rows, with the result bound to
                ' tablex's grid.
                If table_vuesel = False Then
                    For i As Integer = 0 To sf.NumFields - 1
                        If sf.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i As Integer = 0 To sf.NumShapes - 1
                        dr = dt.NewRow
                        For k As Integer = 0 To sf.NumFields - 1
                            dr(k) = sf.CellValue(k, i)
                        Next
                        dt.Rows.Add(dr)
                    Next i
                    tablex.DataGridView1.DataSource = dt
                Else
                    For k As Integer = 0 To sf.NumFields - 1
                        If sf.Field(k).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(k).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Only NumSelected > 0 is tested here; unlike the active-layer branch,
                    ' codeselect is not compared with codeactiv.
                    If selshapefile3.NumSelected > 0 Then
                        Dim clns As Integer
                        Dim cle As Integer
                        ' cle is read from tablex's grid before dt is bound to it, and stays 0 if
                        ' no column is named "ID".
                        For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(k).Name = "ID" Then
                                cle = k
                            End If
                        Next
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For i As Integer = 0 To sf.NumShapes - 1
                            ' Each sorted row's ID value is used as a shape index into
                            ' selshapefile3 to decide whether the row is copied.
                            clns = sf.CellValue(cle, i)
                            If selshapefile3.ShapeSelected(clns) = True Then
                                dr = dt.NewRow
                                For k As Integer = 0 To sf.NumFields - 1
                                    dr.Item(k) = sf.CellValue(k, i)
                                Next
                                dt.Rows.Add(dr)
                            End If
                        Next
                        tablex.DataGridView1.DataSource = dt
                    Else
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                End If
                ' Re-marks selshapefile3's selection on tablex's grid with the same ID matching as
                ' the active-layer branch.
                If selshapefile3.NumSelected > 0 Then
                    Dim clns As Integer
                    Dim cle As Integer
                    For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns(k).Name = "ID" Then
                            cle = k
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' Each selected shape's ID is searched across all of tablex's grid rows, so
                    ' rows with equal IDs are all selected.
                    For i As Integer = 0 To selshapefile3.NumShapes - 1
                        If selshapefile3.ShapeSelected(i) = True Then
                            clns = selshapefile3.CellValue(cle, i)
                            For j As Integer = 0 To tablex.DataGridView1.Rows.Count - 1
                                If tablex.DataGridView1.Rows(j).Cells(cle).Value = clns Then
                                    tablex.DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If
                    Next
                Else
                    tablex.DataGridView1.ClearSelection()
                End If
                ' Written whether or not anything is selected, so with no selection it shows 0
                ' over the shape count.
                tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " sur " & selshapefile3.NumShapes.ToString & " sélectionné(s)"
            End If

            ' A separate If, not part of the chain above, so it is tested after whichever branch
            ' ran. It works on the form at key cletabsel3 and on selshapefile2.
            If nomtable = "images_EG" Then
                Dim SF As New MapWinGIS.Shapefile
                tablex = tables(cletabsel3)
                tablex.Focus()
                SF = selshapefile2
                ' The sort column comes from the target form's combo box, and the sorted result
                ' replaces SF.
                SF = SF.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)
                If table_vuesel = False Then
                    ' Builds the full table using the same type mapping as the other branches.
                    For i As Integer = 0 To SF.NumFields - 1
                        If SF.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(SF.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf SF.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(SF.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(SF.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i As Integer = 0 To SF.NumShapes - 1
                        dr = dt.NewRow
                        For k As Integer = 0 To SF.NumFields - 1
                            dr(k) = SF.CellValue(k, i)
                        Next
                        dt.Rows.Add(dr)
                    Next i
                    tablex.DataGridView1.DataSource = dt
                Else
                    For k As Integer = 0 To SF.NumFields - 1
                        If SF.Field(k).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(SF.Field(k).Name, Type.GetType("System.Int64"))
                        ElseIf SF.Field(k).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(SF.Field(k).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(SF.Field(k).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Any selection in selshapefile2 is enough to filter; no code comparison is
                    ' made.
                    If selshapefile2.NumSelected > 0 Then
                        Dim clns As Integer
                        Dim cle As Integer
                        For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(k).Name = "ID" Then
                                cle = k
                            End If
                        Next
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        ' A sorted row is kept only when selshapefile2 marks as selected the shape
                        ' whose index equals that row's ID value.
                        For i As Integer = 0 To SF.NumShapes - 1
                            clns = SF.CellValue(cle, i)
                            If selshapefile2.ShapeSelected(clns) = True Then
                                dr = dt.NewRow
                                For k As Integer = 0 To SF.NumFields - 1
                                    dr.Item(k) = SF.CellValue(k, i)
                                Next
                                dt.Rows.Add(dr)
                            End If
                        Next
                        tablex.DataGridView1.DataSource = dt
                    Else
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                End If
                ' Highlighting for images_EG uses the same matching on column cle as the other
                ' image table.
                If selshapefile2.NumSelected > 0 Then
                    Dim clns As Integer
                    Dim cle As Integer
                    For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns(k).Name = "ID" Then
                            cle = k
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' Rows are selected one at a time after ClearSelection, so only shapes
                    ' selected in selshapefile2 end up highlighted.
                    For i As Integer = 0 To selshapefile2.NumShapes - 1
                        If selshapefile2.ShapeSelected(i) = True Then
                            clns = selshapefile2.CellValue(cle, i)
                            For j As Integer = 0 To tablex.DataGridView1.Rows.Count - 1
                                If tablex.DataGridView1.Rows(j).Cells(cle).Value = clns Then
                                    tablex.DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If
                    Next
                Else
                    tablex.DataGridView1.ClearSelection()
                End If
                ' Set even when nothing is selected, reporting 0 in that case.
                tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " sur " & selshapefile2.NumShapes.ToString & " sélectionné(s)"
            End If

        Else
            ' English half. The steps are the same as in the French half, with "Images_MS" in the
            ' role of "Images_EM" and status text reading "out of ... selected".
            If Interfacex = 1 Or (Not nomtable = "images_EG" And Not nomtable = "Images_MS") Or
                ((nomtable = "Images_MS") And Interfacex = 2) Then
                Dim sf As New MapWinGIS.Shapefile
                sf = activshapefile
                ' The same sort on activshapefile, driven by this form's combo box index.
                sf = sf.Sort(ToolStripComboBox1.SelectedIndex, True)
                ' With table_vuesel False all shapes are copied; otherwise the filtered path below
                ' copies only selected shapes.
                If table_vuesel = False Then
                    For i As Integer = 0 To sf.NumFields - 1
                        If sf.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Rows are copied in the sorted shapefile's order, one field index at a time.
                    For i As Integer = 0 To sf.NumShapes - 1
                        dr = dt.NewRow
                        For k As Integer = 0 To sf.NumFields - 1
                            dr(k) = sf.CellValue(k, i)
                        Next
                        dt.Rows.Add(dr)
                    Next i
                    DataGridView1.DataSource = dt
                Else
                    For k As Integer = 0 To sf.NumFields - 1
                        If sf.Field(k).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(k).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' The same gate as in the French half: a non-zero selection count and
                    ' codeselect equal to codeactiv.
                    If Not selshapefile.NumSelected = 0 And codeselect = codeactiv Then
                        Dim clns As Integer
                        Dim cle As Integer
                        ' cle comes from the grid's columns as bound before dt replaces them.
                        For k As Integer = 0 To DataGridView1.ColumnCount - 1
                            If DataGridView1.Columns(k).Name = "ID" Then
                                cle = k
                            End If
                        Next
                        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        ' Uses each row's ID value as the index passed to
                        ' selshapefile.ShapeSelected.
                        For i As Integer = 0 To sf.NumShapes - 1
                            clns = sf.CellValue(cle, i)
                            If selshapefile.ShapeSelected(clns) = True Then
                                dr = dt.NewRow
                                For k As Integer = 0 To sf.NumFields - 1
                                    dr.Item(k) = sf.CellValue(k, i)
                                Next
                                dt.Rows.Add(dr)
                            End If
                        Next
                        DataGridView1.DataSource = dt
                    Else
                        ' With no qualifying selection the grid gets an empty table with the full
                        ' schema.
                        DataGridView1.ClearSelection()
                        DataGridView1.DataSource = dt
                    End If
                End If
                ' Re-marks the selection after binding so highlights match the new row order.
                If Not selshapefile.NumSelected = 0 And codeselect = codeactiv Then
                    Dim clns As Integer
                    Dim cle As Integer
                    For k As Integer = 0 To DataGridView1.ColumnCount - 1
                        If DataGridView1.Columns(k).Name = "ID" Then
                            cle = k
                        End If
                    Next
                    DataGridView1.ClearSelection()
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' Each selected shape's ID is compared against every grid row in column cle.
                    For i As Integer = 0 To selshapefile.NumShapes - 1
                        If selshapefile.ShapeSelected(i) = True Then
                            clns = selshapefile.CellValue(cle, i)
                            For j As Integer = 0 To DataGridView1.Rows.Count - 1
                                If DataGridView1.Rows(j).Cells(cle).Value = clns Then
                                    DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If
                    Next
                    ' English status, for example "3 out of 12 selected"; it is skipped when
                    ' nothing is re-marked.
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " out of " & selshapefile.NumShapes.ToString & " selected"
                Else
                    DataGridView1.ClearSelection()
                End If


            ElseIf nomtable = "Images_MS" Then
                Dim sf As New MapWinGIS.Shapefile
                ' Targets the form at key cletabsel2 and focuses it before filling its grid.
                tablex = tables(cletabsel2)
                tablex.Focus()
                sf = selshapefile3
                ' Sorts selshapefile3 on the column chosen in tablex's combo box.
                sf = sf.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)
                If table_vuesel = False Then
                    For i As Integer = 0 To sf.NumFields - 1
                        If sf.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i As Integer = 0 To sf.NumShapes - 1
                        dr = dt.NewRow
                        For k As Integer = 0 To sf.NumFields - 1
                            dr(k) = sf.CellValue(k, i)
                        Next
                        dt.Rows.Add(dr)
                    Next i
                    ' Full-table result is bound to tablex's grid, not this form's grid.
                    tablex.DataGridView1.DataSource = dt
                Else
                    For k As Integer = 0 To sf.NumFields - 1
                        If sf.Field(k).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Int64"))
                        ElseIf sf.Field(k).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(sf.Field(k).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Filtering here depends only on selshapefile3 having a selection.
                    If selshapefile3.NumSelected > 0 Then
                        Dim clns As Integer
                        Dim cle As Integer
                        For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(k).Name = "ID" Then
                                cle = k
                            End If
                        Next
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        ' Keeps the sorted rows whose ID, taken as a shape index, is selected in
                        ' selshapefile3.
                        For i As Integer = 0 To sf.NumShapes - 1
                            clns = sf.CellValue(cle, i)
                            If selshapefile3.ShapeSelected(clns) = True Then
                                dr = dt.NewRow
                                For k As Integer = 0 To sf.NumFields - 1
                                    dr.Item(k) = sf.CellValue(k, i)
                                Next
                                dt.Rows.Add(dr)
                            End If
                        Next
                        tablex.DataGridView1.DataSource = dt
                    Else
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                End If
                ' Highlights on tablex's grid the rows matching selshapefile3's selected IDs.
                If selshapefile3.NumSelected > 0 Then
                    Dim clns As Integer
                    Dim cle As Integer
                    For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns(k).Name = "ID" Then
                            cle = k
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    For i As Integer = 0 To selshapefile3.NumShapes - 1
                        If selshapefile3.ShapeSelected(i) = True Then
                            clns = selshapefile3.CellValue(cle, i)
                            For j As Integer = 0 To tablex.DataGridView1.Rows.Count - 1
                                If tablex.DataGridView1.Rows(j).Cells(cle).Value = clns Then
                                    tablex.DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If
                    Next
                Else
                    tablex.DataGridView1.ClearSelection()
                End If
                ' Always written for this table, showing 0 when nothing is selected.
                tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " out of " & selshapefile3.NumShapes.ToString & " selected"
            End If

            ' Independent of the chain above, as in the French half, so with Interfacex = 1 both
            ' this block and the active-layer block run.
            If nomtable = "images_EG" Then
                Dim SF As New MapWinGIS.Shapefile
                tablex = tables(cletabsel3)
                tablex.Focus()
                SF = selshapefile2
                ' Sorts selshapefile2 using the target form's combo box index.
                SF = SF.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)
                If table_vuesel = False Then
                    For i As Integer = 0 To SF.NumFields - 1
                        If SF.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(SF.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf SF.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(SF.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(SF.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i As Integer = 0 To SF.NumShapes - 1
                        dr = dt.NewRow
                        For k As Integer = 0 To SF.NumFields - 1
                            dr(k) = SF.CellValue(k, i)
                        Next
                        dt.Rows.Add(dr)
                    Next i
                    ' Binds the complete sorted table to the form at key cletabsel3.
                    tablex.DataGridView1.DataSource = dt
                Else
                    For k As Integer = 0 To SF.NumFields - 1
                        If SF.Field(k).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(SF.Field(k).Name, Type.GetType("System.Int64"))
                        ElseIf SF.Field(k).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(SF.Field(k).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(SF.Field(k).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' A non-zero selection in selshapefile2 is the only condition for the filtered
                    ' rows.
                    If selshapefile2.NumSelected > 0 Then
                        Dim clns As Integer
                        Dim cle As Integer
                        For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(k).Name = "ID" Then
                                cle = k
                            End If
                        Next
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        ' Copies a sorted row only when its ID value indexes a selected shape in
                        ' selshapefile2.
                        For i As Integer = 0 To SF.NumShapes - 1
                            clns = SF.CellValue(cle, i)
                            If selshapefile2.ShapeSelected(clns) = True Then
                                dr = dt.NewRow
                                For k As Integer = 0 To SF.NumFields - 1
                                    dr.Item(k) = SF.CellValue(k, i)
                                Next
                                dt.Rows.Add(dr)
                            End If
                        Next
                        tablex.DataGridView1.DataSource = dt
                    Else
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                End If
                ' Re-marks the selection on the rebound grid with ID matching.
                If selshapefile2.NumSelected > 0 Then
                    Dim clns As Integer
                    Dim cle As Integer
                    For k As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns(k).Name = "ID" Then
                            cle = k
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' For each selected shape, every grid row with the same ID in column cle is
                    ' selected.
                    For i As Integer = 0 To selshapefile2.NumShapes - 1
                        If selshapefile2.ShapeSelected(i) = True Then
                            clns = selshapefile2.CellValue(cle, i)
                            For j As Integer = 0 To tablex.DataGridView1.Rows.Count - 1
                                If tablex.DataGridView1.Rows(j).Cells(cle).Value = clns Then
                                    tablex.DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If
                    Next
                Else
                    tablex.DataGridView1.ClearSelection()
                End If
                ' English status for images_EG, written even when the selection is empty.
                tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " out of " & selshapefile2.NumShapes.ToString & " selected"
            End If

        End If

    End Sub

End Class
