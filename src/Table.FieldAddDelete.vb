' Rebuilds attribute grids when the user asks to add or delete a field. Each menu handler opens
' the matching field form without waiting for it, restyles this form, then fills a DataTable from
' a MapWinGIS shapefile's fields and shapes and binds it to DataGridView1. For the two image
' tables in the three-map layout, both sibling Table forms reached through tables(cletabsel3) and
' tables(cletabsel2) are rebuilt from selshapefile2 and selshapefile3, and the handler returns
' early. Otherwise the shapefile is the layer lay taken from the map chosen by Interfacex and
' tabactif. When a selection is reported, rows are re-selected from the shared shapes indices and
' the grid scrolls to rowsel.
Imports MapWinGIS

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the add-field menu item. It opens the add-field form, resets the toolbar and grid
    ''' colours, and reloads the attribute table so the grid reflects the layer's current fields.
    ''' </summary>
    Private Sub AjouterUnChampToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AjouterUnChampToolStripMenuItem.Click

        nomtable = Me.Text
        ' Show is non-modal and returns at once, so the grid refresh below runs as soon as the
        ' form opens, not after a field has been added.
        Ajouter_un_champ.Show()
        table_vuesel = False
        nomtable = Me.Text
        ToolStripButton2.Enabled = True
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = True
        ToolStripButton3.Enabled = True
        ToolStripButton5.Enabled = True
        ' Blue on white selection colours make re-selected rows stand out against the white and
        ' black default cells.
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
        DataGridView1.DefaultCellStyle.BackColor = Color.White
        DataGridView1.DefaultCellStyle.ForeColor = Color.Black
        Principal.Enabled = True

        ' Runs before lay and tabactif are read in the map lookup further down.
        layactif()

        Dim dt As New DataTable
        Dim dt2 As New DataTable
        Dim dt3 As New DataTable

        Dim dr As DataRow


        Dim shp As New Shapefile


        ' Only the two image tables in the three-map layout take this branch. Both names are
        ' compared exactly as written, and the branch ends with Exit Sub, so the single-layer code
        ' below never runs for them.
        If ((nomtable = "Images_EM") Or (nomtable = "images_EG")) And Interfacex = 3 Then

            ' tablex is shared state. It points first at the form in tables(cletabsel3), which
            ' receives selshapefile2's data, and is reassigned further down.
            tablex = tables(cletabsel3)

            ' Builds one column per shapefile field. Type code 1 becomes Int64, 2 becomes Double,
            ' and any other code becomes String, so each cell assignment below matches its column
            ' type.
            For j = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(j).Type = 1 Then
                    dt2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(j).Type = 2 Then
                    dt2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.Double"))
                Else
                    dt2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.String"))

                End If
            Next

            ' Adds one row per shape, in shape order. Row k therefore holds shape k, which is what
            ' lets the selection loop use shape indices as grid row indices.
            For k = 0 To selshapefile2.NumShapes - 1
                dr = dt2.NewRow

                For i = 0 To selshapefile2.NumFields - 1
                    ' CellValue takes the field index first and the shape index second. For
                    ' example, a layer with 3 fields and 5 shapes yields 5 rows of 3 values.
                    dr(i) = selshapefile2.CellValue(i, k)
                Next
                dt2.Rows.Add(dr)

            Next
            tablex.DataGridView1.DataSource = dt2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True


            table_vuesel = False

            ' Comparing a numeric count with Nothing compares it with zero, so nothing is
            ' re-selected when no shapes are selected.
            If selshapefile2.NumSelected = Nothing Then

            Else
                For i = 0 To shapes.Length - 1


                    ' Each entry of shapes is used directly as a row index. For example, shapes =
                    ' {2, 7} highlights rows 2 and 7, which match shapes 2 and 7 because of the
                    ' row order above.
                    tablex.DataGridView1.Rows(shapes(i)).Selected = True
                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If


            ' Switches tablex to the form in tables(cletabsel2), which is fed from selshapefile3.
            ' After this handler, tablex still refers to this second form.
            tablex = tables(cletabsel2)
            For j = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(j).Type = 1 Then
                    dt3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(j).Type = 2 Then
                    dt3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.Double"))
                Else
                    dt3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.String"))

                End If
            Next

            For k = 0 To selshapefile3.NumShapes - 1
                dr = dt3.NewRow

                For i = 0 To selshapefile3.NumFields - 1
                    dr(i) = selshapefile3.CellValue(i, k)
                Next
                dt3.Rows.Add(dr)

            Next
            tablex.DataGridView1.DataSource = dt3
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True


            table_vuesel = False

            If selshapefile3.NumSelected = Nothing Then

            Else
                For i = 0 To shapes.Length - 1


                    tablex.DataGridView1.Rows(shapes(i)).Selected = True
                Next

            End If
            ' Here the scroll to rowsel sits outside the If, so it runs whether or not
            ' selshapefile3 reports a selection.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

            ' Leaves the handler so that this form's own grid is not rebuilt from the active
            ' layer.
            Exit Sub
        End If

        ' Interfacex limits which maps tabactif may select: 3 allows AxMap1 to AxMap3, 2 allows
        ' AxMap1 and AxMap2, and 1 only AxMap1. With any other combination, shp stays the new
        ' Shapefile created above.
        If Interfacex = 3 Then

            If tabactif = 0 Then
                shp = Principal.AxMap1.GetObject(lay)
            End If
            If tabactif = 1 Then
                shp = Principal.AxMap2.GetObject(lay)
            End If
            If tabactif = 2 Then
                shp = Principal.AxMap3.GetObject(lay)
            End If
        End If
        If Interfacex = 2 Then
            If tabactif = 0 Then
                shp = Principal.AxMap1.GetObject(lay)
            End If
            If tabactif = 1 Then
                shp = Principal.AxMap2.GetObject(lay)
            End If
        End If
        If Interfacex = 1 Then
            If tabactif = 0 Then
                shp = Principal.AxMap1.GetObject(lay)
            End If
        End If
        ' Uses the same field-type-to-column mapping as the image branch, applied to the active
        ' layer's shapefile.
        For j = 0 To shp.NumFields - 1
            If shp.Field(j).Type = 1 Then
                dt.Columns.Add(shp.Field(j).Name, Type.GetType("System.Int64"))
            ElseIf shp.Field(j).Type = 2 Then
                dt.Columns.Add(shp.Field(j).Name, Type.GetType("System.Double"))
            Else
                dt.Columns.Add(shp.Field(j).Name, Type.GetType("System.String"))

            End If
        Next

        For k = 0 To shp.NumShapes - 1
            dr = dt.NewRow

            For i = 0 To shp.NumFields - 1
                dr(i) = shp.CellValue(i, k)
            Next
            dt.Rows.Add(dr)

        Next
        ' Binding replaces the previous DataSource. ClearSelection then removes the default
        ' highlight before the stored selection is applied.
        DataGridView1.DataSource = dt
        DataGridView1.ClearSelection()
        ' Rows are re-selected from shapes only when the layer reports a non-zero selected count,
        ' and only then does the grid scroll to rowsel.
        If shp.NumSelected = Nothing Then

        Else
            For i = 0 To shapes.Length - 1


                DataGridView1.Rows(shapes(i)).Selected = True
            Next
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
        End If


    End Sub

    ''' <summary>
    ''' Any click on a menu strip item enables ToolStripButton5, in addition to what each item's own
    ''' handler does.
    ''' </summary>
    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked
        ToolStripButton5.Enabled = True

    End Sub

    ''' <summary>
    ''' Handles the delete-field menu item. It follows the same steps as the add-field handler but
    ''' opens the delete-field form, then reloads the grids from the same sources.
    ''' </summary>
    Private Sub SupprimerUnChampToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerUnChampToolStripMenuItem.Click
        nomtable = Me.Text
        ' Non-modal like the add form, so the reload below reflects the fields as they stand when
        ' the form opens.
        Supprimer_un_champ.Show()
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

        layactif()

        Dim dt As New DataTable
        Dim dt2 As New DataTable
        Dim dt3 As New DataTable

        Dim dr As DataRow


        Dim shp As New Shapefile


        ' Same image-table branch as in the add handler: both sibling forms are rebuilt and the
        ' handler exits before the active-layer code.
        If ((nomtable = "Images_EM") Or (nomtable = "images_EG")) And Interfacex = 3 Then

            tablex = tables(cletabsel3)

            For j = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(j).Type = 1 Then
                    dt2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(j).Type = 2 Then
                    dt2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.Double"))
                Else
                    dt2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.String"))

                End If
            Next

            For k = 0 To selshapefile2.NumShapes - 1
                dr = dt2.NewRow

                For i = 0 To selshapefile2.NumFields - 1
                    dr(i) = selshapefile2.CellValue(i, k)
                Next
                dt2.Rows.Add(dr)

            Next
            tablex.DataGridView1.DataSource = dt2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True


            table_vuesel = False

            If selshapefile2.NumSelected = Nothing Then

            Else
                For i = 0 To shapes.Length - 1


                    tablex.DataGridView1.Rows(shapes(i)).Selected = True
                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If


            ' tablex moves from the cletabsel3 form to the cletabsel2 form. Each form gets its own
            ' DataTable, dt2 or dt3, so neither binding replaces the other.
            tablex = tables(cletabsel2)
            For j = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(j).Type = 1 Then
                    dt3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(j).Type = 2 Then
                    dt3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.Double"))
                Else
                    dt3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.String"))

                End If
            Next

            For k = 0 To selshapefile3.NumShapes - 1
                dr = dt3.NewRow

                For i = 0 To selshapefile3.NumFields - 1
                    dr(i) = selshapefile3.CellValue(i, k)
                Next
                dt3.Rows.Add(dr)

            Next
            tablex.DataGridView1.DataSource = dt3
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True


            table_vuesel = False

            If selshapefile3.NumSelected = Nothing Then

            Else
                For i = 0 To shapes.Length - 1


                    tablex.DataGridView1.Rows(shapes(i)).Selected = True
                Next

            End If
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

            ' Returns once both image grids are rebound.
            Exit Sub
        End If

        ' Chooses the source map the same way as the add handler, using the lay and tabactif
        ' values read after layactif has run.
        If Interfacex = 3 Then

            If tabactif = 0 Then
                shp = Principal.AxMap1.GetObject(lay)
            End If
            If tabactif = 1 Then
                shp = Principal.AxMap2.GetObject(lay)
            End If
            If tabactif = 2 Then
                shp = Principal.AxMap3.GetObject(lay)
            End If
        End If
        If Interfacex = 2 Then
            If tabactif = 0 Then
                shp = Principal.AxMap1.GetObject(lay)
            End If
            If tabactif = 1 Then
                shp = Principal.AxMap2.GetObject(lay)
            End If
        End If
        If Interfacex = 1 Then
            If tabactif = 0 Then
                shp = Principal.AxMap1.GetObject(lay)
            End If
        End If
        For j = 0 To shp.NumFields - 1
            If shp.Field(j).Type = 1 Then
                dt.Columns.Add(shp.Field(j).Name, Type.GetType("System.Int64"))
            ElseIf shp.Field(j).Type = 2 Then
                dt.Columns.Add(shp.Field(j).Name, Type.GetType("System.Double"))
            Else
                dt.Columns.Add(shp.Field(j).Name, Type.GetType("System.String"))

            End If
        Next

        For k = 0 To shp.NumShapes - 1
            dr = dt.NewRow

            For i = 0 To shp.NumFields - 1
                dr(i) = shp.CellValue(i, k)
            Next
            dt.Rows.Add(dr)

        Next
        DataGridView1.DataSource = dt
        DataGridView1.ClearSelection()
        ' A zero selected count skips re-selection and leaves the grid at its current scroll
        ' position.
        If shp.NumSelected = Nothing Then

        Else
            For i = 0 To shapes.Length - 1


                DataGridView1.Rows(shapes(i)).Selected = True
            Next
            ' rowsel must be a valid row index of the rebuilt grid for this scroll to succeed.
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
        End If

    End Sub

End Class
