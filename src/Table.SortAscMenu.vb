' Rebuilds a Table form's grid from a shapefile sorted in ascending order on the field picked in a
' form's combo box, then puts the map selection back onto the grid. The click handler picks its
' source from the caption in Me.Text and the shared Interfacex value. The source is either the
' active layer shown in this form or, for the image tables, another Table form taken from the
' tables collection together with its own shapefile. Every source goes through the same steps:
' sort, build typed DataTable columns, fill either all rows or only the selected ones according to
' table_vuesel, bind to the grid, and in all-rows mode mark selected rows by their ID value. The
' LN = "FR" branch and its counterpart repeat this, differing only in the status text language and
' the image table name they test.
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Imports MapWinGIS

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Relies on shared state set elsewhere (LN, Interfacex, table_vuesel, activshapefile,
    ''' selshapefile, codeselect, codeactiv, tables and the key and shapefile pairs). A combo
    ''' SelectedIndex is passed straight to Sort as a field index, so the combo items must list
    ''' fields in shapefile field order, and an index of -1 reaches Sort unchecked.
    ''' </summary>
    Private Sub TriAscendantDuChampToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TriAscendantDuChampToolStripMenuItem.Click 'tri selon le champ choisi  
        ' The window caption doubles as the table name, so every branch test below compares
        ' against the form title; changing a form's Text changes which branch runs.
        nomtable = Me.Text
        ' A new DataTable is built on each click and bound as the grid's DataSource, so the sort
        ' replaces the previous table instead of reordering the existing one.
        Dim dt As DataTable = New DataTable()
        Dim row As DataRow

        ' A value of "FR" gives French status text and tests "Images_EM" as the neighbour table
        ' name; any other value gives English text and tests "Images_MS".
        If LN = "FR" Then
            ' In VB, And binds tighter than Or, so this reads: Interfacex = 1, or (not "images_EG"
            ' and not "Images_EM"), or ("Images_EM" and Interfacex = 2). For example, Interfacex =
            ' 2 with "Images_EM" stays here, while Interfacex = 2 with "images_EG", or Interfacex
            ' = 3 with "Images_EM", goes to the neighbour-table branch.
            If Interfacex = 1 Or nomtable <> "images_EG" And nomtable <> "Images_EM" Or nomtable = "Images_EM" And Interfacex = 2 Then
                Dim newsel As MapWinGIS.Shapefile
                newsel = New MapWinGIS.Shapefile
                newsel = activshapefile
                ' Sort with True requests ascending order on the chosen field and returns a
                ' shapefile; every row below is read from this returned object, while selection
                ' state is still read from selshapefile.
                newsel = newsel.Sort(ToolStripComboBox1.SelectedIndex, True)

                ' False shows every shape and then falls through to the highlight step; True shows
                ' only selected shapes and returns before that step.
                If table_vuesel = False Then 'mode tous
                    For col As Integer = 0 To newsel.NumFields - 1

                        ' Integer fields become Int64 columns, double fields become Double
                        ' columns, and every other field type becomes String. For example, fields
                        ' ID (integer), SURF (double) and NOM (text) give columns of types Int64,
                        ' Double and String, in that order.
                        If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                        Else
                            If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                            Else
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                            End If
                        End If
                    Next

                    ' Rows are appended in the sorted order k = 0 to NumShapes - 1, which is how
                    ' the ascending order reaches the grid; cells are set by position J, so column
                    ' J must be field J as built just above.
                    For k = 0 To newsel.NumShapes - 1 'remplissage
                        row = dt.NewRow()
                        For J = 0 To newsel.NumFields - 1
                            row(J) = newsel.CellValue(J, k)
                        Next
                        dt.Rows.Add(row)
                    Next
                    ' After binding, the all-rows path continues past the End If to the block that
                    ' re-marks selected rows.
                    DataGridView1.DataSource = dt
                Else 'mode sélectionnés seulement

                    For col As Integer = 0 To newsel.NumFields - 1
                        If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                        Else
                            If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                            Else
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                            End If
                        End If
                    Next
                    ' The filtered table is filled only when shapes are selected and codeselect
                    ' equals codeactiv; otherwise a table with columns but no rows is bound.
                    If selshapefile.NumSelected > 0 And codeselect = codeactiv Then 'remplissage

                        Dim index As Integer
                        Dim colId As Integer
                        ' The ID position is taken from the grid while it still shows the previous
                        ' table, before dt is bound, so that grid must list fields in the same
                        ' order as newsel. If several columns are named "ID" the last one wins,
                        ' and if none is, colId stays 0.
                        For i = 0 To DataGridView1.ColumnCount - 1
                            If DataGridView1.Columns(i).Name = "ID" Then
                                colId = i
                            End If
                        Next

                        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For k = 0 To newsel.NumShapes - 1
                            ' The ID value of sorted row k is used as a shape index into
                            ' selshapefile, so IDs must equal shape positions there. For example,
                            ' if sorted row 0 has ID 7, it is kept only when shape 7 is selected,
                            ' and the kept rows stay in sorted order.
                            index = newsel.CellValue(colId, k)
                            If selshapefile.ShapeSelected(index) Then
                                row = dt.NewRow()
                                For J = 0 To newsel.NumFields - 1
                                    row(J) = newsel.CellValue(J, k)
                                Next
                                dt.Rows.Add(row)
                            End If
                        Next
                        DataGridView1.DataSource = dt

                    Else
                        ' The old highlight is cleared before the empty table is bound, so no row
                        ' from the previous view stays marked.
                        DataGridView1.ClearSelection()
                        DataGridView1.DataSource = dt
                    End If
                    ' Returning here skips the marking block below, so in selected-only mode the
                    ' rows are listed but not marked as selected in the grid.
                    Exit Sub

                End If

                ' Reached only in all-rows mode. Rebinding the DataSource recreated the grid rows,
                ' so the map selection is applied again to the sorted rows.
                If selshapefile.NumSelected > 0 And codeselect = codeactiv Then

                    Dim colID As Integer
                    ' This time the grid is already bound to dt, so the ID position matches the
                    ' new columns; with no "ID" column, colID stays 0.
                    For i = 0 To DataGridView1.ColumnCount - 1
                        If DataGridView1.Columns(i).Name = "ID" Then
                            colID = i
                        End If
                    Next

                    DataGridView1.ClearSelection()
                    ' The selection mode is switched back from the FullRowSelect set in
                    ' selected-only mode before rows are marked one by one through Selected.
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    Dim ix As Integer
                    ' For each selected shape, its ID is read from selshapefile and every grid row
                    ' is scanned for the same ID, so the work grows with selected shapes times
                    ' rows, and duplicate IDs mark every matching row. The comparison of the cell
                    ' Value with the Integer ix is late-bound.
                    For i = 0 To selshapefile.NumShapes - 1
                        If selshapefile.ShapeSelected(i) Then
                            ix = selshapefile.CellValue(colID, i)
                            For j = 0 To DataGridView1.Rows.Count - 1
                                If DataGridView1.Rows(j).Cells(colID).Value = ix Then
                                    DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If

                    Next

                    ' The counts come from selshapefile, for example "3 sur 120 sélectionné(s)"
                    ' when 3 of 120 shapes are selected; the label is updated only inside this
                    ' branch.
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " sur " & selshapefile.NumShapes.ToString & " sélectionné(s)"
                Else
                    ' With no selection, or a selection from another layer, the grid ends with
                    ' nothing marked and the status label keeps its old text.
                    DataGridView1.ClearSelection()
                End If
            Else
                ' Reaching this branch means nomtable is "images_EG" or "Images_EM", so exactly
                ' one of the two blocks below runs; both act on another Table form, not on Me.
                If nomtable = "Images_EM" Then 'cas des tables des systèmes voisins
                    Dim newsel As MapWinGIS.Shapefile
                    newsel = New MapWinGIS.Shapefile
                    ' tablex is looked up in tables with key cletabsel2 and paired with
                    ' selshapefile3; the sort field comes from that form's own combo box, not this
                    ' one's.
                    tablex = tables(cletabsel2)
                    tablex.Focus()
                    ' selshapefile3 serves both as the rows to sort and as the selection
                    ' reference, and unlike the active-layer path there is no codeselect =
                    ' codeactiv check.
                    newsel = selshapefile3
                    newsel = newsel.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)

                    If table_vuesel = False Then
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next

                        For k = 0 To newsel.NumShapes - 1

                            row = dt.NewRow()
                            For J = 0 To newsel.NumFields - 1
                                row(J) = newsel.CellValue(J, k)
                            Next
                            dt.Rows.Add(row)
                        Next
                        ' The full sorted table goes into the neighbour form's grid, and execution
                        ' continues to the marking block for selshapefile3.
                        tablex.DataGridView1.DataSource = dt
                    Else
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next
                        ' Filtering depends only on selshapefile3 having a selection; the ID
                        ' position is read from tablex's grid before dt is bound to it.
                        If selshapefile3.NumSelected > 0 Then

                            Dim index As Integer
                            Dim colId As Integer
                            For i = 0 To tablex.DataGridView1.ColumnCount - 1
                                If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                    colId = i
                                End If
                            Next

                            tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            For k = 0 To newsel.NumShapes - 1
                                ' The same rule applies here: an ID value must equal the position
                                ' of its shape in selshapefile3 for the row to be kept.
                                index = newsel.CellValue(colId, k)
                                If selshapefile3.ShapeSelected(index) Then
                                    row = dt.NewRow()
                                    For J = 0 To newsel.NumFields - 1
                                        row(J) = newsel.CellValue(J, k)
                                    Next
                                    dt.Rows.Add(row)
                                End If
                            Next
                            tablex.DataGridView1.DataSource = dt

                        Else
                            tablex.DataGridView1.ClearSelection()
                            tablex.DataGridView1.DataSource = dt
                        End If
                        ' Returning here skips both the marking and the status update on tablex in
                        ' selected-only mode.
                        Exit Sub
                    End If
                    ' The neighbour grid is re-marked after rebinding, using IDs from
                    ' selshapefile3 to find the matching rows.
                    If selshapefile3.NumSelected > 0 Then
                        Dim colId As Integer
                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                colId = i
                            End If
                        Next
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                        Dim ix As Integer
                        For i = 0 To selshapefile3.NumShapes - 1
                            If selshapefile3.ShapeSelected(i) Then
                                ix = selshapefile3.CellValue(colId, i)
                                For j = 0 To tablex.DataGridView1.Rows.Count - 1
                                    If tablex.DataGridView1.Rows(j).Cells(colId).Value = ix Then
                                        tablex.DataGridView1.Rows(j).Selected = True
                                    End If
                                Next
                            End If

                        Next

                    Else
                        tablex.DataGridView1.ClearSelection()
                    End If
                    ' Written whether or not anything is selected, so it can show for example "0
                    ' sur 40 sélectionné(s)".
                    tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " sur " & selshapefile3.NumShapes.ToString & " sélectionné(s)"
                End If


                ' This is a separate If rather than ElseIf, but nomtable cannot equal both names,
                ' so it runs only when the "Images_EM" block did not.
                If nomtable = "images_EG" Then
                    Dim newsel As MapWinGIS.Shapefile
                    newsel = New MapWinGIS.Shapefile
                    ' This pairing is crossed compared with the "Images_EM" block: key cletabsel3
                    ' goes with selshapefile2, while cletabsel2 went with selshapefile3.
                    tablex = tables(cletabsel3)
                    tablex.Focus()
                    newsel = selshapefile2
                    newsel = newsel.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)

                    If table_vuesel = False Then
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next

                        For k = 0 To newsel.NumShapes - 1
                            row = dt.NewRow()
                            For J = 0 To newsel.NumFields - 1
                                row(J) = newsel.CellValue(J, k)
                            Next
                            dt.Rows.Add(row)
                        Next
                        ' Binds every sorted shape of selshapefile2's sorted copy to the neighbour
                        ' grid before falling through to re-mark rows.
                        tablex.DataGridView1.DataSource = dt
                    Else
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next
                        ' There is no layer-code check here either; only selshapefile2.NumSelected
                        ' decides between the filtered table and the empty one.
                        If selshapefile2.NumSelected > 0 Then

                            Dim index As Integer
                            Dim colId As Integer
                            For i = 0 To tablex.DataGridView1.ColumnCount - 1
                                If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                    colId = i
                                End If
                            Next

                            tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            For k = 0 To newsel.NumShapes - 1
                                ' Row k survives only if the shape whose position equals its ID
                                ' value is selected in selshapefile2.
                                index = newsel.CellValue(colId, k)
                                If selshapefile2.ShapeSelected(index) Then
                                    row = dt.NewRow()
                                    For J = 0 To newsel.NumFields - 1
                                        row(J) = newsel.CellValue(J, k)
                                    Next
                                    dt.Rows.Add(row)
                                End If
                            Next
                            tablex.DataGridView1.DataSource = dt

                        Else
                            tablex.DataGridView1.ClearSelection()
                            tablex.DataGridView1.DataSource = dt
                        End If
                        ' In selected-only mode the rows listed are exactly the selected ones, and
                        ' this return leaves the status label on tablex unchanged.
                        Exit Sub
                    End If
                    ' Rows of tablex's grid whose ID matches a selected shape of selshapefile2 are
                    ' marked, scanning all rows for each selected shape.
                    If selshapefile2.NumSelected > 0 Then
                        Dim colId As Integer
                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                colId = i
                            End If
                        Next
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                        Dim ix As Integer
                        For i = 0 To selshapefile2.NumShapes - 1
                            If selshapefile2.ShapeSelected(i) Then
                                ix = selshapefile2.CellValue(colId, i)
                                For j = 0 To tablex.DataGridView1.Rows.Count - 1
                                    If tablex.DataGridView1.Rows(j).Cells(colId).Value = ix Then
                                        tablex.DataGridView1.Rows(j).Selected = True
                                    End If
                                Next
                            End If

                        Next

                    Else
                        tablex.DataGridView1.ClearSelection()
                    End If
                    ' The counts come from selshapefile2 and are shown on the neighbour form, not
                    ' on Me.
                    tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " sur " & selshapefile2.NumShapes.ToString & " sélectionné(s)"

                End If

            End If
        Else

            ' This English-language side follows the same precedence rule as the French test, with
            ' "Images_MS" in place of "Images_EM"; "images_EG" is tested with the same spelling.
            If Interfacex = 1 Or nomtable <> "images_EG" And nomtable <> "Images_MS" Or nomtable = "Images_MS" And Interfacex = 2 Then
                Dim newsel As MapWinGIS.Shapefile
                newsel = New MapWinGIS.Shapefile
                newsel = activshapefile
                ' Sorts the active layer ascending on the field at this form's combo index and
                ' uses the returned shapefile for all rows.
                newsel = newsel.Sort(ToolStripComboBox1.SelectedIndex, True)

                If table_vuesel = False Then
                    For col As Integer = 0 To newsel.NumFields - 1

                        If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                        Else
                            If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                            Else
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                            End If
                        End If
                    Next

                    ' Sorted shape k becomes grid row k, with cell J holding field J.
                    For k = 0 To newsel.NumShapes - 1
                        row = dt.NewRow()
                        For J = 0 To newsel.NumFields - 1
                            row(J) = newsel.CellValue(J, k)
                        Next
                        dt.Rows.Add(row)

                    Next
                    DataGridView1.DataSource = dt
                Else
                    For col As Integer = 0 To newsel.NumFields - 1
                        If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                            dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                        Else
                            If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                            Else
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                            End If
                        End If
                    Next
                    ' As on the French side, a selection counts only when codeselect equals
                    ' codeactiv; otherwise the bound table has columns but no rows.
                    If selshapefile.NumSelected > 0 And codeselect = codeactiv Then

                        Dim index As Integer
                        Dim colId As Integer
                        ' The ID position is read from the previously bound grid, so its field
                        ' order must match newsel; without an "ID" column, field 0 is used as the
                        ' ID.
                        For i = 0 To DataGridView1.ColumnCount - 1
                            If DataGridView1.Columns(i).Name = "ID" Then
                                colId = i
                            End If
                        Next

                        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        For k = 0 To newsel.NumShapes - 1
                            ' IDs from the sorted copy index into selshapefile. For example, a row
                            ' with ID 12 is listed only if ShapeSelected(12) is True.
                            index = newsel.CellValue(colId, k)
                            If selshapefile.ShapeSelected(index) Then
                                row = dt.NewRow()
                                For J = 0 To newsel.NumFields - 1
                                    row(J) = newsel.CellValue(J, k)
                                Next
                                dt.Rows.Add(row)
                            End If
                        Next
                        DataGridView1.DataSource = dt

                    Else
                        DataGridView1.ClearSelection()
                        DataGridView1.DataSource = dt
                    End If
                    ' Ends the selected-only view without re-marking rows or touching the status
                    ' label.
                    Exit Sub
                End If

                ' All-rows mode: the active-layer selection is reapplied to the freshly bound,
                ' sorted grid.
                If selshapefile.NumSelected > 0 And codeselect = codeactiv Then

                    Dim colID As Integer
                    For i = 0 To DataGridView1.ColumnCount - 1
                        If DataGridView1.Columns(i).Name = "ID" Then
                            colID = i
                        End If
                    Next
                    DataGridView1.ClearSelection()
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    Dim ix As Integer
                    ' Each selected shape's ID is matched against every grid row, and all rows
                    ' carrying that ID are marked.
                    For i = 0 To selshapefile.NumShapes - 1
                        If selshapefile.ShapeSelected(i) Then
                            ix = selshapefile.CellValue(colID, i)
                            For j = 0 To DataGridView1.Rows.Count - 1
                                If DataGridView1.Rows(j).Cells(colID).Value = ix Then
                                    DataGridView1.Rows(j).Selected = True
                                End If
                            Next
                        End If

                    Next

                    ' English status text, for example "3 out of 120 selected", updated only when
                    ' a matching selection exists.
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " out of " & selshapefile.NumShapes.ToString & " selected"
                Else
                    DataGridView1.ClearSelection()

                End If
            Else
                ' Neighbour case for the English side: the block runs for "Images_MS" and works on
                ' the form stored under cletabsel2 with selshapefile3.
                If nomtable = "Images_MS" Then
                    Dim newsel As MapWinGIS.Shapefile
                    newsel = New MapWinGIS.Shapefile
                    ' Focus moves to the neighbour form before its combo box is read and its grid
                    ' is rebuilt.
                    tablex = tables(cletabsel2)
                    tablex.Focus()
                    newsel = selshapefile3
                    newsel = newsel.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)

                    If table_vuesel = False Then 'mode tous
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next

                        For k = 0 To newsel.NumShapes - 1
                            row = dt.NewRow()
                            For J = 0 To newsel.NumFields - 1
                                row(J) = newsel.CellValue(J, k)
                            Next
                            dt.Rows.Add(row)

                        Next
                        ' The neighbour grid receives every sorted shape; the marking block after
                        ' this If then runs against selshapefile3.
                        tablex.DataGridView1.DataSource = dt
                    Else
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next
                        ' Only a selection in selshapefile3 is checked; no layer code is compared
                        ' on this path.
                        If selshapefile3.NumSelected > 0 Then

                            Dim index As Integer
                            Dim colId As Integer
                            For i = 0 To tablex.DataGridView1.ColumnCount - 1
                                If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                    colId = i
                                End If
                            Next

                            tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            For k = 0 To newsel.NumShapes - 1
                                ' Keeps sorted row k when the shape at the index given by its ID
                                ' is selected in selshapefile3.
                                index = newsel.CellValue(colId, k)
                                If selshapefile3.ShapeSelected(index) Then
                                    row = dt.NewRow()
                                    For J = 0 To newsel.NumFields - 1
                                        row(J) = newsel.CellValue(J, k)
                                    Next
                                    dt.Rows.Add(row)
                                End If
                            Next
                            tablex.DataGridView1.DataSource = dt

                        Else
                            tablex.DataGridView1.ClearSelection()
                            tablex.DataGridView1.DataSource = dt
                        End If
                        Exit Sub
                    End If

                    ' Re-marks rows on tablex after rebinding, because changing the DataSource
                    ' dropped the earlier row selection.
                    If selshapefile3.NumSelected > 0 Then
                        Dim colId As Integer
                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                colId = i
                            End If
                        Next
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                        Dim ix As Integer
                        For i = 0 To selshapefile3.NumShapes - 1
                            If selshapefile3.ShapeSelected(i) Then
                                ix = selshapefile3.CellValue(colId, i)
                                For j = 0 To tablex.DataGridView1.Rows.Count - 1
                                    If tablex.DataGridView1.Rows(j).Cells(colId).Value = ix Then
                                        tablex.DataGridView1.Rows(j).Selected = True
                                    End If
                                Next
                            End If

                        Next

                    Else
                        tablex.DataGridView1.ClearSelection()
                    End If
                    ' Written after either outcome, for example "0 out of 40 selected" when
                    ' nothing is selected.
                    tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " out of " & selshapefile3.NumShapes.ToString & " selected"
                End If

                ' Runs only when the "Images_MS" block above did not, since nomtable cannot equal
                ' both names.
                If nomtable = "images_EG" Then
                    Dim newsel As MapWinGIS.Shapefile
                    newsel = New MapWinGIS.Shapefile
                    ' As on the French side, "images_EG" uses key cletabsel3 with selshapefile2,
                    ' and its sort field comes from that form's combo box.
                    tablex = tables(cletabsel3)
                    tablex.Focus()
                    newsel = selshapefile2
                    newsel = newsel.Sort(tablex.ToolStripComboBox1.SelectedIndex, True)

                    If table_vuesel = False Then 'mode tous
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next

                        For k = 0 To newsel.NumShapes - 1
                            row = dt.NewRow()
                            For J = 0 To newsel.NumFields - 1
                                row(J) = newsel.CellValue(J, k)
                            Next
                            dt.Rows.Add(row)

                        Next
                        tablex.DataGridView1.DataSource = dt
                    Else
                        For col As Integer = 0 To newsel.NumFields - 1
                            If newsel.Field(col).Type = FieldType.INTEGER_FIELD Then
                                dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Int64"))
                            Else
                                If newsel.Field(col).Type = FieldType.DOUBLE_FIELD Then
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.Double"))
                                Else
                                    dt.Columns.Add(newsel.Field(col).Name, System.Type.GetType("System.String"))
                                End If
                            End If
                        Next
                        ' With a selection in selshapefile2, only the selected shapes are listed,
                        ' in ascending order of the chosen field.
                        If selshapefile2.NumSelected > 0 Then

                            Dim index As Integer
                            Dim colId As Integer
                            For i = 0 To tablex.DataGridView1.ColumnCount - 1
                                If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                    colId = i
                                End If
                            Next

                            tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            For k = 0 To newsel.NumShapes - 1
                                ' An ID that does not equal its shape's position in selshapefile2
                                ' ties the row to a different shape's selection state.
                                index = newsel.CellValue(colId, k)
                                If selshapefile2.ShapeSelected(index) Then
                                    row = dt.NewRow()
                                    For J = 0 To newsel.NumFields - 1
                                        row(J) = newsel.CellValue(J, k)
                                    Next
                                    dt.Rows.Add(row)
                                End If
                            Next
                            tablex.DataGridView1.DataSource = dt

                        Else
                            tablex.DataGridView1.ClearSelection()
                            tablex.DataGridView1.DataSource = dt
                        End If
                        Exit Sub
                    End If

                    ' In all-rows mode, each selected shape of selshapefile2 marks every tablex
                    ' row carrying the same ID value.
                    If selshapefile2.NumSelected > 0 Then
                        Dim colId As Integer
                        For i = 0 To tablex.DataGridView1.ColumnCount - 1
                            If tablex.DataGridView1.Columns(i).Name = "ID" Then
                                colId = i
                            End If
                        Next
                        tablex.DataGridView1.ClearSelection()
                        tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                        Dim ix As Integer
                        For i = 0 To selshapefile2.NumShapes - 1
                            If selshapefile2.ShapeSelected(i) Then
                                ix = selshapefile2.CellValue(colId, i)
                                For j = 0 To tablex.DataGridView1.Rows.Count - 1
                                    If tablex.DataGridView1.Rows(j).Cells(colId).Value = ix Then
                                        tablex.DataGridView1.Rows(j).Selected = True
                                    End If
                                Next
                            End If

                        Next

                    Else
                        tablex.DataGridView1.ClearSelection()
                    End If
                    ' The neighbour form's status shows selshapefile2's counts in English, whether
                    ' or not any shape is selected.
                    tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " out of " & selshapefile2.NumShapes.ToString & " selected"
                End If
            End If
        End If

    End Sub

End Class
