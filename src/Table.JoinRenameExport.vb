' Event handlers for an attribute-table window that show a map layer's attributes in
' DataGridView1. The join and rename commands store the window title in the shared nomtable before
' opening their forms. Rename also rebuilds the grid from a shapefile's fields and shapes and
' reselects the rows listed in the shared shapes array. Export writes either the whole active
' shapefile or only the shapes indexed by shapes to a new .shp, and Copy puts the selected cells
' on the clipboard. layactif is called before activshapefile is read.
Imports System.Math
Imports MapWinGIS
Imports MapWinGeoProc.Statistics
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores this window's title in nomtable before the join form opens, so the shared table name
    ''' matches this window when that form appears; JoindreToolStripMenuItem_Click does the same.
    ''' </summary>
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click

        nomtable = Me.Text

        Jointure_attrib.Show()

    End Sub

    ''' <summary>
    ''' Opens the rename form, puts the window back into full-table view, then rebuilds the grid
    ''' from a shapefile's attributes so the rows listed in shapes appear selected.
    ''' </summary>
    Private Sub RenommerUnChampToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenommerUnChampToolStripMenuItem.Click

        nomtable = Me.Text

        Modifiernomchamp.Show()
        ' Clearing table_vuesel and setting ToolStripButton3 checked with ToolStripButton2
        ' unchecked mark the window as showing the full table rather than the selected-rows view.
        table_vuesel = False
        nomtable = Me.Text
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

        Dim tablesel As New DataTable

        Dim tablesel2 As New DataTable

        Dim tablesel3 As New DataTable

        Dim rowdata As DataRow

        ' If no Interfacex and tabactif combination below matches, selshapefile stays this new
        ' empty Shapefile and its field and shape counts drive the grid build.
        Dim selshapefile As New Shapefile

        ' For these two image tables under Interfacex 3, both linked windows are rebuilt, from
        ' selshapefile2 and selshapefile3, and the handler exits without touching this window's
        ' own grid.
        If (nomtable = "Images_EM" Or nomtable = "images_EG") And (Interfacex = 3) Then

            ' tablex is reused: first it points at the window under cletabsel3, which gets
            ' selshapefile2's data, and later at the window under cletabsel2.
            tablex = CType(tables(cletabsel3), Table)
            For i As Integer = 0 To selshapefile2.NumFields - 1

                ' Field types map to column types: integer to Int64, double to Double, and
                ' anything else to String, so each CellValue fits its column.
                If selshapefile2.Field(i).Type = FieldType.INTEGER_FIELD Then
                    tablesel2.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(i).Type = FieldType.DOUBLE_FIELD Then
                    tablesel2.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Double"))
                Else
                    tablesel2.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.String"))
                End If

            Next
            For i As Integer = 0 To selshapefile2.NumShapes - 1
                rowdata = tablesel2.NewRow()
                For j As Integer = 0 To selshapefile2.NumFields - 1
                    ' Cell (j, i) of the grid is field j of shape i; for example, 3 fields and 10
                    ' shapes give 3 columns and 10 rows in shape order.
                    rowdata(j) = selshapefile2.CellValue(j, i)
                Next

                tablesel2.Rows.Add(rowdata)

            Next

            tablex.DataGridView1.DataSource = tablesel2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False 'inverse le statut du bouton de la table vue sélectionnée

            ' Each entry of shapes is used as a grid row index, which relies on the grid rows
            ' staying in shape order as built above.
            If selshapefile2.NumSelected <> 0 Then
                For i As Integer = 0 To shapes.Length - 1

                    tablex.DataGridView1.Rows(shapes(i)).Selected = True

                Next
                ' Scrolls so the row at index rowsel is the first one visible.
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

            End If


            tablex = CType(tables(cletabsel2), Table)
            For i As Integer = 0 To selshapefile3.NumFields - 1

                If selshapefile3.Field(i).Type = FieldType.INTEGER_FIELD Then
                    tablesel3.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(i).Type = FieldType.DOUBLE_FIELD Then
                    tablesel3.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Double"))
                Else
                    tablesel3.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.String"))
                End If
            Next

            For i As Integer = 0 To selshapefile3.NumShapes - 1
                rowdata = tablesel3.NewRow()
                For j As Integer = 0 To selshapefile3.NumFields - 1
                    rowdata(j) = selshapefile3.CellValue(j, i)
                Next

                tablesel3.Rows.Add(rowdata)

            Next
            tablex.DataGridView1.DataSource = tablesel3
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False 'inverse le statut du bouton de la table vue sélectionnée

            ' The same shapes array is applied to the second window, so its selected row indices
            ' are the ones used for the first window.
            If selshapefile3.NumSelected <> 0 Then
                For i As Integer = 0 To shapes.Length - 1

                    tablex.DataGridView1.Rows(shapes(i)).Selected = True

                Next

            End If
            ' Unlike the first window, this scroll runs whether or not anything is selected.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            Exit Sub

        Else

            ' Which map to read layer lay from depends on how many maps Interfacex allows: tabs 0
            ' to 2 under 3, tabs 0 and 1 under 2, and tab 0 only under 1.
            If Interfacex = 3 Then
                If tabactif = 0 Then
                    selshapefile = CType(Principal.AxMap1.GetObject(lay), Shapefile)
                End If
                If tabactif = 1 Then
                    selshapefile = CType(Principal.AxMap2.GetObject(lay), Shapefile)
                End If

                If tabactif = 2 Then
                    selshapefile = CType(Principal.AxMap3.GetObject(lay), Shapefile)
                End If

            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then
                    selshapefile = CType(Principal.AxMap1.GetObject(lay), Shapefile)
                End If
                If tabactif = 1 Then
                    selshapefile = CType(Principal.AxMap2.GetObject(lay), Shapefile)
                End If
            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then
                    selshapefile = CType(Principal.AxMap1.GetObject(lay), Shapefile)
                End If

            End If

        End If

        ' Builds this window's table with the same type mapping and row order as the image-table
        ' case.
        For i As Integer = 0 To selshapefile.NumFields - 1

            If selshapefile.Field(i).Type = FieldType.INTEGER_FIELD Then
                tablesel.Columns.Add(selshapefile.Field(i).Name, Type.GetType("System.Int64"))
            ElseIf selshapefile.Field(i).Type = FieldType.DOUBLE_FIELD Then
                tablesel.Columns.Add(selshapefile.Field(i).Name, Type.GetType("System.Double"))
            Else
                tablesel.Columns.Add(selshapefile.Field(i).Name, Type.GetType("System.String"))
            End If
        Next

        For i As Integer = 0 To selshapefile.NumShapes - 1
            rowdata = tablesel.NewRow()
            For j As Integer = 0 To selshapefile.NumFields - 1
                rowdata(j) = selshapefile.CellValue(j, i)
            Next

            tablesel.Rows.Add(rowdata)

        Next

        DataGridView1.DataSource = tablesel
        ' Clears the default selection that binding leaves, so only the rows in shapes end up
        ' highlighted.
        DataGridView1.ClearSelection()
        If selshapefile.NumSelected <> 0 Then
            For i As Integer = 0 To shapes.Length - 1

                DataGridView1.Rows(shapes(i)).Selected = True

            Next
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

        End If


    End Sub
    ''' <summary>
    ''' With nothing selected, the whole active shapefile is saved with SaveAs. Otherwise a new
    ''' shapefile of the same type is built from the shapes whose indices are in shapes.
    ''' </summary>
    Private Sub ExporterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExporterToolStripMenuItem.Click
        'si rien n'est  sélectionné mais couche active=>table complète
        Dim ToDelete As String
        Dim DDelete As String
        Dim ToDelete2 As String
        Dim ToDelete3 As String

        Call layactif()

        ' This branch exports the complete layer.
        If activshapefile.NumSelected = 0 Then

            Call layactif()

            ' A new dialog replaces the form's SaveFileDialog1 on each export.
            SaveFileDialog1 = New SaveFileDialog()


            If LN = "FR" Then
                SaveFileDialog1.Filter = "Fichiers Shapefile(*.shp)|*.shp"
                SaveFileDialog1.Title = "Exporter"
            Else
                SaveFileDialog1.Filter = "Shapefile(*.shp)|*.shp"

                SaveFileDialog1.Title = "Export"
            End If

            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then


                ' sFileName is shared; the delete paths below and SaveAs both use it.
                sFileName = SaveFileDialog1.FileName


                If System.IO.File.Exists(SaveFileDialog1.FileName) Then

                    Try
                        Dim sTemp As String
                        ' Removing the last four characters strips the ".shp" extension, so
                        ' "roads.shp" becomes "roads" and the sibling files are "roads.dbf",
                        ' "roads.shx" and "roads.prj".
                        sTemp = Strings.Left(sFileName, Len(sFileName) - 4)
                        ToDelete = sTemp & ".shp"
                        DDelete = sTemp & ".dbf"
                        ToDelete2 = sTemp & ".shx"
                        ToDelete3 = sTemp & ".prj"
                        ' If the .shp, .dbf or .shx file is missing, DeleteFile throws, the error
                        ' is shown and the export stops before anything is written. A missing
                        ' .prj file is skipped.
                        My.Computer.FileSystem.DeleteFile(sFileName)
                        My.Computer.FileSystem.DeleteFile(DDelete)
                        My.Computer.FileSystem.DeleteFile(ToDelete2)
                        If System.IO.File.Exists(ToDelete3) Then My.Computer.FileSystem.DeleteFile(ToDelete3)

                    Catch ex As Exception
                        MsgBox(ex.ToString)
                        Exit Sub
                    End Try

                End If
                ' SaveAs runs whether or not old files were found, writing the layer under the
                ' chosen name.
                activshapefile.SaveAs(sFileName)

            Else


                Call layactif()
            End If

        Else
            ' This branch copies only the selected shapes. A local SaveFileDialog1 shadows the
            ' form's field here.
            Dim FN As SaveFileDialog = New SaveFileDialog()
            Dim CurrentName As String

            Dim currentShape As Shape
            Dim type As ShpfileType
            Dim index As Integer
            Dim i As Integer
            Dim j As Integer

            Dim SaveFileDialog1 As New SaveFileDialog

            If LN = "FR" Then
                SaveFileDialog1.Filter = "Fichiers Shapefile(*.shp)|*.shp"
                SaveFileDialog1.Title = "Exporter"
            Else
                SaveFileDialog1.Filter = "Shapefile(*.shp)|*.shp"

                SaveFileDialog1.Title = "Export"
            End If
            SaveFileDialog1.OverwritePrompt = True

            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                Call layactif()
                ' The geometry type is taken from the active layer so the new file accepts its
                ' shapes.
                type = activshapefile.ShapefileType
                ' The trimmed name is used for the existence check's paths and for CreateNew.
                sFileName = Trim(SaveFileDialog1.FileName)

                If System.IO.File.Exists(SaveFileDialog1.FileName) Then

                    Try
                        Dim sTemp As String
                        Dim DeleteFile As String
                        Dim DDeleteFile As String
                        Dim ToDeleteFile2 As String
                        Dim ToDeleteFile3 As String
                        ' Same sibling-file cleanup as the whole-layer branch, so existing files
                        ' are removed before CreateNew.
                        sTemp = Strings.Left(sFileName, Len(sFileName) - 4)
                        DeleteFile = sTemp & ".shp"
                        DDeleteFile = sTemp & ".dbf"
                        ToDeleteFile2 = sTemp & ".shx"
                        ToDeleteFile3 = sTemp & ".prj"
                        My.Computer.FileSystem.DeleteFile(sFileName)
                        My.Computer.FileSystem.DeleteFile(DDeleteFile)
                        My.Computer.FileSystem.DeleteFile(ToDeleteFile2)
                        If System.IO.File.Exists(ToDeleteFile3) Then My.Computer.FileSystem.DeleteFile(ToDeleteFile3)

                    Catch ex As Exception
                        MsgBox(ex.ToString)
                        Exit Sub
                    End Try

                End If

                newShapefile = New Shapefile

                newShapefile.CreateNew(sFileName, type)

                Try
                    ' Loops over the indices in shapes. Each shape is read from activshapefile and
                    ' appended to the new file with all of its cell values.
                    For m As Integer = 0 To shapes.Length - 1
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        index = shapes(m)
                        currentShape = activshapefile.Shape(index)

                        ' The first branch runs when CurrentName differs from the lowercase nom.
                        ' It records nom, copies every field definition and starts shape editing;
                        ' later shapes, while nom is unchanged, take the Else branch.
                        If CurrentName <> LCase(nom) Then
                            CurrentName = LCase(nom)
                            For j = 0 To activshapefile.NumFields - 1
                                ' Inserting field j at position j keeps the column order of the
                                ' source, so CellValue(j, index) lands in the matching field j.
                                newShapefile.EditInsertField(activshapefile.Field(j), j)

                            Next

                            newShapefile.StartEditingShapes(True)
                            ' Appending at NumShapes adds each shape after the ones already
                            ' copied, and i is the row whose cells are filled next.
                            i = newShapefile.NumShapes
                            newShapefile.EditInsertShape(currentShape, i)

                            For j = 0 To activshapefile.NumFields - 1
                                newShapefile.EditCellValue(j, i, activshapefile.CellValue(j, index))

                            Next

                        Else

                            If currentShape Is Nothing Then
                                Debugger.Break()
                            End If
                            i = newShapefile.NumShapes
                            newShapefile.EditInsertShape(currentShape, i)

                            For j = 0 To activshapefile.NumFields - 1
                                newShapefile.EditCellValue(j, i, activshapefile.CellValue(j, index))

                            Next
                        End If
                        currentShape = Nothing
                    Next
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
                    ' Saves the edits and closes the file so the .shp, .shx and .dbf are written
                    ' before the references are released.
                    newShapefile.StopEditingShapes(True, True)
                    newShapefile.Close()


                Catch ex As Exception
                    MsgBox(ex.ToString)

                Finally
                    ' The new shapefile and activshapefile are both set to Nothing before
                    ' collection, whether or not the copy succeeded.
                    currentShape = Nothing
                    newShapefile = Nothing
                    activshapefile = Nothing
                    GC.Collect()

                End Try

            End If
            Exit Sub
        End If


    End Sub

    Private Sub CopierToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopierToolStripMenuItem.Click
        ' Header text is always included, so a paste starts with the column names above the copied
        ' cells.
        DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        ' The clipboard is left unchanged when no cell is selected.
        If DataGridView1.SelectedCells.Count > 0 Then

            System.Windows.Forms.Clipboard.SetDataObject((DataGridView1.GetClipboardContent))

        End If
    End Sub

    ''' <summary>
    ''' Menu entry for the join; it stores nomtable and opens the join form exactly as
    ''' ToolStripButton6 does.
    ''' </summary>
    Private Sub JoindreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles JoindreToolStripMenuItem.Click

        nomtable = Me.Text

        Jointure_attrib.Show()


    End Sub
End Class
