' Opens attribute-table windows for the layer picked in the legend of the current tab, and keeps
' the module-wide globals that describe the active and selection layers. affichtable first calls
' layactif and tabact. It then stops the other tabs' maps from sending mouse-down and select-box
' events and builds a key from the tab index and the layer handle. For the two image layers it
' opens a pair of windows, and for any other layer it opens one. Each window turns shapefile
' fields into DataTable columns, adds one row per shape, marks selected rows and shows a selection
' count. Windows are registered in the tables collection under their key, so a second request for
' the same key opens nothing.
Option Explicit On
Imports MapWinGIS
Imports System.Math
Imports MapWinGeoProc.Topology
Imports MapWinGeoProc
Imports Microsoft.VisualBasic

Partial Module Module1

    ''' <summary>
    ''' Relies on globals set elsewhere: selshapefile, selshapefile2 and selshapefile3, the
    ''' cletabsel keys and the shapes index array. It reads lay and nom only after layactif has
    ''' refreshed them.
    ''' </summary>
    Public Sub affichtable()

        Dim tableactiv As New DataTable
        Dim tableselect As New DataTable
        Dim tableselect2 As New DataTable
        Dim rowactiv As DataRow
        Dim form As New Table
        Dim form2 As New Table
        Dim form3 As New Table

        Dim int As Integer
        Dim cle As String

        Dim snom As String

        Dim I As Integer
        Dim apos As Integer
        Dim J As Integer, K As Integer


        layactif()
        tabact()

        ' int keeps its default of 0 when no branch matches, for example tab 1 with Interfacex =
        ' 1. In that case no map has its events turned off.
        If Contrôle.TabControl1.SelectedIndex = 0 Then
            int = 0
            Principal.AxMap2.SendMouseDown = False
            Principal.AxMap3.SendMouseDown = False
            Principal.AxMap2.SendSelectBoxFinal = False
            Principal.AxMap3.SendSelectBoxFinal = False
        End If
        If (Interfacex = 2 Or Interfacex = 3) And Contrôle.TabControl1.SelectedIndex = 1 Then
            int = 1
            Principal.AxMap1.SendMouseDown = False
            Principal.AxMap3.SendMouseDown = False
            Principal.AxMap1.SendSelectBoxFinal = False
            Principal.AxMap3.SendSelectBoxFinal = False
        End If
        If Interfacex = 3 And Contrôle.TabControl1.SelectedIndex = 2 Then
            int = 2
            Principal.AxMap1.SendMouseDown = False
            Principal.AxMap2.SendMouseDown = False
            Principal.AxMap1.SendSelectBoxFinal = False
            Principal.AxMap2.SendSelectBoxFinal = False
        End If

        ' The key is the tab digit followed by the layer handle. Tab 1 with handle 4 gives "14",
        ' the same form layactif uses for codeactiv and layselect uses for codeselect.
        cle = int.ToString & lay.ToString
        form.Name = cle
        form.Text = nom

        ' For the paired image layers, the partner windows' keys are rebuilt by scanning the
        ' legends. The prefix "2" or "1" matches the tab digit of cle, so a key can equal cle when
        ' that layer is the one being opened. If several layers match, the last one scanned wins.
        ' If none matches, the old key value stays.
        If (nom = "images_EG" Or nom = "Images_EM") And Interfacex = 3 Then

            If Interfacex = 3 Then

                For I = 0 To Contrôle.Legend3.Map.NumLayers - 1
                    apos = Contrôle.Legend3.Map.LayerHandle(I)
                    snom = Contrôle.Legend3.Map.LayerName(apos)
                    J = snom.LastIndexOf(" (")
                    If Left(snom, J) = "images_EG" Then
                        cletabsel3 = "2" & apos
                    End If
                Next I

            End If

            For I = 0 To Contrôle.Legend2.Map.NumLayers - 1
                apos = Contrôle.Legend2.Map.LayerHandle(I)
                snom = Contrôle.Legend2.Map.LayerName(apos)
                J = snom.LastIndexOf(" (")
                If Left(snom, J) = "Images_EM" Then
                    cletabsel2 = "1" & apos
                End If
            Next I
        End If

        ' Opening Images_EM on interface 3 opens its window, filled from selshapefile3, and also
        ' the images_EG window, filled from selshapefile2.
        If nom = "Images_EM" And Interfacex = 3 Then

            form2.Name = cletabsel2
            form2.Text = "Images_EM"
            ' A duplicate key jumps to L0, which writes the status of form and leaves. Errors
            ' later in this block also land at L0, and the window stays registered.
            On Error GoTo L0
            tables.Add(form2, cletabsel2)

            ' Integer fields become Int64 columns and double fields become Double columns. Every
            ' other field type is stored as String.
            For J = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(J).Type = FieldType.INTEGER_FIELD Then
                    tableselect2.Columns.Add(selshapefile3.Field(J).Name, Type.GetType("System.Int64"))
                Else
                    If selshapefile3.Field(J).Type = FieldType.DOUBLE_FIELD Then
                        tableselect2.Columns.Add(selshapefile3.Field(J).Name, Type.GetType("System.Double"))
                    Else
                        tableselect2.Columns.Add(selshapefile3.Field(J).Name, Type.GetType("System.String"))
                    End If
                End If
            Next
            ' CellValue takes (field, shape), so row J of the table holds shape J. The selection
            ' loop further down relies on grid row index equalling shape index.
            For J = 0 To selshapefile3.NumShapes - 1
                rowactiv = tableselect2.NewRow
                For K = 0 To selshapefile3.NumFields - 1
                    rowactiv(K) = selshapefile3.CellValue(K, J)
                Next K
                tableselect2.Rows.Add(rowactiv)
            Next J

            form2.Focus()
            form2.DataGridView1.DataSource = tableselect2
            form2.Show()
            ' Header visual styles must be off for the header BackColor to take effect. Freezing
            ' column 0 keeps it visible when the grid scrolls sideways.
            form2.DataGridView1.EnableHeadersVisualStyles = False
            form2.DataGridView1.Columns.Item(0).HeaderCell.Style.BackColor = Color.Orchid
            form2.DataGridView1.Columns(0).Frozen = True
            form2.DataGridView1.ClearSelection()
            form2.Update()
            ' Sorting is disabled so grid rows stay in shape order, which keeps Rows(J) matching
            ' shape J.
            For J = 0 To form2.DataGridView1.ColumnCount - 1
                form2.DataGridView1.Columns(J).SortMode = DataGridViewColumnSortMode.NotSortable
            Next J

            ' The combo lists field names in field order with the first one preselected. A
            ' shapefile with no fields makes SelectedIndex = 0 throw, and the handler sends that
            ' to L0.
            form2.ToolStripComboBox1.Items.Clear()
            For J = 0 To selshapefile3.NumFields - 1
                form2.ToolStripComboBox1.Items.Add(selshapefile3.Field(J).Name)
            Next J
            form2.ToolStripComboBox1.SelectedIndex = 0

            ' Rows are highlighted only when the key being opened equals the stored selection key
            ' for this layer.
            If cle = cletabsel2 Then
                For J = 0 To selshapefile3.NumShapes - 1
                    If selshapefile3.ShapeSelected(J) Then form2.DataGridView1.Rows(J).Selected = True
                Next J
            End If
            ' With 3 of 10 shapes selected, the text reads "3 sur 10 sélectionné(s)".
            form2.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " sur " & selshapefile3.NumShapes.ToString & " sélectionné(s)"

            ' The images_EG window is built the same way, but from selshapefile2 and under
            ' cletabsel3.
            If Interfacex = 3 Then

                form3.Text = "images_EG"
                form3.Name = cletabsel3
                On Error GoTo L0
                ' If cletabsel3 is already registered, control goes to L0. The Images_EM window
                ' already shown stays open.
                tables.Add(form3, cletabsel3)

                For J = 0 To selshapefile2.NumFields - 1
                    If selshapefile2.Field(J).Type = FieldType.INTEGER_FIELD Then
                        tableselect.Columns.Add(selshapefile2.Field(J).Name, Type.GetType("System.Int64"))
                    Else
                        If selshapefile2.Field(J).Type = FieldType.DOUBLE_FIELD Then
                            tableselect.Columns.Add(selshapefile2.Field(J).Name, Type.GetType("System.Double"))
                        Else
                            tableselect.Columns.Add(selshapefile2.Field(J).Name, Type.GetType("System.String"))
                        End If
                    End If
                Next
                For J = 0 To selshapefile2.NumShapes - 1
                    rowactiv = tableselect.NewRow
                    For K = 0 To selshapefile2.NumFields - 1
                        rowactiv(K) = selshapefile2.CellValue(K, J)
                    Next K
                    tableselect.Rows.Add(rowactiv)
                Next J

                form3.Focus()
                form3.DataGridView1.DataSource = tableselect
                form3.Show()
                form3.DataGridView1.EnableHeadersVisualStyles = False
                form3.DataGridView1.Columns(0).Frozen = True
                form3.DataGridView1.Columns.Item(0).HeaderCell.Style.BackColor = Color.Orchid
                form3.DataGridView1.ClearSelection()
                form3.Update()
                For J = 0 To form3.DataGridView1.ColumnCount - 1
                    form3.DataGridView1.Columns(J).SortMode = DataGridViewColumnSortMode.NotSortable
                Next J

                form3.ToolStripComboBox1.Items.Clear()
                For J = 0 To selshapefile2.NumFields - 1
                    form3.ToolStripComboBox1.Items.Add(selshapefile2.Field(J).Name)
                Next J
                form3.ToolStripComboBox1.SelectedIndex = 0

                If cle = cletabsel2 Then
                    For J = 0 To selshapefile2.NumShapes - 1
                        If selshapefile2.ShapeSelected(J) Then form3.DataGridView1.Rows(J).Selected = True
                    Next J
                End If
                form3.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " sur " & selshapefile2.NumShapes.ToString & " sélectionné(s)"

            End If

            ' Leaving here keeps the single-window path below from also running for this layer.
            Exit Sub

        End If

        ' Opening images_EG builds the same pair in the other order: the EG window first, then the
        ' EM window.
        If nom = "images_EG" And Interfacex = 3 Then

            form3.Text = "images_EG"
            form3.Name = cletabsel3
            On Error GoTo L0
            tables.Add(form3, cletabsel3)

            For J = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(J).Type = FieldType.INTEGER_FIELD Then
                    tableselect.Columns.Add(selshapefile2.Field(J).Name, Type.GetType("System.Int64"))
                Else
                    If selshapefile2.Field(J).Type = FieldType.DOUBLE_FIELD Then
                        tableselect.Columns.Add(selshapefile2.Field(J).Name, Type.GetType("System.Double"))
                    Else
                        tableselect.Columns.Add(selshapefile2.Field(J).Name, Type.GetType("System.String"))
                    End If
                End If
            Next
            For J = 0 To selshapefile2.NumShapes - 1
                rowactiv = tableselect.NewRow
                For K = 0 To selshapefile2.NumFields - 1
                    rowactiv(K) = selshapefile2.CellValue(K, J)
                Next K
                tableselect.Rows.Add(rowactiv)
            Next J

            form3.Focus()
            form3.DataGridView1.DataSource = tableselect
            form3.Show()
            form3.DataGridView1.EnableHeadersVisualStyles = False
            form3.DataGridView1.Columns(0).Frozen = True
            form3.DataGridView1.Columns.Item(0).HeaderCell.Style.BackColor = Color.Orchid
            form3.DataGridView1.ClearSelection()
            form3.Update()
            For J = 0 To form3.DataGridView1.ColumnCount - 1
                form3.DataGridView1.Columns(J).SortMode = DataGridViewColumnSortMode.NotSortable
            Next J

            form3.ToolStripComboBox1.Items.Clear()
            For J = 0 To selshapefile2.NumFields - 1
                form3.ToolStripComboBox1.Items.Add(selshapefile2.Field(J).Name)
            Next J
            form3.ToolStripComboBox1.SelectedIndex = 0

            ' The highlight loop runs only when the opened key is the EG key.
            If cle = cletabsel3 Then
                For J = 0 To selshapefile2.NumShapes - 1
                    If selshapefile2.ShapeSelected(J) Then form3.DataGridView1.Rows(J).Selected = True
                Next J
            End If
            form3.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " sur " & selshapefile2.NumShapes.ToString & " sélectionné(s)"

            form2.Text = "Images_EM"
            form2.Name = cletabsel2
            ' A duplicate EM key jumps to L0 after the EG window has already been shown and
            ' registered.
            On Error GoTo L0
            tables.Add(form2, cletabsel2)

            For J = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(J).Type = FieldType.INTEGER_FIELD Then
                    tableselect2.Columns.Add(selshapefile3.Field(J).Name, Type.GetType("System.Int64"))
                Else
                    If selshapefile3.Field(J).Type = FieldType.DOUBLE_FIELD Then
                        tableselect2.Columns.Add(selshapefile3.Field(J).Name, Type.GetType("System.Double"))
                    Else
                        tableselect2.Columns.Add(selshapefile3.Field(J).Name, Type.GetType("System.String"))
                    End If
                End If
            Next
            For J = 0 To selshapefile3.NumShapes - 1
                rowactiv = tableselect2.NewRow
                For K = 0 To selshapefile3.NumFields - 1
                    rowactiv(K) = selshapefile3.CellValue(K, J)
                Next K
                tableselect2.Rows.Add(rowactiv)
            Next J

            form2.Focus()
            form2.DataGridView1.DataSource = tableselect2
            form2.Show()
            form2.DataGridView1.EnableHeadersVisualStyles = False
            form2.DataGridView1.Columns(0).Frozen = True
            form2.DataGridView1.Columns.Item(0).HeaderCell.Style.BackColor = Color.Orchid
            form2.DataGridView1.ClearSelection()
            form2.Update()
            For J = 0 To form2.DataGridView1.ColumnCount - 1
                form2.DataGridView1.Columns(J).SortMode = DataGridViewColumnSortMode.NotSortable
            Next J

            form2.ToolStripComboBox1.Items.Clear()
            For J = 0 To selshapefile3.NumFields - 1
                form2.ToolStripComboBox1.Items.Add(selshapefile3.Field(J).Name)
            Next J
            form2.ToolStripComboBox1.SelectedIndex = 0

            If cle = cletabsel3 Then
                For J = 0 To selshapefile3.NumShapes - 1
                    If selshapefile3.ShapeSelected(J) Then form2.DataGridView1.Rows(J).Selected = True
                Next J
            End If
            form2.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " sur " & selshapefile3.NumShapes.ToString & " sélectionné(s)"

            ' Ends the pair case before the generic single-layer path.
            Exit Sub

        End If

        ' Collection.Add throws when the key is already present. The jump to L0 then skips
        ' building a second window for the same tab and layer. Any later error lands at L1: a window
        ' not shown yet is taken out of the collection, so it can be opened again; a shown window is
        ' finished at L0.
        On Error GoTo L0
        tables.Add(form, cle)
        On Error GoTo L1

        ' This count comes from selshapefile. When the path runs to its end it falls into L0,
        ' where the text is replaced with counts from activshapefile.
        If LN = "FR" Then
            form.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " sur " & selshapefile.NumShapes.ToString & " sélectionné(s)"
        Else
            form.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " out of " & selshapefile.NumShapes.ToString & " selected"
        End If

        'Remplissage de la table active
        For I = 0 To activshapefile.NumFields - 1
            If activshapefile.Field(I).Type = FieldType.INTEGER_FIELD Then
                tableactiv.Columns.Add(activshapefile.Field(I).Name, Type.GetType("System.Int64"))
            Else
                If activshapefile.Field(I).Type = FieldType.DOUBLE_FIELD Then
                    tableactiv.Columns.Add(activshapefile.Field(I).Name, Type.GetType("System.Double"))
                Else
                    tableactiv.Columns.Add(activshapefile.Field(I).Name, Type.GetType("System.String"))
                End If
            End If
        Next
        For I = 0 To activshapefile.NumShapes - 1
            rowactiv = tableactiv.NewRow
            For J = 0 To activshapefile.NumFields - 1
                rowactiv(J) = activshapefile.CellValue(J, I)
            Next J
            tableactiv.Rows.Add(rowactiv)
        Next I

        form.Focus()

        form.DataGridView1.DataSource = tableactiv
        form.Show()
        form.DataGridView1.EnableHeadersVisualStyles = False
        form.DataGridView1.Columns.Item(0).Frozen = True
        form.DataGridView1.Columns.Item(0).HeaderCell.Style.BackColor = Color.Orchid
        form.DataGridView1.ClearSelection()
        form.Update()

        For J = 0 To form.DataGridView1.ColumnCount - 1
            form.DataGridView1.Columns(J).SortMode = DataGridViewColumnSortMode.NotSortable
        Next J

        ' shapes holds shape indices. With shapes = {2, 5} and only shape 5 selected in
        ' selshapefile, only grid row 5 is selected. An index past the last row raises an error.
        ' That error goes to L1, where the window is already visible, so execution resumes at L0.
        If cle = cletabsel AndAlso selshapefile.NumShapes > 0 Then
            Dim col As Integer = shapes.Length - 1
            For J = 0 To col
                Dim fin As Integer = shapes(J)
                If selshapefile.ShapeSelected(fin) Then form.DataGridView1.Rows(fin).Selected = True
            Next
        End If

' Reached both by a jump from a duplicate key and by falling through after a successful build. On
' Error GoTo 0 lets any error here reach the caller.
L0:
        On Error GoTo 0
        If LN = "FR" Then
            form.ToolStripStatusLabel1.Text = activshapefile.NumSelected.ToString & " sur " & activshapefile.NumShapes.ToString & " sélectionné(s)"
        Else
            form.ToolStripStatusLabel1.Text = activshapefile.NumSelected.ToString & " out of " & activshapefile.NumShapes.ToString & " selected"
        End If
        Exit Sub

' A window that failed before Show is removed from tables and disposed, so the same key can be
' added on the next call. A visible window keeps its registration and is finished at L0.
L1:
        If form.Visible Then Resume L0
        tables.Remove(cle)
        form.Dispose()

    End Sub

    ''' <summary>
    ''' Sets the active-layer globals from the legend selection of the current tab. Tab 1 is handled
    ''' when Interfacex is 2 or 3, tab 2 when it is 3. With a map with no layers, the previous
    ''' values are kept.
    ''' </summary>
    Public Sub layactif()

        If Contrôle.TabControl1.SelectedIndex = 0 And Principal.AxMap1.NumLayers > 0 Then

            ' SelectedLayer is turned into a position and then back into a handle through the same
            ' map, so lay is a handle the map itself reports.
            posit = Principal.AxMap1.LayerPosition(Contrôle.Legend1.SelectedLayer)
            lay = Principal.AxMap1.LayerHandle(posit)

            ' activshapefile is the object the map holds for that handle. Its selection and cell
            ' values are what affichtable reads.
            activshapefile = Principal.AxMap1.GetObject(lay)
            nom = Principal.AxMap1.LayerName(lay)
            ' The part from the last " (" onward is removed and trailing spaces are trimmed.
            ' "Roads (12)" gives J = 5, and nom becomes "Roads".
            Dim J As Integer = nom.LastIndexOf(" (")
            nom = Left(nom, J)
            nom = RTrim(nom)
            ' axmapx records as text which map holds the active layer, and codeactiv uses the same
            ' tab-digit-plus-handle format as the table key.
            axmapx = "axmap1"
            codeactiv = "0" & lay

        Else

            If (Interfacex = 2 Or Interfacex = 3) And Contrôle.TabControl1.SelectedIndex = 1 And Principal.AxMap2.NumLayers > 0 Then

                posit = Principal.AxMap2.LayerPosition(Contrôle.Legend2.SelectedLayer)
                lay = Principal.AxMap2.LayerHandle(posit)

                activshapefile = Principal.AxMap2.GetObject(lay)
                nom = Principal.AxMap2.LayerName(lay)
                Dim J As Integer = nom.LastIndexOf(" (")
                nom = Left(nom, J)
                nom = RTrim(nom)
                axmapx = "axmap2"
                ' Tab 1 gives codes starting with "1", matching the prefix used for the Images_EM
                ' key.
                codeactiv = "1" & lay

            ElseIf Interfacex = 3 And Contrôle.TabControl1.SelectedIndex = 2 And Principal.AxMap3.NumLayers > 0 Then

                posit = Principal.AxMap3.LayerPosition(Contrôle.Legend3.SelectedLayer)
                lay = Principal.AxMap3.LayerHandle(posit)

                activshapefile = Principal.AxMap3.GetObject(lay)
                nom = Principal.AxMap3.LayerName(lay)
                Dim J As Integer = nom.LastIndexOf(" (")
                nom = Left(nom, J)
                nom = RTrim(nom)
                axmapx = "axmap3"
                ' Tab 2 gives codes starting with "2", matching the prefix used for the images_EG
                ' key.
                codeactiv = "2" & lay

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the selection-layer globals from the current tab's legend. It does not check that the
    ''' map has layers.
    ''' </summary>
    Public Sub layselect()

        ' Tab 0 is handled for any of the three interface values. The later tabs require an
        ' interface value of at least 2 or 3.
        If Interfacex = 1 Or Interfacex = 2 Or Interfacex = 3 Then

            If Contrôle.TabControl1.SelectedIndex = 0 Then

                selposit = Principal.AxMap1.LayerPosition(Contrôle.Legend1.SelectedLayer)
                sellay = Principal.AxMap1.LayerHandle(selposit)

                selshapefile = Principal.AxMap1.GetObject(sellay)
                selnom = Principal.AxMap1.LayerName(sellay)
                Dim J As Integer = selnom.LastIndexOf(" (")
                selnom = Left(selnom, J)
                selnom = RTrim(selnom)
                ' Each branch resets intersel to False when it replaces the selection layer.
                intersel = False
                ' codeselect has the same form as the table key, so a selection made on tab 0 with
                ' handle 7 gives "07".
                codeselect = "0" & sellay

            End If

        End If

        ' The three checks are separate If blocks, but only one tab index can be selected, so at
        ' most one block runs.
        If (Interfacex = 2 Or Interfacex = 3) And Contrôle.TabControl1.SelectedIndex = 1 Then

            selposit = Principal.AxMap2.LayerPosition(Contrôle.Legend2.SelectedLayer)
            sellay = Principal.AxMap2.LayerHandle(selposit)

            selshapefile = Principal.AxMap2.GetObject(sellay)
            selnom = Principal.AxMap2.LayerName(sellay)
            Dim J As Integer = selnom.LastIndexOf(" (")
            selnom = Left(selnom, J)
            selnom = RTrim(selnom)
            intersel = False
            codeselect = "1" & sellay

        End If

        ' Only interface 3 has a third map, so this branch is the only one that reads AxMap3 and
        ' Legend3.
        If Interfacex = 3 And Contrôle.TabControl1.SelectedIndex = 2 Then

            selposit = Principal.AxMap3.LayerPosition(Contrôle.Legend3.SelectedLayer)
            sellay = Principal.AxMap3.LayerHandle(selposit)

            selshapefile = Principal.AxMap3.GetObject(sellay)
            selnom = Principal.AxMap3.LayerName(sellay)
            Dim J As Integer = selnom.LastIndexOf(" (")
            selnom = Left(selnom, J)
            selnom = RTrim(selnom)
            intersel = False
            codeselect = "2" & sellay

        End If

    End Sub

End Module
