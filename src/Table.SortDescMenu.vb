' Handles the menu command that re-sorts a layer's attribute table in descending order of a field
' chosen in a toolbar combo box, then rebinds a grid to the result. The shared LN flag chooses
' French or English status text, and the form caption chooses the target: either this form's grid
' with activshapefile, or another Table form from the tables collection paired with selshapefile3
' or selshapefile2. Each branch sorts with MapWinGIS and copies the sorted attributes into a new
' DataTable whose column types follow the field types. When table_vuesel is set, only rows of
' selected shapes are shown. Otherwise every row is shown and the selected shapes are highlighted
' again by matching ID values. Shared state such as activshapefile, selshapefile, codeselect,
' codeactiv and table_vuesel is read, not set, so it must be prepared before the click.
Imports MapWinGIS
Imports System.Math

Partial Public Class Table
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' A fresh DataTable is built on each click, so no rows survive from the previous binding. In
    ''' the filtered view the handler returns early with Exit Sub, so reselection and the status
    ''' label are skipped there.
    ''' </summary>
    Private Sub TriDescendantDuChampToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TriDescendantDuChampToolStripMenuItem.Click
        ' The caption becomes the routing key for every branch below. It is kept in the shared
        ' nomtable rather than in a local.
        nomtable = Me.Text
        ' One table serves whichever branch runs. Its columns are added inside that branch from
        ' the sorted layer's fields.
        Dim dt As New DataTable
        ' Any value other than "FR" takes the English branch further down. That branch mirrors
        ' this one, with Images_MS in place of Images_EM.
        If LN = "FR" Then
            ' If this test fails, the caption must be images_EG or Images_EM, so the two ElseIf
            ' branches below cover every remaining case. Worked cases: Interfacex 1 always lands
            ' here, and so does Images_EM with Interfacex 2. Images_EM with Interfacex 3 goes to
            ' the Images_EM branch, and images_EG with Interfacex 2 goes to the images_EG branch.
            ' Captions are compared as spelled, including the lower-case images_EG.
            If Interfacex = 1 Or (nomtable <> "images_EG" And nomtable <> "Images_EM") Or (nomtable = "Images_EM" And Interfacex = 2) Then
                Dim shpfile As New Shapefile
                Dim selshp As Shapefile
                Dim i, n2, ss, x, n As Integer
                Dim ligne As DataRow
                Dim id As Integer
                shpfile.UseSpatialIndex = True
                shpfile = activshapefile
                ' Sort receives the field index picked in this form's combo box and False as its
                ' ascending flag. It returns the shapefile that every row below is read from.
                ' Index 0 sorts by the first field; with nothing picked, SelectedIndex is -1 and
                ' is passed as is.
                selshp = shpfile.Sort(ToolStripComboBox1.SelectedIndex, False)
                ' False means the grid lists every shape and then reselects the selected ones.
                ' True means only selected shapes become rows and the method ends after binding.
                If table_vuesel = False Then
                    For i = 0 To selshp.NumFields - 1
                        ' Integer fields map to Int64 columns and double fields to Double columns,
                        ' so those values stay numeric in the grid. Every other field type falls
                        ' back to a String column.
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Rows are appended in the sorted layer's order, so the grid shows the
                    ' descending order produced by Sort. Column x of the table receives field x
                    ' because the columns were added in field order.
                    For i = 0 To selshp.NumShapes - 1

                        ligne = dt.NewRow
                        For x = 0 To selshp.NumFields - 1
                            ' CellValue takes the field index first and the shape index second.
                            ligne.Item(x) = selshp.CellValue(x, i)
                        Next

                        dt.Rows.Add(ligne)
                    Next

                    ' The new table replaces the previous source. This path then continues below
                    ' to reselect the selected shapes.
                    DataGridView1.DataSource = dt
                Else
                    ' Uses the same type mapping as the full view, so both views expose identical
                    ' columns.
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' A selection counts only when selshapefile has selected shapes and codeselect
                    ' equals codeactiv. Otherwise the grid ends up with the columns and no rows.
                    ' And evaluates both sides here, unlike AndAlso.
                    If selshapefile.NumSelected > 0 And codeselect = codeactiv Then

                        ' The ID column is looked up in the grid as currently bound, before dt
                        ' replaces it. Its position is then used as a field index in the sorted
                        ' layer, which holds only while the grid's columns follow the field order.
                        ' With no ID column n stays 0, and with several the last one wins.
                        For i = 0 To DataGridView1.ColumnCount - 1
                            If DataGridView1.Columns.Item(i).Name = "ID" Then
                                n = i
                            End If
                        Next

                        ' Full-row mode is set for the filtered view before it is rebound.
                        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For i = 0 To selshp.NumShapes - 1
                            ' The ID value is used directly as a shape index into selshapefile, so
                            ' a row is kept only when its ID equals the position of a selected
                            ' shape there. Example: the row with ID 7 appears when shape 7 of
                            ' selshapefile is selected. The assignment to the Integer id converts
                            ' the cell, so a non-numeric ID raises a conversion error.
                            id = selshp.CellValue(n, i)
                            If selshapefile.ShapeSelected(id) = True Then
                                ligne = dt.NewRow
                                For x = 0 To selshp.NumFields - 1
                                    ligne.Item(x) = selshp.CellValue(x, i)
                                Next

                                ' Kept rows keep the descending order, because the loop walks the
                                ' sorted layer from its first shape.
                                dt.Rows.Add(ligne)
                            End If

                        Next

                        DataGridView1.DataSource = dt
                    Else
                        ' With no qualifying selection, the highlight is cleared and the grid gets
                        ' a table with columns but no rows.
                        DataGridView1.ClearSelection()
                        DataGridView1.DataSource = dt
                    End If
                    ' Leaving here skips the status label, so it keeps its previous text in the
                    ' filtered view.
                    Exit Sub
                End If


                ' Reselection in the full view. The same two conditions as in the filtered view
                ' decide whether selected shapes are highlighted.
                If selshapefile.NumSelected > 0 And codeselect = codeactiv Then

                    ' n2 comes from the grid just bound to dt, so it is the ID's position among
                    ' dt's columns. CellValue below reuses it as a field index of selshapefile. If
                    ' no column is named ID, n2 stays 0.
                    For x = 0 To DataGridView1.ColumnCount - 1
                        If DataGridView1.Columns.Item(x).Name = "ID" Then
                            n2 = x
                        End If
                    Next
                    ' Clearing first makes the highlight show exactly the selected shapes, with
                    ' nothing left from an earlier selection.
                    DataGridView1.ClearSelection()
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' Walks selshapefile rather than the sorted copy, so i is a shape index there.
                    ' For each selected shape, its ID is read and every grid row is scanned for an
                    ' equal value. The work is selected shapes times rows: 50 selected over 10000
                    ' rows means 500000 comparisons. A duplicated ID highlights every matching
                    ' row.
                    For i = 0 To selshapefile.NumShapes - 1

                        If selshapefile.ShapeSelected(i) = True Then
                            ss = selshapefile.CellValue(n2, i)
                            For x = 0 To DataGridView1.Rows.Count - 1

                                ' The cell holds an Object, while ss is an Integer. The equality
                                ' is resolved at run time, so an empty cell or text cell is
                                ' converted for the comparison.
                                If DataGridView1.Rows.Item(x).Cells(n2).Value = ss Then
                                    DataGridView1.Rows.Item(x).Selected = True
                                End If

                            Next

                        End If
                    Next


                    ' Example: 3 selected of 120 shapes reads "3 sur 120 sélectionné(s)". With no
                    ' selection shown, the label reads 0 over the sorted layer's shape count.
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " sur " & selshapefile.NumShapes.ToString & " sélectionné(s)"
                Else
                    ' Clears any highlight left from before, because the rebound grid has no
                    ' qualifying selection to show.
                    DataGridView1.ClearSelection()
                    ToolStripStatusLabel1.Text = "0 sur " & selshp.NumShapes.ToString & " sélectionné(s)"
                End If

            ElseIf nomtable = "Images_EM" Then
                ' Branch for the Images_EM caption when Interfacex is not 1 or 2. Its target is
                ' another Table form and the layer selshapefile3.
                Dim selshp As Shapefile
                Dim shpfile As New Shapefile
                Dim i, n2, ss, x, n As Integer
                Dim ligne As DataRow
                Dim id As Integer
                ' The target form is taken from the shared tables collection under key cletabsel2.
                ' Focus moves to it before its grid is rebuilt.
                tablex = tables(cletabsel2)
                tablex.Focus()
                shpfile = selshapefile3
                ' The sort field index comes from the other form's combo box, not from this one.
                selshp = shpfile.Sort(tablex.ToolStripComboBox1.SelectedIndex, False)
                ' Same split as the main branch: full list with reselection, or only selected rows
                ' followed by an early exit.
                If table_vuesel = False Then
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i = 0 To selshp.NumShapes - 1

                        ligne = dt.NewRow
                        For x = 0 To selshp.NumFields - 1
                            ligne.Item(x) = selshp.CellValue(x, i)
                        Next

                        dt.Rows.Add(ligne)
                    Next

                    tablex.DataGridView1.DataSource = dt
                Else
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Here the selection view depends only on selshapefile3 having selected
                    ' shapes. There is no codeselect/codeactiv check in this branch.
                    If selshapefile3.NumSelected > 0 Then

                        ' The ID position is read from the other form's grid while it still shows
                        ' its previous table.
                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns.Item(i).Name = "ID" Then
                                n = i
                            End If
                        Next

                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For i = 0 To selshp.NumShapes - 1
                            ' As in the main branch, the ID value doubles as a shape index, this
                            ' time into selshapefile3.
                            id = selshp.CellValue(n, i)
                            If selshapefile3.ShapeSelected(id) = True Then
                                ligne = dt.NewRow
                                For x = 0 To selshp.NumFields - 1
                                    ligne.Item(x) = selshp.CellValue(x, i)
                                Next

                                dt.Rows.Add(ligne)
                            End If

                        Next

                        tablex.DataGridView1.DataSource = dt
                    Else
                        ' An empty selection leaves the other form with a column-only table and no
                        ' highlight.
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                    ' Exits before the status label, which is otherwise set on every full-view
                    ' pass of this branch.
                    Exit Sub
                End If


                ' Full-view reselection on the other form. Selected shape indexes of selshapefile3
                ' are mapped to grid rows through the ID column.
                If selshapefile3.NumSelected > 0 Then

                    For x = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns.Item(x).Name = "ID" Then
                            n2 = x
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' i runs over selshapefile3's own shape indexes, and only selected shapes
                    ' trigger a scan of the grid.
                    For i = 0 To selshapefile3.NumShapes - 1

                        If selshapefile3.ShapeSelected(i) = True Then
                            ss = selshapefile3.CellValue(n2, i)
                            For x = 0 To tablex.DataGridView1.Rows.Count - 1

                                ' A row is highlighted when its ID cell equals the selected
                                ' shape's ID. Every grid row is checked, so duplicate IDs all
                                ' light up.
                                If tablex.DataGridView1.Rows.Item(x).Cells(n2).Value = ss Then
                                    tablex.DataGridView1.Rows.Item(x).Selected = True
                                End If

                            Next

                        End If
                    Next
                Else
                    ' With nothing selected, the other form's grid loses its highlight, and the
                    ' label below reads 0.
                    tablex.DataGridView1.ClearSelection()
                End If


                ' Set in both cases, always from selshapefile3's counts. Example: 0 selected of 45
                ' shapes gives "0 sur 45 sélectionné(s)".
                tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " sur " & selshapefile3.NumShapes.ToString & " sélectionné(s)"

            ElseIf nomtable = "images_EG" Then
                ' Branch for the images_EG caption when Interfacex is not 1. It pairs the form
                ' stored under cletabsel3 with the layer selshapefile2.
                Dim selshp As Shapefile
                Dim shpfile As New Shapefile
                Dim i, n2, ss, x, n As Integer
                Dim ligne As DataRow
                Dim id As Integer
                ' The key and layer numbers are crossed relative to the Images_EM branch:
                ' cletabsel3 goes with selshapefile2 here, and cletabsel2 with selshapefile3
                ' there.
                tablex = tables(cletabsel3)
                tablex.Focus()
                shpfile = selshapefile2
                ' The descending sort uses the field index held by the images_EG form's combo box.
                selshp = shpfile.Sort(tablex.ToolStripComboBox1.SelectedIndex, False)
                If table_vuesel = False Then
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i = 0 To selshp.NumShapes - 1

                        ligne = dt.NewRow
                        For x = 0 To selshp.NumFields - 1
                            ligne.Item(x) = selshp.CellValue(x, i)
                        Next

                        dt.Rows.Add(ligne)
                    Next

                    tablex.DataGridView1.DataSource = dt
                Else
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Only selshapefile2's selection count gates the filtered rows. The ID
                    ' position is taken from that form's grid before rebinding.
                    If selshapefile2.NumSelected > 0 Then

                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns.Item(i).Name = "ID" Then
                                n = i
                            End If
                        Next

                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For i = 0 To selshp.NumShapes - 1
                            ' The ID becomes a shape index into selshapefile2. Example: a sorted
                            ' row with ID 12 is kept when shape 12 there is selected.
                            id = selshp.CellValue(n, i)
                            If selshapefile2.ShapeSelected(id) = True Then
                                ligne = dt.NewRow
                                For x = 0 To selshp.NumFields - 1
                                    ligne.Item(x) = selshp.CellValue(x, i)
                                Next

                                dt.Rows.Add(ligne)
                            End If

                        Next

                        tablex.DataGridView1.DataSource = dt
                    Else
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                    ' The filtered view ends here without touching the status label.
                    Exit Sub
                End If


                ' Full view: each selected shape of selshapefile2 is located in the rebound grid
                ' by its ID value.
                If selshapefile2.NumSelected > 0 Then

                    For x = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns.Item(x).Name = "ID" Then
                            n2 = x
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    For i = 0 To selshapefile2.NumShapes - 1

                        If selshapefile2.ShapeSelected(i) = True Then
                            ' The ID read from field n2 is converted to Integer, so IDs must be
                            ' whole numbers within Integer range.
                            ss = selshapefile2.CellValue(n2, i)
                            For x = 0 To tablex.DataGridView1.Rows.Count - 1

                                If tablex.DataGridView1.Rows.Item(x).Cells(n2).Value = ss Then
                                    tablex.DataGridView1.Rows.Item(x).Selected = True
                                End If

                            Next

                        End If
                    Next
                Else
                    tablex.DataGridView1.ClearSelection()
                End If


                ' Reports selshapefile2's selected and total counts whether or not anything was
                ' selected.
                tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " sur " & selshapefile2.NumShapes.ToString & " sélectionné(s)"
            End If

        Else
            ' Same routing as the French branch, with Images_MS in place of Images_EM. If this
            ' test fails, the caption is images_EG or Images_MS. A caption of Images_EM always
            ' lands here, since it differs from both names.
            If Interfacex = 1 Or (nomtable <> "images_EG" And nomtable <> "Images_MS") Or (nomtable = "Images_MS" And Interfacex = 2) Then
                Dim shpfile As New Shapefile
                Dim selshp As Shapefile
                Dim i, n2, ss, x, n As Integer
                Dim ligne As DataRow
                Dim id As Integer
                shpfile.UseSpatialIndex = True
                shpfile = activshapefile
                ' Sorts activshapefile descending on the field at this form's combo box index. The
                ' result drives both the full and the filtered view.
                selshp = shpfile.Sort(ToolStripComboBox1.SelectedIndex, False)
                If table_vuesel = False Then
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' One row per sorted shape, copied field by field in the same order as the
                    ' columns.
                    For i = 0 To selshp.NumShapes - 1

                        ligne = dt.NewRow
                        For x = 0 To selshp.NumFields - 1
                            ligne.Item(x) = selshp.CellValue(x, i)
                        Next

                        dt.Rows.Add(ligne)
                    Next

                    DataGridView1.DataSource = dt
                Else
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' Same gate as the French main branch: selected shapes exist and codeselect
                    ' equals codeactiv.
                    If selshapefile.NumSelected > 0 And codeselect = codeactiv Then

                        For i = 0 To DataGridView1.ColumnCount - 1
                            If DataGridView1.Columns.Item(i).Name = "ID" Then
                                n = i
                            End If
                        Next

                        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For i = 0 To selshp.NumShapes - 1
                            ' A row is kept when the shape at index ID in selshapefile is
                            ' selected. Rows appear in descending sort order.
                            id = selshp.CellValue(n, i)
                            If selshapefile.ShapeSelected(id) = True Then
                                ligne = dt.NewRow
                                For x = 0 To selshp.NumFields - 1
                                    ligne.Item(x) = selshp.CellValue(x, i)
                                Next

                                dt.Rows.Add(ligne)
                            End If

                        Next

                        DataGridView1.DataSource = dt
                    Else
                        ' A column-only table is bound, so the filtered view is empty rather than
                        ' showing every shape.
                        DataGridView1.ClearSelection()
                        DataGridView1.DataSource = dt
                    End If
                    Exit Sub
                End If


                ' Highlights the selected shapes in the full list. The status label is updated
                ' only on this full-view path.
                If selshapefile.NumSelected > 0 And codeselect = codeactiv Then

                    For x = 0 To DataGridView1.ColumnCount - 1
                        If DataGridView1.Columns.Item(x).Name = "ID" Then
                            n2 = x
                        End If
                    Next
                    DataGridView1.ClearSelection()
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    For i = 0 To selshapefile.NumShapes - 1

                        If selshapefile.ShapeSelected(i) = True Then
                            ' Reads the selected shape's ID from selshapefile at the same column
                            ' position found in the grid.
                            ss = selshapefile.CellValue(n2, i)
                            For x = 0 To DataGridView1.Rows.Count - 1

                                If DataGridView1.Rows.Item(x).Cells(n2).Value = ss Then
                                    DataGridView1.Rows.Item(x).Selected = True
                                End If

                            Next

                        End If
                    Next


                    ' Example: 3 selected of 120 shapes reads "3 out of 120 selected". With no
                    ' qualifying selection, the label reads 0 over the sorted layer's shape count.
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " out of " & selshapefile.NumShapes.ToString & " selected"
                Else
                    ' Clears any highlight that the rebound grid would otherwise keep.
                    DataGridView1.ClearSelection()
                    ToolStripStatusLabel1.Text = "0 out of " & selshp.NumShapes.ToString & " selected"
                End If

            ElseIf nomtable = "Images_MS" Then
                ' English counterpart of the Images_EM branch, taken when the caption is Images_MS
                ' and Interfacex is not 1 or 2.
                Dim selshp As Shapefile
                Dim shpfile As New Shapefile
                Dim i, n2, ss, x, n As Integer
                Dim ligne As DataRow
                Dim id As Integer
                ' Uses the same form key and layer pairing as the French Images_EM branch:
                ' cletabsel2 with selshapefile3.
                tablex = tables(cletabsel2)
                tablex.Focus()
                shpfile = selshapefile3
                ' The sort field is whatever the Images_MS form's combo box holds. Descending
                ' order comes from the False flag.
                selshp = shpfile.Sort(tablex.ToolStripComboBox1.SelectedIndex, False)
                If table_vuesel = False Then
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i = 0 To selshp.NumShapes - 1

                        ligne = dt.NewRow
                        For x = 0 To selshp.NumFields - 1
                            ligne.Item(x) = selshp.CellValue(x, i)
                        Next

                        dt.Rows.Add(ligne)
                    Next

                    tablex.DataGridView1.DataSource = dt
                Else
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' No codeselect/codeactiv check here either: any selection in selshapefile3
                    ' counts.
                    If selshapefile3.NumSelected > 0 Then

                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns.Item(i).Name = "ID" Then
                                n = i
                            End If
                        Next

                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For i = 0 To selshp.NumShapes - 1
                            ' The ID cell of each sorted row is taken as a shape index into
                            ' selshapefile3 to test its selection.
                            id = selshp.CellValue(n, i)
                            If selshapefile3.ShapeSelected(id) = True Then
                                ligne = dt.NewRow
                                For x = 0 To selshp.NumFields - 1
                                    ligne.Item(x) = selshp.CellValue(x, i)
                                Next

                                dt.Rows.Add(ligne)
                            End If

                        Next

                        tablex.DataGridView1.DataSource = dt
                    Else
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                    ' Returns before the English status label, which therefore keeps its earlier
                    ' text in the filtered view.
                    Exit Sub
                End If


                ' Reselects rows in the other form's grid whose ID matches a selected shape of
                ' selshapefile3.
                If selshapefile3.NumSelected > 0 Then

                    For x = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns.Item(x).Name = "ID" Then
                            n2 = x
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    For i = 0 To selshapefile3.NumShapes - 1

                        If selshapefile3.ShapeSelected(i) = True Then
                            ss = selshapefile3.CellValue(n2, i)
                            For x = 0 To tablex.DataGridView1.Rows.Count - 1

                                If tablex.DataGridView1.Rows.Item(x).Cells(n2).Value = ss Then
                                    tablex.DataGridView1.Rows.Item(x).Selected = True
                                End If

                            Next

                        End If
                    Next
                Else
                    ' With no selection, only the highlight is cleared. The full list stays bound.
                    tablex.DataGridView1.ClearSelection()
                End If


                ' Example: 2 selected of 30 shapes reads "2 out of 30 selected".
                tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " out of " & selshapefile3.NumShapes.ToString & " selected"

            ElseIf nomtable = "images_EG" Then
                ' English counterpart of the images_EG branch, using the form under cletabsel3 and
                ' the layer selshapefile2.
                Dim selshp As Shapefile
                Dim shpfile As New Shapefile
                Dim i, n2, ss, x, n As Integer
                Dim ligne As DataRow
                Dim id As Integer
                tablex = tables(cletabsel3)
                tablex.Focus()
                shpfile = selshapefile2
                ' The sort field comes from the images_EG form's own combo box, so this form's
                ' choice is ignored.
                selshp = shpfile.Sort(tablex.ToolStripComboBox1.SelectedIndex, False)
                If table_vuesel = False Then
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    For i = 0 To selshp.NumShapes - 1

                        ligne = dt.NewRow
                        For x = 0 To selshp.NumFields - 1
                            ligne.Item(x) = selshp.CellValue(x, i)
                        Next

                        dt.Rows.Add(ligne)
                    Next

                    tablex.DataGridView1.DataSource = dt
                Else
                    For i = 0 To selshp.NumFields - 1
                        If selshp.Field(i).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Int64"))
                        ElseIf selshp.Field(i).Type = FieldType.DOUBLE_FIELD Then
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.Double"))
                        Else
                            dt.Columns.Add(selshp.Field(i).Name, Type.GetType("System.String"))
                        End If
                    Next
                    ' The filtered rows depend only on selshapefile2 having a selection.
                    If selshapefile2.NumSelected > 0 Then

                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns.Item(i).Name = "ID" Then
                                n = i
                            End If
                        Next

                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For i = 0 To selshp.NumShapes - 1
                            ' The ID must equal a shape's position in selshapefile2 for that row
                            ' to be kept.
                            id = selshp.CellValue(n, i)
                            If selshapefile2.ShapeSelected(id) = True Then
                                ligne = dt.NewRow
                                For x = 0 To selshp.NumFields - 1
                                    ligne.Item(x) = selshp.CellValue(x, i)
                                Next

                                dt.Rows.Add(ligne)
                            End If

                        Next

                        tablex.DataGridView1.DataSource = dt
                    Else
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.DataSource = dt
                    End If
                    Exit Sub
                End If


                ' Full view: clears the other grid, then selects every row whose ID equals that of
                ' a selected shape in selshapefile2.
                If selshapefile2.NumSelected > 0 Then

                    For x = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns.Item(x).Name = "ID" Then
                            n2 = x
                        End If
                    Next
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    For i = 0 To selshapefile2.NumShapes - 1

                        If selshapefile2.ShapeSelected(i) = True Then
                            ' The scan below is repeated once for each selected shape, across all
                            ' grid rows.
                            ss = selshapefile2.CellValue(n2, i)
                            For x = 0 To tablex.DataGridView1.Rows.Count - 1

                                If tablex.DataGridView1.Rows.Item(x).Cells(n2).Value = ss Then
                                    tablex.DataGridView1.Rows.Item(x).Selected = True
                                End If

                            Next

                        End If
                    Next
                Else
                    tablex.DataGridView1.ClearSelection()
                End If


                ' Always reports selshapefile2's counts, including "0 out of N selected" when
                ' nothing is selected.
                tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " out of " & selshapefile2.NumShapes.ToString & " selected"
            End If
        End If
    End Sub

End Class
