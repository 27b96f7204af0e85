' Lets the user reorder the attribute fields of a shapefile layer one step at a time. On load,
' ListBox1 is filled with the shapefile's field names. Button4 moves the selected field one place
' later, and Button3 moves it one place earlier. Each move reorders the list, then rewrites the
' attribute table: it clones the field, buffers its values, deletes the field, reinserts it at the
' new index and saves the file. The attribute grid form kept in `tables` is then rebuilt, shape
' selections are reapplied to its rows, and its first column is frozen and highlighted; the shared
' values nomtable, Interfacex, tabactif and lay decide which shapefile and which form are used.
Imports MapWinGIS
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing


''' <summary>
''' The form holds no fields of its own beyond its controls; every layer, key and selection it works
''' on comes from variables shared with the rest of the program.
''' </summary>
Public Class Réorganiserchamps
    ''' <summary>
    ''' Closes the form with no further action; each move has already been saved to disk by the time
    ''' this runs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the field names in table order, so a list index equals the field index that the move
    ''' buttons pass to the shapefile.
    ''' </summary>
    Private Sub Réorganiserchamps_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Making Contrôle the owner keeps this form above it and minimizes and closes it together
        ' with that form.
        Me.Owner = Contrôle
        ' Placeholder shapefile; it is replaced only when one of the Interfacex and tabactif
        ' combinations below matches.
        Dim shpfile As New Shapefile

        ' The two image layers take their fields from selshapefile3 and selshapefile2 rather than
        ' from a map; both move buttons use the same pairing, so the list and the edited file
        ' describe the same table.
        If nomtable = "Images_EM" And Interfacex = 3 Then
            With selshapefile3
                For i As Long = 0 To .NumFields - 1

                    ListBox1.Items.Add(selshapefile3.Field(i).Name)

                Next
            End With
        ElseIf nomtable = "images_EG" And Interfacex = 3 Then
            ' The EG image layer is read from selshapefile2, again only when Interfacex is 3.
            With selshapefile2
                For i As Long = 0 To .NumFields - 1

                    ListBox1.Items.Add(selshapefile2.Field(i).Name)

                Next
            End With
        Else

            ' Interfacex limits which map tabs are read: with 3, tabactif 0 to 2 selects AxMap1 to
            ' AxMap3.
            If Interfacex = 3 Then
                If tabactif = 0 Then
                    ' GetObject(lay) returns the layer object for handle lay on the chosen map,
                    ' used here as a Shapefile.
                    shpfile = Principal.AxMap1.GetObject(lay)
                End If
                If tabactif = 1 Then
                    shpfile = Principal.AxMap2.GetObject(lay)
                End If
                If tabactif = 2 Then
                    shpfile = Principal.AxMap3.GetObject(lay)
                End If
            End If
            ' With Interfacex 2, only tabs 0 and 1 are read.
            If Interfacex = 2 Then
                If tabactif = 0 Then
                    shpfile = Principal.AxMap1.GetObject(lay)
                End If
                If tabactif = 1 Then
                    shpfile = Principal.AxMap2.GetObject(lay)
                End If
            End If
            ' With Interfacex 1, only tab 0 is read.
            If Interfacex = 1 Then
                If tabactif = 0 Then
                    shpfile = Principal.AxMap1.GetObject(lay)
                End If
            End If

            With shpfile
                For i As Long = 0 To .NumFields - 1

                    ListBox1.Items.Add(shpfile.Field(i).Name)

                Next
            End With
            '--------------------------------------------------------------------
        End If
        ' Selects the first field so the move buttons start with a selection.
        ListBox1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Moves the selected field one position later. Example: with fields ID, A, B and A selected
    ''' (index 1), the list becomes ID, B, A. Field 1 is removed from the table and reinserted at
    ''' index 2, and its values are written back into column 2.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' nbr holds the moved field's old index; i, j and k are loop counters shared by the table
        ' rebuild and the selection restore.
        Dim nbr, i, j, k As Integer
        Dim anomaluePK As Object
        Dim tabl As New DataTable
        Dim mrow As DataRow

        ' A field named ID is refused by this button; Button3 guards the start of the list by
        ' index instead.
        If ListBox1.SelectedItem = "ID" Then
            MsgBox("Le champ ID ne peut être déplacé.")
            Exit Sub
        End If

        ' The last field has no later position, so selecting it does nothing.
        If ListBox1.SelectedIndex <> ListBox1.Items.Count - 1 Then
            nbr = ListBox1.SelectedIndex
            anomaluePK = ListBox1.SelectedItem

            ' The list is reordered first so it mirrors the field order the table will have after
            ' the edit.
            ListBox1.Items.RemoveAt(nbr)
            ListBox1.Items.Insert(nbr + 1, anomaluePK)
            ListBox1.SelectedIndex = nbr + 1

            Dim tabactiflay As String = ""
            ' Key of the attribute form for an ordinary layer: the tab index followed by the layer
            ' handle, e.g. tab 1 and layer 4 give "14".
            tabactiflay = tabactif.ToString + lay.ToString

            If nomtable = "Images_EM" And Interfacex = 3 Then

                ' Deleting and inserting fields needs the table in edit mode.
                selshapefile3.StartEditingTable()
                selshapefile3.StopEditingShapes()

                ' Declared with upper bound NumShapes, one slot more than needed; only indices 0
                ' to NumShapes-1 are filled and read.
                Dim bufferarr(selshapefile3.NumShapes) As Object
                Dim anomalieType As Field
                ' The clone keeps the field's definition (name, type, width) after the original is
                ' deleted.
                anomalieType = selshapefile3.Field(nbr).Clone
                ' Values are copied out before the delete, because deleting the field discards
                ' them.
                For r As Integer = 0 To selshapefile3.NumShapes - 1
                    bufferarr(r) = selshapefile3.CellValue(nbr, r)
                Next


                ' After the delete, every later field shifts down by one, so inserting at nbr+1
                ' places the field just after the one that took its old slot.
                selshapefile3.Table.EditDeleteField(nbr)
                selshapefile3.Table.EditInsertField(anomalieType, nbr + 1)

                ' The reinserted field starts empty; this puts each shape's value into the field's
                ' new column.
                For r As Integer = 0 To selshapefile3.NumShapes - 1
                    selshapefile3.EditCellValue(nbr + 1, r, bufferarr(r))
                Next

                ' Ends editing and writes the new field order to disk, so the change persists
                ' after the form closes.
                selshapefile3.StopEditingTable()
                selshapefile3.StopEditingShapes()
                selshapefile3.Save()

                ' The EM image layer's attribute form is fetched by the key cletabsel2.
                tablex = tables.Item(cletabsel2)
                tablex.ToolStripComboBox1.Items.Clear()
                ' Unbinding first lets the grid drop its old columns before a table with the new
                ' column order is bound.
                tablex.DataGridView1.DataSource = Nothing

                With selshapefile3
                    For i = 0 To .NumFields - 1

                        ' Integer fields map to Int64, double fields to Double and every other
                        ' type to String, so numeric columns hold numbers rather than text.
                        If .Field(i).Type = FieldType.INTEGER_FIELD Then
                            tabl.Columns.Add(.Field(i).Name, GetType(Int64))
                        Else
                            If .Field(i).Type = FieldType.DOUBLE_FIELD Then
                                tabl.Columns.Add(.Field(i).Name, GetType(Double))
                            Else
                                tabl.Columns.Add(.Field(i).Name, GetType(String))
                            End If
                        End If
                        tablex.ToolStripComboBox1.Items.Add(.Field(i).Name)
                    Next
                    ' The combobox gets the field names in the new order; selecting index 0
                    ' expects at least one field.
                    tablex.ToolStripComboBox1.SelectedIndex = 0

                    ' One row per shape in shape order, so grid row k stands for shape k; the
                    ' selection restore below relies on this.
                    For j = 0 To .NumShapes - 1
                        mrow = tabl.NewRow
                        For k = 0 To .NumFields - 1
                            mrow.Item(k) = .CellValue(k, j)
                        Next
                        tabl.Rows.Add(mrow)
                    Next
                End With

                tablex.Focus()
                tablex.DataGridView1.RowHeadersVisible = True
                tablex.DataGridView1.DataSource = tabl
                tablex.Show()
                ' Removes the grid's default selection after binding, so only shapes selected on
                ' the layer end up highlighted.
                tablex.DataGridView1.ClearSelection()
                tablex.Update()
                'remet les sélections sans endommagement.---------------
                For k = 0 To selshapefile3.NumShapes - 1
                    ' Row k mirrors shape k, so each selected shape's row is selected again.
                    If selshapefile3.ShapeSelected(k) Then
                        tablex.DataGridView1.Rows.Item(k).Selected = True
                    End If
                Next
            ElseIf nomtable = "images_EG" And Interfacex = 3 Then
                ' Same sequence for the EG image layer, with selshapefile2 and the form keyed by
                ' cletabsel3.
                selshapefile2.StartEditingTable()
                selshapefile2.StopEditingShapes()

                Dim bufferarr(selshapefile2.NumShapes) As Object
                Dim anomalieType As Field
                anomalieType = selshapefile2.Field(nbr).Clone
                For r As Integer = 0 To selshapefile2.NumShapes - 1
                    bufferarr(r) = selshapefile2.CellValue(nbr, r)
                Next


                selshapefile2.Table.EditDeleteField(nbr)
                selshapefile2.Table.EditInsertField(anomalieType, nbr + 1)

                For r As Integer = 0 To selshapefile2.NumShapes - 1
                    selshapefile2.EditCellValue(nbr + 1, r, bufferarr(r))
                Next

                selshapefile2.StopEditingTable()
                selshapefile2.StopEditingShapes()
                selshapefile2.Save()

                ' The EG layer's form is keyed by cletabsel3, not cletabsel2.
                tablex = tables.Item(cletabsel3)
                tablex.ToolStripComboBox1.Items.Clear()
                tablex.DataGridView1.DataSource = Nothing

                With selshapefile2
                    For i = 0 To .NumFields - 1

                        If .Field(i).Type = FieldType.INTEGER_FIELD Then
                            tabl.Columns.Add(.Field(i).Name, GetType(Int64))
                        Else
                            If .Field(i).Type = FieldType.DOUBLE_FIELD Then
                                tabl.Columns.Add(.Field(i).Name, GetType(Double))
                            Else
                                tabl.Columns.Add(.Field(i).Name, GetType(String))
                            End If
                        End If
                        tablex.ToolStripComboBox1.Items.Add(.Field(i).Name)
                    Next
                    tablex.ToolStripComboBox1.SelectedIndex = 0

                    For j = 0 To .NumShapes - 1
                        mrow = tabl.NewRow
                        For k = 0 To .NumFields - 1
                            mrow.Item(k) = .CellValue(k, j)
                        Next
                        tabl.Rows.Add(mrow)
                    Next
                End With

                tablex.Focus()
                tablex.DataGridView1.RowHeadersVisible = True
                tablex.DataGridView1.DataSource = tabl
                tablex.Show()
                tablex.DataGridView1.ClearSelection()
                tablex.Update()
                'remet les sélections sans endommagement.---------------
                For k = 0 To selshapefile2.NumShapes - 1
                    If selshapefile2.ShapeSelected(k) Then
                        tablex.DataGridView1.Rows.Item(k).Selected = True
                    End If
                Next
            Else
                ' Any other layer is edited through activshapefile, and its form is keyed by
                ' tabactiflay.
                activshapefile.StartEditingTable()
                activshapefile.StopEditingShapes()

                Dim bufferarr(activshapefile.NumShapes) As Object
                Dim anomalieType As Field
                anomalieType = activshapefile.Field(nbr).Clone
                For r As Integer = 0 To activshapefile.NumShapes - 1
                    bufferarr(r) = activshapefile.CellValue(nbr, r)
                Next


                activshapefile.Table.EditDeleteField(nbr)
                activshapefile.Table.EditInsertField(anomalieType, nbr + 1)

                For r As Integer = 0 To activshapefile.NumShapes - 1
                    activshapefile.EditCellValue(nbr + 1, r, bufferarr(r))
                Next

                activshapefile.StopEditingTable()
                activshapefile.StopEditingShapes()
                activshapefile.Save()

                ' Fetches the form for the current tab and layer, built from the key composed
                ' above.
                tablex = tables.Item(tabactiflay)
                tablex.ToolStripComboBox1.Items.Clear()
                tablex.DataGridView1.DataSource = Nothing

                With activshapefile
                    For i = 0 To .NumFields - 1

                        If .Field(i).Type = FieldType.INTEGER_FIELD Then
                            tabl.Columns.Add(.Field(i).Name, GetType(Int64))
                        Else
                            If .Field(i).Type = FieldType.DOUBLE_FIELD Then
                                tabl.Columns.Add(.Field(i).Name, GetType(Double))
                            Else
                                tabl.Columns.Add(.Field(i).Name, GetType(String))
                            End If
                        End If
                        tablex.ToolStripComboBox1.Items.Add(.Field(i).Name)
                    Next
                    tablex.ToolStripComboBox1.SelectedIndex = 0

                    For j = 0 To .NumShapes - 1
                        mrow = tabl.NewRow
                        For k = 0 To .NumFields - 1
                            mrow.Item(k) = .CellValue(k, j)
                        Next
                        tabl.Rows.Add(mrow)
                    Next
                End With

                tablex = tables.Item(tabactiflay)
                tablex.Focus()
                tablex.DataGridView1.RowHeadersVisible = True
                tablex.DataGridView1.DataSource = tabl
                tablex.Show()
                tablex.DataGridView1.ClearSelection()
                tablex.Update()
                'remet les sélections sans endommagement.---------------
                If shapes IsNot Nothing Then
                    If tabactiflay = cletabsel Then 'selected layer


                        ' A selected layer with no shapes is skipped.
                        If selshapefile.NumShapes > 0 Then
                            For k = 0 To shapes.Length - 1
                                ' Each entry of shapes is a shape index and is used directly as
                                ' the grid row index.
                                Dim i1 As Integer = shapes(k)
                                If selshapefile.ShapeSelected(i1) Then
                                    tablex.DataGridView1.Rows.Item(i1).Selected = True
                                End If
                            Next
                        End If
                    End If

                End If

            End If
            ' Scrolls so field nbr, which now holds the former neighbour, is the first visible
            ' column, with the moved field right beside it.
            tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = nbr
            ' The first column is highlighted and frozen so it stays in view while scrolling
            ' sideways.
            tablex.DataGridView1.Columns(0).HeaderCell.Style.BackColor = Color.Orchid
            tablex.DataGridView1.Columns(0).Frozen = True
            ' Programmatic sort mode stops header clicks from sorting the rows, which keeps row k
            ' aligned with shape k.
            For Each c As DataGridViewColumn In tablex.DataGridView1.Columns
                c.SortMode = DataGridViewColumnSortMode.Programmatic
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected field one position earlier. Example: with ID, A, B and B selected (index
    ''' 2), the list becomes ID, B, A; field 2 is removed, reinserted at index 1, and its values go
    ''' into column 1.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim nbr, i, j, k As Integer
        Dim anomaluePK As Object
        Dim tabl As New DataTable
        Dim mrow As DataRow

        ' Only indices above 1 are accepted, so the field at index 0 never changes and the field
        ' at index 1 cannot move up into its place.
        If ListBox1.SelectedIndex > 1 Then
            nbr = ListBox1.SelectedIndex
            anomaluePK = ListBox1.SelectedItem

            ' The list is reordered first, then the file, in the same order as Button4.
            ListBox1.Items.RemoveAt(nbr)
            ListBox1.Items.Insert(nbr - 1, anomaluePK)
            ListBox1.SelectedIndex = nbr - 1

            Dim tabactiflay As String = ""
            ' Same form key as in Button4: tab index followed by layer handle.
            tabactiflay = tabactif.ToString + lay.ToString

            If nomtable = "Images_EM" And Interfacex = 3 Then


                ' Same steps as Button4 for the EM image layer, with the target index nbr-1.
                selshapefile3.StartEditingTable()
                selshapefile3.StopEditingShapes()

                Dim bufferarr(selshapefile3.NumShapes) As Object
                Dim anomalieType As Field
                anomalieType = selshapefile3.Field(nbr).Clone
                For r As Integer = 0 To selshapefile3.NumShapes - 1
                    bufferarr(r) = selshapefile3.CellValue(nbr, r)
                Next


                ' Removing field nbr does not shift the fields before it, so nbr-1 is still the
                ' slot of the preceding field, and inserting there puts the moved field in front
                ' of it.
                selshapefile3.Table.EditDeleteField(nbr)
                selshapefile3.Table.EditInsertField(anomalieType, nbr - 1)

                ' Values go back into column nbr-1, where the moved field now sits.
                For r As Integer = 0 To selshapefile3.NumShapes - 1
                    selshapefile3.EditCellValue(nbr - 1, r, bufferarr(r))
                Next

                selshapefile3.StopEditingTable()
                selshapefile3.StopEditingShapes()
                ' Saves the new order at once, as Button4 does.
                selshapefile3.Save()

                tablex = tables.Item(cletabsel2)
                tablex.ToolStripComboBox1.Items.Clear()
                tablex.DataGridView1.DataSource = Nothing

                With selshapefile3
                    For i = 0 To .NumFields - 1

                        If .Field(i).Type = FieldType.INTEGER_FIELD Then
                            tabl.Columns.Add(.Field(i).Name, GetType(Int64))
                        Else
                            If .Field(i).Type = FieldType.DOUBLE_FIELD Then
                                tabl.Columns.Add(.Field(i).Name, GetType(Double))
                            Else
                                tabl.Columns.Add(.Field(i).Name, GetType(String))
                            End If
                        End If
                        tablex.ToolStripComboBox1.Items.Add(.Field(i).Name)
                    Next
                    tablex.ToolStripComboBox1.SelectedIndex = 0

                    For j = 0 To .NumShapes - 1
                        mrow = tabl.NewRow
                        For k = 0 To .NumFields - 1
                            mrow.Item(k) = .CellValue(k, j)
                        Next
                        tabl.Rows.Add(mrow)
                    Next
                End With

                tablex.Focus()
                tablex.DataGridView1.RowHeadersVisible = True
                tablex.DataGridView1.DataSource = tabl
                tablex.Show()
                tablex.DataGridView1.ClearSelection()
                tablex.Update()
                'remet les sélections sans endommagement.---------------
                For k = 0 To selshapefile3.NumShapes - 1
                    If selshapefile3.ShapeSelected(k) Then
                        tablex.DataGridView1.Rows.Item(k).Selected = True
                    End If
                Next
            ElseIf nomtable = "images_EG" And Interfacex = 3 Then

                ' Same steps for the EG image layer via selshapefile2, with its form keyed by
                ' cletabsel3.
                selshapefile2.StartEditingTable()
                selshapefile2.StopEditingShapes()

                Dim bufferarr(selshapefile2.NumShapes) As Object
                Dim anomalieType As Field
                anomalieType = selshapefile2.Field(nbr).Clone
                For r As Integer = 0 To selshapefile2.NumShapes - 1
                    bufferarr(r) = selshapefile2.CellValue(nbr, r)
                Next


                selshapefile2.Table.EditDeleteField(nbr)
                selshapefile2.Table.EditInsertField(anomalieType, nbr - 1)

                For r As Integer = 0 To selshapefile2.NumShapes - 1
                    selshapefile2.EditCellValue(nbr - 1, r, bufferarr(r))
                Next

                selshapefile2.StopEditingTable()
                selshapefile2.StopEditingShapes()
                selshapefile2.Save()


                tablex = tables.Item(cletabsel3)
                tablex.ToolStripComboBox1.Items.Clear()
                tablex.DataGridView1.DataSource = Nothing

                With selshapefile2
                    For i = 0 To .NumFields - 1

                        If .Field(i).Type = FieldType.INTEGER_FIELD Then
                            tabl.Columns.Add(.Field(i).Name, GetType(Int64))
                        Else
                            If .Field(i).Type = FieldType.DOUBLE_FIELD Then
                                tabl.Columns.Add(.Field(i).Name, GetType(Double))
                            Else
                                tabl.Columns.Add(.Field(i).Name, GetType(String))
                            End If
                        End If
                        tablex.ToolStripComboBox1.Items.Add(.Field(i).Name)
                    Next
                    tablex.ToolStripComboBox1.SelectedIndex = 0

                    For j = 0 To .NumShapes - 1
                        mrow = tabl.NewRow
                        For k = 0 To .NumFields - 1
                            mrow.Item(k) = .CellValue(k, j)
                        Next
                        tabl.Rows.Add(mrow)
                    Next
                End With

                tablex.Focus()
                tablex.DataGridView1.RowHeadersVisible = True
                tablex.DataGridView1.DataSource = tabl
                tablex.Show()
                tablex.DataGridView1.ClearSelection()
                tablex.Update()
                'remet les sélections sans endommagement.---------------
                For k = 0 To selshapefile2.NumShapes - 1
                    If selshapefile2.ShapeSelected(k) Then
                        tablex.DataGridView1.Rows.Item(k).Selected = True
                    End If
                Next
            Else

                ' Ordinary layers again go through activshapefile and the form keyed by
                ' tabactiflay.
                activshapefile.StartEditingTable()
                activshapefile.StopEditingShapes()

                Dim bufferarr(activshapefile.NumShapes) As Object
                Dim anomalieType As Field
                anomalieType = activshapefile.Field(nbr).Clone
                For r As Integer = 0 To activshapefile.NumShapes - 1
                    bufferarr(r) = activshapefile.CellValue(nbr, r)
                Next


                activshapefile.Table.EditDeleteField(nbr)
                ' The field is reinserted one slot earlier, in front of the field that preceded
                ' it.
                activshapefile.Table.EditInsertField(anomalieType, nbr - 1)

                For r As Integer = 0 To activshapefile.NumShapes - 1
                    activshapefile.EditCellValue(nbr - 1, r, bufferarr(r))
                Next

                activshapefile.StopEditingTable()
                activshapefile.StopEditingShapes()
                activshapefile.Save()

                tablex = tables.Item(tabactiflay)
                tablex.ToolStripComboBox1.Items.Clear()
                tablex.DataGridView1.DataSource = Nothing

                With activshapefile

                    ' Columns are rebuilt with the same type mapping as in Button4, now in the new
                    ' field order.
                    For i = 0 To .NumFields - 1

                        If .Field(i).Type = FieldType.INTEGER_FIELD Then
                            tabl.Columns.Add(.Field(i).Name, GetType(Int64))
                        Else
                            If .Field(i).Type = FieldType.DOUBLE_FIELD Then
                                tabl.Columns.Add(.Field(i).Name, GetType(Double))
                            Else
                                tabl.Columns.Add(.Field(i).Name, GetType(String))
                            End If
                        End If
                        tablex.ToolStripComboBox1.Items.Add(.Field(i).Name)
                    Next
                    tablex.ToolStripComboBox1.SelectedIndex = 0

                    For j = 0 To .NumShapes - 1
                        mrow = tabl.NewRow
                        For k = 0 To .NumFields - 1
                            mrow.Item(k) = .CellValue(k, j)
                        Next
                        tabl.Rows.Add(mrow)
                    Next
                End With

                tablex = tables.Item(tabactiflay)
                tablex.Focus()
                tablex.DataGridView1.RowHeadersVisible = True
                tablex.DataGridView1.DataSource = tabl
                tablex.Show()
                tablex.DataGridView1.ClearSelection()
                tablex.Update()
                'remet les sélections sans endommagement.---------------
                If shapes IsNot Nothing Then
                    If tabactiflay = cletabsel Then 'selected layer


                        If selshapefile.NumShapes > 0 Then
                            For k = 0 To shapes.Length - 1
                                Dim i1 As Integer = shapes(k)
                                If selshapefile.ShapeSelected(i1) Then
                                    tablex.DataGridView1.Rows.Item(i1).Selected = True
                                End If
                            Next
                        End If
                    End If

                End If
            End If
            '-------------------------------------------------------------------------------------

            tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = nbr - 1
            ' Column 0 is highlighted and frozen again, because binding a new table recreates the
            ' grid's columns.
            tablex.DataGridView1.Columns(0).HeaderCell.Style.BackColor = Color.Orchid
            tablex.DataGridView1.Columns(0).Frozen = True
            ' Header clicks are again kept from resorting the rows, so row k still matches shape
            ' k.
            For Each c As DataGridViewColumn In tablex.DataGridView1.Columns
                c.SortMode = DataGridViewColumnSortMode.Programmatic
            Next
        End If

    End Sub

    ''' <summary>
    ''' Closes the form, as Button1 does; it carries no Handles clause.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
End Class
