' Handles toolbar and menu actions of a Table form that shows a map layer's attributes in
' DataGridView1. The dropdown handler sets the shared navigation mode modetable and copies its
' caption, French or English by LN, to every open table and to Identifier.ComboBox2. The two
' field-editing menu items open their editor form, reset the toolbar, and rebind the grid from the
' current layer's shapefile; for the two image tables under Interfacex 3 they instead rebind both
' tables from selshapefile2 and selshapefile3. The grid's DataError and CellValidating handlers
' switch editing buttons off and back on through the shared errortable flag. The last handlers
' highlight one category on the first map or set modetable alone.
Imports System.Windows.Forms
Imports MapWinGIS
Imports FieldType = MapWinGIS.FieldType
Imports System.Environment
Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each block tests one dropdown entry: index 2 gives mode 2 (Locate), index 1 gives mode 1
    ''' (Zoom), and index 0 gives mode 0 (Move). The blocks run in that order and none exits early,
    ''' so if more than one entry reported Selected, the index 0 block would set the final state.
    ''' </summary>
    Private Sub ToolStripSplitButton2_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStripSplitButton2.DropDownItemClicked
        If Me.ToolStripSplitButton2.DropDownItems.Item(2).Selected = True Then
            ' LN only chooses the caption language; modetable gets the same value in both
            ' branches.
            If LN = "FR" Then
                Me.ToolStripSplitButton2.Text = "Situer"
                modetable = 2
                ' tables is walked by position from 1 to Count, so every open Table, this one
                ' included, shows the same caption. Identifier.ComboBox2 is then pointed at that
                ' same string.
                For i = 1 To tables.Count
                    Dim l As Table = tables(i)
                    l.ToolStripSplitButton2.Text = "Situer"
                Next
                Identifier.ComboBox2.SelectedItem = "Situer"
            Else
                Me.ToolStripSplitButton2.Text = "Locate"
                modetable = 2
                For i = 1 To tables.Count
                    Dim l As Table = tables(i)
                    l.ToolStripSplitButton2.Text = "Locate"
                Next
                Identifier.ComboBox2.SelectedItem = "Locate"
            End If

        End If
        If Me.ToolStripSplitButton2.DropDownItems.Item(1).Selected = True Then
            If LN = "FR" Then
                Me.ToolStripSplitButton2.Text = "Zoomer"
                modetable = 1
                For i = 1 To tables.Count
                    Dim l As Table = tables(i)
                    l.ToolStripSplitButton2.Text = "Zoomer"
                Next
                Identifier.ComboBox2.SelectedItem = "Zoomer"
            Else
                Me.ToolStripSplitButton2.Text = "Zoom"
                modetable = 1
                For i = 1 To tables.Count
                    Dim l As Table = tables(i)
                    l.ToolStripSplitButton2.Text = "Zoom"
                Next
                Identifier.ComboBox2.SelectedItem = "Zoom"
            End If

        End If
        If Me.ToolStripSplitButton2.DropDownItems.Item(0).Selected = True Then
            If LN = "FR" Then
                Me.ToolStripSplitButton2.Text = "Se déplacer"
                modetable = 0
                For i = 1 To tables.Count
                    Dim l As Table = tables(i)
                    l.ToolStripSplitButton2.Text = "Se déplacer"
                Next
                Identifier.ComboBox2.SelectedItem = "Se déplacer"
            Else
                Me.ToolStripSplitButton2.Text = "Move"
                modetable = 0
                For i = 1 To tables.Count
                    Dim l As Table = tables(i)
                    l.ToolStripSplitButton2.Text = "Move"
                Next
                Identifier.ComboBox2.SelectedItem = "Move"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows modifertypechamp and resets this form's toolbar: Button2 is enabled but unchecked,
    ''' Button3 is checked, and Button5 is enabled. It then restores the grid colours, re-enables
    ''' Principal and rebuilds the grid data from the active shapefile.
    ''' </summary>
    Private Sub ModifierLeTypeDunChampToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModifierLeTypeDunChampToolStripMenuItem.Click
        'grisage de la table et affichage de la table de vue lors d'un changement de type sur une couche 
        nomtable = Me.Text
        modifertypechamp.Show()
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

        ' layactif runs before any lookup here. The lookup below reads tabactif and lay, and the
        ' image branch reads cletabsel2, cletabsel3, selshapefile2 and selshapefile3.
        layactif()
        Dim shape As New DataTable
        Dim s_SF2 As New DataTable
        Dim s_SF3 As New DataTable
        Dim row As DataRow
        Dim sf As New Shapefile
        ' The title test is case-sensitive, and the two titles differ in the case of their first
        ' letter. Only with Interfacex 3 does this branch rebuild both image tables and exit; in
        ' every other case the single-layer path below runs.
        If (Me.Text = "Images_EM" Or Me.Text = "images_EG") And Interfacex = 3 Then
            ' The grid under key cletabsel3 is filled first and receives selshapefile2's
            ' attributes; the grid under cletabsel2 is filled second and receives selshapefile3's.
            tablex = tables(cletabsel3)

            ' Field types map to column types: INTEGER_FIELD becomes Int64, DOUBLE_FIELD becomes
            ' Double, and every other type becomes String. Column j keeps field j's name and
            ' position, so row.Item(j) below lines up with CellValue(j, i).
            For j = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(j).Type = FieldType.INTEGER_FIELD Then
                    s_SF2.Columns.Add(selshapefile2.Field(j).Name, System.Type.GetType("System.Int64"))

                ElseIf selshapefile2.Field(j).Type = FieldType.DOUBLE_FIELD Then
                    s_SF2.Columns.Add(selshapefile2.Field(j).Name, System.Type.GetType("System.Double"))
                Else
                    s_SF2.Columns.Add(selshapefile2.Field(j).Name, System.Type.GetType("System.String"))

                End If
            Next
            ' One DataRow is added per shape, in shape order, so grid row i stands for shape i.
            ' This is what lets the selection loop index Rows directly with the shape indices held
            ' in shapes.
            For i As Integer = 0 To selshapefile2.NumShapes - 1
                row = s_SF2.NewRow
                For j = 0 To selshapefile2.NumFields - 1
                    row.Item(j) = selshapefile2.CellValue(j, i)
                Next
                s_SF2.Rows.Add(row)

            Next

            tablex.DataGridView1.DataSource = s_SF2

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            ' The selection is cleared after binding, so only the rows named in shapes end up
            ' highlighted.
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            ' shapes and rowsel are shared state filled elsewhere. Each entry of shapes is used as
            ' a row index, so it has to be below the grid's row count. Example: shapes = {4, 9}
            ' and rowsel = 4 highlight rows 4 and 9 and bring row 4 to the top of the view.
            If selshapefile2.NumSelected <> 0 Then
                For j = 0 To shapes.Length - 1

                    tablex.DataGridView1.Rows(shapes(j)).Selected = True
                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If


            ' tablex now points to the second table. s_SF3 is a separate DataTable, so the two
            ' grids do not share a data source.
            tablex = tables(cletabsel2)


            For j = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(j).Type = FieldType.INTEGER_FIELD Then
                    s_SF3.Columns.Add(selshapefile3.Field(j).Name, System.Type.GetType("System.Int64"))

                ElseIf selshapefile3.Field(j).Type = FieldType.DOUBLE_FIELD Then
                    s_SF3.Columns.Add(selshapefile3.Field(j).Name, System.Type.GetType("System.Double"))
                Else
                    s_SF3.Columns.Add(selshapefile3.Field(j).Name, System.Type.GetType("System.String"))

                End If
            Next
            For i As Integer = 0 To selshapefile3.NumShapes - 1
                row = s_SF3.NewRow
                For j = 0 To selshapefile3.NumFields - 1
                    row.Item(j) = selshapefile3.CellValue(j, i)
                Next
                s_SF3.Rows.Add(row)

            Next
            tablex.DataGridView1.DataSource = s_SF3

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            ' The test looks at selshapefile3, but the row indices applied still come from the
            ' same shapes array used for the first table.
            If selshapefile3.NumSelected <> 0 Then
                For j = 0 To shapes.Length - 1

                    tablex.DataGridView1.Rows(shapes(j)).Selected = True
                Next

            End If

            ' Unlike the first table, this scroll runs even when nothing is selected, as long as
            ' rowsel is a row of this grid.
            If rowsel >= 0 AndAlso rowsel < tablex.DataGridView1.RowCount Then
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
            ' Exit Sub keeps the single-layer rebinding below from also running on this form's own
            ' grid.
            Exit Sub
        End If
        ' The map control follows tabactif (0 is AxMap1, 1 is AxMap2, 2 is AxMap3), limited by
        ' Interfacex: 3 allows all three maps, 2 the first two, and 1 only AxMap1. Example:
        ' Interfacex 2 with tabactif 1 reads layer lay from AxMap2. If no case matches, sf stays
        ' the new Shapefile created above.
        If Interfacex = 3 Then
            If tabactif = 0 Then

                sf = Principal.AxMap1.GetObject(lay)

            End If
            If tabactif = 1 Then

                sf = Principal.AxMap2.GetObject(lay)

            End If
            If tabactif = 2 Then

                sf = Principal.AxMap3.GetObject(lay)

            End If
        End If

        If Interfacex = 2 Then
            If tabactif = 0 Then

                sf = Principal.AxMap1.GetObject(lay)

            End If
            If tabactif = 1 Then

                sf = Principal.AxMap2.GetObject(lay)

            End If

        End If

        If Interfacex = 1 Then
            If tabactif = 0 Then

                sf = Principal.AxMap1.GetObject(lay)

            End If

        End If

        ' This uses the same field-to-column mapping as the image tables, here building the
        ' DataTable bound to this form's own grid.
        For j = 0 To sf.NumFields - 1
            If sf.Field(j).Type = FieldType.INTEGER_FIELD Then
                shape.Columns.Add(sf.Field(j).Name, System.Type.GetType("System.Int64"))

            ElseIf sf.Field(j).Type = FieldType.DOUBLE_FIELD Then
                shape.Columns.Add(sf.Field(j).Name, System.Type.GetType("System.Double"))
            Else
                shape.Columns.Add(sf.Field(j).Name, System.Type.GetType("System.String"))

            End If
        Next
        For i As Integer = 0 To sf.NumShapes - 1
            row = shape.NewRow
            For j = 0 To sf.NumFields - 1
                row.Item(j) = sf.CellValue(j, i)
            Next
            shape.Rows.Add(row)

        Next
        DataGridView1.DataSource = shape

        DataGridView1.ClearSelection()



        ' As in the image branch, rows from shapes are reselected and rowsel is scrolled to only
        ' when the layer reports a selection.
        If sf.NumSelected <> 0 Then
            For j = 0 To shapes.Length - 1

                DataGridView1.Rows(shapes(j)).Selected = True
            Next
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

        End If

    End Sub

    ''' <summary>
    ''' Runs on the next cell validation after a DataError. When errortable is set, it finds the
    ''' target table the same way DataError does, turns Button5 and Button7 back on, and clears the
    ''' flag; otherwise it does nothing.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        If errortable Then
            If nomtable = "Images_EM" And Interfacex = 3 Then
                tablex = tables(cletabsel2)
            ElseIf nomtable = "images_EG" And Interfacex = 3 Then
                tablex = tables(cletabsel3)
            Else
                Dim keyid As String
                ' The key is tabactif's digits followed by lay's, so tabactif 1 and lay 3 give
                ' "13". It has to match the string key the table was stored under in tables.
                keyid = tabactif.ToString & lay.ToString
                tablex = tables(keyid)
            End If

            tablex.ToolStripButton5.Enabled = True
            tablex.ToolStripButton7.Enabled = True
            errortable = False
        End If
    End Sub

    ''' <summary>
    ''' Disables Button5 and Button7 on the target table, shows the message and sets errortable so
    ''' that CellValidating can undo it. The target comes from nomtable, which the menu handlers set
    ''' to the form's title. Under Interfacex 3, "Images_EM" maps to cletabsel2 and "images_EG" to
    ''' cletabsel3; any other case uses the tabactif-and-lay key.
    ''' </summary>
    Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        If nomtable = "Images_EM" And Interfacex = 3 Then
            tablex = tables(cletabsel2)
        ElseIf nomtable = "images_EG" And Interfacex = 3 Then
            tablex = tables(cletabsel3)
        Else
            Dim keyid As String
            keyid = tabactif.ToString & lay.ToString
            tablex = tables(keyid)
        End If


        tablex.ToolStripButton5.Enabled = False
        tablex.ToolStripButton7.Enabled = False

        MsgBox("erreur de saisie")
        ' This flag is the only link between the two handlers; CellValidating reads it and resets
        ' it.
        errortable = True
    End Sub

    ''' <summary>
    ''' Runs the same sequence as the field-type handler above but opens Réorganiserchamps instead
    ''' of modifertypechamp. The grid, selection and scroll rules are identical, so the two handlers
    ''' stay in step only if both are edited.
    ''' </summary>
    Private Sub RéorganiserLesChampsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RéorganiserLesChampsToolStripMenuItem.Click
        'grisage de la table et affichage de la table de vue lors d'un changement de type sur une couche 
        nomtable = Me.Text
        Réorganiserchamps.Show()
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
        Dim shape As New DataTable
        Dim s_SF2 As New DataTable
        Dim s_SF3 As New DataTable
        Dim row As DataRow
        Dim sf As New Shapefile
        ' In the image branch, selshapefile2 fills cletabsel3's grid and selshapefile3 fills
        ' cletabsel2's grid, and then the handler exits.
        If (Me.Text = "Images_EM" Or Me.Text = "images_EG") And Interfacex = 3 Then
            tablex = tables(cletabsel3)

            For j = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(j).Type = FieldType.INTEGER_FIELD Then
                    s_SF2.Columns.Add(selshapefile2.Field(j).Name, System.Type.GetType("System.Int64"))

                ElseIf selshapefile2.Field(j).Type = FieldType.DOUBLE_FIELD Then
                    s_SF2.Columns.Add(selshapefile2.Field(j).Name, System.Type.GetType("System.Double"))
                Else
                    s_SF2.Columns.Add(selshapefile2.Field(j).Name, System.Type.GetType("System.String"))

                End If
            Next
            For i As Integer = 0 To selshapefile2.NumShapes - 1
                row = s_SF2.NewRow
                For j = 0 To selshapefile2.NumFields - 1
                    row.Item(j) = selshapefile2.CellValue(j, i)
                Next
                s_SF2.Rows.Add(row)

            Next

            tablex.DataGridView1.DataSource = s_SF2

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            ' The first table's scroll to rowsel runs only when selshapefile2 has a selection, and
            ' it does not check rowsel against the row count.
            If selshapefile2.NumSelected <> 0 Then
                For j = 0 To shapes.Length - 1

                    tablex.DataGridView1.Rows(shapes(j)).Selected = True
                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If


            tablex = tables(cletabsel2)


            For j = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(j).Type = FieldType.INTEGER_FIELD Then
                    s_SF3.Columns.Add(selshapefile3.Field(j).Name, System.Type.GetType("System.Int64"))

                ElseIf selshapefile3.Field(j).Type = FieldType.DOUBLE_FIELD Then
                    s_SF3.Columns.Add(selshapefile3.Field(j).Name, System.Type.GetType("System.Double"))
                Else
                    s_SF3.Columns.Add(selshapefile3.Field(j).Name, System.Type.GetType("System.String"))

                End If
            Next
            For i As Integer = 0 To selshapefile3.NumShapes - 1
                row = s_SF3.NewRow
                For j = 0 To selshapefile3.NumFields - 1
                    row.Item(j) = selshapefile3.CellValue(j, i)
                Next
                s_SF3.Rows.Add(row)

            Next
            tablex.DataGridView1.DataSource = s_SF3

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            If selshapefile3.NumSelected <> 0 Then
                For j = 0 To shapes.Length - 1

                    tablex.DataGridView1.Rows(shapes(j)).Selected = True
                Next

            End If

            ' The second table's scroll is range-checked against its own row count and runs even
            ' when nothing is selected.
            If rowsel >= 0 AndAlso rowsel < tablex.DataGridView1.RowCount Then
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
            Exit Sub
        End If
        ' The map is chosen by Interfacex and tabactif exactly as in the field-type handler.
        If Interfacex = 3 Then
            If tabactif = 0 Then

                sf = Principal.AxMap1.GetObject(lay)

            End If
            If tabactif = 1 Then

                sf = Principal.AxMap2.GetObject(lay)

            End If
            If tabactif = 2 Then

                sf = Principal.AxMap3.GetObject(lay)

            End If
        End If

        If Interfacex = 2 Then
            If tabactif = 0 Then

                sf = Principal.AxMap1.GetObject(lay)

            End If
            If tabactif = 1 Then

                sf = Principal.AxMap2.GetObject(lay)

            End If

        End If

        If Interfacex = 1 Then
            If tabactif = 0 Then

                sf = Principal.AxMap1.GetObject(lay)

            End If

        End If

        For j = 0 To sf.NumFields - 1
            If sf.Field(j).Type = FieldType.INTEGER_FIELD Then
                shape.Columns.Add(sf.Field(j).Name, System.Type.GetType("System.Int64"))

            ElseIf sf.Field(j).Type = FieldType.DOUBLE_FIELD Then
                shape.Columns.Add(sf.Field(j).Name, System.Type.GetType("System.Double"))
            Else
                shape.Columns.Add(sf.Field(j).Name, System.Type.GetType("System.String"))

            End If
        Next
        For i As Integer = 0 To sf.NumShapes - 1
            row = shape.NewRow
            For j = 0 To sf.NumFields - 1
                row.Item(j) = sf.CellValue(j, i)
            Next
            shape.Rows.Add(row)

        Next
        ' This form's own grid gets the layer table. The selection is cleared, then the rows in
        ' shapes are reselected when the layer has a selection.
        DataGridView1.DataSource = shape

        DataGridView1.ClearSelection()



        If sf.NumSelected <> 0 Then
            For j = 0 To shapes.Length - 1

                DataGridView1.Rows(shapes(j)).Selected = True
            Next
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

        End If

    End Sub

    ''' <summary>
    ''' Each pass takes the layer that AxMap1 holds under handle 0 and rebuilds its categories as
    ''' unique values of field index 1. ApplyExpressions then assigns each shape to its category.
    ''' </summary>
    Private Sub ToolStripButton11_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton11.Click
        For i As Integer = 0 To Contrôle.Legend1.Layers.Count
            Dim sf As New Shapefile
            sf = Principal.AxMap1.GetObject(0)
            sf.Categories.Generate(1, tkClassificationType.ctUniqueValues, 0)
            sf.Categories.ApplyExpressions()
            Dim val As String
            ' idcible is compared as text with each category's Name. Matching categories stay
            ' visible and get the fill colour; every other category is hidden, so only shapes in
            ' the matching category remain drawn.
            val = idcible.ToString
            For j As Integer = 0 To sf.Categories.Count - 1
                If sf.Categories.Item(j).Name = val Then
                    sf.Categories.Item(j).DrawingOptions.Visible = True

                    sf.Categories.Item(j).DrawingOptions.FillColor = 156 ' rouge
                Else

                    sf.Categories.Item(j).DrawingOptions.Visible = False
                End If
            Next

            ' The redraw makes the new category visibility show on the map.
            Principal.AxMap1.Redraw()
        Next
    End Sub


    ''' <summary>
    ''' These three handlers set only modetable, using the same codes as the dropdown (0 Move, 1
    ''' Zoom, 2 Locate). Unlike the dropdown handler, they leave the captions on the tables and
    ''' Identifier.ComboBox2 unchanged.
    ''' </summary>
    Private Sub SeDéplacerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SeDéplacerToolStripMenuItem.Click
        modetable = 0
    End Sub

    Private Sub ZoomerToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ZoomerToolStripMenuItem1.Click
        modetable = 1
    End Sub

    Private Sub SituerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SituerToolStripMenuItem.Click
        modetable = 2
    End Sub
End Class
