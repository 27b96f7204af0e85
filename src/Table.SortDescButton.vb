' Re-sorts a layer's attribute table on the field chosen in ToolStripComboBox1 and reloads a
' DataGridView from the sorted Shapefile, in response to a toolbar button. The window title,
' copied into nomtable, and Interfacex decide the data. Either activshapefile fills this form's
' own grid, or, for images_EG, Images_EM and Images_MS, selshapefile2 or selshapefile3 fills the
' grid of another Table form, fetched from tables into the shared tablex. Each path builds a fresh
' DataTable whose column types follow the field types, and fills it with every shape, or only with
' selected ones when table_vuesel is True. When every shape is listed, the rows of selected shapes
' are highlighted again by matching their ID values, and the status label reports the count.
Partial Public Class Table
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        ' nomtable is a shared field, and it is set first so that all three branch tests below
        ' read the title of the window whose button was clicked.
        nomtable = Me.Text
        ' A new DataTable is made on each click, so columns from an earlier sort are never carried
        ' over; binding it as DataSource replaces the grid's previous table.
        Dim maTable As New DataTable
        ' Me.Text is compared case-sensitively, so "images_EG", "Images_EM" and "Images_MS" must
        ' match the window title exactly. The blocks below this one run only when this test is
        ' false: the title is images_EG, Images_EM or Images_MS, Interfacex is not 1, and it is not
        ' the case of Images_EM or Images_MS with Interfacex = 2.
        If Interfacex = 1 Or (nomtable <> "images_EG" And nomtable <> "Images_EM" And nomtable <> "Images_MS") Or (nomtable = "Images_EM" And Interfacex = 2) Or (nomtable = "Images_MS" And Interfacex = 2) Then


            Dim shapz As New MapWinGIS.Shapefile
            shapz.UseSpatialIndex = True

            shapz = activshapefile
            ' Sorts on the field whose index is the combo box's SelectedIndex, passing False as
            ' the second argument. Everything after this reads only the Shapefile that Sort
            ' returns, so the combo box entries must follow the layer's field order.
            shapz = shapz.Sort(ToolStripComboBox1.SelectedIndex, False)


            ' False means the grid lists every shape and the reselection block further down runs;
            ' True means only selected shapes are listed and the method ends at the Exit Sub
            ' below.
            If table_vuesel = False Then
                ' Column types follow the field type: INTEGER_FIELD gives Int64, DOUBLE_FIELD
                ' gives Double, and any other field type gives String.
                For i As Integer = 0 To shapz.NumFields - 1
                    If shapz.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                        maTable.Columns.Add(shapz.Field(i).Name, Type.GetType("System.Int64"))

                    ElseIf shapz.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                        maTable.Columns.Add(shapz.Field(i).Name, Type.GetType("System.Double"))

                    Else
                        maTable.Columns.Add(shapz.Field(i).Name, Type.GetType("System.String"))

                    End If
                Next

                ' One DataRow per shape in sorted order, holding field j of shape i in column j;
                ' with zero shapes the grid still gets every column but no rows.
                For i As Integer = 0 To shapz.NumShapes - 1
                    Dim row As DataRow = maTable.NewRow
                    For j As Integer = 0 To shapz.NumFields - 1
                        row(j) = shapz.CellValue(j, i)
                    Next
                    maTable.Rows.Add(row)
                Next
                ' The table is bound before the reselection block below, which must search the
                ' rows of this new binding rather than the old ones.
                DataGridView1.DataSource = maTable

            Else

                For i As Integer = 0 To shapz.NumFields - 1
                    If shapz.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                        maTable.Columns.Add(shapz.Field(i).Name, Type.GetType("System.Int64"))

                    ElseIf shapz.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                        maTable.Columns.Add(shapz.Field(i).Name, Type.GetType("System.Double"))

                    Else
                        maTable.Columns.Add(shapz.Field(i).Name, Type.GetType("System.String"))

                    End If
                Next
                ' Rows are filtered only when a selection exists and codeselect equals codeactiv;
                ' otherwise the grid gets the columns with no rows.
                If selshapefile.NumSelected > 0 And codeselect = codeactiv Then
                    Dim iiid As Integer
                    Dim nid As Integer
                    ' Finds the grid column named ID, and iiid stays 0 if there is none. The index
                    ' is taken from the grid, which still shows the previous table here, and is
                    ' then used as a field index into shapz, so grid column order must match field
                    ' order.
                    For i As Integer = 0 To DataGridView1.ColumnCount - 1
                        If DataGridView1.Columns(i).Name = "ID" Then
                            iiid = i
                        End If
                    Next
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    For i As Integer = 0 To shapz.NumShapes - 1
                        ' The ID value is used as a shape index into selshapefile: a row whose ID
                        ' is 17 is kept only if shape 17 of selshapefile is selected.
                        nid = shapz.CellValue(iiid, i)
                        If selshapefile.ShapeSelected(nid) = True Then

                            Dim row As DataRow = maTable.NewRow
                            For j As Integer = 0 To shapz.NumFields - 1
                                row(j) = shapz.CellValue(j, i)
                            Next
                            maTable.Rows.Add(row)

                        End If
                    Next
                    DataGridView1.DataSource = maTable

                Else
                    DataGridView1.ClearSelection()
                    DataGridView1.DataSource = maTable
                End If
                Exit Sub
            End If

            ' Reached only with table_vuesel False, after the grid was rebound with every shape.
            If (selshapefile.NumSelected > 0 And codeselect = codeactiv) Then

                Dim iiid As Integer
                Dim nid As Integer
                For i As Integer = 0 To DataGridView1.ColumnCount - 1
                    If DataGridView1.Columns(i).Name = "ID" Then
                        iiid = i
                    End If
                Next
                ' Clears first, so rows highlighted before the sort do not stay highlighted.
                DataGridView1.ClearSelection()
                DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                ' For each selected shape, reads its ID and selects every grid row whose ID cell
                ' equals it; the nested scan costs selected shapes times grid rows.
                For i As Integer = 0 To selshapefile.NumShapes - 1
                    If selshapefile.ShapeSelected(i) Then

                        nid = selshapefile.CellValue(iiid, i)
                        For j As Integer = 0 To DataGridView1.Rows.Count - 1
                            If DataGridView1.Rows(j).Cells(iiid).Value = nid Then
                                DataGridView1.Rows(j).Selected = True
                            End If
                        Next
                    End If
                Next


                ' With 3 of 40 shapes selected, LN "FR" gives "3 sur 40 sélectionné(s)" and any
                ' other LN gives "3 out of 40 selected"; with no selection the label keeps its old
                ' text.
                If LN = "FR" Then
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString + " sur " + selshapefile.NumShapes.ToString + " sélectionné(s)"
                Else
                    ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString + " out of " + selshapefile.NumShapes.ToString + " selected"
                End If

            Else
                DataGridView1.ClearSelection()
            End If

            Exit Sub
        End If

        ' From here on, every grid, combo box and status label belongs to the tablex form, not to
        ' Me.
        If nomtable = "Images_EM" Or nomtable = "Images_MS" Then
            Dim shapz2 As New MapWinGIS.Shapefile
            ' tablex is a shared field, overwritten here with the form stored in tables under
            ' cletabsel2, which then takes focus.
            tablex = tables.Item(cletabsel2)
            tablex.Focus()
            shapz2 = selshapefile3
            ' The sort field comes from tablex's own combo box, not from the combo box of the form
            ' whose button was clicked.
            shapz2 = shapz2.Sort(tablex.ToolStripComboBox1.SelectedIndex, False)
            If table_vuesel = False Then

                For i As Integer = 0 To shapz2.NumFields - 1
                    If shapz2.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Int64"))
                    ElseIf shapz2.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Double"))
                    Else
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.String"))
                    End If
                Next
                For i As Integer = 0 To shapz2.NumShapes - 1
                    Dim row As DataRow = maTable.NewRow
                    For j As Integer = 0 To shapz2.NumFields - 1
                        row(j) = shapz2.CellValue(j, i)
                    Next
                    maTable.Rows.Add(row)
                Next
                tablex.DataGridView1.DataSource = maTable
            Else


                For i As Integer = 0 To shapz2.NumFields - 1
                    If shapz2.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Int64"))
                    ElseIf shapz2.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Double"))
                    Else
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.String"))
                    End If
                Next
                ' Unlike the first path there is no codeselect test, so any selection in
                ' selshapefile3 filters the rows; as before, each row's ID value is read as a
                ' shape index of selshapefile3.
                If selshapefile3.NumSelected > 0 Then
                    Dim iiid As Integer
                    Dim nid As Integer
                    For i As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns(i).Name = "ID" Then
                            iiid = i
                        End If
                    Next
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    For i As Integer = 0 To shapz2.NumShapes - 1
                        nid = shapz2.CellValue(iiid, i)

                        If selshapefile3.ShapeSelected(nid) = True Then

                            Dim row As DataRow = maTable.NewRow
                            For j As Integer = 0 To shapz2.NumFields - 1
                                row(j) = shapz2.CellValue(j, i)
                            Next
                            maTable.Rows.Add(row)

                        End If
                    Next
                    tablex.DataGridView1.DataSource = maTable
                Else
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.DataSource = maTable
                End If
                ' Ends here, so the reselection below runs only when every shape is listed.
                Exit Sub
            End If


            ' Same matching as the first path: each selected shape's ID selects the equal rows of
            ' tablex's grid.
            If selshapefile3.NumSelected > 0 Then
                Dim iiid As Integer
                Dim nid As Integer
                For i As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                    If tablex.DataGridView1.Columns(i).Name = "ID" Then
                        iiid = i
                    End If
                Next
                tablex.DataGridView1.ClearSelection()
                tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                For i As Integer = 0 To selshapefile3.NumShapes - 1

                    If selshapefile3.ShapeSelected(i) = True Then
                        nid = selshapefile3.CellValue(iiid, i)
                        For j As Integer = 0 To tablex.DataGridView1.Rows.Count - 1
                            If tablex.DataGridView1.Rows(j).Cells(iiid).Value = nid Then
                                tablex.DataGridView1.Rows(j).Selected = True
                            End If
                        Next
                    End If

                Next
            Else
                tablex.DataGridView1.ClearSelection()
            End If
            ' Unlike the first path, the count is written even with nothing selected, giving for
            ' example "0 out of 25 selected".
            If LN = "FR" Then
                tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString + " sur " + selshapefile3.NumShapes.ToString + " sélectionné(s)"
            Else
                tablex.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString + " out of " + selshapefile3.NumShapes.ToString + " selected"
            End If
        End If

        ' nomtable cannot be Images_EM or Images_MS here, so at most one of the two image blocks
        ' runs per click.
        If nomtable = "images_EG" Then
            Dim shapz2 As New MapWinGIS.Shapefile
            ' Same steps as the Images_EM/Images_MS block, but with the form stored under
            ' cletabsel3 and the data of selshapefile2.
            tablex = tables.Item(cletabsel3)
            tablex.Focus()
            shapz2 = selshapefile2
            shapz2 = shapz2.Sort(tablex.ToolStripComboBox1.SelectedIndex, False)
            If table_vuesel = False Then
                For i As Integer = 0 To shapz2.NumFields - 1
                    If shapz2.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Int64"))
                    ElseIf shapz2.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Double"))
                    Else
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.String"))
                    End If
                Next
                For i As Integer = 0 To shapz2.NumShapes - 1
                    Dim row As DataRow = maTable.NewRow
                    For j As Integer = 0 To shapz2.NumFields - 1
                        row(j) = shapz2.CellValue(j, i)
                    Next
                    maTable.Rows.Add(row)
                Next
                tablex.DataGridView1.DataSource = maTable
            Else

                For i As Integer = 0 To shapz2.NumFields - 1
                    If shapz2.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Int64"))
                    ElseIf shapz2.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.Double"))
                    Else
                        maTable.Columns.Add(shapz2.Field(i).Name, Type.GetType("System.String"))
                    End If

                Next
                ' No codeselect test here either; the ID value of each sorted row is read as a
                ' shape index of selshapefile2.
                If selshapefile2.NumSelected > 0 Then
                    Dim iiid As Integer
                    Dim nid As Integer
                    For i As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                        If tablex.DataGridView1.Columns(i).Name = "ID" Then
                            iiid = i
                        End If
                    Next
                    tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    For i As Integer = 0 To shapz2.NumShapes - 1
                        nid = shapz2.CellValue(iiid, i)
                        If selshapefile2.ShapeSelected(nid) = True Then
                            Dim row As DataRow = maTable.NewRow
                            For j As Integer = 0 To shapz2.NumFields - 1
                                row(j) = shapz2.CellValue(j, i)
                            Next
                            maTable.Rows.Add(row)
                        End If
                    Next
                    tablex.DataGridView1.DataSource = maTable
                Else
                    tablex.DataGridView1.ClearSelection()
                    tablex.DataGridView1.DataSource = maTable
                End If
                ' Ends here, so the reselection below runs only when every shape is listed.
                Exit Sub
            End If

            ' Reselects rows of tablex's grid whose ID equals the ID of a selected shape of
            ' selshapefile2.
            If selshapefile2.NumSelected > 0 Then

                Dim iiid As Integer
                Dim nid As Integer
                For i As Integer = 0 To tablex.DataGridView1.ColumnCount - 1
                    If tablex.DataGridView1.Columns(i).Name = "ID" Then
                        iiid = i
                    End If
                Next
                tablex.DataGridView1.ClearSelection()
                tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                For i As Integer = 0 To selshapefile2.NumShapes - 1

                    If selshapefile2.ShapeSelected(i) = True Then
                        nid = selshapefile2.CellValue(iiid, i)
                        For j As Integer = 0 To tablex.DataGridView1.Rows.Count - 1
                            If tablex.DataGridView1.Rows(j).Cells(iiid).Value = nid Then
                                tablex.DataGridView1.Rows(j).Selected = True
                            End If
                        Next
                    End If

                Next
            Else
                tablex.DataGridView1.ClearSelection()
            End If
            ' The count is written whether or not anything is selected.
            If LN = "FR" Then
                tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString + " sur " + selshapefile2.NumShapes.ToString + " sélectionné(s)"
            Else
                tablex.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString + " out of " + selshapefile2.NumShapes.ToString + " selected"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Has no body, so clicking the main part of ToolStripSplitButton2 runs no code here.
    ''' </summary>
    Private Sub ToolStripSplitButton2_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton2.ButtonClick

    End Sub

End Class
