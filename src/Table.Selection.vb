' Keeps a table form's attribute grid and the map selection of its layer in step, through toolbar
' buttons and selection menu items. Each grid handler first calls layactif and tabact, then
' rebuilds a DataTable from shapefile fields and binds it to a DataGridView, either with selected
' shapes only (ToolStripButton2, table_vuesel True) or with all shapes and the selected rows
' highlighted (ToolStripButton3, table_vuesel False). When the caption is Images_EM or images_EG
' and Interfacex is 3, the two tables held in tables under cletabsel3 and cletabsel2 are filled
' from selshapefile2 and selshapefile3, and this form's own grid is left as it is. The menu
' handlers run a shared selection routine and then call selcol, with croixpremEMEG and selectident
' called only under set conditions.
Imports MapWinGIS

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zooms one map to the selected shapes of layer lay. The map is chosen by the caption first,
    ''' then by tabactif. Afterwards the histo, memoindex and maxindex values of that map are reset
    ''' and Principal.ToolStripButton11 is enabled, whether or not the zoom succeeded.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        'zoomer sur la sélection dans le champ actif
        Call layactif()

        ' The branches below read lay and tabactif, and layactif and tabact run before them on
        ' every click.
        Call tabact()
        ' Caption tests are case-sensitive: "images_EG" (lower-case i) goes to AxMap3, and
        ' "Images_EM" or "Images_MS" go to AxMap2, ahead of any tabactif test. This first branch
        ' shows the French message whatever LN is.
        If Text = "images_EG" Then
            ' ZoomToSelected returns False when no shape of the layer is selected, and only then
            ' is the message shown.
            If Principal.AxMap3.ZoomToSelected(lay) <> True Then
                MsgBox("La sélection est vide dans la couche active !")
            End If
            ' Each map keeps its own trio of values: suffix 3 for AxMap3, 2 for AxMap2 and 1 for
            ' AxMap1. The branches below reset the matching trio in the same way.
            histo3 = False
            memoindex3 = 0
            Principal.ToolStripButton11.Enabled = True

            maxindex3 = False
        ElseIf Text = "Images_EM" Or Text = "Images_MS" Then
            If Principal.AxMap2.ZoomToSelected(lay) <> True Then
                If LN = "FR" Then
                    MsgBox("La sélection est vide dans la couche active !")
                Else
                    MsgBox("The selection is empty in the active layer!")
                End If
            End If
            histo2 = False
            memoindex2 = 0
            Principal.ToolStripButton11.Enabled = True

            maxindex2 = False
        Else
            ' tabactif 0 maps to AxMap1, 1 to AxMap2 and 2 to AxMap3. Any other value zooms
            ' nothing and resets nothing.
            If tabactif = 0 Then
                If Principal.AxMap1.ZoomToSelected(lay) <> True Then
                    If LN = "FR" Then
                        MsgBox("La sélection est vide dans la couche active !")
                    Else
                        MsgBox("The selection is empty in the active layer!")
                    End If
                End If
                histo1 = False
                memoindex1 = 0
                Principal.ToolStripButton11.Enabled = True

                maxindex1 = False
            ElseIf tabactif = 2 Then
                If Principal.AxMap3.ZoomToSelected(lay) <> True Then
                    If LN = "FR" Then
                        MsgBox("La sélection est vide dans la couche active !")
                    Else
                        MsgBox("The selection is empty in the active layer!")
                    End If
                End If
                histo3 = False
                memoindex3 = 0
                Principal.ToolStripButton11.Enabled = True

                maxindex3 = False
            ElseIf tabactif = 1 Then
                If Principal.AxMap2.ZoomToSelected(lay) <> True Then
                    If LN = "FR" Then
                        MsgBox("La sélection est vide dans la couche active !")
                    Else
                        MsgBox("The selection is empty in the active layer!")
                    End If
                End If
                histo2 = False
                memoindex2 = 0
                Principal.ToolStripButton11.Enabled = True

                maxindex2 = False
            End If
        End If


    End Sub

    Private Sub ToolStrip1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseEnter
        ' Gives this form the focus as soon as the pointer enters the toolbar.
        Me.Focus()
    End Sub

    Private Sub ToolStripButton1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripButton1.MouseMove
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Shows only the selected records. The grid is coloured blue on white for every row, so all
    ''' visible rows look selected, and the button states are set to the opposite of those in
    ''' ToolStripButton3_Click.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click

        'affiche les enregistrements sélectionnés uniquement
        table_vuesel = True
        nomtable = Me.Text
        Me.ToolStripButton2.Checked = True
        Me.ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = True
        ToolStripButton3.Checked = False
        ToolStripButton5.Enabled = True
        Me.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
        Me.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
        ' The normal back colour is also blue, so a row still looks selected if its selection is
        ' cleared later.
        Me.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
        Me.DataGridView1.DefaultCellStyle.ForeColor = Color.White

        Principal.Enabled = True
        Call layactif()
        Call tabact()
        Dim datatab As New DataTable
        Dim datatabe2 As New DataTable
        Dim datatabe3 As New DataTable
        Dim ligne As DataRow
        Dim selshapefile1 As New ShapefileClass
        'Erreur si l'on clique sur un dbl clic avec l'outil sel

        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then
            ' Case-sensitive test: "Images_EM" or lower-case "images_EG" with Interfacex 3. The
            ' table found under cletabsel3 is filled from selshapefile2, and the one under
            ' cletabsel2 from selshapefile3.
            tablex = tables.Item(cletabsel3)

            ' Column types follow the field types: INTEGER_FIELD becomes Int64, DOUBLE_FIELD
            ' becomes Double and anything else becomes String. Columns are added in field order,
            ' so ligne(j) below lines up with CellValue(j, i). For example, fields ID (integer),
            ' AREA (double) and NAME (string) give columns of type Int64, Double and String.
            For i1 = 0 To selshapefile2.NumFields - 1

                If selshapefile2.Field(i1).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    datatabe2.Columns.Add(selshapefile2.Field(i1).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(i1).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    datatabe2.Columns.Add(selshapefile2.Field(i1).Name, Type.GetType("System.Double"))
                Else
                    datatabe2.Columns.Add(selshapefile2.Field(i1).Name, Type.GetType("System.String"))
                End If
            Next

            ' Only selected shapes get a row, so grid rows are numbered by selection order and not
            ' by shape index. For example, with shapes 2 and 5 selected, they become rows 0 and 1.
            For i = 0 To selshapefile2.NumShapes - 1
                If selshapefile2.ShapeSelected(i) = True Then
                    ligne = datatabe2.NewRow()
                    For j = 0 To selshapefile2.NumFields - 1
                        ligne(j) = selshapefile2.CellValue(j, i)
                    Next
                    datatabe2.Rows.Add(ligne)
                End If
            Next
            tablex.DataGridView1.DataSource = datatabe2

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.White

            ' SelectAll marks every row, which matches a view that holds selected shapes only.
            tablex.DataGridView1.SelectAll()
            tablex.ToolStripButton2.Checked = True
            tablex.ToolStripButton3.Checked = False

            tablex.ToolStripButton3.Enabled = True
            table_vuesel = True
            ' tablex is reused, so from here on every setting goes to the second table.
            tablex = tables.Item(cletabsel2)
            For i1 = 0 To selshapefile3.NumFields - 1

                If selshapefile3.Field(i1).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    datatabe3.Columns.Add(selshapefile3.Field(i1).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(i1).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    datatabe3.Columns.Add(selshapefile3.Field(i1).Name, Type.GetType("System.Double"))
                Else
                    datatabe3.Columns.Add(selshapefile3.Field(i1).Name, Type.GetType("System.String"))
                End If
            Next

            For i = 0 To selshapefile3.NumShapes - 1
                If selshapefile3.ShapeSelected(i) = True Then
                    ligne = datatabe3.NewRow()
                    For j = 0 To selshapefile3.NumFields - 1
                        ligne(j) = selshapefile3.CellValue(j, i)
                    Next
                    datatabe3.Rows.Add(ligne)
                End If
            Next

            tablex.DataGridView1.DataSource = datatabe3

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.White

            tablex.DataGridView1.SelectAll()
            tablex.ToolStripButton2.Checked = True
            tablex.ToolStripButton3.Checked = False

            tablex.ToolStripButton3.Enabled = True
            table_vuesel = True


        Else
            ' Outside the dual-table case, only this form's grid is rebuilt, from activshapefile.
            For i = 0 To activshapefile.NumFields - 1
                If activshapefile.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    datatab.Columns.Add(activshapefile.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf activshapefile.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    datatab.Columns.Add(activshapefile.Field(i).Name, Type.GetType("System.Double"))
                Else
                    datatab.Columns.Add(activshapefile.Field(i).Name, Type.GetType("System.String"))
                End If
            Next
            ' With no shape of the layer selected, the table is bound with columns only, giving an
            ' empty grid.
            If activshapefile.NumSelected = 0 Then
                DataGridView1.DataSource = datatab
            Else


                ' Same selected-only filling as above, so row k is the k-th selected shape.
                For i = 0 To activshapefile.NumShapes - 1
                    If activshapefile.ShapeSelected(i) = True Then
                        ligne = datatab.NewRow()
                        For j = 0 To activshapefile.NumFields - 1
                            ligne(j) = activshapefile.CellValue(j, i)
                        Next
                        datatab.Rows.Add(ligne)
                    End If
                Next

                DataGridView1.DataSource = datatab
                DataGridView1.SelectAll()
            End If
        End If
        ' Runs after either branch.
        Call selectenregtable()

    End Sub

    ''' <summary>
    ''' Shows all records and highlights the selected ones. One row is added per shape in index
    ''' order, so grid row i is shape i. This lets the values in shapes be used directly as row
    ''' indices.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click

        'affiche tous les enregistrements avec les sélectionnés en coloriés
        table_vuesel = False
        nomtable = Me.Text
        Me.ToolStripButton2.Enabled = True
        Me.ToolStripButton2.Checked = False
        Me.ToolStripButton3.Checked = True
        Me.ToolStripButton3.Enabled = True
        ToolStripButton5.Enabled = True
        Me.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
        Me.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
        Me.DataGridView1.DefaultCellStyle.BackColor = Color.White

        Principal.Enabled = True
        Call layactif()

        Dim datatab As New DataTable
        Dim datatabe2 As New DataTable
        Dim datatabe3 As New DataTable
        Dim ligne As DataRow
        Dim selshapefile1 As New Shapefile
        'Erreur si l'on clique sur un dbl clic avec l'outil sel

        If (nomtable = "Images_EM" Or nomtable = "images_EG") And Interfacex = 3 Then
            ' Same two-table routing as in ToolStripButton2_Click, but every shape gets a row
            ' here.
            tablex = tables.Item(cletabsel3)

            For i1 = 0 To selshapefile2.NumFields - 1

                If selshapefile2.Field(i1).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    datatabe2.Columns.Add(selshapefile2.Field(i1).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(i1).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    datatabe2.Columns.Add(selshapefile2.Field(i1).Name, Type.GetType("System.Double"))
                Else
                    datatabe2.Columns.Add(selshapefile2.Field(i1).Name, Type.GetType("System.String"))
                End If
            Next
            ' With no filter, row numbers equal shape indices. For example, shape 7 lands on row
            ' 7, which the selection loop below relies on.
            For i = 0 To selshapefile2.NumShapes - 1
                ligne = datatabe2.NewRow()
                For j = 0 To selshapefile2.NumFields - 1
                    ligne(j) = selshapefile2.CellValue(j, i)
                Next
                datatabe2.Rows.Add(ligne)
            Next
            tablex.DataGridView1.DataSource = datatabe2

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            ' Any selection left after binding is cleared, so that only the rows listed in shapes
            ' end up selected.
            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False
            ' With nothing selected in selshapefile2, the Then branch is empty and the table stays
            ' cleared and unscrolled.
            If selshapefile2.NumSelected = 0 Then
            Else
                For i = 0 To shapes.Length - 1
                    ' Each value of shapes must be a valid row index of this table, which holds
                    ' selshapefile2.NumShapes rows.
                    tablex.DataGridView1.Rows(shapes(i)).Selected = True
                Next
                tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
            ' tablex now points to the second table, which is filled from selshapefile3.
            tablex = tables.Item(cletabsel2)


            For i1 = 0 To selshapefile3.NumFields - 1

                If selshapefile3.Field(i1).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    datatabe3.Columns.Add(selshapefile3.Field(i1).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(i1).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    datatabe3.Columns.Add(selshapefile3.Field(i1).Name, Type.GetType("System.Double"))
                Else
                    datatabe3.Columns.Add(selshapefile3.Field(i1).Name, Type.GetType("System.String"))
                End If
            Next
            For i = 0 To selshapefile3.NumShapes - 1
                ligne = datatabe3.NewRow()
                For j = 0 To selshapefile3.NumFields - 1
                    ligne(j) = selshapefile3.CellValue(j, i)
                Next
                datatabe3.Rows.Add(ligne)
            Next

            tablex.DataGridView1.DataSource = datatabe3

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            tablex.DataGridView1.ClearSelection()
            tablex.ToolStripButton2.Checked = False
            tablex.ToolStripButton3.Checked = True
            tablex.ToolStripButton2.Enabled = True
            table_vuesel = False

            ' Rows are selected only when selshapefile3 has a selection.
            If selshapefile3.NumSelected = 0 Then
            Else
                For i = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(i)).Selected = True
                Next
            End If
            ' This scroll to rowsel runs whether or not selshapefile3 has a selection.
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel


        Else
            ' The layer is read from the map that matches Interfacex and tabactif. Interfacex 1
            ' accepts tabactif 0, Interfacex 2 accepts 0 or 1, and Interfacex 3 accepts 0 to 2.
            ' Any other pair keeps the Shapefile created on this line.
            Dim shpfile As New Shapefile
            If Interfacex = 3 Then
                If tabactif = 0 Then
                    shpfile = Principal.AxMap1.GetObject(lay)
                End If
                If tabactif = 1 Then
                    shpfile = Principal.AxMap2.GetObject(lay)
                End If
                If tabactif = 2 Then
                    shpfile = Principal.AxMap3.GetObject(lay)
                End If
            End If
            If Interfacex = 2 Then
                If tabactif = 0 Then
                    shpfile = Principal.AxMap1.GetObject(lay)
                End If
                If tabactif = 1 Then
                    shpfile = Principal.AxMap2.GetObject(lay)
                End If
            End If
            If Interfacex = 1 Then
                If tabactif = 0 Then
                    shpfile = Principal.AxMap1.GetObject(lay)
                End If
            End If

            ' Same field-to-column typing as in ToolStripButton2_Click.
            For i = 0 To shpfile.NumFields - 1
                If shpfile.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    datatab.Columns.Add(shpfile.Field(i).Name, Type.GetType("System.Int64"))
                ElseIf shpfile.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    datatab.Columns.Add(shpfile.Field(i).Name, Type.GetType("System.Double"))
                Else
                    datatab.Columns.Add(shpfile.Field(i).Name, Type.GetType("System.String"))
                End If
            Next
            ' Every shape gets a row, so grid row i is shape i.
            For i = 0 To shpfile.NumShapes - 1
                ligne = datatab.NewRow()
                For j = 0 To shpfile.NumFields - 1
                    ligne(j) = shpfile.CellValue(j, i)
                Next
                datatab.Rows.Add(ligne)
            Next

            DataGridView1.DataSource = datatab
            DataGridView1.ClearSelection()
            If shpfile.NumSelected = 0 Then
                'Erreur si l'on clique sur un dbl clic avec l'outil sel
            Else
                ' shapes holds the row indices to highlight, and rowsel the row to scroll to.
                For i = 0 To shapes.Length - 1
                    DataGridView1.Rows(shapes(i)).Selected = True
                Next
                'Si aucune ligne sélectionnée sauter la ligne suivante
                On Error Resume Next
                ' Once On Error Resume Next has run, any error in this line or in the rest of the
                ' procedure, including the sort-mode loop, is passed over.
                DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            End If
        End If


        ' tables is read from 1 to Count. Every column of every open table is set to Programmatic
        ' sort mode, so a header click does not reorder rows by itself. The all-records view
        ' relies on row i matching shape i.
        For t = 1 To tables.Count
            Dim t1 As Table = tables.Item(t)
            For Each c As DataGridViewColumn In t1.DataGridView1.Columns
                c.SortMode = DataGridViewColumnSortMode.Programmatic
            Next
        Next


    End Sub


    ''' <summary>
    ''' Select all: tout_sel runs, then selcol, then croixpremEMEG and selectident under their
    ''' conditions.
    ''' </summary>
    Private Sub RechercheToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tout_selToolStripMenuItem.Click
        'sélectionner tout
        Call tout_sel()
        Call selcol()
        If LN = "FR" Then
            ' And binds tighter than Or. croixpremEMEG therefore runs when the file name ends in
            ' "Images_EM.shp" (13 characters) with a selection and Interfacex 2, or when
            ' selshapefile3 or selshapefile2 has any selection. The English branch below tests
            ' "Images_MS.shp" instead.
            If (Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp") And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                Call croixpremEMEG()
            End If

        Else
            If (Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp") And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                Call croixpremEMEG()
            End If

        End If
        ' selectident runs only while ident is True.
        If ident Then
            Call selectident()
        End If

    End Sub

    ''' <summary>
    ''' Invert selection: invers_sel runs first, so every test below sees the inverted selection.
    ''' </summary>
    Private Sub Inverser_selToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Inverser_selToolStripMenuItem.Click
        'sélectionner inverser la sélection
        Call invers_sel()

        If LN = "FR" Then
            ' Because And binds tighter than Or, the drawings under loc3_hndl on AxMap2 and AxMap3
            ' are cleared, and effacerform is called, in two cases. The first is when nom is
            ' "Images_EM" with no selection and Interfacex 2. The second is when selshapefile2 or
            ' selshapefile3 has nothing selected.
            If selshapefile.NumSelected = 0 And nom = "Images_EM" And Interfacex = 2 Or selshapefile2.NumSelected = 0 Or selshapefile3.NumSelected = 0 Then
                Principal.AxMap2.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)
                Call effacerform()
            End If

        Else
            If selshapefile.NumSelected = 0 And nom = "Images_MS" And Interfacex = 2 Or selshapefile2.NumSelected = 0 Or selshapefile3.NumSelected = 0 Then
                Principal.AxMap2.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)
                Call effacerform()
            End If

        End If
        ' After the clearing step, the follow-up matches the select-all handler: selcol, the
        ' croixpremEMEG test, and selectident when ident is True.
        Call selcol()
        tableouverte = False
        If LN = "FR" Then
            If (Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp") And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                Call croixpremEMEG()
            End If

        Else
            If (Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp") And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                Call croixpremEMEG()
            End If

        End If
        If ident Then
            Call selectident()
        End If


    End Sub

    ''' <summary>
    ''' Cancel selection: annul_sel runs, then selcol.
    ''' </summary>
    Private Sub Annuler_selToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Annuler_selToolStripMenuItem.Click
        'si les Données sélectionnées sont les images simulées
        Call annul_sel()
        Call selcol()

        ' The drawing under loc3_hndl is cleared on all three maps only for these three names. The
        ' test is case-sensitive, with lower-case "images_EG".
        If nom = "images_EG" Or nom = "Images_EM" Or nom = "Images_MS" Then
            Principal.AxMap1.ClearDrawing(loc3_hndl)
            Principal.AxMap2.ClearDrawing(loc3_hndl)
            Principal.AxMap3.ClearDrawing(loc3_hndl)
        End If
    End Sub

    ''' <summary>
    ''' Opens the RequêteSQL form with Show, which does not wait for the form to close. selcol and
    ''' selectident therefore run straight away, before any expression is entered there.
    ''' </summary>
    Private Sub Expression_selToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Expression_selToolStripMenuItem.Click

        Principal.ToolStripButton50.Enabled = True
        RequêteSQL.Show()
        Call selcol()
        If ident Then
            Call selectident()
        End If


    End Sub

End Class
