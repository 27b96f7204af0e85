' Shows a shapefile layer's attribute data in a grid and links this form to the map controls on
' Principal and to the Contrôle form. Loading translates the menus and tooltips by LN, resets the
' selection state, and takes the shapefile from the map control that matches Interfacex and
' tabactif. It then lists that shapefile's field names in the reference-field combo. Clicking the
' form sets the shared tablex to an entry of the tables collection. Closing re-enables the other
' forms, clears or redraws the location markers, closes the helper dialogs and removes itself, or
' every image table, from tables.
Imports MapWinGIS
Imports Accord.MachineLearning
Imports Accord.Math.Distance
Imports Accord.Statistics
Partial Public Class Table
    Inherits System.Windows.Forms.Form

    Private Sub Table_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    End Sub

    ''' <summary>
    ''' The FR and other branches differ only in the image-table name they test. Images_EM or
    ''' Images_MS picks cletabsel2 only when Interfacex is 3, and images_EG picks cletabsel3 in any
    ''' interface. Every other table sets tablex to item 1, not to this form.
    ''' </summary>
    Private Sub Table_Click(sender As Object, e As EventArgs) Handles Me.Click
        'Quand elle a le focus: la table devient la tableX
        If LN = "FR" Then
            If nomtable = "Images_EM" And Interfacex = 3 Then
                tablex = tables.Item(cletabsel2)
            ElseIf nomtable = "images_EG" Then
                tablex = tables.Item(cletabsel3)
            Else
                tablex = tables.Item(1)
            End If
        Else
            If nomtable = "Images_MS" And Interfacex = 3 Then
                tablex = tables.Item(cletabsel2)
            ElseIf nomtable = "images_EG" Then
                tablex = tables.Item(cletabsel3)
            Else
                tablex = tables.Item(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Undoes what Table_Load and edit mode set up, so the main window and map controls work again
    ''' once the table is gone.
    ''' </summary>
    Private Sub Table_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Principal.ToolStripButton53.Enabled = True
        Contrôle.menu_table.Enabled = True
        'Ferme la table: 
        editmode = False
        modetable = 2
        'Fermeture d'un zoom
        If LN = "FR" Then
            ' And binds tighter than Or, so this reads (file ends in Images_EM.shp And it has a
            ' selection And Interfacex = 2) Or selshapefile3 has a selection Or selshapefile2 has
            ' a selection. For example, a selection in selshapefile2 alone is enough to redraw the
            ' crosses. Right with 13 takes exactly the length of "Images_EM.shp".
            If Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                croixpremEMEG()
            Else
                ' With no selection to show, the drawing layer loc3_hndl is cleared on all three
                ' maps.
                Principal.AxMap1.ClearDrawing(loc3_hndl)
                Principal.AxMap2.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)
            End If
        Else
            If Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                croixpremEMEG()
            Else
                Principal.AxMap1.ClearDrawing(loc3_hndl)
                Principal.AxMap2.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)
            End If
        End If
        ' Both open flags are reset here; Table_Load sets tableopen again.
        tableouverte = False
        tableopen = False
        ' Helper dialogs that act on the open table are closed along with it.
        Calculatrice.Close()
        Fonctions.Close()
        Ajouter_un_champ.Close()
        Supprimer_un_champ.Close()
        RequêteSQL.Close()
        Géométrie.Close()
        Modifiernomchamp.Close()
        modifertypechamp.Close()
        Réorganiserchamps.Close()
        ' While ident is True, the tab control and the map mouse and select-box events are left as
        ' they are.
        If ident = False Then Contrôle.TabControl1.Enabled = True
        Contrôle.Enabled = True
        Principal.Enabled = True
        ' The title is read once here, because the loop below reuses title for each table it
        ' visits.
        Dim title As String = Me.Text
        Dim sname As String = Me.Name
        If ident = False Then
            Principal.AxMap1.SendMouseDown = True
            Principal.AxMap2.SendMouseDown = True
            Principal.AxMap3.SendMouseDown = True
            Principal.AxMap1.SendSelectBoxFinal = True
            Principal.AxMap2.SendSelectBoxFinal = True
            Principal.AxMap3.SendSelectBoxFinal = True
        End If
        ' Closing one image table closes all of them. The loop runs from the end so a removal does
        ' not shift entries not yet visited.
        If title = "images_EG" Or title = "Images_EM" Or title = "Images_MS" Then
            Dim tablex As New Table
            For i As Integer = tables.Count To 1 Step -1
                ' Closing another image table runs this same handler on that form, which can
                ' remove more entries from tables. This guard skips any index now past the end.
                If i > tables.Count Then Continue For
                tablex = tables.Item(i)
                title = tablex.Text
                If title = "images_EG" Or title = "Images_EM" Or title = "Images_MS" Then
                    ' From this point, runtime errors in the handler are ignored, so a Remove for
                    ' a key that is already gone does not stop the loop.
                    On Error Resume Next
                    tables.Remove(tablex.Name)
                    tablex.Close()
                End If
            Next
        Else
            On Error Resume Next
            ' The form's Name is used as its key in tables.
            tables.Remove(Me.Name)
        End If
    End Sub

    Private Sub Table_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tableopen = True
        ' Making Principal the owner keeps the table above the main window and minimizes it along
        ' with that window.
        Owner = Principal
        If LN = "FR" Then
            VueToolStripMenuItem.Text = "Vue"
            FigerÀGaucheToolStripMenuItem.Text = "Figer à gauche du champ"
            LibérerToolStripMenuItem.Text = "Libérer les colonnes"
            LimiterÀLaSélectionToolStripMenuItem.Text = "Limiter à la sélection"
            ToutVoirToolStripMenuItem.Text = "Tout voir"
            AllerEnHautToolStripMenuItem.Text = "Aller en Haut"
            AllerEnBasToolStripMenuItem.Text = "Aller en bas"
            TriAscendantDuChampToolStripMenuItem.Text = "Tri ascendant du champ"
            TriDescendantDuChampToolStripMenuItem.Text = "Tri descendant du champ"
            SélectionToolStripMenuItem.Text = "Sélection"
            Tout_selToolStripMenuItem.Text = "Tout"
            Inverser_selToolStripMenuItem.Text = "Inverser"
            Annuler_selToolStripMenuItem.Text = "Annuler"
            Expression_selToolStripMenuItem.Text = "Expression"
            ExporterToolStripMenuItem.Text = "Exporter"
            CopierToolStripMenuItem.Text = "Copier"
            PointageToolStripMenuItem.Text = "Pointage"
            SeDéplacerToolStripMenuItem.Text = "Se déplacer"
            ZoomerToolStripMenuItem1.Text = "Zoomer"
            SituerToolStripMenuItem.Text = "Situer"
            SeDéplacerToolStripMenuItem1.Text = "Se déplacer"
            ZoomerToolStripMenuItem.Text = "Zoomer"
            SituerToolStripMenuItem1.Text = "Situer"
            ToolStripComboBox1.ToolTipText = "Champ de référence"
            ToolStripLabel2.ToolTipText = "Type de champ"
            ToolStripButton8.ToolTipText = "Aller sur le champ de référence"
            ToolStripButton13.ToolTipText = "Tri ascendant"
            ToolStripButton12.ToolTipText = "Tri descendant"
            ToolStripButton2.ToolTipText = "Limiter à la sélection"
            ToolStripButton3.ToolTipText = "Tout  montrer"
            ToolStripButton5.ToolTipText = "Mode édition"
            ToolStripButton7.ToolTipText = "Annuler l'édition"
            ToolStripLabel1.Text = "Champ"
        Else
            VueToolStripMenuItem.Text = "View"
            FigerÀGaucheToolStripMenuItem.Text = "Freeze left of field"
            LibérerToolStripMenuItem.Text = "Free the columns"
            LimiterÀLaSélectionToolStripMenuItem.Text = "Limit to selection"
            ToutVoirToolStripMenuItem.Text = "Show all"
            AllerEnHautToolStripMenuItem.Text = "Go to Top"
            AllerEnBasToolStripMenuItem.Text = "Go down"
            TriAscendantDuChampToolStripMenuItem.Text = "Sort the field ascending"
            TriDescendantDuChampToolStripMenuItem.Text = "Sort the field descending"
            SélectionToolStripMenuItem.Text = "Selection"
            Tout_selToolStripMenuItem.Text = "All"
            Inverser_selToolStripMenuItem.Text = "Reverse"
            Annuler_selToolStripMenuItem.Text = "Cancel"
            Expression_selToolStripMenuItem.Text = "Expression"
            ExporterToolStripMenuItem.Text = "Export"
            CopierToolStripMenuItem.Text = "Copy"
            PointageToolStripMenuItem.Text = "Pointing"
            SeDéplacerToolStripMenuItem.Text = "Move"
            ZoomerToolStripMenuItem1.Text = "Zoom in"
            SituerToolStripMenuItem.Text = "Locate"
            SeDéplacerToolStripMenuItem1.Text = "Move"
            ZoomerToolStripMenuItem.Text = "Zoom in"
            SituerToolStripMenuItem1.Text = "Locate"
            ToolStripComboBox1.ToolTipText = "Reference field"
            ToolStripLabel2.ToolTipText = "Field type"
            ToolStripButton8.ToolTipText = "Go to the reference field"
            ToolStripButton13.ToolTipText = "Sort ascending"
            ToolStripButton12.ToolTipText = "Sort Descending"
            ToolStripButton2.ToolTipText = "Limit to selection"
            ToolStripButton3.ToolTipText = "Show all"
            ToolStripButton5.ToolTipText = "Edit mode"
            ToolStripButton7.ToolTipText = "Cancel editing"
            ToolStripLabel1.Text = "Field"
        End If

        ' A new table starts with no limited view and no selected row.
        table_vuesel = False
        rowsel = 0

        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
        DataGridView1.DefaultCellStyle.BackColor = Color.White
        DataGridView1.DefaultCellStyle.ForeColor = Color.Black


        ' Initial state is show all: limit-to-selection is available but unchecked, and show-all
        ' is checked.
        ToolStripButton2.Enabled = True
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = True
        ToolStripButton3.Enabled = True
        ToolStripSplitButton2.DisplayStyle = ToolStripItemDisplayStyle.Text
        If LN = "FR" Then
            ToolStripSplitButton2.Text = "Situer"
        Else
            ToolStripSplitButton2.Text = "Locate"
        End If

        ' Copies to the clipboard always include the column headers.
        DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        modetable = 2

        ' These calls run before the lookup below, which reads lay and tabactif.
        layactif()
        tabact()
        DataGridView1.MultiSelect = True
        DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        ' Table_Click compares nomtable with the image-table names, so it holds this form's title.
        nomtable = Me.Text
        Dim shapefile As New Shapefile

        ' Interfacex is the number of maps in use, and a map is only read if that interface has
        ' it. For example, Interfacex 2 with tabactif 1 reads AxMap2, but tabactif 2 reads
        ' nothing. If no branch matches, shapefile stays the new empty Shapefile created above.
        If Interfacex = 3 Then
            If tabactif = 0 Then
                shapefile = Principal.AxMap1.GetObject(lay)
            End If
            If tabactif = 1 Then
                shapefile = Principal.AxMap2.GetObject(lay)
            End If
            If tabactif = 2 Then
                shapefile = Principal.AxMap3.GetObject(lay)
            End If
        End If

        If Interfacex = 2 Then
            If tabactif = 0 Then
                shapefile = Principal.AxMap1.GetObject(lay)
            End If
            If tabactif = 1 Then
                shapefile = Principal.AxMap2.GetObject(lay)
            End If
        End If

        If Interfacex = 1 Then
            If tabactif = 0 Then
                shapefile = Principal.AxMap1.GetObject(lay)
            End If
        End If
        ' Field names are added in the shapefile's field order, so combo index i matches field i.
        For i = 0 To shapefile.NumFields - 1
            ToolStripComboBox1.Items.Add(shapefile.Field(i).Name)
        Next
        ' Selecting index 0 needs at least one field; an empty combo makes this assignment throw.
        ToolStripComboBox1.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Clicks on a row or column header (index -1) leave the edit mode unchanged. On a cell,
    ''' editing on entry is allowed only while the edit-mode button is both enabled and checked;
    ''' otherwise cells change only from code.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        If Not (e.ColumnIndex = -1 Or e.RowIndex = -1) Then
            If ToolStripButton5.Enabled And ToolStripButton5.Checked Then
                DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter
            Else
                DataGridView1.EditMode = DataGridViewEditMode.EditProgrammatically
            End If
        End If

    End Sub

End Class
