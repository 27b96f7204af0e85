' Reloads shapefile attribute tables into DataGridViews, puts back the current shape selection,
' locks the toolbar and menu of the table being worked on, and then opens a calculation window,
' Calculatrice or Fonctions, before calling selcol. Both handlers run the same sequence: reset the
' buttons and grid colours, call layactif, build one DataTable per shapefile, bind it, mark rows
' from the shared shapes array and scroll to rowsel. When this form's title is Images_EM or
' images_EG in the three-map layout, two other Table forms taken from tables (keys cletabsel3 and
' cletabsel2) are refreshed from selshapefile2 and selshapefile3. In every other case this form is
' filled from layer lay of the map chosen by tabactif. The shared values (tables, tablex, lay,
' tabactif, shapes, rowsel, Interfacex) live outside these handlers, and layactif is called before
' lay and tabactif are read.
Imports MapWinGIS

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Serves both ToolStripButton4 and the Calculer menu item, and ends by showing Calculatrice
    ''' with tablex pointing at the table that was locked.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click, CalculerToolStripMenuItem.Click


        ' Before the reload, the toolbar returns to the full-table state: ToolStripButton2 enabled
        ' and unchecked, ToolStripButton3 enabled and checked, ToolStripButton5 enabled.
        table_vuesel = False
        nomtable = Me.Text
        ToolStripButton2.Enabled = True
        ToolStripButton2.Checked = False 'deselection tout
        ToolStripButton3.Checked = True
        ToolStripButton3.Enabled = True
        ToolStripButton5.Enabled = True

        ' Restores the standard blue-on-white selection colours, replacing any styling the grid
        ' had before the reload.
        DataGridView1.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Blue
        DataGridView1.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
        DataGridView1.DefaultCellStyle.BackColor = System.Drawing.Color.White
        DataGridView1.DefaultCellStyle.ForeColor = System.Drawing.Color.Black


        Principal.Enabled = True
        Call layactif()

        ' dt2 and dt3 are used only on the paired image-table path and dt only on the single-layer
        ' path. Each click builds new tables, so nothing from an earlier load is kept.
        Dim dt As DataTable = New DataTable
        Dim dt2 As DataTable = New DataTable
        Dim dt3 As DataTable = New DataTable
        Dim row As DataRow

        ' This new Shapefile is a placeholder. On the single-layer path it is replaced by the map
        ' object when Interfacex and tabactif match one of the cases below, and otherwise it stays
        ' this unopened instance.
        Dim shpfiles = New MapWinGIS.Shapefile 'recupére les shapefile de l'interface carte
        ' Paired case: a form titled Images_EM or images_EG in layout 3 refreshes two other Table
        ' forms instead of its own grid.
        If (((nomtable = "Images_EM") Or (nomtable = "images_EG")) And Interfacex = 3) Then


            ' tablex is one shared reference reused for both target forms. Here it points at the
            ' form under cletabsel3, which receives selshapefile2's data.
            tablex = tables.Item(cletabsel3)

            ' Field types become column types: INTEGER_FIELD becomes Int64, DOUBLE_FIELD becomes
            ' Double, and every other type is stored as String. Numeric fields therefore keep
            ' numeric columns in the grid.
            For c As Integer = 0 To selshapefile2.NumFields - 1 'boucle en collone
                If selshapefile2.Field(c).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dt2.Columns.Add(selshapefile2.Field(c).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(c).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dt2.Columns.Add(selshapefile2.Field(c).Name, System.Type.GetType("System.Double"))
                Else dt2.Columns.Add(selshapefile2.Field(c).Name, System.Type.GetType("System.String"))
                End If

            Next

            ' Rows are added in shape index order, so grid row r holds shape r. The reselection
            ' further down depends on this.
            For r As Integer = 0 To selshapefile2.NumShapes - 1 'boucle par ligne
                row = dt2.NewRow
                For c As Integer = 0 To selshapefile2.NumFields - 1 'répétion par collone
                    ' CellValue takes the field index first and the shape index second.
                    row(c) = selshapefile2.CellValue(c, r)
                Next
                dt2.Rows.Add(row)
            Next

            ' Add DataTable as DataSource for DataGridView
            tablex.DataGridView1.DataSource = dt2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = System.Drawing.Color.Black

            ' Drops whatever selection the grid made when the new source was bound, so only the
            ' rows listed in shapes end up highlighted.
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False 'deselection tout
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            ' When the shapefile has no selected shapes, the grid stays unselected and is not
            ' scrolled.
            If selshapefile2.NumSelected = 0 Then
            Else
                ' shapes holds shape indexes that are used directly as row indexes; for example,
                ' shapes = {4, 9} selects rows 4 and 9. The same shapes array is applied to both
                ' paired grids.
                For r As Integer = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(r)).Selected = True
                Next


                ' Scrolls so that row rowsel becomes the first visible row of this grid.
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
            ' tablex now switches to the form under cletabsel2, which is filled from selshapefile3
            ' in the same way.
            tablex = tables.Item(cletabsel2)

            For c As Integer = 0 To selshapefile3.NumFields - 1 'boucle en collone

                If selshapefile3.Field(c).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dt3.Columns.Add(selshapefile3.Field(c).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(c).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dt3.Columns.Add(selshapefile3.Field(c).Name, System.Type.GetType("System.Double"))
                Else dt3.Columns.Add(selshapefile3.Field(c).Name, System.Type.GetType("System.String"))
                End If

            Next

            For r As Integer = 0 To selshapefile3.NumShapes - 1 'boucle par ligne
                row = dt3.NewRow
                For c As Integer = 0 To selshapefile3.NumFields - 1 'répétion par collone
                    row(c) = selshapefile3.CellValue(c, r)
                Next
                dt3.Rows.Add(row)
            Next

            ' Add DataTable as DataSource for DataGridView
            tablex.DataGridView1.DataSource = dt3
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = System.Drawing.Color.Black



            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False 'deselection tout
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            ' Same selection rule as the first grid: rows from shapes are marked only when
            ' selshapefile3 reports selected shapes.
            If selshapefile3.NumSelected = 0 Then
            Else

                For r As Integer = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(r)).Selected = True
                Next
            End If
            ' Unlike the first grid, this scroll runs whether or not selshapefile3 has a
            ' selection.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

        Else

            ' The map control depends on the layout and the active tab. Layout 3 accepts tabs 0 to
            ' 2, layout 2 accepts tabs 0 and 1, and layout 1 accepts only tab 0. For example,
            ' Interfacex = 2 with tabactif = 1 reads layer lay from AxMap2.
            If Interfacex = 3 Then
                If tabactif = 0 Then shpfiles = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then shpfiles = Principal.AxMap2.GetObject(lay)
                If tabactif = 2 Then shpfiles = Principal.AxMap3.GetObject(lay)
            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then shpfiles = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then shpfiles = Principal.AxMap2.GetObject(lay)
            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then shpfiles = Principal.AxMap1.GetObject(lay)
            End If ' prend le shapefile active

            ' Same type mapping as the paired grids, applied to the active layer's fields.
            For c As Integer = 0 To shpfiles.NumFields - 1 'boucle en collone

                If shpfiles.Field(c).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dt.Columns.Add(shpfiles.Field(c).Name, System.Type.GetType("System.Int64"))
                ElseIf shpfiles.Field(c).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dt.Columns.Add(shpfiles.Field(c).Name, System.Type.GetType("System.Double"))
                Else dt.Columns.Add(shpfiles.Field(c).Name, System.Type.GetType("System.String"))
                End If

            Next

            For r As Integer = 0 To shpfiles.NumShapes - 1 'boucle par ligne

                row = dt.NewRow()


                For c As Integer = 0 To shpfiles.NumFields - 1 'répétion par collone


                    ' Row r again takes the values of shape r, keeping grid rows aligned with
                    ' shape indexes for the selection step.
                    row(c) = shpfiles.CellValue(c, r)


                Next

                dt.Rows.Add(row)


            Next

            ' Add DataTable as DataSource for DataGridView
            DataGridView1.DataSource = dt

            ' Binding replaces the previous table, so the default selection is cleared before the
            ' rows named in shapes are marked.
            DataGridView1.ClearSelection()
            If shpfiles.NumSelected = 0 Then
            Else

                For r As Integer = 0 To shapes.Length - 1
                    DataGridView1.Rows(shapes(r)).Selected = True
                Next
            End If

            ' Only a bad rowsel in the scroll below is skipped; the trap is cleared right after it.
            ' This applies only on the single-layer path; the paired path above and the Fonctions
            ' handler still throw.
            On Error Resume Next
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            On Error GoTo 0

        End If
        ' Second phase: disable ToolStrip1 and MenuStrip1 on the table or tables being worked on
        ' while the calculator is open. These handlers never enable them again.
        nomtable = Me.Text
        If Interfacex = 3 Then
            If (nomtable = "Images_EM") Or (nomtable = "images_EG") Then
                tablex = tables.Item(cletabsel2)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
                ' tablex is left on the cletabsel3 form, which also receives focus.
                tablex = tables.Item(cletabsel3)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
                tablex.Focus()

            Else
                ' layactif and tabact are called again just before lay and tabactif are combined
                ' into the table key.
                Call layactif()
                Call tabact()
                ' The key is the tab number's text followed by the layer number's text; for
                ' example, tabactif = 1 and lay = 3 give "13".
                cletabsel = tabactif.ToString + lay.ToString 'sélection de la table à travailler à partir d une simple case
                tablex = tables.Item(cletabsel)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
            End If
        Else
            Call layactif()
            Call tabact()
            cletabsel = tabactif.ToString + lay.ToString 'sélection de la table à travailler à partir d une simple case
            tablex = tables.Item(cletabsel)
            tablex.ToolStrip1.Enabled = False
            tablex.MenuStrip1.Enabled = False
        End If
        ' Calculatrice opens only after the target table's toolbar and menu are disabled and
        ' tablex points at that table.
        Calculatrice.Show()
        selcol() 'selectioner en carte les shapes associés à la sélection
    End Sub

    ''' <summary>
    ''' Does the same reload as the Calculer handler and ends with the Fonctions window. The locked
    ''' table's key is built from tabselect and sellay instead of tabactif and lay.
    ''' </summary>
    Private Sub FonctionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FonctionToolStripMenuItem.Click


        ' Resets the same flags, buttons and grid colours as the Calculer handler before
        ' reloading.
        table_vuesel = False
        nomtable = Me.Text

        ToolStripButton2.Enabled = True
        ToolStripButton2.Checked = False 'deselection tout
        ToolStripButton3.Checked = True
        ToolStripButton3.Enabled = True
        ToolStripButton5.Enabled = True

        DataGridView1.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Blue
        DataGridView1.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
        DataGridView1.DefaultCellStyle.BackColor = System.Drawing.Color.White
        DataGridView1.DefaultCellStyle.ForeColor = System.Drawing.Color.Black


        Principal.Enabled = True
        ' layactif still decides which shapefile is read below, even though the table key later
        ' comes from sellay and tabselect.
        Call layactif()

        Dim dt As DataTable = New DataTable
        Dim dt2 As DataTable = New DataTable
        Dim dt3 As DataTable = New DataTable
        Dim row As DataRow

        Dim shpfiles = New MapWinGIS.Shapefile 'recupére les shapefile de l'interface carte
        ' Paired image-table case, as in the Calculer handler: cletabsel3 gets selshapefile2 and
        ' cletabsel2 gets selshapefile3.
        If (((nomtable = "Images_EM") Or (nomtable = "images_EG")) And Interfacex = 3) Then
            tablex = tables.Item(cletabsel3)


            For c As Integer = 0 To selshapefile2.NumFields - 1 'boucle en collone

                If selshapefile2.Field(c).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dt2.Columns.Add(selshapefile2.Field(c).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(c).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dt2.Columns.Add(selshapefile2.Field(c).Name, System.Type.GetType("System.Double"))
                Else dt2.Columns.Add(selshapefile2.Field(c).Name, System.Type.GetType("System.String"))
                End If

            Next

            ' Row r again corresponds to shape r, which the reselection from shapes relies on.
            For r As Integer = 0 To selshapefile2.NumShapes - 1 'boucle par ligne
                row = dt2.NewRow
                For c As Integer = 0 To selshapefile2.NumFields - 1 'répétion par collone
                    row(c) = selshapefile2.CellValue(c, r)
                Next
                dt2.Rows.Add(row)
            Next

            'Add DataTable as DataSource for DataGridView
            tablex.DataGridView1.DataSource = dt2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = System.Drawing.Color.Black

            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False 'deselection tout
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            If selshapefile2.NumSelected = 0 Then
            Else
                For r As Integer = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(r)).Selected = True
                Next

                ' Scrolls the cletabsel3 grid to rowsel only when that shapefile has a selection.
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
            ' tablex switches to the cletabsel2 form for selshapefile3's data.
            tablex = tables.Item(cletabsel2)


            For c As Integer = 0 To selshapefile3.NumFields - 1 'boucle en collone

                If selshapefile3.Field(c).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dt3.Columns.Add(selshapefile3.Field(c).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(c).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dt3.Columns.Add(selshapefile3.Field(c).Name, System.Type.GetType("System.Double"))
                Else dt3.Columns.Add(selshapefile3.Field(c).Name, System.Type.GetType("System.String"))
                End If

            Next

            For r As Integer = 0 To selshapefile3.NumShapes - 1 'boucle par ligne
                row = dt3.NewRow
                For c As Integer = 0 To selshapefile3.NumFields - 1 'répétion par collone
                    row(c) = selshapefile3.CellValue(c, r)
                Next
                dt3.Rows.Add(row)
            Next

            'Add DataTable as DataSource for DataGridView
            tablex.DataGridView1.DataSource = dt3
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = System.Drawing.Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = System.Drawing.Color.Black

            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False 'deselection tout
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            If selshapefile3.NumSelected = 0 Then
            Else

                For r As Integer = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(r)).Selected = True
                Next
            End If
            ' As in the Calculer handler, this last scroll sits outside the selection test, so it
            ' runs even with nothing selected.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
        Else

            ' The map lookup is the same as in the Calculer handler and uses tabactif and lay, not
            ' tabselect and sellay.
            If Interfacex = 3 Then
                If tabactif = 0 Then shpfiles = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then shpfiles = Principal.AxMap2.GetObject(lay)
                If tabactif = 2 Then shpfiles = Principal.AxMap3.GetObject(lay)
            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then shpfiles = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then shpfiles = Principal.AxMap2.GetObject(lay)
            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then shpfiles = Principal.AxMap1.GetObject(lay)
            End If ' prend le shapefile active

            For c As Integer = 0 To shpfiles.NumFields - 1 'boucle en collone

                If shpfiles.Field(c).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    dt.Columns.Add(shpfiles.Field(c).Name, System.Type.GetType("System.Int64"))
                ElseIf shpfiles.Field(c).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    dt.Columns.Add(shpfiles.Field(c).Name, System.Type.GetType("System.Double"))
                Else dt.Columns.Add(shpfiles.Field(c).Name, System.Type.GetType("System.String"))
                End If

            Next

            For r As Integer = 0 To shpfiles.NumShapes - 1 'boucle par ligne

                row = dt.NewRow()


                For c As Integer = 0 To shpfiles.NumFields - 1 'répétion par collone


                    row(c) = shpfiles.CellValue(c, r)


                Next

                dt.Rows.Add(row)


            Next

            'Add DataTable as DataSource for DataGridView
            DataGridView1.DataSource = dt
            ' The default selection made on binding is cleared, then only shapes' indexes are
            ' marked as rows.
            DataGridView1.ClearSelection()
            If shpfiles.NumSelected = 0 Then
            Else
                For r As Integer = 0 To shapes.Length() - 1
                    DataGridView1.Rows(shapes(r)).Selected = True
                Next

            End If
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
        End If
        nomtable = Me.Text
        If Interfacex = 3 Then
            If (nomtable = "Images_EM") Or (nomtable = "images_EG") Then
                tablex = tables.Item(cletabsel2)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
                tablex = tables.Item(cletabsel3)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
                tablex.Focus()
            Else
                ' Here the key comes from tabselect and sellay after layselect and tab are called.
                ' When those differ from tabactif and lay, the table that gets locked is not the
                ' one whose shapefile was just loaded.
                Call layselect()
                Call tab()

                ' For example, tabselect = 0 and sellay = 5 give the key "05".
                cletabsel = tabselect.ToString + sellay.ToString 'sélection de la table à travailler à partir d une simple case
                tablex = tables.Item(cletabsel)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
            End If
        Else
            Call layselect()
            Call tab()

            cletabsel = tabselect.ToString + sellay.ToString 'sélection de la table à travailler à partir d une simple case
            tablex = tables.Item(cletabsel)
            tablex.ToolStrip1.Enabled = False
            tablex.MenuStrip1.Enabled = False
        End If


        ' Fonctions opens with tablex on the locked table, and then selcol runs as in the Calculer
        ' handler.
        Fonctions.Show()
        selcol()

    End Sub
End Class
