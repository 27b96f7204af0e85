' Switches the attribute-table forms between browsing and editing, and copies edited grid rows
' back into the shapefile behind the table when editing ends. One button handler drives it, and
' the button's Checked state decides which way it goes. Entering edit mode locks down every form
' in the shared tables collection. Leaving it restores them and writes the grid into
' selshapefile3, selshapefile2 or activshapefile, chosen from the form caption and Interfacex. On
' entry, if the grid has selected rows, the grids are rebuilt to show only the selected shapes,
' with column types taken from each field's type. The handler relies on shared state (tables,
' table_vuesel, editmode, Interfacex, cletabsel2, cletabsel3) and calls layactif and tabact before
' it reads tabactif and lay.
Imports MapWinGIS
Imports System.Data
Imports System.Data.OleDb
Imports MapWinGeoProc

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The branch depends on the button's Checked state when the handler starts: False enters edit
    ''' mode and True leaves it. Every path through the leaving branch ends in Exit Sub, so the
    ''' selection code at the end runs only after entering.
    ''' </summary>
    Private Sub ToolStripButton5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        Dim i As Integer
        Dim item, cle As String

        Call layactif()
        Call tabact()
        ' The tables collection is keyed by the active table index followed by the layer index,
        ' joined as text; for example, tabactif 2 and lay 5 give the key "25".
        cle = tabactif.ToString & lay.ToString
        ' The two image tables are looked up by their own stored keys instead. Only the
        ' "Images_EM" test also requires Interfacex to be 3.
        If nom = "Images_EM" And Interfacex = 3 Then
            cle = cletabsel2
        End If
        If nom = "images_EG" Then
            cle = cletabsel3
        End If

        tablex = tables(cle)

        If ToolStripButton5.Checked = False Then
            ' Entering edit mode disables the main form. On every table form, not just this one,
            ' the tool and menu controls are switched off and the edit button is shown checked.
            ' The collection is 1-based, so the loop runs from 1 to Count.
            Principal.Enabled = False
            editmode = True
            For i = 1 To tables.Count
                tablex = tables(i)
                tablex.ToolStripButton5.Enabled = False
                tablex.ToolStripButton5.Checked = True
                tablex.MenuStrip1.Enabled = False
                tablex.EditionToolStripMenuItem.Enabled = False
                tablex.ToolStripButton1.Enabled = False
                tablex.ToolStripButton2.Enabled = False
                tablex.ToolStripButton3.Enabled = False
                tablex.ToolStripButton4.Enabled = False
                tablex.ToolStripButton6.Enabled = False
                tablex.ToolStripButton10.Enabled = False
                tablex.ToolStripLabel1.Enabled = False
                tablex.ToolStripComboBox1.Enabled = False
                tablex.ToolStripButton8.Enabled = False
                tablex.ToolStripButton9.Enabled = False
                tablex.ToolStripLabel2.Enabled = False
                tablex.ToolStripLabel3.Enabled = False


            Next

            ' Only this form's edit button is enabled again, with the red image marking it as the
            ' table being edited. ToolStripButton7 is enabled here, and it is switched off again
            ' on every form when editing ends.
            ToolStripButton5.Image = My.Resources.edit_rouge
            ToolStripButton5.Enabled = True
            ToolStripButton5.Checked = True
            ToolStripButton7.Image = My.Resources.edit_rouge_cercle
            ToolStripButton7.Enabled = True


        Else
            ' Leaving edit mode first restores the state of every table form, and only then writes
            ' the data back.
            Principal.Enabled = True
            editmode = False
            clicdown = True
            modetable = 2

            For i = 1 To tables.Count
                tablex = tables(i)
                ' Setting the grids back to EditProgrammatically means cells can no longer be
                ' typed into once editing is over.
                tablex.DataGridView1.EditMode = DataGridViewEditMode.EditProgrammatically
                tablex.ToolStripButton5.Image = My.Resources.edit
                tablex.ToolStripButton5.Enabled = True
                tablex.ToolStripButton5.Checked = False
                tablex.ToolStripButton7.Enabled = False
                ' This stays in force until the loop ends. Any runtime error in between is passed
                ' over and the next statement runs.
                On Error Resume Next
                ' Setting CurrentCell to Nothing ends any cell edit in progress and leaves the
                ' grid with no current cell.
                tablex.DataGridView1.CurrentCell = Nothing
                tablex.MenuStrip1.Enabled = True
                tablex.EditionToolStripMenuItem.Enabled = True
                tablex.EditionToolStripMenuItem.Enabled = True
                tablex.ToolStripButton1.Enabled = True

                ' While a selection view is showing (table_vuesel True), ToolStripButton2 stays
                ' disabled.
                If table_vuesel = True Then
                    tablex.ToolStripButton2.Enabled = False
                Else
                    tablex.ToolStripButton2.Enabled = True
                End If
                tablex.ToolStripButton3.Enabled = True
                tablex.ToolStripButton4.Enabled = True
                tablex.ToolStripButton6.Enabled = True
                tablex.ToolStripButton10.Enabled = True
                tablex.ToolStripLabel1.Enabled = True
                tablex.ToolStripComboBox1.Enabled = True
                tablex.ToolStripButton8.Enabled = True
                tablex.ToolStripButton9.Enabled = True
                tablex.ToolStripLabel2.Enabled = True
                tablex.ToolStripLabel3.Enabled = True

                ' In a selection view, every row is drawn in white on blue, because all shown rows
                ' are selected shapes. Otherwise, only selected rows are blue.
                If table_vuesel = True Then
                    tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                    tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                    tablex.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
                    tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.White
                Else
                    tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                    tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                    tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
                    tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

                End If

            Next


            ' Turns the error handler off again, so errors during the write-back below are raised
            ' normally.
            On Error GoTo 0
            ' The form caption picks the target. With Interfacex 3, the two image tables jump
            ' straight to lb1 using their stored keys and skip the lookup by active table and
            ' layer.
            nomtable = Me.Text
            If Interfacex = 3 Then

                If nomtable = "Images_EM" Then
                    tablex = tables(cletabsel2)
                    tablex.Focus()
                    GoTo lb1
                End If
                If nomtable = "images_EG" Then
                    tablex = tables(cletabsel3)
                    tablex.Focus()
                    GoTo lb1
                End If
            End If

            Call layactif()
            Call tabact()

            cle = tabactif.ToString & lay.ToString
            tablex = tables(cle)
lb1:

            If nomtable = "Images_EM" And Interfacex = 3 Then

                ' If a selection view is showing but the grid is empty, there is nothing to write
                ' back. The handler leaves early and skips the closing lines that uncheck the edit
                ' button.
                If tablex.DataGridView1.Rows.Count = 0 And table_vuesel = True Then
                    Exit Sub
                End If

                ' The shapefile is put into shape and table editing before any EditCellValue call,
                ' and editing is stopped only after all rows are written.
                selshapefile3.StartEditingShapes(True)
                selshapefile3.StartEditingTable()
                ' The column object is taken from this form's grid, and the grid of tablex is
                ' sorted ascending on it.
                Dim column As DataGridViewColumn = DataGridView1.Columns(0)
                Dim directionx As System.ComponentModel.ListSortDirection
                directionx = ComponentModel.ListSortDirection.Ascending

                tablex.DataGridView1.Sort(column, directionx)

                tablex.DataGridView1.Refresh()
                ' With no selected rows and no selection view, the grid is treated as the whole
                ' table: row j is written into shape j by position, so the row order at this point
                ' decides which shape gets which row. The grid needs at least NumShapes rows and
                ' NumFields columns, and every cell needs a Value for ToString to work.
                If tablex.DataGridView1.SelectedRows.Count = 0 And table_vuesel = False Then


                    For j = 0 To selshapefile3.NumShapes - 1
                        For k = 0 To selshapefile3.NumFields - 1
                            item = tablex.DataGridView1.Rows(j).Cells(k).Value.ToString
                            selshapefile3.EditCellValue(k, j, item)
                        Next
                    Next

                Else
                    ' Otherwise, each row is matched to shapes by the value in field 0, converted
                    ' to Double, using a linear search over all shapes. For example, a row whose
                    ' first cell is 17 overwrites every field of each shape whose field 0 equals
                    ' 17. A row with no match changes nothing. The work grows with rows times
                    ' shapes.
                    For j = 0 To tablex.DataGridView1.Rows.Count - 1
                        Dim valuref As Double = CDbl(tablex.DataGridView1.Rows(j).Cells(0).Value)
                        For m = 0 To selshapefile3.NumShapes - 1

                            If selshapefile3.CellValue(0, m) = valuref Then
                                For k = 0 To selshapefile3.NumFields - 1
                                    item = tablex.DataGridView1.Rows(j).Cells(k).Value.ToString
                                    selshapefile3.EditCellValue(k, m, item)

                                Next
                            End If

                        Next
                    Next
                End If

                selshapefile3.StopEditingTable()
                selshapefile3.StopEditingShapes(True, True)

            ElseIf nomtable = "images_EG" And Interfacex = 3 Then
                If tablex.DataGridView1.Rows.Count = 0 And table_vuesel = True Then
                    Exit Sub
                End If
                selshapefile2.StartEditingShapes()
                selshapefile2.StartEditingTable()
                Dim column As DataGridViewColumn = DataGridView1.Columns(0)
                Dim directionx As System.ComponentModel.ListSortDirection
                directionx = ComponentModel.ListSortDirection.Ascending

                tablex.DataGridView1.Sort(column, directionx)

                tablex.DataGridView1.Refresh()
                If tablex.DataGridView1.SelectedRows.Count = 0 And table_vuesel = False Then
                    For j = 0 To selshapefile2.NumShapes - 1
                        For k = 0 To selshapefile2.NumFields - 1
                            item = tablex.DataGridView1.Rows(j).Cells(k).Value.ToString
                            selshapefile2.EditCellValue(k, j, item)
                        Next
                    Next

                Else
                    For j = 0 To tablex.DataGridView1.Rows.Count - 1
                        ' Here the key is converted to Integer instead of Double, so a fractional
                        ' first cell is rounded before the comparison; for example, 2.6 becomes 3.
                        Dim valuref As Integer = tablex.DataGridView1.Rows(j).Cells(0).Value
                        For m = 0 To selshapefile2.NumShapes - 1

                            If selshapefile2.CellValue(0, m) = valuref Then
                                For k = 0 To selshapefile2.NumFields - 1
                                    item = tablex.DataGridView1.Rows(j).Cells(k).Value.ToString
                                    selshapefile2.EditCellValue(k, m, item)

                                Next
                            End If

                        Next
                    Next
                End If

                selshapefile2.StopEditingShapes(True, True)
                selshapefile2.StopEditingTable()

            Else
                If tablex.DataGridView1.Rows.Count = 0 And table_vuesel = True Then
                    Exit Sub
                End If
                activshapefile.UseSpatialIndex = True
                activshapefile.StartEditingShapes()
                activshapefile.StartEditingTable()

                Dim column As DataGridViewColumn = DataGridView1.Columns(0)
                Dim directionx As System.ComponentModel.ListSortDirection
                directionx = ComponentModel.ListSortDirection.Ascending

                tablex.DataGridView1.Sort(column, directionx)

                tablex.DataGridView1.Refresh()
                If tablex.DataGridView1.SelectedRows.Count = 0 And table_vuesel = False Then


                    For j = 0 To activshapefile.NumShapes - 1
                        For k = 0 To activshapefile.NumFields - 1
                            item = tablex.DataGridView1.Rows(j).Cells(k).Value.ToString
                            activshapefile.EditCellValue(k, j, item)
                        Next
                    Next

                Else
                    For j = 0 To tablex.DataGridView1.Rows.Count - 1
                        Dim valuref As Double = CDbl(tablex.DataGridView1.Rows(j).Cells(0).Value)
                        For m = 0 To activshapefile.NumShapes - 1

                            If activshapefile.CellValue(0, m) = valuref Then
                                For k = 0 To activshapefile.NumFields - 1
                                    item = tablex.DataGridView1.Rows(j).Cells(k).Value.ToString
                                    activshapefile.EditCellValue(k, m, item)

                                Next
                            End If

                        Next
                    Next
                End If

                activshapefile.StopEditingShapes(True, True)
                activshapefile.StopEditingTable()

            End If

            ' Back to browsing: this form's edit button is enabled and shown unchecked.
            ToolStripButton5.Enabled = True
            ToolStripButton5.Checked = False
            Exit Sub
        End If


        ' This block is also reached right after editing is switched on, because that branch does
        ' not exit. The loops above move tablex through every form, so it is set back to the form
        ' looked up by cle.
        tablex = tables(cle)
        ' When rows are selected on entering edit mode, the grids are rebound to tables that hold
        ' only the shapes whose ShapeSelected is True. table_vuesel then records that a selection
        ' view is showing.
        If tablex.DataGridView1.SelectedRows.Count > 0 Then
            table_vuesel = True
            nomtable = Me.Text
            ToolStripButton2.Checked = True
            ToolStripButton3.Checked = False

            Call layactif()
            Call tabact()

            Dim ligne As DataRow
            ' Each DataTable gets one column per shapefile field, in field order, so that ligne(w)
            ' lines up with CellValue(w, i). Integer fields become Int64, double fields become
            ' Double, and every other type becomes String.
            Dim table1 As DataTable = New DataTable
            Dim table2 As DataTable = New DataTable
            Dim table3 As DataTable = New DataTable
            Dim shpx As New MapWinGIS.Shapefile

            ' For the image tables, both grids are rebuilt together: the grid keyed by cletabsel3
            ' from selshapefile2, and the grid keyed by cletabsel2 from selshapefile3. This is the
            ' same pairing the write-back above uses.
            If (nomtable = "images_EG" Or nomtable = "Images_EM") And Interfacex = 3 Then
                tablex = tables(cletabsel3)

                tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                For f = 0 To selshapefile2.NumFields - 1
                    If selshapefile2.Field(f).Type = MapWinGIS.FieldType.INTEGER_FIELD Then

                        table2.Columns.Add(selshapefile2.Field(f).Name, System.Type.GetType("System.Int64"))
                    ElseIf selshapefile2.Field(f).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then


                        table2.Columns.Add(selshapefile2.Field(f).Name, System.Type.GetType("System.Double"))
                    Else
                        table2.Columns.Add(selshapefile2.Field(f).Name, System.Type.GetType("System.String"))


                    End If
                Next f

                For i = 0 To selshapefile2.NumShapes - 1
                    If selshapefile2.ShapeSelected(i) = True Then
                        ligne = table2.NewRow()


                        For w = 0 To selshapefile2.NumFields - 1
                            ligne(w) = selshapefile2.CellValue(w, i)


                        Next
                        table2.Rows.Add(ligne)
                    End If
                Next

                tablex.DataGridView1.DataSource = table2

                tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                tablex.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
                tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.White


                ' SelectAll marks every shown row as selected; together with the blue default
                ' style, the whole selection view appears selected.
                tablex.DataGridView1.SelectAll()
                tablex.ToolStripButton2.Checked = True
                tablex.ToolStripButton3.Checked = False

                table_vuesel = True
                tablex = tables(cletabsel2)

                tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                For f = 0 To selshapefile3.NumFields - 1

                    If selshapefile3.Field(f).Type = MapWinGIS.FieldType.INTEGER_FIELD Then

                        table3.Columns.Add(selshapefile3.Field(f).Name, System.Type.GetType("System.Int64"))
                    ElseIf selshapefile3.Field(f).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then


                        table3.Columns.Add(selshapefile3.Field(f).Name, System.Type.GetType("System.Double"))
                    Else
                        table3.Columns.Add(selshapefile3.Field(f).Name, System.Type.GetType("System.String"))

                    End If
                Next


                For i = 0 To selshapefile3.NumShapes - 1
                    If selshapefile3.ShapeSelected(i) = True Then
                        ligne = table3.NewRow()
                        For w = 0 To selshapefile3.NumFields - 1

                            ligne(w) = selshapefile3.CellValue(w, i)

                        Next
                        table3.Rows.Add(ligne)
                    End If
                Next

                tablex.DataGridView1.DataSource = table3
                tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                tablex.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
                tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.White


                tablex.DataGridView1.SelectAll()
                tablex.ToolStripButton2.Checked = True
                tablex.ToolStripButton3.Checked = False

                table_vuesel = True
            Else
                ' Other tables are rebuilt from selshapefile into the grid of tablex, which still
                ' holds the form found by cle at the start. cle is not recomputed after the second
                ' calls to layactif and tabact.
                For f As Int64 = 0 To selshapefile.NumFields - 1

                    If selshapefile.Field(f).Type = MapWinGIS.FieldType.INTEGER_FIELD Then

                        table1.Columns.Add(selshapefile.Field(f).Name, System.Type.GetType("System.Int64"))
                    ElseIf selshapefile.Field(f).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then


                        table1.Columns.Add(selshapefile.Field(f).Name, System.Type.GetType("System.Double"))
                    Else
                        table1.Columns.Add(selshapefile.Field(f).Name, System.Type.GetType("System.String"))

                    End If
                Next

                ' When shapes is Nothing, the grid is bound to a table that has columns but no
                ' rows, and the handler leaves before MultiSelect is set.
                If shapes Is Nothing Then

                    tablex.DataGridView1.DataSource = table1
                    Exit Sub

                End If

                For i = 0 To selshapefile.NumShapes - 1

                    If selshapefile.ShapeSelected(i) = True Then

                        ligne = table1.NewRow()
                        For w = 0 To selshapefile.NumFields - 1
                            ligne(w) = selshapefile.CellValue(w, i)

                        Next
                        table1.Rows.Add(ligne)
                    End If
                Next


                tablex.DataGridView1.DataSource = table1

                tablex.DataGridView1.SelectAll()

            End If
            ' MultiSelect is set only on the grid that tablex holds last; in the image branch that
            ' is the grid keyed by cletabsel2.
            tablex.DataGridView1.MultiSelect = True

            Exit Sub
        ElseIf table_vuesel = False Then

            ' With no selected rows and no selection view, every grid uses black on white for both
            ' normal and selected cells, so selected rows look like all the others. If
            ' table_vuesel is already True and nothing is selected, neither branch runs.
            For i = 1 To tables.Count

                tablex = tables(i)
                tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.White
                tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black
                tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
                tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            Next

        End If

    End Sub


End Class
