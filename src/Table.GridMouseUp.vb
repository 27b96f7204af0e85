' Handles a mouse release on an attribute table form so that the rows picked in its grid drive
' shape selection on the MapWinGIS map controls of the Principal form. Form-wide and module-level
' variables carry the state between these steps: the current layer (selshapefile, sellay, selnom),
' the target shape index idcible, the linked shapefiles selshapefile2 and selshapefile3, and the
' remembered scroll positions rowsel and colsel2 to colsel4. In row-header mode the selected grid
' rows are turned into selected shapes, and the layer's legend name and the table's status bar get
' the new count. In interface mode 3 the selection is mirrored into a linked layer, and that
' layer's table is rebuilt. In any other grid mode the grid is switched back to row-header
' selection and the tables are rebuilt from what the shapefiles currently hold. Both paths finish
' by setting idcible from the current row and, when ident is set, calling selectident.
Imports MapWinGIS
Imports System.Resources
Imports System.Drawing.Drawing2D

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for every mouse release on the grid. Nothing happens when the grid has no rows,
    ''' so an empty table never touches the maps.
    ''' </summary>
    Private Sub DataGridView1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseUp

        ' The guard covers the whole body, including the final idcible assignment that reads a
        ' cell of the current row.
        If DataGridView1.RowCount > 0 Then

            ' sel is the row under the keyboard focus, not one of the selected rows; later code
            ' reads column 0 of this row to fill idcible.
            Dim sel As Integer = DataGridView1.CurrentRow.Index

            ' idcible first gets the value in the current row's first column; later branches may
            ' replace it with a shape index taken from a shapefile's selection flags.
            idcible = DataGridView1.Rows(sel).Cells(0).Value
            clictable = False

            ' The selection mode is compared by its enum member name, so only RowHeaderSelect
            ' takes the first branch and every other mode falls to Case Else.
            Select Case (DataGridView1.SelectionMode.ToString)
                Case Is = "RowHeaderSelect"

                    ' In interface mode 1 the drawing layer loc3_hndl on the first map is cleared
                    ' before a new selection is applied.
                    If Interfacex = 1 Then

                        Principal.AxMap1.ClearDrawing(loc3_hndl)

                    End If

                    ' layselect, layactif and selcol run before anything reads selshapefile here,
                    ' so they set up the layer state this branch depends on.
                    Call layselect()

                    Call layactif()

                    DataGridView1.MultiSelect = True

                    Call selcol()

                    ' The map update runs only when the table is not in selected-rows view
                    ' (table_vuesel) and ToolStripButton5 is unchecked; otherwise control goes
                    ' straight to the grid refresh and label 20.
                    If table_vuesel = False And ToolStripButton5.Checked = False Then
                        Dim NT As String = Me.Text
                        Dim NT1 As String = Me.Name
                        ' The form's Name encodes the target: its first character picks the map (0
                        ' means AxMap1, 1 means AxMap2, 2 means AxMap3), and the rest is the layer
                        ' handle. For example, the name "17" gives T1 = "1" and T2 = "7".
                        Dim T1 As String = Mid(NT1, 1, 1)
                        Dim T2 As String = Microsoft.VisualBasic.Right(NT1, Len(NT1) - 1)
                        ' cletabsel keeps the form name so that the same table form can be found
                        ' again later through tables(cletabsel).
                        cletabsel = NT1
                        tabselect = T1

                        Principal.ToolStripButton50.Enabled = True

                        ' T1 is a string, so Visual Basic converts it for a numeric comparison
                        ' with 0.
                        If T1 = 0 Then
                            selshapefile = Principal.AxMap1.GetObject(T2)
                            sellay = T2
                            selnom = Principal.AxMap1.LayerName(sellay)
                            ' The layer name is stripped back to the part before its last " (",
                            ' which removes the " (selected/total)" count that this method itself
                            ' adds. For example, "Roads (3/10)" becomes "Roads". The name must
                            ' already contain " (" for Left to get a valid length.
                            Dim indsel As Integer = selnom.LastIndexOf(" (")
                            selnom = Microsoft.VisualBasic.Left(selnom, indsel)
                            selnom = RTrim(selnom)

                            intersel = False

                        End If

                        ' In interface mode 2 a prefix of 1 looks the layer up on AxMap2. This is
                        ' the same stripping as for map 1, with no linked selection.
                        If Interfacex = 2 Then
                            If T1 = 1 Then
                                selshapefile = Principal.AxMap2.GetObject(T2)
                                sellay = T2
                                selnom = Principal.AxMap2.LayerName(sellay)
                                Dim indsel As Integer = selnom.LastIndexOf(" (")
                                selnom = Microsoft.VisualBasic.Left(selnom, indsel)
                                selnom = RTrim(selnom)
                                intersel = False
                            End If
                        End If

                        ' In interface mode 3 both AxMap2 and AxMap3 can hold the selected layer.
                        ' intersel marks the named image layers whose selection is mirrored into a
                        ' linked layer further down.
                        If Interfacex = 3 Then
                            If T1 = 1 Then
                                selshapefile = Principal.AxMap2.GetObject(T2)
                                sellay = T2
                                selnom = Principal.AxMap2.LayerName(sellay)
                                Dim indsel As Integer = selnom.LastIndexOf(" (")
                                selnom = Microsoft.VisualBasic.Left(selnom, indsel)
                                selnom = RTrim(selnom)

                                ' The layer names are matched exactly as spelled, including the
                                ' lower-case "images_EG" used for the third map.
                                If selnom = "Images_EM" Or selnom = "Images_MS" Then
                                    intersel = True

                                Else : intersel = False

                                End If

                                ' index_sel1 gets the position of the field named "ID". If several
                                ' fields have that name, the last one wins; if there is none, the
                                ' previous value stays.
                                If intersel = True And Interfacex = 3 Then
                                    For index As Integer = 0 To selshapefile.NumFields - 1
                                        If selshapefile.Field(index).Name = "ID" Then

                                            index_sel1 = index

                                        End If
                                    Next
                                End If
                            End If


                            ' A prefix of 2 takes the layer from AxMap3; only "images_EG" counts
                            ' as a linked image layer there.
                            If T1 = 2 Then
                                selshapefile = Principal.AxMap3.GetObject(T2)
                                sellay = T2
                                selnom = Principal.AxMap3.LayerName(sellay)
                                Dim indsel As Integer = selnom.LastIndexOf(" (")
                                selnom = Microsoft.VisualBasic.Left(selnom, indsel)
                                selnom = RTrim(selnom)

                                If selnom = "images_EG" Then
                                    intersel = True
                                Else : intersel = False
                                End If
                                If intersel = True And Interfacex = 3 Then
                                    For index As Integer = 0 To selshapefile.NumFields - 1
                                        If selshapefile.Field(index).Name = "ID" Then

                                            index_sel1 = index
                                        End If
                                    Next
                                End If
                            End If

                        End If

                        If DataGridView1.SelectedRows.Count >= 0 Then
                            Dim selrow As DataGridViewSelectedRowCollection
                            selrow = DataGridView1.SelectedRows
                            Dim nbrow As Integer = selrow.Count
                            Dim txtnb As String = CStr(nbrow)
                            Dim colscible As Integer
                            ' shapes gets one slot per selected row and keeps the selected IDs for
                            ' the mirroring step in interface mode 3.
                            ReDim shapes(nbrow - 1)
                            Dim val1 As Long
                            Dim selrowindex As DataGridViewRow = New DataGridViewRow()
                            ' colscible becomes the index of the grid column named "ID". If there
                            ' is no such column it stays 0, so the first column is used.
                            For i = 0 To DataGridView1.ColumnCount - 1
                                If DataGridView1.Columns(i).Name = "ID" Then
                                    colscible = i
                                End If
                            Next

                            For i = 0 To nbrow - 1
                                selrowindex = selrow(i)

                                ' The ID cell value is used directly as a shape index, so the ID
                                ' column must hold each row's shape index. For example, a selected
                                ' row with ID 7 sets ShapeSelected(7). A cell that is not numeric
                                ' makes CLng throw.
                                val1 = CLng(DataGridView1.Rows.Item(selrowindex.Index).Cells(colscible).Value.ToString())

                                shapes(i) = val1
                                ' This loop only sets selection flags to True and clears none, so
                                ' the shapefile's selection afterwards also reflects whatever was
                                ' selected before this method ran.
                                selshapefile.ShapeSelected(val1) = True

                            Next
                            If T1 = 0 Then

                                ' The layer name is rebuilt as base name plus count, for example
                                ' "Roads (3/10)"; the stripping above depends on this format.
                                ' After the rename, the legend is refreshed and the map redrawn so
                                ' the new highlight and label appear.
                                Dim txt As String = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                                Principal.AxMap1.LayerName(sellay) = txt
                                Contrôle.Legend1.Refresh()
                                Principal.AxMap1.Redraw()

                            End If

                            ' A layer on the second map is relabelled only in interface modes 2
                            ' and 3.
                            If T1 = 1 Then
                                If Interfacex = 2 Or Interfacex = 3 Then
                                    Dim txt1 As String = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                                    Principal.AxMap2.LayerName(sellay) = txt1
                                    Contrôle.Legend2.Refresh()
                                    Principal.AxMap2.Redraw()
                                End If
                            End If

                            If T1 = 2 Then

                                Dim txt2 As String = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                                Principal.AxMap3.LayerName(sellay) = txt2
                                Contrôle.Legend3.Refresh()
                                Principal.AxMap3.Redraw()

                            End If

                            ' The status bar is written on the form found by cletabsel, so the "n
                            ' out of m selected" text follows the language setting LN.
                            tablex = tables(cletabsel)

                            If LN = "FR" Then
                                tablex.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " sur " & selshapefile.NumShapes.ToString & " sélectionné(s)"
                            Else
                                tablex.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " out of " & selshapefile.NumShapes.ToString & " selected"
                            End If

                            ' In interface mode 2 with an image layer, clicdown is set and the
                            ' rest of the block is skipped by jumping to label 20, so no linked
                            ' table is rebuilt and DataGridView1.Refresh is not called.
                            If (selnom = "Images_EM" Or selnom = "Images_MS") And Interfacex = 2 Then

                                clicdown = True

                                If LN = "FR" Then
                                    ' The file name is checked on its last 13 characters. When it
                                    ' matches and something is selected, idcible becomes the
                                    ' highest selected shape index, because each later match
                                    ' overwrites the earlier one.
                                    If Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected > 0 Then

                                        For index As Integer = 0 To selshapefile.NumShapes - 1

                                            If selshapefile.ShapeSelected(index) Then
                                                idcible = index

                                            End If
                                        Next
                                        ' Both outcomes of this check jump to label 20.
                                        GoTo 20

                                    Else
                                        GoTo 20
                                    End If
                                Else
                                    'Reference to IdCible



                                    If Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected > 0 Then

                                        For index As Integer = 0 To selshapefile.NumShapes - 1
                                            If selshapefile.ShapeSelected(index) Then
                                                idcible = index

                                            End If
                                        Next
                                        GoTo 20

                                    Else
                                        GoTo 20
                                    End If
                                End If
                            End If

                            ' Interface mode 3 with a linked image layer: the same IDs are pushed
                            ' into the partner shapefile, and the partner's table form is rebuilt.
                            ' nouvellesel flags that a new selection was made.
                            If intersel = True And Interfacex = 3 Then

                                nouvellesel = True

                                If selnom = "Images_EM" Or selnom = "Images_MS" Then

                                    ' The IDs saved in shapes are applied to selshapefile2 as
                                    ' shape indices. This only works if both layers number their
                                    ' shapes the same way.
                                    For i = 0 To shapes.Length - 1

                                        val1 = shapes(i)
                                        selshapefile2.ShapeSelected(val1) = True

                                    Next

                                    ' idcible is set to the highest selected index of either
                                    ' selshapefile3 or selshapefile2, depending on the name held
                                    ' in nom.
                                    If nom = "Images_EM" Or selnom = "Images_MS" Then
                                        For i = 0 To selshapefile3.NumShapes - 1
                                            If selshapefile3.ShapeSelected(i) Then
                                                idcible = i
                                            End If
                                        Next
                                    Else
                                        For i = 0 To selshapefile2.NumShapes - 1
                                            If selshapefile2.ShapeSelected(i) Then
                                                idcible = i
                                            End If
                                        Next
                                    End If

                                    Principal.AxMap3.Redraw()

                                    ' The linked layer on AxMap3 (handle sellayb) is renamed
                                    ' "images_EG (n/m)" with the counts of selshapefile2, in the
                                    ' same format that the stripping step expects.
                                    Dim txt As String = "images_EG" & " (" & selshapefile2.NumSelected.ToString & "/" & selshapefile2.NumShapes.ToString & ")"
                                    Principal.AxMap3.LayerName(sellayb) = txt
                                    Contrôle.Legend3.Refresh()

                                    Dim tabb As New Table
                                    ' The linked layer's table form is found by the key
                                    ' cletabsel3, and the New Table made on the line above is
                                    ' replaced by it.
                                    tabb = tables(cletabsel3)

                                    Dim dcTable As New DataTable
                                    dcTable.Clear()

                                    ' DataTable columns follow the shapefile field types: type 1
                                    ' (integer) becomes Int64, type 2 (double) becomes Double, and
                                    ' any other type is stored as String.
                                    For i = 0 To selshapefile2.NumFields - 1
                                        If selshapefile2.Field(i).Type = 1 Then
                                            dcTable.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Int64"))
                                        ElseIf selshapefile2.Field(i).Type = 2 Then
                                            dcTable.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Double"))
                                        Else : dcTable.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.String"))
                                        End If
                                    Next

                                    Dim drow As DataRow
                                    ' One DataTable row per shape, in shape order, so grid row r
                                    ' matches shape r when rows are reselected below.
                                    For r = 0 To selshapefile2.NumShapes - 1
                                        drow = dcTable.NewRow
                                        For c = 0 To selshapefile2.NumFields - 1
                                            drow(c) = selshapefile2.CellValue(c, r)
                                        Next
                                        dcTable.Rows.Add(drow)
                                    Next

                                    tabb.DataGridView1.DataSource = dcTable
                                    ' On Error Resume Next covers only the reselection and the
                                    ' linked table update below. It is switched off again after
                                    ' tabb.Update.
                                    On Error Resume Next
                                    tabb.DataGridView1.ClearSelection()
                                    ' The grid rows are reselected from the shapefile's flags,
                                    ' using row index = shape index, which holds because the table
                                    ' was just rebuilt in shape order.
                                    For index As Integer = 0 To selshapefile2.NumShapes - 1
                                        If selshapefile2.ShapeSelected(index) Then
                                            tabb.DataGridView1.Rows(index).Selected = True
                                        End If
                                    Next

                                    If LN = "FR" Then
                                        tabb.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " sur " & selshapefile2.NumShapes.ToString & " sélectionné(s)"
                                    Else
                                        tabb.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " out of " & selshapefile2.NumShapes.ToString & " selected"
                                    End If

                                    ' rowsel is a saved scroll position kept outside this method,
                                    ' so the linked table scrolls back to where it was.
                                    tabb.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
                                    tabb.DataGridView1.Update()

                                    tabb.Update()
                                    On Error GoTo 0
                                End If

                                ' This is the mirror case for a selection made on "images_EG": the
                                ' IDs go into selshapefile3, and the table keyed by cletabsel2 is
                                ' rebuilt.
                                If selnom = "images_EG" Then


                                    For i = 0 To shapes.Length - 1

                                        val1 = shapes(i)
                                        selshapefile3.ShapeSelected(val1) = True

                                    Next

                                    ' Unlike the branch above, this check tests only for
                                    ' "Images_EM" in nom before choosing selshapefile3 over
                                    ' selshapefile2.
                                    If nom = "Images_EM" Then
                                        For i = 0 To selshapefile3.NumShapes - 1
                                            If selshapefile3.ShapeSelected(i) Then
                                                idcible = i
                                            End If
                                        Next
                                    Else

                                        For i = 0 To selshapefile2.NumShapes - 1
                                            If selshapefile2.ShapeSelected(i) Then
                                                idcible = i
                                            End If
                                        Next
                                    End If

                                    Principal.AxMap2.Redraw()

                                    ' The linked layer on AxMap2 (handle sellayc) is relabelled
                                    ' with the selshapefile3 counts, and Legend2 is refreshed to
                                    ' show it.
                                    Dim txt1 As String = "Images_EM" & " (" & selshapefile3.NumSelected.ToString & "/" & selshapefile3.NumShapes.ToString & ")"
                                    Principal.AxMap2.LayerName(sellayc) = txt1
                                    Contrôle.Legend2.Refresh()

                                    Dim tabb As New Table
                                    tabb = tables(cletabsel2)

                                    Dim dcTable As New DataTable
                                    dcTable.Clear()

                                    ' The column types use the same mapping as for selshapefile2:
                                    ' 1 gives Int64, 2 gives Double, anything else gives String.
                                    For i = 0 To selshapefile3.NumFields - 1
                                        If selshapefile3.Field(i).Type = 1 Then
                                            dcTable.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Int64"))
                                        ElseIf selshapefile3.Field(i).Type = 2 Then
                                            dcTable.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Double"))
                                        Else : dcTable.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.String"))
                                        End If
                                    Next

                                    Dim drow As DataRow
                                    For r = 0 To selshapefile3.NumShapes - 1
                                        drow = dcTable.NewRow
                                        For c = 0 To selshapefile3.NumFields - 1
                                            drow(c) = selshapefile3.CellValue(c, r)
                                        Next
                                        dcTable.Rows.Add(drow)
                                    Next

                                    ' After rebinding, errors during reselection and the status
                                    ' update are ignored, as in the branch above, until On Error
                                    ' GoTo 0.
                                    tabb.DataGridView1.DataSource = dcTable
                                    On Error Resume Next
                                    tabb.DataGridView1.ClearSelection()
                                    For index As Integer = 0 To selshapefile3.NumShapes - 1
                                        If selshapefile3.ShapeSelected(index) Then
                                            tabb.DataGridView1.Rows(index).Selected = True
                                        End If
                                    Next

                                    If LN = "FR" Then
                                        tabb.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " sur " & selshapefile3.NumShapes.ToString & " sélectionné(s)"
                                    Else
                                        tabb.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " out of " & selshapefile3.NumShapes.ToString & " selected"
                                    End If

                                    ' The same saved rowsel is used, so both linked tables scroll
                                    ' to the same row index.
                                    tabb.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

                                    tabb.DataGridView1.Update()

                                    tabb.Update()
                                    On Error GoTo 0
                                End If
                            End If

                        End If
                        ' The refresh repaints the grid with the new selection; the jumps to label
                        ' 20 skip it.
                        DataGridView1.Refresh()

                    End If

20:
                    ' Label 20 is reached both normally and from the interface mode 2 jumps. When
                    ' identification mode is on, maj_ident updates it with the current state.
                    If ident Then

                        Call maj_ident()

                    End If

                    ' For image layers, the cross marker is drawn and the coordinates of shape
                    ' idcible are read to feed modeltest.
                    If nom = "images_EG" Or nom = "Images_EM" Or nom = "Images_MS" Then
                        Call croixpremEMEG()
                        Dim shpcoord As String
                        If nom = "images_EG" Then
                            ' The shape is read from selshapefile3 when nom is "images_EG" and
                            ' from selshapefile otherwise, so idcible must be a valid index in
                            ' that shapefile.
                            shpcoord = selshapefile3.Shape(idcible).SerializeToString()
                        Else
                            shpcoord = selshapefile.Shape(idcible).SerializeToString()
                        End If
                        ' The serialized shape string loses its first two characters and is split
                        ' on "|"; the first two tokens are read as X and Y.
                        shpcoord = Microsoft.VisualBasic.Right(shpcoord, Len(shpcoord) - 2)
                        Dim coord() As String = Split(shpcoord, "|")
                        ' Double.Parse uses the current culture, so the decimal separator in the
                        ' serialized text must match it.
                        projX2 = Double.Parse(coord(0))
                        projY2 = Double.Parse(coord(1))
                        ' modeltest runs with projX2 and projY2 already set from the shape.
                        Call modeltest()
                        ' The model text is shown only if one of the two shapefiles has a
                        ' selection. It reads column 1 of sfACP_P at row idcible, so that table
                        ' must have at least idcible + 1 rows.
                        If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                            If LN = "FR" Then
                                TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & sfACP_P.CellValue(1, idcible).ToString()
                            Else
                                TestEspaceTangent2.Text = "Approximation by the PCA model / image code: " & sfACP_P.CellValue(1, idcible).ToString()
                            End If
                        End If
                    End If

                ' Any other selection mode, for example after a column-header click, brings the
                ' table back to row selection and rebuilds the grids from the shapefiles' own
                ' selection flags.
                Case Else
                    ' The mode is switched back first, so the next mouse release takes the
                    ' RowHeaderSelect branch.
                    DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    ' The rebuild is skipped in selected-rows view and in edit mode; the method
                    ' then goes straight to the marker handling and the final idcible update.
                    If table_vuesel = False And editmode = False Then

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

                        ' The main form is re-enabled and layactif is called before any table is
                        ' rebuilt.
                        Principal.Enabled = True

                        Call layactif()
                        Dim dc1 As New DataTable
                        Dim dc2 As New DataTable
                        Dim dc4 As New DataTable
                        Dim shp2 As New Shapefile

                        ' Temporary drawings on all three maps are cleared, so no old marker is
                        ' left after the rebuild.
                        Principal.AxMap1.ClearDrawing(loc3_hndl)
                        Principal.AxMap2.ClearDrawing(loc3_hndl)
                        Principal.AxMap3.ClearDrawing(loc3_hndl)

                        ' In interface mode 3 with an image table, both linked table forms (keys
                        ' cletabsel3 and cletabsel2) are reset, and each is rebuilt from its own
                        ' shapefile.
                        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then

                            ' Each linked form gets the default blue-on-white selection colours,
                            ' loses its grid selection and has its toolbar toggles reset, whether
                            ' or not it is rebuilt below.
                            tablex = tables(cletabsel3)
                            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
                            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
                            tablex.DataGridView1.ClearSelection()
                            tablex.ToolStripButton2.Checked = False
                            tablex.ToolStripButton3.Checked = True
                            tablex.ToolStripButton2.Enabled = True

                            ' When selshapefile2 has nothing selected, its table is not rebound;
                            ' it keeps its rows with the selection cleared.
                            If selshapefile2.NumSelected = 0 Then
                            Else


                                dc1.Clear()
                                For index As Integer = 0 To selshapefile2.NumFields - 1
                                    If selshapefile2.Field(index).Type = 1 Then
                                        dc1.Columns.Add(selshapefile2.Field(index).Name, Type.GetType("System.Int64"))
                                    ElseIf selshapefile2.Field(index).Type = 2 Then
                                        dc1.Columns.Add(selshapefile2.Field(index).Name, Type.GetType("System.Double"))
                                    Else : dc1.Columns.Add(selshapefile2.Field(index).Name, Type.GetType("System.String"))
                                    End If
                                Next
                                Dim drow1 As DataRow

                                For r = 0 To selshapefile2.NumShapes - 1
                                    drow1 = dc1.NewRow
                                    For c = 0 To selshapefile2.NumFields - 1
                                        drow1(c) = selshapefile2.CellValue(c, r)
                                    Next
                                    dc1.Rows.Add(drow1)
                                Next

                                ' The rebuilt table is bound and its rows are reselected by index
                                ' = shape index.
                                tablex.DataGridView1.DataSource = dc1
                                tablex.DataGridView1.ClearSelection()

                                For index As Integer = 0 To selshapefile2.NumShapes - 1
                                    If selshapefile2.ShapeSelected(index) Then
                                        tablex.DataGridView1.Rows(index).Selected = True
                                    End If
                                Next

                            End If

                            ' The row scroll is restored even when the table was not rebuilt.
                            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

                            ' The remembered column position is used only when it is not -1;
                            ' colsel4 goes with "images_EG" and colsel3 with "Images_EM". It
                            ' scrolls this form's grid, not tablex.
                            If nomtable = "images_EG" Then
                                If colsel4 <> -1 Then
                                    DataGridView1.FirstDisplayedScrollingColumnIndex = colsel4
                                End If
                            End If


                            ' The second linked form is handled in the same way from
                            ' selshapefile3.
                            tablex = tables(cletabsel2)
                            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
                            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
                            tablex.DataGridView1.ClearSelection()
                            tablex.ToolStripButton2.Checked = False
                            tablex.ToolStripButton3.Checked = True
                            tablex.ToolStripButton2.Enabled = True
                            ' table_vuesel is cleared here so that later mouse releases take the
                            ' normal selection path.
                            table_vuesel = False

                            If selshapefile3.NumSelected = 0 Then

                            Else


                                ' Columns added without a type default to String, so this table
                                ' holds text values whatever the field types are.
                                Dim dc3 As New DataTable
                                For index As Integer = 0 To selshapefile3.NumFields - 1
                                    dc3.Columns.Add(selshapefile3.Field(index).Name)
                                Next

                                Dim drow3 As DataRow
                                For r = 0 To selshapefile3.NumShapes - 1
                                    drow3 = dc3.NewRow
                                    For c = 0 To selshapefile3.NumFields - 1
                                        drow3(c) = selshapefile3.CellValue(c, r)
                                    Next
                                    dc3.Rows.Add(drow3)
                                Next

                                tablex.DataGridView1.DataSource = dc3
                                tablex.DataGridView1.ClearSelection()
                                For index As Integer = 0 To selshapefile3.NumShapes - 1

                                    If selshapefile3.ShapeSelected(index) Then
                                        tablex.DataGridView1.Rows(index).Selected = True
                                    End If
                                Next

                            End If

                            ' The row scroll of the second linked form is restored to the same
                            ' rowsel.
                            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

                            If nomtable = "Images_EM" Then
                                If colsel3 <> -1 Then
                                    DataGridView1.FirstDisplayedScrollingColumnIndex = colsel3
                                End If
                            End If


                            'mode d'interface textures

                        ElseIf (nomtable = "Images_EM" Or nomtable = "Images_MS") And Interfacex = 2 Then

                            ' Interface mode 2 rebuilds only the form stored under tables(1), from
                            ' selshapefile.
                            tablex = tables(1)
                            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
                            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
                            tablex.DataGridView1.ClearSelection()
                            tablex.ToolStripButton2.Checked = False
                            tablex.ToolStripButton3.Checked = True
                            tablex.ToolStripButton2.Enabled = True
                            table_vuesel = False
                            ' With no selected shape the form keeps its previous rows, with the
                            ' selection cleared.
                            If selshapefile.NumSelected = 0 Then

                            Else


                                Dim dc3 As New DataTable
                                For index As Integer = 0 To selshapefile.NumFields - 1
                                    dc3.Columns.Add(selshapefile.Field(index).Name)
                                Next

                                Dim drow3 As DataRow
                                For r = 0 To selshapefile.NumShapes - 1
                                    drow3 = dc3.NewRow
                                    For c = 0 To selshapefile.NumFields - 1
                                        drow3(c) = selshapefile.CellValue(c, r)
                                    Next
                                    dc3.Rows.Add(drow3)
                                Next

                                tablex.DataGridView1.DataSource = dc3
                                tablex.DataGridView1.ClearSelection()
                                For index As Integer = 0 To selshapefile.NumShapes - 1

                                    If selshapefile.ShapeSelected(index) Then
                                        tablex.DataGridView1.Rows(index).Selected = True
                                    End If
                                Next

                            End If

                            ' The row scroll is restored, and then colsel3 restores the column on
                            ' this grid.
                            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel


                            If nomtable = "Images_EM" Or nomtable = "Images_MS" Then
                                If colsel3 <> -1 Then
                                    DataGridView1.FirstDisplayedScrollingColumnIndex = colsel3
                                End If
                            End If

                            'mode d'interface vecteurs

                        Else
                            ' Vector mode rebuilds this form's own grid from activshapefile. With
                            ' no selected shape the method leaves at once, so the final idcible
                            ' update and selectident are skipped too.
                            If activshapefile.NumSelected = 0 Then

                                Exit Sub

                            Else

                                ' The same field-type mapping as above: 1 gives Int64, 2 gives
                                ' Double, and anything else gives String.
                                For index As Integer = 0 To activshapefile.NumFields - 1
                                    If activshapefile.Field(index).Type = 1 Then
                                        dc1.Columns.Add(activshapefile.Field(index).Name, Type.GetType("System.Int64"))
                                    ElseIf activshapefile.Field(index).Type = 2 Then
                                        dc1.Columns.Add(activshapefile.Field(index).Name, Type.GetType("System.Double"))
                                    Else : dc1.Columns.Add(activshapefile.Field(index).Name, Type.GetType("System.String"))
                                    End If
                                Next
                                Dim drow1 As DataRow

                                For r = 0 To activshapefile.NumShapes - 1
                                    drow1 = dc1.NewRow
                                    For c = 0 To activshapefile.NumFields - 1
                                        drow1(c) = activshapefile.CellValue(c, r)
                                    Next
                                    dc1.Rows.Add(drow1)
                                Next

                                ' This form's own grid is rebound, then reselected by shape index
                                ' and scrolled to the saved row and column.
                                DataGridView1.DataSource = dc1
                                DataGridView1.ClearSelection()
                                For index As Integer = 0 To activshapefile.NumShapes - 1
                                    If activshapefile.ShapeSelected(index) Then
                                        DataGridView1.Rows(index).Selected = True
                                    End If
                                Next
                                DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

                                If colsel2 <> -1 Then
                                    DataGridView1.FirstDisplayedScrollingColumnIndex = colsel2
                                End If

                                ' Rebinding can change the rows, so idcible is read again from row
                                ' sel, which must still exist in the new data.
                                idcible = DataGridView1.Rows(sel).Cells(0).Value

                                If ident Then

                                    Call selectident()

                                End If

                                ' Leaving here skips the marker handling and the final idcible
                                ' update below, because both were already done in this branch.
                                Exit Sub
                            End If
                        End If

                    End If

                    ' An image layer keeps its cross marker; for any other layer all temporary
                    ' drawings are cleared from the three maps.
                    If nom = "images_EG" Or nom = "Images_EM" Or nomtable = "Images_MS" Then
                        Call croixpremEMEG()

                    Else : Principal.AxMap1.ClearDrawing(loc3_hndl)
                        Principal.AxMap2.ClearDrawing(loc3_hndl)
                        Principal.AxMap3.ClearDrawing(loc3_hndl)

                    End If

            End Select

            ' Both selection paths end here. idcible is reset to column 0 of the current row,
            ' replacing any shape index set above, and selectident then works with that value.
            idcible = DataGridView1.Rows(sel).Cells(0).Value

            If ident Then

                Call selectident()

            End If
        End If

    End Sub

End Class
