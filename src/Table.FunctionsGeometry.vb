' Two click handlers on the table form rebuild attribute grids from MapWinGIS shapefiles and then
' open a modeless tool window: Fonctions for one button, Géométrie for the other button and its
' menu item. Each handler copies a shapefile's fields into DataTable columns and its shapes into
' rows, binds the table to a DataGridView, reselects the rows listed in the shared shapes array
' and scrolls to rowsel. When the form is titled Images_EM or images_EG under Interfacex 3, two
' other forms taken from the shared tables collection are refreshed from selshapefile2 and
' selshapefile3. Otherwise this form is refreshed from layer lay of the map control chosen by
' tabactif. The toolbars and menus of the affected forms are then disabled before the window
' opens, and a third method runs an IDW interpolation into a grid file.
Imports System.Globalization.CultureInfo
Imports System.Threading.Thread
Imports MapWinGIS
Imports MapWinGeoProc.Interpolation

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the Fonctions window after refreshing the grid or grids it will work on.
    ''' </summary>
    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click

        ' Returns this form to the full-table view: table_vuesel is cleared and ToolStripButton3
        ' is checked instead of ToolStripButton2. The grid also gets the same blue-on-white
        ' selection colors that are applied to the paired grids below.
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

        ' Re-enables the main form, whose map controls supply the shapefile in the single-table
        ' branch.
        Principal.Enabled = True

        ' Called before lay, tabactif and the key variables are read below. It is called again
        ' before cletabsel is built at the end.
        layactif()
        ' table feeds this form, while table3 and table4 feed the two paired forms. Each is
        ' created new, so every click binds fresh data rather than appending to an earlier table.
        Dim table As New DataTable
        Dim table3 As New DataTable
        Dim table4 As New DataTable


        Dim Ligne As DataRow
        ' Stays this newly constructed Shapefile if no Interfacex and tabactif combination below
        ' matches.
        Dim shpfl As New Shapefile

        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then

            ' The form keyed by cletabsel3 receives the attributes of selshapefile2. tablex is
            ' reassigned to the second form further down.
            tablex = tables(cletabsel3)
            ' Columns are added in field order so that row index j below lines up with field j.
            ' Integer fields become Int64 columns, double fields become Double columns, and every
            ' other field type is stored as String.
            For k = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(k).Type = FieldType.INTEGER_FIELD Then
                    table3.Columns.Add(selshapefile2.Field(k).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(k).Type = FieldType.DOUBLE_FIELD Then

                    table3.Columns.Add(selshapefile2.Field(k).Name, System.Type.GetType("System.Double"))
                Else
                    table3.Columns.Add(selshapefile2.Field(k).Name, System.Type.GetType("System.String"))

                End If

            Next

            ' Row i holds shape i, so a shape index can be used directly as a grid row index. For
            ' example, shape 4 is row 4, which is what the selection loop relies on.
            For i = 0 To selshapefile2.NumShapes - 1
                Ligne = table3.NewRow

                For j = 0 To selshapefile2.NumFields - 1
                    Ligne(j) = selshapefile2.CellValue(j, i)

                Next

                table3.Rows.Add(Ligne)
            Next

            tablex.DataGridView1.DataSource = table3
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            ' Clears the selection the grid makes on binding, so only the rows listed in shapes
            ' end up selected.
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            ' Rows are reselected only when selshapefile2 reports a selection. Each entry of
            ' shapes is used as a row index, and the scroll to rowsel happens only in that case.
            If selshapefile2.NumSelected = 0 Then

            Else

                For k = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(k)).Selected = True

                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

            End If

            ' The form keyed by cletabsel2 receives selshapefile3, built with the same column
            ' mapping and row order.
            tablex = tables(cletabsel2)
            For k = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(k).Type = FieldType.INTEGER_FIELD Then
                    table4.Columns.Add(selshapefile3.Field(k).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(k).Type = FieldType.DOUBLE_FIELD Then

                    table4.Columns.Add(selshapefile3.Field(k).Name, System.Type.GetType("System.Double"))
                Else
                    table4.Columns.Add(selshapefile3.Field(k).Name, System.Type.GetType("System.String"))

                End If

            Next

            For i = 0 To selshapefile3.NumShapes - 1
                Ligne = table4.NewRow

                For j = 0 To selshapefile3.NumFields - 1
                    Ligne(j) = selshapefile3.CellValue(j, i)

                Next

                table4.Rows.Add(Ligne)
            Next

            tablex.DataGridView1.DataSource = table4
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            ' The same shapes array used for the first form is applied to this second grid.
            If selshapefile3.NumSelected = 0 Then

            Else

                For k = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(k)).Selected = True

                Next


            End If

            ' Unlike the first paired grid, this scroll to rowsel runs whether or not
            ' selshapefile3 has a selection.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

        Else
            ' Interfacex limits which map controls can be used: 3 allows AxMap1 to AxMap3 for
            ' tabactif 0 to 2, 2 allows AxMap1 and AxMap2, and 1 allows only AxMap1. For example,
            ' Interfacex 2 with tabactif 2 matches nothing and leaves shpfl unchanged.
            If Interfacex = 3 Then
                If tabactif = 0 Then
                    shpfl = Principal.AxMap1.get_GetObject(lay)
                End If

                If tabactif = 1 Then
                    shpfl = Principal.AxMap2.get_GetObject(lay)

                End If

                If tabactif = 2 Then
                    shpfl = Principal.AxMap3.get_GetObject(lay)

                End If
            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then
                    shpfl = Principal.AxMap1.get_GetObject(lay)
                End If

                If tabactif = 1 Then
                    shpfl = Principal.AxMap2.get_GetObject(lay)

                End If

            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then
                    shpfl = Principal.AxMap1.get_GetObject(lay)
                End If
            End If

            ' Same field-to-column mapping as for the paired tables, so row and column indices
            ' match shape and field indices.
            For k = 0 To shpfl.NumFields - 1
                If shpfl.Field(k).Type = FieldType.INTEGER_FIELD Then
                    table.Columns.Add(shpfl.Field(k).Name, System.Type.GetType("System.Int64"))
                ElseIf shpfl.Field(k).Type = FieldType.DOUBLE_FIELD Then

                    table.Columns.Add(shpfl.Field(k).Name, System.Type.GetType("System.Double"))
                Else
                    table.Columns.Add(shpfl.Field(k).Name, System.Type.GetType("System.String"))

                End If

            Next

            For i = 0 To shpfl.NumShapes - 1
                Ligne = table.NewRow

                For j = 0 To shpfl.NumFields - 1
                    Ligne(j) = shpfl.CellValue(j, i)

                Next

                table.Rows.Add(Ligne)
            Next

            DataGridView1.DataSource = table
            DataGridView1.ClearSelection()
            ' Rows are reselected only when the layer reports selected shapes, using the entries
            ' of shapes as row indices.
            If shpfl.NumSelected = 0 Then

            Else

                For k = 0 To shapes.Length - 1

                    DataGridView1.Rows(shapes(k)).Selected = True

                Next


            End If

            ' From here to the end of the procedure, any runtime error resumes at the next
            ' statement. A rowsel outside the grid's rows therefore does not stop the method, and
            ' neither do later failures in the key lookups or in showing the window.
            On Error Resume Next
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
        End If

        ' nomtable is read again from the form title so the choice of which forms to lock uses the
        ' current title.
        nomtable = Me.Text
        If Interfacex = 3 Then
            ' In the paired case both forms are locked. tablex is left pointing at the cletabsel3
            ' form, so that form receives the focus.
            If nomtable = "Images_EM" Or nomtable = "images_EG" Then
                tablex = tables(cletabsel2)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
                tablex = tables(cletabsel3)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False


                tablex.Focus()
            Else

                layactif()
                tabact()
                ' The key is the map index followed by the layer handle as text; for example,
                ' tabactif 1 and lay 3 give "13".
                cletabsel = tabactif.ToString & lay.ToString

                tablex = tables(cletabsel)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False

            End If

        Else

            ' Under Interfacex 1 or 2, only the form of the active layer is locked, using the same
            ' key format.
            layactif()
            tabact()
            cletabsel = tabactif.ToString & lay.ToString

            tablex = tables(cletabsel)
            tablex.ToolStrip1.Enabled = False
            tablex.MenuStrip1.Enabled = False


        End If

        ' Shown modeless, so this handler returns while the window stays open. selcol runs right
        ' after the window is shown.
        Fonctions.Show()
        selcol()
    End Sub

    ''' <summary>
    ''' Follows the same steps as the ToolStripButton9 handler but ends by opening Géométrie. It
    ''' handles both the toolbar button and the Géométrie menu item.
    ''' </summary>
    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click, GéométrieToolStripMenuItem.Click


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
        Dim table As New DataTable
        Dim table3 As New DataTable
        Dim table4 As New DataTable


        Dim Ligne As DataRow
        Dim shpfl As New Shapefile

        ' Paired-form case: cletabsel3 gets selshapefile2 and cletabsel2 gets selshapefile3, as in
        ' the Fonctions handler.
        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then

            tablex = tables(cletabsel3)
            For k = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(k).Type = FieldType.INTEGER_FIELD Then
                    table3.Columns.Add(selshapefile2.Field(k).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(k).Type = FieldType.DOUBLE_FIELD Then

                    table3.Columns.Add(selshapefile2.Field(k).Name, System.Type.GetType("System.Double"))
                Else
                    table3.Columns.Add(selshapefile2.Field(k).Name, System.Type.GetType("System.String"))

                End If

            Next

            For i = 0 To selshapefile2.NumShapes - 1
                Ligne = table3.NewRow

                For j = 0 To selshapefile2.NumFields - 1
                    Ligne(j) = selshapefile2.CellValue(j, i)

                Next

                table3.Rows.Add(Ligne)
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

            If selshapefile2.NumSelected = 0 Then

            Else

                For k = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(k)).Selected = True

                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

            End If

            tablex = tables(cletabsel2)
            For k = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(k).Type = FieldType.INTEGER_FIELD Then
                    table4.Columns.Add(selshapefile3.Field(k).Name, System.Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(k).Type = FieldType.DOUBLE_FIELD Then

                    table4.Columns.Add(selshapefile3.Field(k).Name, System.Type.GetType("System.Double"))
                Else
                    table4.Columns.Add(selshapefile3.Field(k).Name, System.Type.GetType("System.String"))

                End If

            Next

            For i = 0 To selshapefile3.NumShapes - 1
                Ligne = table4.NewRow

                For j = 0 To selshapefile3.NumFields - 1
                    Ligne(j) = selshapefile3.CellValue(j, i)

                Next

                table4.Rows.Add(Ligne)
            Next

            tablex.DataGridView1.DataSource = table4
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            If selshapefile3.NumSelected = 0 Then

            Else

                For k = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(k)).Selected = True

                Next


            End If

            ' As in the other handler, this second paired grid scrolls to rowsel even when nothing
            ' is selected.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

        Else
            ' The same map-control choice by Interfacex and tabactif; unmatched combinations keep
            ' the new Shapefile.
            If Interfacex = 3 Then
                If tabactif = 0 Then
                    shpfl = Principal.AxMap1.get_GetObject(lay)
                End If

                If tabactif = 1 Then
                    shpfl = Principal.AxMap2.get_GetObject(lay)

                End If

                If tabactif = 2 Then
                    shpfl = Principal.AxMap3.get_GetObject(lay)

                End If
            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then
                    shpfl = Principal.AxMap1.get_GetObject(lay)
                End If

                If tabactif = 1 Then
                    shpfl = Principal.AxMap2.get_GetObject(lay)

                End If

            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then
                    shpfl = Principal.AxMap1.get_GetObject(lay)
                End If
            End If

            For k = 0 To shpfl.NumFields - 1
                If shpfl.Field(k).Type = FieldType.INTEGER_FIELD Then
                    table.Columns.Add(shpfl.Field(k).Name, System.Type.GetType("System.Int64"))
                ElseIf shpfl.Field(k).Type = FieldType.DOUBLE_FIELD Then

                    table.Columns.Add(shpfl.Field(k).Name, System.Type.GetType("System.Double"))
                Else
                    table.Columns.Add(shpfl.Field(k).Name, System.Type.GetType("System.String"))

                End If

            Next

            For i = 0 To shpfl.NumShapes - 1
                Ligne = table.NewRow

                For j = 0 To shpfl.NumFields - 1
                    Ligne(j) = shpfl.CellValue(j, i)

                Next

                table.Rows.Add(Ligne)
            Next

            DataGridView1.DataSource = table
            DataGridView1.ClearSelection()
            If shpfl.NumSelected = 0 Then

            Else

                For k = 0 To shapes.Length - 1

                    DataGridView1.Rows(shapes(k)).Selected = True

                Next


            End If
            ' Error resumption stays active through the locking steps and the Show call below.
            On Error Resume Next
            DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
        End If

        nomtable = Me.Text
        If Interfacex = 3 Then
            If nomtable = "Images_EM" Or nomtable = "images_EG" Then
                tablex = tables(cletabsel2)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False
                tablex = tables(cletabsel3)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False


                tablex.Focus()
            Else

                layactif()
                tabact()
                cletabsel = tabactif.ToString & lay.ToString

                tablex = tables(cletabsel)
                tablex.ToolStrip1.Enabled = False
                tablex.MenuStrip1.Enabled = False

            End If

        Else

            layactif()
            tabact()
            cletabsel = tabactif.ToString & lay.ToString

            tablex = tables(cletabsel)
            tablex.ToolStrip1.Enabled = False
            tablex.MenuStrip1.Enabled = False


        End If


        ' Opens Géométrie modeless once the grids are rebuilt and the table forms' toolbars and
        ' menus are disabled.
        Géométrie.Show()
        selcol()

    End Sub


    ''' <summary>
    ''' Interpolates the values of field index 1 of the point shapefile by inverse distance
    ''' weighting and writes an ASCII grid with cells of 2 by 2 map units. It uses MapWinGeoProc's
    ''' IDW routine with fixed input and output paths.
    ''' </summary>
    Private Sub ToolStripButton11_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim gr As New Grid

        Dim entry As String = "C:\C\punti.shp"
        Dim Field As Integer = 1
        Dim Output As String = "C:\C\dem.asc"
        Dim CellSizeX As Integer = 2
        Dim CellSizeY As Integer = 2
        Call MapWinGeoProc.Interpolation.IDW(entry, Field, Output, CellSizeX, CellSizeY)


    End Sub
End Class
