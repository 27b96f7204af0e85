' Sets up the project's data-loading form and manages its lists of geographic and linking files.
' On load, the form takes its captions from the LN language flag. It then enables, disables or
' disposes controls according to the project type in Interfacex (1, 2 or 3), and disables Contrôle
' and one of Principal's toolbar buttons. Button handlers open shapefiles or rasters through
' MapWinGIS and add their paths to ListBox2 or ListBox3; selecting a path shows its attribute
' table in DataGridView1. State is shared with other steps through module-level variables such as
' PathPROJET, PathNUM, indexajust2/3, tablist2/3, fieldpoint* and memolist. The two radio buttons
' switch between internal consensus reference points and an external reference file, and entering
' the third tab checks that choice before it fills ComboBox3 with template image codes.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports MapWinGIS
Imports Accord.Statistics.Analysis
Imports Accord.Math
Imports System.Math
Imports System.Data.OleDb
Partial Public Class Chargement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form opens, and the order of its blocks matters because later blocks
    ''' override earlier ones. RadioButton3 is checked for every project type, and only afterwards
    ''' does type 1 switch to RadioButton1 and dispose RadioButton3. The two CheckedChanged handlers
    ''' therefore fire in that order, and the external-reference controls end up enabled for type 1.
    ''' </summary>
    Private Sub Chargement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With a single selection, FileNames in the add handlers below always holds exactly one
        ' path, so each click adds one list entry.
        OpenFileDialog1.Multiselect = False


        ' Any LN value other than "FR" gets the English captions. PathNUM is also set here to a
        ' localized "none" text, which stays until Button8_Click_1 copies a scans folder and
        ' replaces it with a real path.
        If LN = "FR" Then
            Me.Text = "Chargement des données"
            TabControl1.TabPages(0).Text = "Données géographiques"
            TabControl1.TabPages(1).Text = "Points de contrôle"
            TabControl1.TabPages(2).Text = "Compléments"

            Label3.Text = "Points de localisation des images dans l'espace géographique"
            Label7.Text = "Identifiant des points images"
            Label9.Text = "Autres données géographiques"

            Button3.Text = "OK"
            Button6.Text = "Quitter"

            GroupBox4.Text = "Points images"
            GroupBox1.Text = "Points de référence"
            RadioButton3.Text = "Internes (consensus)"
            RadioButton1.Text = "Externes"
            Label4.Text = "Codes des points"
            CheckBox2.Text = "Centrer/réduire à la taille centroïde"

            Button8.Text = "Dossier des numérisations"
            GroupBox3.Text = "Liaison des points images"
            Label13.Text = "Code de l'image modèle"
            Label2.Text = "Liaisons de l'image modèle"
            GroupBox2.Text = "           Illustrations"

            PathNUM = "Aucun"
        Else
            Me.Text = "Data loading"
            TabControl1.TabPages(0).Text = "Geographic data"
            TabControl1.TabPages(1).Text = "Control points"
            TabControl1.TabPages(2).Text = "Supplements"

            Label3.Text = "Image location points in geographic space"
            Label7.Text = "Image point identifier"
            Label9.Text = "Other geographic data"

            Button3.Text = "OK"
            Button6.Text = "Exit"

            GroupBox4.Text = "Image points"
            GroupBox1.Text = "Reference points"
            RadioButton3.Text = "Internal (consensus)"
            RadioButton1.Text = "External"
            Label4.Text = "Point codes"
            CheckBox2.Text = "Center/reduce to centroid size"

            Button8.Text = "Scanned Files Folder"
            GroupBox3.Text = "Links of image points"
            Label13.Text = "Template image code"
            Label2.Text = "Model image links"

            GroupBox2.Text = "           Background"

            PathNUM = "None"
        End If

        ' Making Principal the owner keeps this form above it. The form is centred over Principal
        ' before Principal is shown behind it.
        Me.Owner = Principal
        Me.CenterToParent()
        Principal.Show()
        Contrôle.Enabled = False

        ' Type 1 keeps the illustration group and the control-point list usable. The
        ' template-image linking controls and the centre/reduce option are disabled, and CheckBox2
        ' is also hidden.
        If Interfacex = 1 Then
            If LN = "FR" Then Label1.Text = "Projet de type 1 : comparer une image à une référence" Else Label1.Text = "Type 1 project: compare an image to a reference"

            GroupBox2.Enabled = True
            ListBox1.Enabled = True
            ButtonC.Enabled = True
            delc.Enabled = True
            ComboBox3.Enabled = False
            ListBox3.Enabled = False
            Button1.Enabled = False
            Button7.Enabled = False
            CheckBox2.Checked = False
            CheckBox2.Enabled = False
            CheckBox2.Visible = False
        End If

        ' Types 2 and 3 start with the illustration group and the control-point list disabled.
        ' RadioButton1_CheckedChanged turns them back on if the external reference option is
        ' chosen.
        If Interfacex = 2 Then

            If LN = "FR" Then Label1.Text = "Projet de type 2 : Comparer plusieurs images à une référence" Else Label1.Text = "Project type 2: Compare several images to a reference"


            GroupBox2.Enabled = False
            ListBox1.Enabled = False
            ButtonC.Enabled = False
            delc.Enabled = False
        End If

        If Interfacex = 3 Then
            If LN = "FR" Then Label1.Text = "Projet Type 3 : comparer plusieurs images localisées à l'image consensus" Else Label1.Text = "Project Type 3: compare several localized images to the consensus image"

            GroupBox2.Enabled = False
            ListBox1.Enabled = False
            ButtonC.Enabled = False
            delc.Enabled = False
        End If

        ' PathPROJET is shown here and is also the destination folder when Button8_Click_1 copies
        ' scans into the project.
        TextBox1.Text = PathPROJET

        ' Only type 3 keeps the geographic file list active, since types 1 and 2 disable it just
        ' below, so only there is its background set to white.
        If Interfacex = 3 Then
            ListBox2.BackColor = Color.White
        End If

        ' For type 1, the ACP menu item is disposed from Principal, which removes it rather than
        ' just disabling it.
        If Interfacex = 1 Then Principal.ACPToolStripMenuItem.Dispose()

        ' Types 1 and 2 do not use image location points, so the location-point picker, its field
        ' combo, the add/remove buttons and the geographic file list are all switched off.
        If Interfacex = 1 Or Interfacex = 2 Then


            Button5.Enabled = False
            PathPOINTc.Enabled = False
            Label3.Enabled = False
            Label7.Enabled = False
            ComboBox2.Enabled = False
            Button2.Enabled = False
            Button4.Enabled = False
            ListBox2.Enabled = False

            Label9.Enabled = False

        End If

        ' The internal consensus option is the default. Checking it runs
        ' RadioButton3_CheckedChanged, which disables the external file controls and, for types 2
        ' and 3, forces CheckBox2 on.
        RadioButton3.Checked = True

        ButtonPOINTb.Enabled = False
        PathPOINTb.Enabled = False
        ComboBox1b.Enabled = False

        errorinterpol = False

        ' Type 1 must use an external reference. Checking RadioButton1 runs its handler, which
        ' enables the external file controls and clears CheckBox2. The TabPage1 page and the
        ' internal option are then disposed so they can no longer be chosen, and the scans folder
        ' button is hidden.
        If Interfacex = 1 Then
            RadioButton1.Checked = True
            RadioButton3.Checked = False
            TabPage1.Dispose()
            RadioButton3.Dispose()
            Button8.Visible = False
        End If


        ' TabPage1 is disposed for types 1 and 2, so only type 3 keeps that page.
        If Interfacex = 2 Then
            TabPage1.Dispose()
        End If

        Principal.ToolStripButton23.Enabled = False

    End Sub

    'Bouton DONNEES GEOGRAPHIQUES
    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click

        ' With On Error Resume Next, an exception from any MapWinGIS call below is skipped and
        ' execution continues with the next statement instead of leaving the handler.
        On Error Resume Next

        If LN = "FR" Then
            OpenFileDialog1.Title = "Charger des données géographiques d'illustration"
        Else
            OpenFileDialog1.Title = "Load geographic illustration data"
        End If

        Dim sf As New Shapefile
        ' The filter index chosen in the dialog decides the branch below. Index 1 is treated as a
        ' shapefile, and every other index is opened as a MapWinGIS raster image.
        OpenFileDialog1.Filter = "ESRI shapefile (*.shp)|*.shp|ACSCII text (ESRI Ascii Grid (*.asc,*.arc))|*.asc;*.arc|ECW images (*.ecw)|*.ecw|JPEG2000 images (*.jp2)|*.jp2|JPEG images (*.jpg)|*.jpg|GeoTIFF(*.tif)|*.tif|GIF images (*.gif)|*.gif|PNG images (*.png)|*.png|ASCII Grid Images (*.asc)|*.asc|USGS ASCII DEM (*.dem)|*.dem|ERDAS Imagine (*.img)|*.img|BMP images (*.bmp)|*.bmp"

        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            ' The shapefile is exploded so that multipart shapes become single parts. Only shape
            ' types 1, 3 and 5 are then accepted; in the shapefile standard these are point,
            ' polyline and polygon without Z or M values.
            If OpenFileDialog1.FilterIndex = 1 Then
                sf.Open(OpenFileDialog1.FileName)
                sf.ExplodeShapes()
                If sf.ShapefileType <> 1 And sf.ShapefileType <> 3 And sf.ShapefileType <> 5 Then
                    If LN = "FR" Then
                        MsgBox("Le fichier ne doit pas contenir de valeurs Z/M !")
                    Else
                        MsgBox("The file must not contain Z/M values!")
                    End If
                    Exit Sub
                End If

                ' A field named exactly "ID" shows a message and then ends the whole application
                ' with End. The string comparison is case-sensitive, so a field named "id" passes
                ' this check.
                For i As Integer = 0 To sf.NumFields - 1
                    Dim field_name As String = sf.Field(i).Name

                    If sf.Field(i).Name = "ID" Then
                        If LN = "FR" Then
                            MsgBox("Nom de champ 'ID' est protégé. Le programme va s'arrêter.")
                        Else
                            MsgBox("Field name 'ID' is protected. The program will stop.")
                        End If

                        End
                    End If
                Next i


            Else
                ' Rasters are added as visible layers of Principal's AxMap3 map, and the view then
                ' zooms to the layer with handle 0.
                Dim sfimage As New MapWinGIS.Image
                sfimage.Open(OpenFileDialog1.FileName)
                Principal.AxMap3.AddLayer(sfimage, True)
                Principal.AxMap3.ZoomToLayer(0)
            End If


            ' Forward slashes in the chosen path are turned into backslashes before the path is
            ' listed in ListBox2.
            maxsel = OpenFileDialog1.FileNames
            indexmax2 = maxsel.Count
            Dim maxsel2 As String

            For index As Integer = 0 To indexmax2 - 1
                maxsel2 = maxsel(index)
                Me.ListBox2.Items.Add(maxsel2.Replace("/", "\"))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Removes the ListBox2 row whose index ListBox2_Click saved and moves the selection up one
    ''' row. When nothing is selected, it instead copies every entry into tablist2 and their count
    ''' into nbtablist2 for later steps to read.
    ''' </summary>
    Private Sub Button4_Click_1(sender As Object, e As EventArgs) Handles Button4.Click

        If ListBox2.SelectedItem <> "" Then

            ListBox2.Text.Remove(0, indexmax)

            ListBox2.Items.RemoveAt(indexajust2)
            ListBox2.Refresh()

            ' For example, removing the first row (index 0) leaves indexajust2 at -1. Setting
            ' SelectedIndex to -1 then clears the selection instead of selecting a row.
            indexajust2 = indexajust2 - 1

            ListBox2.SelectedIndex = indexajust2
            ListBox2.Refresh()
            ListBox2.Update()

        Else

            For i As Integer = 0 To ListBox2.Items.Count - 1
                tablist2(i) = ListBox2.Items(i).ToString
            Next
            nbtablist2 = ListBox2.Items.Count
        End If

    End Sub

    Private Sub ListBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.Click
        ' Saves the clicked row so that Button4_Click_1 knows which entry to remove.
        indexajust2 = ListBox2.SelectedIndex
    End Sub

    ''' <summary>
    ''' Opens the selected path as a shapefile and copies its attribute table into a new DataTable,
    ''' which then becomes the grid's data source. The table gets one column per field and one row
    ''' per shape; for example, 3 fields and 10 shapes give a 3-column, 10-row table.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim sf As New Shapefile

        Dim cheminlist As String = CType(ListBox2.SelectedItem, String)

        sf.Open(cheminlist)


        ' COLONNES
        For j = 0 To sf.NumFields - 1
            ' A column added by name alone has type String, so every cell value is stored as text.
            dt.Columns().Add(sf.Field(j).Name)
        Next

        ' LGNS
        For i As Integer = 0 To sf.NumShapes - 1
            dr = dt.NewRow

            For j = 0 To sf.NumFields - 1
                ' CellValue takes the field index first and the shape index second.
                dr(j) = sf.CellValue(j, i)
            Next
            dt.Rows.Add(dr)
        Next

        DataGridView1.DataSource = dt
        ' ClearSelection leaves no row highlighted after the grid is rebound.
        DataGridView1.ClearSelection()

    End Sub

    ''' <summary>
    ''' Centre/reduce is offered and checked by default only for type 2 and 3 projects.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        ' Choosing an external reference enables the external point-file controls, the
        ' illustration group and the control-point list.
        If RadioButton1.Checked = True Then

            PathPOINTb.Enabled = True
            ComboBox1b.Enabled = True
            ButtonPOINTb.Enabled = True
            GroupBox2.Enabled = True
            Label4.Enabled = True
            ButtonPOINTb.Enabled = True
            PathPOINTb.Enabled = True
            ComboBox1b.Enabled = True
            ButtonC.Enabled = True
            ListBox1.Enabled = True
            delc.Enabled = True

            If Interfacex = 2 Or Interfacex = 3 Then
                CheckBox2.Enabled = True
                CheckBox2.Checked = True
            Else
                CheckBox2.Enabled = False
                CheckBox2.Checked = False
            End If

        Else
            ' When this option is cleared, only the list, the illustration group and CheckBox2 are
            ' disabled here. The external file picker, its path box and its combo are disabled by
            ' RadioButton3_CheckedChanged.
            GroupBox2.Enabled = False
            ButtonC.Enabled = False
            ListBox1.Enabled = False
            delc.Enabled = False
            CheckBox2.Enabled = False
        End If

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs)

        PathPOINTb.Enabled = False
        ComboBox1b.Enabled = False
        ButtonPOINTb.Enabled = False


    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Exit closes Principal, the owner form, rather than this form alone; closing an owner
        ' form also closes the forms it owns.
        Principal.Close()
    End Sub

    Private Sub ComboBox1b_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1b.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Keeps the bar cycling near its end without going past Maximum. At 100 the value is set back
    ''' to 99 and then increased, so it moves 99, 100, 99, 100 and never goes above 100.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ProgressBar1.Maximum = 100

        If ProgressBar1.Value = ProgressBar1.Maximum Then
            ProgressBar1.Value = 99

        End If

        ProgressBar1.Value = ProgressBar1.Value + 1

    End Sub

    Private Sub Label10_Click(sender As Object, e As EventArgs) Handles Label10.Click
    End Sub

    ''' <summary>
    ''' Fills the bar one step per tick and turns its own timer off once it reaches 100; unlike
    ''' Timer1, it does not keep cycling.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        If ProgressBar1.Value >= 100 Then
            Timer2.Enabled = False
        Else
            ProgressBar1.Value = ProgressBar1.Value + 1
        End If
    End Sub

    Private Sub Button1_Click_2(sender As Object, e As EventArgs)

        ' Closes this form and opens a fresh Chargement instance, whose Load handler sets every
        ' control up again from the start.
        Me.Close()
        Dim [Interface] = New Chargement
        [Interface].Show()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged

        ' Internal consensus points need no external file, so all external file controls, the
        ' illustration group and the control-point list are disabled.
        If RadioButton3.Checked = True Then

            ButtonPOINTb.Enabled = False

            GroupBox2.Enabled = False
            PathPOINTb.Enabled = False
            ComboBox1b.Enabled = False
            Label4.Enabled = False
            ButtonC.Enabled = False
            ListBox1.Enabled = False
            delc.Enabled = False
            ' For types 2 and 3 with internal consensus points, centre/reduce is forced on and locked.
            If Interfacex = 2 Or Interfacex = 3 Then
                CheckBox2.Checked = True
                CheckBox2.Enabled = False
            End If

        End If

    End Sub

    'Liaisons des objets de l'image
    Private Sub Button1_Click_3(sender As Object, e As EventArgs) Handles Button1.Click

        ' Loads a linking shapefile into ListBox3. Unlike Button2_Click_1, a field named "ID" does
        ' not end the program. Instead the user is asked, and on a yes answer the field is deleted
        ' from the file on disk before the path is listed.
        On Error Resume Next

        If LN = "FR" Then
            OpenFileDialog1.Title = "Charger des données de liaison"
        Else
            OpenFileDialog1.Title = "Load linking data"
        End If

        Dim sfp As New Shapefile

        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            sfp.Open(OpenFileDialog1.FileName)

            ' Only shape types 1, 3 and 5 are accepted. Any other type shows the message, and
            ' nothing is added to the list.
            If sfp.ShapefileType <> 1 And sfp.ShapefileType <> 3 And sfp.ShapefileType <> 5 Then
                If LN = "FR" Then
                    MsgBox("Le fichier ne doit pas contenir de valeurs Z/M !")
                Else
                    MsgBox("The file must not contain Z/M values!")
                End If

            Else

                For i As Integer = 0 To sfp.NumFields - 1
                    Dim field_name As String = sfp.Field(i).Name
                    If sfp.Field(i).Name = "ID" Then

                        If LN = "FR" Then
                            Dim Answer = MsgBox("Le nom de champ 'ID' est protégé. Supprimer le champ ID ?", 308)
                            If Answer = vbNo Then
                                Exit Sub
                            Else
                                ' Shape editing and table editing are both started before the
                                ' field is deleted, and both are stopped with saving before Save
                                ' writes the file. Exit For ends the scan because the indices of
                                ' the fields after the deleted one have shifted down by one.
                                sfp.StartEditingShapes(True)
                                sfp.StartEditingTable()
                                sfp.EditDeleteField(i)
                                sfp.StopEditingShapes(True, True)
                                sfp.StopEditingTable(True)
                                sfp.Save()
                                Exit For
                            End If
                        Else
                            Dim Answer = MsgBox("Field name 'ID' is protected. Delete ID field?", 308)
                            If Answer = vbNo Then
                                Exit Sub
                            Else
                                sfp.StartEditingShapes(True)
                                sfp.StartEditingTable()
                                sfp.EditDeleteField(i)
                                sfp.StopEditingShapes(True, True)
                                sfp.StopEditingTable(True)
                                sfp.Save()
                                Exit For
                            End If

                        End If

                    End If
                Next i


                ' With a single selection this adds one path to ListBox3, with forward slashes
                ' turned into backslashes.
                maxsel = OpenFileDialog1.FileNames
                indexmax3 = maxsel.Count
                Dim maxsel2 As String

                For index As Integer = 0 To indexmax3 - 1
                    maxsel2 = maxsel(index)
                    Me.ListBox3.Items.Add(maxsel2.Replace("/", "\"))
                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Does the same as Button4_Click_1, but for the linking list. It removes the row saved by
    ''' ListBox3_Click, or, when nothing is selected, copies all entries into tablist3 and their
    ''' count into nbtablist3.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        If ListBox3.SelectedItem <> "" Then

            ListBox3.Text.Remove(0, indexmax3)

            ListBox3.Items.RemoveAt(indexajust3)
            ListBox3.Refresh()

            indexajust3 = indexajust3 - 1

            ListBox3.SelectedIndex = indexajust3
            ListBox3.Refresh()
            ListBox3.Update()

        Else

            For i As Integer = 0 To ListBox3.Items.Count - 1
                tablist3(i) = ListBox3.Items(i).ToString
            Next
            nbtablist3 = ListBox3.Items.Count

        End If

    End Sub

    ''' <summary>
    ''' Shows the selected linking shapefile's attribute table the same way
    ''' ListBox2_SelectedIndexChanged does: one String column per field and one row per shape.
    ''' </summary>
    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim sfp As New Shapefile

        Dim cheminlist As String = CType(ListBox3.SelectedItem, String)
        sfp.Open(cheminlist)

        ' COLONNES
        For j = 0 To sfp.NumFields - 1
            dt.Columns().Add(sfp.Field(j).Name)
        Next

        ' LGNS
        For i As Integer = 0 To sfp.NumShapes - 1
            dr = dt.NewRow


            For j = 0 To sfp.NumFields - 1

                dr(j) = sfp.CellValue(j, i)

            Next

            dt.Rows.Add(dr)

        Next

        DataGridView1.DataSource = dt
        DataGridView1.ClearSelection()

    End Sub

    Private Sub ListBox3_Click(sender As Object, e As EventArgs) Handles ListBox3.Click
        ' Saves the clicked row for Button7_Click.
        indexajust3 = ListBox3.SelectedIndex
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs)

        Grille_géo.Show()

    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs) Handles TabPage1.Click
    End Sub

    Private Sub Chargement_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus

    End Sub

    ''' <summary>
    ''' Checks the reference choice whenever the third tab is entered. With the external option,
    ''' both a file path and a "Point codes" entry are required; if either is missing, the user is
    ''' sent back to the first tab page and the rest is skipped.
    ''' </summary>
    Private Sub TabPage3_Enter(sender As Object, e As EventArgs) Handles TabPage3.Enter
        Dim message As String

        If LN = "FR" Then message = "Vous devez choisir un fichier externe" Else message = "You must choose an external file"

        If RadioButton1.Checked = True And PathPOINTb.Text = "" Then
            MsgBox(message)
            TabControl1.SelectedIndex = 0
            Exit Sub
        End If

        If RadioButton1.Checked = True And ComboBox1b.SelectedItem = Nothing Then

            If LN = "FR" Then message = "Vous devez choisir une entrée pour la liste 'Code des points' " Else message = "You must choose an entry for the 'Points Code' list"

            MsgBox(message)
            TabControl1.SelectedIndex = 0
            Exit Sub
        End If

        If PathPOINT.Text <> "" Then


            ' Field 0 of the shared sfp shapefile is taken as the point-code field and field 1 as
            ' the image-identifier field. Their names and indices are stored for later steps.
            fieldpoint = sfp.Field(0).Name

            fieldpointID = 0


            fieldpoint_I = sfp.Field(1).Name

            fieldpointID_I = 1


            ComboBox3.Items.Clear()

            ' Adds a code each time the image-identifier value of shape i differs from that of
            ' shape i+1, so the list gets one entry per run of equal codes. For example, codes A,
            ' A, B give A at i=1. A code that appears in two separate runs is listed twice.
            If chemimg <> "" Then
                Dim sfpi As New Shapefile

                sfpi.Open(chemimg)
                For i As Integer = 0 To sfpi.NumShapes - 1
                    If sfpi.CellValue(fieldpointID_I, i) <> sfpi.CellValue(fieldpointID_I, i + 1) Then
                        ComboBox3.Items.Add(sfpi.CellValue(fieldpointID_I, i))
                    End If
                Next
                sfpi.Close()
            End If

            ' With internal consensus points, template-image linking is enabled and the
            ' control-point list is cleared. With an external reference, the illustration group is
            ' enabled instead and the linking list is cleared.
            If RadioButton3.Checked = True Then
                GroupBox2.Enabled = False
                ListBox1.Items.Clear()
                GroupBox3.Enabled = True
            Else
                GroupBox2.Enabled = True

                GroupBox3.Enabled = False
                ListBox3.Items.Clear()

            End If
        End If


    End Sub

    Private Sub ComboBox3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox3.SelectionChangeCommitted
        ' memolist keeps the template image code the user chose. SelectionChangeCommitted fires
        ' only for choices made by the user, not when code sets the selection.
        memolist = ComboBox3.SelectedItem

    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub TabPage3_Click(sender As Object, e As EventArgs) Handles TabPage3.Click
    End Sub

    ''' <summary>
    ''' Copies a chosen folder of scans into the project, under a subfolder whose name depends on
    ''' the language. It records that subfolder as PathNUM and also writes it to pathnum.txt.
    ''' </summary>
    Private Sub Button8_Click_1(sender As Object, e As EventArgs) Handles Button8.Click


        Me.FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        Me.FolderBrowserDialog1.ShowNewFolderButton = True
        If LN = "FR" Then
            FolderBrowserDialog1.Description = "Choisir le dossier des données numérisées"
        Else
            FolderBrowserDialog1.Description = "Choose scanned data folder"
        End If


        ' Dossier is a folder under the user's local application data. It is created if missing
        ' and holds pathnum.txt.
        Dim Dossier As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\MapMorphy 1.1"


        If Me.FolderBrowserDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then


            Dim foldernum As New System.IO.DirectoryInfo(FolderBrowserDialog1.SelectedPath.ToString + "\")

            ' GetFiles counts only files directly inside the folder, so a folder that holds
            ' nothing but subfolders counts as empty and is refused before anything is copied.
            Dim fileNumber As Integer = foldernum.GetFiles("*.*").Count


            If fileNumber = 0 Then

                If LN = "FR" Then
                    MsgBox("Le dossier est vide")
                Else
                    MsgBox("The folder is empty")
                End If
                Exit Sub

            End If


            'Lecture des fichiers
            Dim fileNumEntries As String() = System.IO.Directory.GetFileSystemEntries(FolderBrowserDialog1.SelectedPath) 'Folder with images
            Dim num_directory As String
            If Not System.IO.Directory.Exists(Dossier) Then System.IO.Directory.CreateDirectory(Dossier)
            If LN = "FR" Then


                If Not System.IO.Directory.Exists(PathPROJET & "\Numérisations") Then System.IO.Directory.CreateDirectory(PathPROJET & "\Numérisations")

                ' The True argument overwrites files of the same name in the target, so loading
                ' the same folder twice replaces the earlier copies.
                My.Computer.FileSystem.CopyDirectory(FolderBrowserDialog1.SelectedPath.ToString, PathPROJET & "\Numérisations", True)
                PathNUM = PathPROJET & "\Numérisations"


                ' pathnum.txt is deleted first because WriteAllText with append set to True would
                ' otherwise add the new path after the old one. This way the file holds only the
                ' current PathNUM.
                num_directory = Dossier & "\pathnum.txt"
                If System.IO.File.Exists(num_directory) = True Then
                    My.Computer.FileSystem.DeleteFile(num_directory)
                End If
                My.Computer.FileSystem.WriteAllText(num_directory, PathNUM, True)

            Else

                ' The English branch does the same copy and record steps, but uses a subfolder
                ' named Scans.
                If Not System.IO.Directory.Exists(PathPROJET & "\Scans") Then System.IO.Directory.CreateDirectory(PathPROJET & "\Scans")

                My.Computer.FileSystem.CopyDirectory(FolderBrowserDialog1.SelectedPath.ToString, PathPROJET & "\Scans", True)
                PathNUM = PathPROJET & "\Scans"

                Dim num_directory2 As String
                num_directory2 = Dossier & "\pathnum.txt"
                If System.IO.File.Exists(num_directory2) = True Then
                    My.Computer.FileSystem.DeleteFile(num_directory2)
                End If
                My.Computer.FileSystem.WriteAllText(num_directory2, PathNUM, True)

            End If


        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged

    End Sub


    Private Sub Chargement_Invalidated(sender As Object, e As InvalidateEventArgs) Handles Me.Invalidated

    End Sub
End Class
