' Attribute-table window handlers that leave edit mode and keep the chosen column visible. The
' first handler resets the toolbars of every window in the shared tables collection to read-only,
' then rebuilds grid rows from map shapefile data and restores the previous scroll position and
' selection. The other two handlers highlight and scroll to the column picked in
' ToolStripComboBox1. For "Images_EM" or "images_EG" with Interfacex = 3, each handler acts on the
' linked windows tables(cletabsel2) and tables(cletabsel3) rather than on this form. State is
' shared through module-level variables such as tablex, nomtable, table_vuesel, rowsel, shapes,
' tabactif and lay.
Imports MapWinGIS ' importation de l'espace de nom
Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces each grid's DataSource with rows rebuilt from shapefile attributes, so values typed
    ''' into the grid but not written to the shapefile are dropped from view.
    ''' </summary>
    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click

        editmode = False
        clicdown = True
        ' tables is read with keys 1 through Count, so it is indexed from 1.
        For cle = 1 To tables.Count
            tablex = tables(cle)
            ' EditProgrammatically stops the user from editing cells by typing or clicking; only
            ' code can change them.
            tablex.DataGridView1.EditMode = DataGridViewEditMode.EditProgrammatically
            tablex.ToolStripButton5.Image = My.Resources.edit
            tablex.ToolStripButton5.Enabled = True
            tablex.ToolStripButton5.Checked = False
            tablex.ToolStripButton7.Enabled = False
            ' From here to the end of the procedure, any runtime error, including one in the grid
            ' rebuild below, is skipped and execution continues with the next statement.
            On Error Resume Next
            tablex.DataGridView1.CurrentCell = Nothing
            tablex.MenuStrip1.Enabled = True
            tablex.EditionToolStripMenuItem.Enabled = True
            tablex.EditionToolStripMenuItem.Enabled = True
            tablex.ToolStripButton1.Enabled = True
            ' table_vuesel keeps ToolStripButton2 disabled during this loop only, because the flag
            ' is cleared right after the loop.
            If table_vuesel Then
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

        Next cle
        table_vuesel = False
        'code pour sortir du mode modif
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
        ' Each name in this Dim gets its own new DataTable: table for this form, and table2 and
        ' table3 for the two linked windows.
        Dim table, table2, table3 As New DataTable
        Dim row1 As DataRow
        Dim shapesel As New Shapefile
        ' The name tests are case-sensitive and match "Images_EM" and "images_EG" exactly. Both
        ' linked windows are rebuilt whichever of the two this form is.
        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then
            tablex = tables(cletabsel3)
            tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Maps shapefile field types to column types: INTEGER_FIELD becomes Int64,
            ' DOUBLE_FIELD becomes Double, and any other type becomes String.
            For fld = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(fld).Type = FieldType.INTEGER_FIELD Then
                    table2.Columns.Add(selshapefile2.Field(fld).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(fld).Type = FieldType.DOUBLE_FIELD Then
                    table2.Columns.Add(selshapefile2.Field(fld).Name, Type.GetType("System.Double"))
                Else
                    table2.Columns.Add(selshapefile2.Field(fld).Name, Type.GetType("System.String"))
                End If
            Next
            ' Adds one row per shape, in shape order, so grid row i holds shape i. For example, 3
            ' fields and 10 shapes give 10 rows of 3 cells.
            For cell = 0 To selshapefile2.NumShapes - 1
                row1 = table2.NewRow()
                For f = 0 To selshapefile2.NumFields - 1
                    ' CellValue takes the field index first and the shape index second.
                    row1(f) = selshapefile2.CellValue(f, cell)
                Next
                table2.Rows.Add(row1)
            Next
            tablex.DataGridView1.DataSource = table2
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            ' Scrolls back to the saved row rowsel, since rebinding the grid resets its scroll
            ' position.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            ' Selection is restored only when the shapefile has selected shapes. The shape indexes
            ' in shapes are reused as row indexes, which holds because rows follow shape order.
            If selshapefile2.NumSelected = 0 Then
            Else
                For s As Integer = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(s)).Selected = True
                Next
            End If
            ' Second linked window, which gets selshapefile3 data. It reuses the same rowsel and
            ' shapes values as the first window.
            tablex = tables(cletabsel2)

            tablex.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            For fld = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(fld).Type = FieldType.INTEGER_FIELD Then
                    table3.Columns.Add(selshapefile3.Field(fld).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(fld).Type = FieldType.DOUBLE_FIELD Then
                    table3.Columns.Add(selshapefile3.Field(fld).Name, Type.GetType("System.Double"))
                Else
                    table3.Columns.Add(selshapefile3.Field(fld).Name, Type.GetType("System.String"))
                End If
            Next
            For cell = 0 To selshapefile3.NumShapes - 1
                row1 = table3.NewRow()
                For f = 0 To selshapefile3.NumFields - 1
                    row1(f) = selshapefile3.CellValue(f, cell)
                Next
                table3.Rows.Add(row1)
            Next
            tablex.DataGridView1.DataSource = table3
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            If selshapefile3.NumSelected = 0 Then
            Else
                For s As Integer = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(s)).Selected = True
                Next
            End If
        Else
            ' Chooses the map control from the layout number and the active tab. If no pair
            ' matches, shapesel stays the empty Shapefile created above.
            If Interfacex = 3 Then
                If tabactif = 0 Then shapesel = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then shapesel = Principal.AxMap2.GetObject(lay)
                If tabactif = 2 Then shapesel = Principal.AxMap3.GetObject(lay)
            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then shapesel = Principal.AxMap1.GetObject(lay)
                If tabactif = 1 Then shapesel = Principal.AxMap2.GetObject(lay)
            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then shapesel = Principal.AxMap1.GetObject(lay)
            End If
            If Interfacex = 4 Then
                If tabactif = 0 Then shapesel = Principal.AxMap1.GetObject(lay)

                ' In layout 4, tab 1 reads from AxMap3 and not from AxMap2.
                If tabactif = 1 Then shapesel = Principal.AxMap3.GetObject(lay)
            End If

            For fld = 0 To shapesel.NumFields - 1
                If shapesel.Field(fld).Type = FieldType.INTEGER_FIELD Then
                    table.Columns.Add(shapesel.Field(fld).Name, Type.GetType("System.Int64"))
                ElseIf shapesel.Field(fld).Type = FieldType.DOUBLE_FIELD Then
                    table.Columns.Add(shapesel.Field(fld).Name, Type.GetType("System.Double"))
                Else
                    table.Columns.Add(shapesel.Field(fld).Name, Type.GetType("System.String"))
                End If
            Next
            For cell = 0 To shapesel.NumShapes - 1
                row1 = table.NewRow()
                For f = 0 To shapesel.NumFields - 1
                    row1(f) = shapesel.CellValue(f, cell)

                Next
                table.Rows.Add(row1)
            Next
            ' In this branch only this form's grid is rebuilt. Its colours were already reset
            ' before the branch.
            DataGridView1.DataSource = table
            DataGridView1.ClearSelection()
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            If shapesel.NumSelected = 0 Then
            Else
                For s As Integer = 0 To shapes.Length - 1
                    DataGridView1.Rows(shapes(s)).Selected = True
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Makes the chosen column's header bold, shows the field's type in ToolStripLabel3, and
    ''' scrolls the grid so the column is visible. layactif and tabact are called before tabactif
    ''' and the table name are used.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Call layactif()
        Call tabact()
        nomtable = Me.Text
        Dim select1 = ToolStripComboBox1.SelectedIndex
        ' Stops when the index is beyond this grid's last column.
        If select1 > DataGridView1.Columns.Count - 1 Then Exit Sub
        ' "Images_EM" pairs with window cletabsel2 and field types from selshapefile3, and
        ' "images_EG" pairs with cletabsel3 and selshapefile2. These are the same pairings the
        ' grids were filled with.
        If nomtable = "Images_EM" And Interfacex = 3 Then
            tablex = tables(cletabsel2)
            'restauration de text 
            For col = 0 To DataGridView1.Columns.Count - 1
                tablex.DataGridView1.Columns(col).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Regular)
            Next
            ' The column index is read from the linked window's own combo box, not from this one.
            colsel = tablex.ToolStripComboBox1.SelectedIndex
            tablex.DataGridView1.Columns(colsel).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Bold)
            tablex.ToolStripLabel3.Text = selshapefile3.Field(colsel).Type.ToString

            On Error Resume Next
            ' A frozen column cannot become the first scrolled column, so the scroll is skipped
            ' for it.
            If Not tablex.DataGridView1.Columns(colsel).Frozen Then
                tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = colsel
            End If
        ElseIf nomtable = "images_EG" And Interfacex = 3 Then
            tablex = tables(cletabsel3)
            'restauration de text 
            For col = 0 To DataGridView1.Columns.Count - 1
                tablex.DataGridView1.Columns(col).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Regular)
            Next
            colsel = tablex.ToolStripComboBox1.SelectedIndex
            tablex.DataGridView1.Columns(colsel).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Bold)
            tablex.ToolStripLabel3.Text = selshapefile2.Field(colsel).Type.ToString

            On Error Resume Next
            If Not tablex.DataGridView1.Columns(colsel).Frozen Then
                tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = colsel
            End If
        Else
            'restauration de text 
            For col = 0 To DataGridView1.Columns.Count - 1
                DataGridView1.Columns(col).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Regular)
            Next
            colsel = ToolStripComboBox1.SelectedIndex
            ' SelectedIndex is -1 when nothing is chosen. The bold header and type label are then
            ' skipped, and the scroll attempt below is absorbed by On Error Resume Next.
            If colsel <> -1 Then
                DataGridView1.Columns(colsel).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Bold)
                ToolStripLabel3.Text = activshapefile.Field(colsel).Type.ToString
            End If
            On Error Resume Next
            If Not DataGridView1.Columns(colsel).Frozen Then
                DataGridView1.FirstDisplayedScrollingColumnIndex = colsel
            End If
            DataGridView1.Refresh()
            DataGridView1.Focus()
        End If
        ' In the last branch, tablex is whichever window the shared variable last pointed to, so
        ' focus may move to another window.
        tablex.DataGridView1.Focus()
    End Sub

    ''' <summary>
    ''' Scrolls again to the column chosen in the combo box without changing header fonts. The
    ''' table-name and window routing is the same as in the selection handler.
    ''' </summary>
    Private Sub ToolStripButton8_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton8.Click

        nomtable = Me.Text
        Dim select1 = ToolStripComboBox1.SelectedIndex
        If select1 > DataGridView1.Columns.Count - 1 Then Exit Sub
        If nomtable = "Images_EM" And Interfacex = 3 Then
            tablex = tables(cletabsel2)

            On Error Resume Next
            If Not tablex.DataGridView1.Columns(select1).Frozen Then
                tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = select1
            End If
        ElseIf nomtable = "images_EG" And Interfacex = 3 Then
            tablex = tables(cletabsel3)

            On Error Resume Next
            If Not tablex.DataGridView1.Columns(select1).Frozen Then
                tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = select1
            End If
        Else
            ' AndAlso means an index of -1 is never used to read Columns.
            If select1 <> -1 AndAlso Not DataGridView1.Columns(select1).Frozen Then
                On Error Resume Next
                DataGridView1.FirstDisplayedScrollingColumnIndex = select1
            End If
        End If
    End Sub
End Class
