' Shows the features selected in a shapefile layer in three lists and, in some projects, a
' matching scan image in an embedded map. One list gives one field's value per feature, another
' gives a feature's attributes, and the third gives its geometry. Load fills the field list, and
' choosing a field fills the feature list in the order of the shared shapes array. Pressing a row
' maps it back through shapes to a shapefile row, fills the detail list for the open tab, then
' moves or zooms one of the main window's maps and draws a red cross on it. Releasing the button
' calls selectenregtable and restores the list selection. Most state lives in shared variables
' such as selshapefile, shapes, modetable, nom, Interfacex and LN, which this class reads and
' writes but does not declare.
Imports System.IO
Imports System.Text
Imports MapWinGIS

Public Class Identifier

    '*********************************************************************************************************
    'Procédure d'identification des classes géographiques
    '*********************************************************************************************************

    '*********************************************************************************************************
    'Gestion des fenêtres
    '*********************************************************************************************************

    'Conditions liées à l'état de la fenêtre (active ou pas)
    Private Sub Identifier_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        ident = False

    End Sub

    Private Sub Identifier_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' When tableopen is False, all three main maps get their MouseDown and final select-box
        ' events switched back on; when it is True they are left unchanged.
        If tableopen = False Then

            Principal.AxMap1.SendMouseDown = True
            Principal.AxMap2.SendMouseDown = True
            Principal.AxMap3.SendMouseDown = True
            Principal.AxMap1.SendSelectBoxFinal = True
            Principal.AxMap2.SendSelectBoxFinal = True
            Principal.AxMap3.SendSelectBoxFinal = True

        End If

        If tableopen = False Then

            ' Undoes the disabling done in Load, again only when tableopen is False.
            Contrôle.TabControl1.Enabled = True

        End If

        ident = False
        ' The toolbar button's highlight is reset together with the ident flag.
        Principal.ToolStripButton50.BackColor = Color.White

    End Sub

    'Configuration de la fenêtre sélectionnée
    Private Sub Identifier_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Owning the window by Principal keeps it above the main form and closes it along with it.
        Me.Owner = Principal

        ' Interface 1 has no scan viewer. The four navigation buttons are disposed here, and the
        ' scan tab is removed just below.
        If Interfacex = 1 Then

            Me.Button2.Dispose()
            Me.Button3.Dispose()
            Me.Button4.Dispose()
            Me.Button5.Dispose()

        End If

        ' The third tab (index 2) holds the scan view. It is removed in interface 1, or when the
        ' project has no scan folder, whose name depends on LN. After removal,
        ' TabControl1.SelectedIndex can only be 0 or 1.
        If LN = "FR" Then

            If Interfacex = 1 Or Directory.Exists(PathPROJET & "\Numérisations") = False Then

                Dim tabpage As TabPage = Me.TabControl1.TabPages(2)
                TabControl1.TabPages.Remove(tabpage)
                Me.TabControl1.Refresh()

            End If

        Else
            If Interfacex = 1 Or Directory.Exists(PathPROJET & "\Scans") = False Then

                Dim tabpage As TabPage = Me.TabControl1.TabPages(2)
                TabControl1.TabPages.Remove(tabpage)
                Me.TabControl1.Refresh()

            End If

        End If

        ' idclic saves the field chosen in ComboBox1 before its items are cleared, so the choice
        ' can be put back after the refill.
        Dim idclic As Integer

        If LN = "FR" Then
            Me.Text = "Identifier la sélection de " & selnom
            Me.Button1.Text = "Copier la sélection"
            Me.TabPage1.Text = "Attributs"
            Me.TabPage2.Text = "Géométrie"
            Me.TabPage3.Text = "Numérisation"

            ToolTip1.SetToolTip(Me.Button1, "Copier les attributs")
            ToolTip1.SetToolTip(Me.Button2, "Se déplacer dans la numérisation")
            ToolTip1.SetToolTip(Me.Button3, "Zoom avant sur la numérisation")
            ToolTip1.SetToolTip(Me.Button4, "Zoom arrière sur la numérisation")
            ToolTip1.SetToolTip(Me.Button5, "Vue générale sur la numérisation")

        Else
            Me.Text = "Identify the selection of " & selnom
            Me.Button1.Text = "Copy Selection"
            Me.TabPage1.Text = "Attributes"
            Me.TabPage2.Text = "Geometry"
            Me.TabPage3.Text = "Scan"

            ToolTip1.SetToolTip(Me.Button1, "Copy Attributes")
            ToolTip1.SetToolTip(Me.Button2, "Move Around Scan")
            ToolTip1.SetToolTip(Me.Button3, "Zoom Into Scan")
            ToolTip1.SetToolTip(Me.Button4, "Zoom Outto Scan")
            ToolTip1.SetToolTip(Me.Button5, "Overview of Scan")

        End If

        'Activation des couches actives
        layactif()
        tabact()

        'Désactivation de la table des attributs
        Contrôle.TabControl1.Enabled = False

        'Récupération du point sélectionné dans la Table
        idclic = ComboBox1.SelectedIndex

        'Initialisation
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox3.Items.Clear()
        ComboBox1.Items.Clear()

        Dim fd As FieldClass = New FieldClass()

        'Remplissage ComboBox
        If selshapefile.NumSelected = 0 Then

            If LN = "FR" Then
                MsgBox("Sélection vide")

            Else
                MsgBox("Empty selection")

            End If

            ' The window is closed before anything is filled, and the rest of the set-up is
            ' skipped.
            Me.Close()
            Exit Sub

        End If

        ' ComboBox1 lists the field names in column order, so its SelectedIndex is the field index
        ' that ComboBox1_SelectedIndexChanged passes to CellValue.
        For cpt = 0 To selshapefile.NumFields - 1

            Dim val As String = selshapefile.Field(cpt).Name
            ComboBox1.Items.Add(val)

        Next cpt

        ' A change of index here raises ComboBox1_SelectedIndexChanged, which refills ListBox1 for
        ' that field.
        ComboBox1.SelectedIndex = idclic
        ComboBox2.Items.Clear()

        ' Item order matters. ComboBox2_SelectedIndexChanged turns index 0, 1 and 2 into modetable
        ' 0 (move), 1 (zoom) and 2 (locate).
        If LN = "FR" Then

            ComboBox2.Items.Add("Se déplacer")
            ComboBox2.Items.Add("Zoomer")
            ComboBox2.Items.Add("Situer")

        Else

            ComboBox2.Items.Add("Move")
            ComboBox2.Items.Add("Zoom")
            ComboBox2.Items.Add("Locate")

        End If

        ' Selecting item 2 runs ComboBox2_SelectedIndexChanged, which sets modetable to 2 and
        ' relabels every open Table's mode button. The next line then sets the same value
        ' directly.
        ComboBox2.SelectedIndex = 2
        modetable = 2
        ' The first field is always shown after loading, whatever idclic restored. Whichever line
        ' moves the index to 0 is the one whose change event fills ListBox1.
        ComboBox1.SelectedIndex = 0

        ' Copying starts enabled and scan navigation disabled, which matches the attributes tab
        ' shown first. The TabPage Enter handlers repeat this per tab.
        Me.Button1.Enabled = True
        Me.Button2.Enabled = False
        Me.Button3.Enabled = False
        Me.Button4.Enabled = False
        Me.Button5.Enabled = False

    End Sub

    '*********************************************************************************************************
    'Gestion des boutons
    '*********************************************************************************************************

    Private Sub ComboBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseDown

        'Initialisation
        ListBox1.Items.Clear()
        ' Pressing the field list rebuilds its items and the mode list from the current selection,
        ' so the fields of a newly selected layer appear. The three feature lists stay empty until
        ' a field is chosen.
        ListBox2.Items.Clear()
        ListBox3.Items.Clear()
        ComboBox1.Items.Clear()

        Dim fd As FieldClass = New FieldClass()

        'Remplissage ComboBox
        If selshapefile.NumSelected = 0 Then

            If LN = "FR" Then
                MsgBox("Sélection vide")

            Else
                MsgBox("Empty selection")

            End If

            ' With nothing selected, the lists stay empty but, unlike in Load, the window stays
            ' open.
            Exit Sub

        End If

        ' idclic is never assigned here, so it keeps the Integer default of 0 and the first field
        ' is selected after the rebuild.
        Dim idclic As Integer

        For cpt = 0 To selshapefile.NumFields - 1

            Dim val As String = selshapefile.Field(cpt).Name
            ComboBox1.Items.Add(val)

        Next cpt

        ComboBox1.SelectedIndex = idclic
        ' ComboBox2 is refilled without a selection, so modetable keeps its current value.
        ComboBox2.Items.Clear()

        If LN = "FR" Then

            ComboBox2.Items.Add("Se déplacer")
            ComboBox2.Items.Add("Zoomer")
            ComboBox2.Items.Add("Situer")

        Else

            ComboBox2.Items.Add("Move")
            ComboBox2.Items.Add("Zoom")
            ComboBox2.Items.Add("Locate")

        End If

    End Sub

    ''' <summary>
    ''' Lists the chosen field's value for every entry of shapes, in shapes order, so row n of
    ''' ListBox1 stands for shapefile row shapes(n). ListBox1_MouseDown relies on this alignment.
    ''' The detail list for the open tab is then filled from shapes(0) only.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        If selshapefile.NumSelected = 0 Then

            Exit Sub

        End If

        Dim idclic As Integer

        idclic = ComboBox1.SelectedIndex

        'Efface attributs
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox3.Items.Clear()

        'Récupération sélection
        listq = Nothing

        'Remplissage Liste triée par code
        If shapes Is Nothing Then
            ' Without a shapes array there is nothing to list, and the detail lists stay cleared.
            Exit Sub
        End If

        For num = 0 To shapes.Length - 1

            ' The entry passes through a String variable and is converted back to a row number
            ' when CellValue receives it.
            Dim i As String = shapes(num)

            ' Once this line has run, it stays in force until the geometry branch sets its own
            ' handler. Failures in the list and attribute code are skipped and execution carries
            ' on at the next statement.
            On Error Resume Next

            Dim cellvalue As String = selshapefile.CellValue(idclic, i)
            ListBox1.Items.Add(cellvalue)

        Next

        'Remplissage attributs et géométrie listbox2, 3
        If TabControl1.SelectedIndex = 0 Then

            ' Attributes tab: one "name : value" row per field of the first listed shape. For
            ' example, a field CODE holding 12 gives "CODE : 12".
            For fld = 0 To selshapefile.NumFields - 1

                Dim i As String
                i = shapes(0)

                On Error Resume Next

                Dim cellvalue As String = selshapefile.CellValue(fld, i)
                Dim fldname As String = selshapefile.Field(fld).Name
                cellvalue = fldname & " : " & cellvalue
                ListBox2.Items.Add(cellvalue)

            Next

        Else

            ' Geometry that cannot be read is not shown.
            On Error GoTo ErreurGeometrie

            ' [myClass] gives the geometry kind as text. Only "Point", "Line" and "Polygon"
            ' produce output; any other value leaves ListBox3 empty.
            If [myClass] = "Point" Then

                'Coordonnées du point sélectionné
                Dim projx1 As Double
                Dim projy1 As Double
                Dim xy As String
                Dim i As String

                On Error GoTo ErreurGeometrie

                i = shapes(0)

                xy = selshapefile.Shape(i).SerializeToString

                ' The serialized shape loses its first two characters, and the rest is split on
                ' "|" so that its first two pieces are read as X and Y.
                xy = Strings.Right(xy, Len(xy) - 2)

                Dim str1 As String()
                str1 = Split(xy, "|")
                ' Double.Parse follows the current culture. A parse failure jumps to
                ' ErreurGeometrie, which clears ListBox3.
                projx1 = Double.Parse(str1(0))
                projy1 = Double.Parse(str1(1))

                Dim val As String = "X : " & projx1
                ListBox3.Items.Add(val)

                val = "Y : " & projy1
                ListBox3.Items.Add(val)

            End If

            If [myClass] = "Line" Then

                Dim shp As Shape = New ShapeClass()
                Dim i As String
                i = shapes(0)

                ' Only the first shape of the selection is described, not every selected one.
                shp = selshapefile.Shape(i)

                If LN = "FR" Then
                    ListBox3.Items.Add("Longueur : " & shp.Length)
                    ListBox3.Items.Add("----------------")
                    ListBox3.Items.Add("Coordonnées des points ")
                    ListBox3.Items.Add("----------------")

                Else
                    ListBox3.Items.Add("Length: " & shp.Length)
                    ListBox3.Items.Add("----------------")
                    ListBox3.Items.Add("Point coordinates ")
                    ListBox3.Items.Add("----------------")

                End If

                ' Each vertex adds three rows: a "Point n" label counted from 0, then its X, then
                ' its Y.
                For pnt = 0 To shp.numPoints - 1

                    Dim pt As MapWinGIS.Point = shp.Point(pnt)
                    ListBox3.Items.Add("Point " & pnt)
                    ListBox3.Items.Add("X : " & pt.x)
                    ListBox3.Items.Add("Y : " & pt.y)

                Next pnt

            End If

            ' Polygons add perimeter and area rows before the same vertex listing used for lines.
            If [myClass] = "Polygon" Then

                Dim shp As Shape = New ShapeClass()
                Dim i As String
                i = shapes(0)

                shp = selshapefile.Shape(i)

                If LN = "FR" Then
                    ListBox3.Items.Add("Périmètre : " & shp.Perimeter)
                    ListBox3.Items.Add("Surface : " & shp.Area)
                    ListBox3.Items.Add("----------------")
                    ListBox3.Items.Add("Coordonnées des points ")
                    ListBox3.Items.Add("----------------")

                Else
                    ListBox3.Items.Add("Perimeter: " & shp.Perimeter)
                    ListBox3.Items.Add("Area: " & shp.Area)
                    ListBox3.Items.Add("------------- ---")
                    ListBox3.Items.Add("Point coordinates")
                    ListBox3.Items.Add("----------------")

                End If

                For pnt = 0 To shp.numPoints - 1

                    Dim pt As MapWinGIS.Point = shp.Point(pnt)
                    ListBox3.Items.Add("Point " & pnt)
                    ListBox3.Items.Add("X : " & pt.x)
                    ListBox3.Items.Add("Y : " & pt.y)

                Next pnt

            End If

        End If

' Both the normal path and the error path end here, so selectident runs after every field change
' that reaches the geometry step.
FinGeometrie:
        On Error Resume Next
        selectident()
        Exit Sub

' Removes any partial geometry output. Resume clears the error state and goes back to
' FinGeometrie.
ErreurGeometrie:
        ListBox3.Items.Clear()
        Resume FinGeometrie

    End Sub

    ''' <summary>
    ''' Maps the pressed row to a shapefile row through shapes, fills the detail list for the open
    ''' tab, and on the scan tab loads the matching scan. It then recentres, zooms or marks that
    ''' shape on a main map, chosen by nom, Interfacex, tabselect and modetable. ListBox1_MouseUp
    ''' completes the interaction once the button is released.
    ''' </summary>
    Private Sub ListBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseDown

        ' Single selection makes SelectedIndex name exactly one row.
        ListBox1.SelectionMode = SelectionMode.One

        ' clictable and nouvellesel are shared flags, and ListBox1_MouseUp sets both back to
        ' False.
        clictable = True
        nouvellesel = False

        'Condition de sortie
        If ListBox1.Items.Count = 0 Then
            Exit Sub
        End If

        'Efface selection déjà faites
        Principal.AxMap1.ClearDrawing(loc3_hndl)
        ' The previous cross is removed from all three main maps through the handle saved when it
        ' was drawn. A new one may be drawn further down.
        Principal.AxMap2.ClearDrawing(loc3_hndl)
        Principal.AxMap3.ClearDrawing(loc3_hndl)

        If Interfacex = 2 Then
            ' In interface 2 the embedded scan viewer is emptied before another scan can be
            ' loaded.
            AxMap1.RemoveAllLayers()
        End If

        If selshapefile Is Nothing Then
            Exit Sub
        End If

        'Reset return
        ListBox2.Items.Clear()
        ListBox3.Items.Clear()

        Dim idlist As Integer

        idlist = ListBox1.SelectedIndex

        'Id du point de ListBox1 vers les autres lisBox
        idlist1 = idlist
        ' idlist1 keeps this row for ListBox1_MouseUp, which puts the selection back on it, or on
        ' row 0 when no row was selected.
        Dim id As Integer
        Dim idcode As Integer

        ' -1 means no row is selected, and the detail lists then stay empty.
        If idlist <> -1 Then

            ' id is the shapefile row of the pressed item, because ListBox1 rows follow the shapes
            ' array.
            id = shapes(idlist)

            ' The last 13 characters are compared because each of the three image layer names with
            ' ".shp" is exactly 13 characters long.
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" _
            Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Then

                Dim xy As String

                ' For images_EG the point is read from selshapefile3 instead of selshapefile, at
                ' the same index.
                If nom = "images_EG" Then
                    xy = selshapefile3.Shape(id).SerializeToString
                Else
                    xy = selshapefile.Shape(id).SerializeToString
                End If

                ' Same parsing as for points: two leading characters are dropped, the text is
                ' split on "|", and X then Y go into the shared projX2 and projY2 before modeltest
                ' is called.
                xy = Strings.Right(xy, Len(xy) - 2)

                Dim str1 As String()
                str1 = Split(xy, "|")
                projX2 = Double.Parse(str1(0))
                projY2 = Double.Parse(str1(1))

                modeltest()

                If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                    If LN = "FR" Then
                        ' The label shows field 1 of sfACP_P for the same row index.
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & (sfACP_P.CellValue(1, id)).ToString

                    Else
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code: " & (sfACP_P.CellValue(1, id)).ToString

                    End If

                End If

                ' idcode is field 1 of the pressed row, and the scan tab uses it to find the image
                ' file. It is set only for the three image layers; elsewhere it keeps its default
                ' of 0.
                idcode = selshapefile.CellValue(1, id)

            End If

            'Affichage des données de l'attribut sélectionné
            tableouverte = True
            ' idcible keeps the row so that ListBox1_MouseUp can copy it into idview.
            idcible = id

            'Remplissage attributs listbox2
            If TabControl1.SelectedIndex = 0 Then

                ' Attributes tab: one "name : value" row per field of the pressed shape.
                For fld = 0 To selshapefile.NumFields - 1

                    On Error Resume Next

                    Dim cellvalue As String = selshapefile.CellValue(fld, id)
                    Dim fldname As String = selshapefile.Field(fld).Name
                    cellvalue = fldname & " : " & cellvalue
                    ListBox2.Items.Add(cellvalue)

                Next

            End If

            'Remplissage attributs et géométrie listbox3
            If TabControl1.SelectedIndex = 1 Then

                ' The shapefile type code picks the output. The first group of codes gets one X/Y
                ' pair from the serialized shape, the second a length and vertex list, the third a
                ' perimeter, area and vertex list, and any other type adds nothing.
                If selshapefile.ShapefileType = 8 Or selshapefile.ShapefileType = 28 Or selshapefile.ShapefileType = 18 _
                 Or selshapefile.ShapefileType = 1 Or selshapefile.ShapefileType = 21 Or selshapefile.ShapefileType = 11 Then

                    'Coordonnées du point sélectionné
                    Dim projx3 As Double
                    Dim projy3 As Double
                    Dim xy As String

                    ' Once set, Resume Next makes a failed read or parse skip only the failing
                    ' statement, and it stays in force for the rest of the method.
                    On Error Resume Next

                    xy = selshapefile.Shape(id).SerializeToString

                    xy = Strings.Right(xy, Len(xy) - 2)

                    Dim str1 As String()
                    str1 = Split(xy, "|")
                    projx3 = Double.Parse(str1(0))
                    projy3 = Double.Parse(str1(1))

                    Dim val As String = "X : " & projx3
                    ListBox3.Items.Add(val)

                    val = "Y : " & projy3
                    ListBox3.Items.Add(val)

                End If

                If selshapefile.ShapefileType = 3 Or selshapefile.ShapefileType = 23 Or selshapefile.ShapefileType = 13 Then

                    Dim shp As Shape = New ShapeClass()

                    shp = selshapefile.Shape(id)

                    If LN = "FR" Then
                        ListBox3.Items.Add("Longueur : " & shp.Length)
                        ListBox3.Items.Add("----------------")
                        ListBox3.Items.Add("Coordonnées des points ")
                        ListBox3.Items.Add("----------------")

                    Else
                        ListBox3.Items.Add("Length: " & shp.Length)
                        ListBox3.Items.Add("----------------")
                        ListBox3.Items.Add("Point coordinates ")
                        ListBox3.Items.Add("----------------")

                    End If

                    For pnt = 0 To shp.numPoints - 1

                        Dim pt As MapWinGIS.Point = shp.Point(pnt)
                        ListBox3.Items.Add("Point " & pnt)
                        ListBox3.Items.Add("X : " & pt.x)
                        ListBox3.Items.Add("Y : " & pt.y)

                    Next pnt

                End If

                If selshapefile.ShapefileType = 5 Or selshapefile.ShapefileType = 25 Or selshapefile.ShapefileType = 15 Then

                    Dim shp As Shape = New ShapeClass()

                    shp = selshapefile.Shape(id)

                    If LN = "FR" Then
                        ListBox3.Items.Add("Périmètre : " & shp.Perimeter)
                        ListBox3.Items.Add("Surface : " & shp.Area)
                        ListBox3.Items.Add("----------------")
                        ListBox3.Items.Add("Coordonnées des points ")
                        ListBox3.Items.Add("----------------")

                    Else
                        ListBox3.Items.Add("Perimeter: " & shp.Perimeter)
                        ListBox3.Items.Add("Area: " & shp.Area)
                        ListBox3.Items.Add("------------- ---")
                        ListBox3.Items.Add("Point coordinates")
                        ListBox3.Items.Add("----------------")

                    End If

                    For pnt = 0 To shp.numPoints - 1

                        Dim pt As MapWinGIS.Point = shp.Point(pnt)
                        ListBox3.Items.Add("Point " & pnt)
                        ListBox3.Items.Add("X : " & pt.x)
                        ListBox3.Items.Add("Y : " & pt.y)

                    Next pnt

                End If

            End If

            'Affichage de la numérisation
            If TabControl1.SelectedIndex = 2 Then

                ' PathNUM holds a folder or the word for "none" in either language. In the latter
                ' case the method ends here, so the map step below is also skipped.
                If PathNUM = "Aucun" Or PathNUM = "None" Then

                    If LN = "FR" Then
                        MsgBox("Aucune numérisation disponible")
                        Exit Sub

                    Else
                        MsgBox("No scan available")
                        Exit Sub

                    End If

                End If

                'Ancienne procédure
                Dim files() As String
                Dim L As Integer
                Dim fic As String
                Dim numfic As Integer

                ' Every file in the folder is checked, and each match clears the viewer and loads
                ' that file. When several files match, the last one in GetFiles order is the one
                ' left on screen.
                files = Directory.GetFiles(PathNUM)

                For Each chemin As String In files

                    ' Scan files are matched by name. The folder and the last four characters are
                    ' stripped, so "125.tif" gives 125. Files whose remaining name is not an
                    ' integer are skipped.
                    L = InStrRev(chemin.Replace("/", "\"), "\")

                    fic = Strings.Right(chemin, Len(chemin) - L)

                    ' Leading zeros do not prevent a match, since "0125.tif" also parses to 125.
                    fic = Strings.Left(fic, Len(fic) - 4)

                    If Integer.TryParse(fic, numfic) AndAlso numfic = idcode Then

                        'Niveau de zoom idem pour les 2 Axmap
                        AxMap1.RemoveAllLayers()
                        AxMap1.Refresh()
                        AxMap1.Update()

                        Dim scan As New MapWinGIS.Image()

                        scan.Open(chemin, CType(-1, ImageType), False, Nothing)
                        ' The image is added as a visible layer, and the viewer then zooms onto
                        ' it.
                        AxMap1.AddLayer(scan, True)

                        AxMap1.ZoomToLayer(0)

                    End If

                Next

            End If

        End If

        'Centrage sur la sélection

        If nom = "images_EG" Or nom = "Images_EM" And Interfacex = 3 Then
            ' VB's And binds tighter than Or. This branch is therefore taken for images_EG in any
            ' interface, or for Images_EM only when Interfacex is 3.
            idcible = id
            ' modetable 1 zooms the map to the shape and modetable 0 recentres it at the same
            ' scale. modetable 2 leaves the view as it is.
            If modetable = 1 Then
                Principal.AxMap3.ZoomToShape(lay, id)
            End If

            If modetable = 0 Then

                ' Recentring keeps the current view size and lays its half-width and half-height
                ' around the shape's bounding-box centre. For example, a view 100 wide and 50 high
                ' and a centre at (200, 300) give x from 150 to 250 and y from 275 to 325.
                Dim xmin As Double = selshapefile2.Shape(id).Extents.xMin
                Dim xmax As Double = selshapefile2.Shape(id).Extents.xMax
                Dim ymin As Double = selshapefile2.Shape(id).Extents.yMin
                Dim ymax As Double = selshapefile2.Shape(id).Extents.yMax
                Dim Xp As Double = (xmin + xmax) / 2
                Dim Yp As Double = (ymin + ymax) / 2
                ' XY_x and XY_y are shared variables, so the last centre used stays set after this
                ' method returns.
                XY_x = Xp
                XY_y = Yp

                Dim ext As Extents = Principal.AxMap3.Extents
                Dim xmin1 As Double = ext.xMin
                Dim ymax1 As Double = ext.yMax
                Dim xmax1 As Double = ext.xMax
                Dim ymin1 As Double = ext.yMin

                Dim dx As Double = xmax1 - xmin1
                Dim dy As Double = ymax1 - ymin1

                xmin1 = XY_x - dx / 2
                xmax1 = XY_x + dx / 2
                ymax1 = XY_y + dy / 2
                ymin1 = XY_y - dy / 2
                ext.SetBounds(xmin1, ymax1, 0, xmax1, ymin1, 0)
                Principal.AxMap3.Extents = ext

            End If

            If modetable = 1 Then
                Principal.AxMap2.ZoomToShape(lay, id)
            End If

            If modetable = 0 Then

                ' The AxMap2 centre comes from selshapefile3, while AxMap3 used selshapefile2.
                ' Both use the same row index id.
                Dim xmin As Double = selshapefile3.Shape(id).Extents.xMin
                Dim xmax As Double = selshapefile3.Shape(id).Extents.xMax
                Dim ymin As Double = selshapefile3.Shape(id).Extents.yMin
                Dim ymax As Double = selshapefile3.Shape(id).Extents.yMax
                Dim Xp As Double = (xmin + xmax) / 2
                Dim Yp As Double = (ymin + ymax) / 2
                XY_x = Xp
                XY_y = Yp

                Dim ext As Extents = Principal.AxMap2.Extents
                Dim xmin1 As Double = ext.xMin
                Dim ymax1 As Double = ext.yMax
                Dim xmax1 As Double = ext.xMax
                Dim ymin1 As Double = ext.yMin

                Dim dx As Double = xmax1 - xmin1
                Dim dy As Double = ymax1 - ymin1

                xmin1 = XY_x - dx / 2
                xmax1 = XY_x + dx / 2
                ymax1 = XY_y + dy / 2
                ymin1 = XY_y - dy / 2
                ext.SetBounds(xmin1, ymax1, 0, xmax1, ymin1, 0)
                Principal.AxMap2.Extents = ext

            End If

            croixpremEMEG()

        ElseIf (nom = "Images_EM" Or nom = "Images_MS") And Interfacex = 2 Then

            ' Images_EM or Images_MS in interface 2 only move AxMap2, taking the shape from
            ' selshapefile itself.
            If modetable = 1 Then
                Principal.AxMap2.ZoomToShape(lay, id)
            End If

            If modetable = 0 Then

                Dim xmin As Double = selshapefile.Shape(id).Extents.xMin
                Dim xmax As Double = selshapefile.Shape(id).Extents.xMax
                Dim ymin As Double = selshapefile.Shape(id).Extents.yMin
                Dim ymax As Double = selshapefile.Shape(id).Extents.yMax
                Dim Xp As Double = (xmin + xmax) / 2
                Dim Yp As Double = (ymin + ymax) / 2
                XY_x = Xp
                XY_y = Yp

                Dim ext As Extents = Principal.AxMap2.Extents
                Dim xmin1 As Double = ext.xMin
                Dim ymax1 As Double = ext.yMax
                Dim xmax1 As Double = ext.xMax
                Dim ymin1 As Double = ext.yMin

                Dim dx As Double = xmax1 - xmin1
                Dim dy As Double = ymax1 - ymin1

                xmin1 = XY_x - dx / 2
                xmax1 = XY_x + dx / 2
                ymax1 = XY_y + dy / 2
                ymin1 = XY_y - dy / 2
                ext.SetBounds(xmin1, ymax1, 0, xmax1, ymin1, 0)
                Principal.AxMap2.Extents = ext

            End If

            croixpremEMEG()

        Else

            'Sélection d'un élément dans la Map

            If tabselect = 0 Then

                ' tabselect 0 works on AxMap1. tabselect 1 works on AxMap2, and only in interfaces
                ' 2 and 3.
                If modetable = 1 Then
                    Principal.AxMap1.ZoomToShape(lay, id)
                End If

                If modetable = 0 Then

                    Dim xmin As Double = selshapefile.Shape(id).Extents.xMin
                    Dim xmax As Double = selshapefile.Shape(id).Extents.xMax
                    Dim ymin As Double = selshapefile.Shape(id).Extents.yMin
                    Dim ymax As Double = selshapefile.Shape(id).Extents.yMax
                    Dim Xp As Double = (xmin + xmax) / 2
                    Dim Yp As Double = (ymin + ymax) / 2
                    XY_x = Xp
                    XY_y = Yp

                    Dim ext As Extents = Principal.AxMap1.Extents
                    Dim xmin1 As Double = ext.xMin
                    Dim ymax1 As Double = ext.yMax
                    Dim xmax1 As Double = ext.xMax
                    Dim ymin1 As Double = ext.yMin

                    Dim dx As Double = xmax1 - xmin1
                    Dim dy As Double = ymax1 - ymin1

                    xmin1 = XY_x - dx / 2
                    xmax1 = XY_x + dx / 2
                    ymax1 = XY_y + dy / 2
                    ymin1 = XY_y - dy / 2
                    ext.SetBounds(xmin1, ymax1, 0, xmax1, ymin1, 0)
                    Principal.AxMap1.Extents = ext

                End If

                ' The view bounds are read after any move or zoom above, so the cross spans the
                ' map as it is now displayed.
                Dim ext2 As Extents = Principal.AxMap1.Extents
                Dim xmax2 As Double = ext2.xMax
                Dim xmin2 As Double = ext2.xMin
                Dim ymax2 As Double = ext2.yMax
                Dim ymin2 As Double = ext2.yMin

                'Centrage du point
                Dim Xzi As Double
                Dim Yzi As Double
                Dim X1 As Double
                Dim Y1 As Double
                Dim X2 As Double
                Dim Y2 As Double
                Dim X3 As Double
                Dim Y3 As Double
                Dim X4 As Double
                Dim Y4 As Double

                'Nouveau calque de dessin
                loc3_hndl = Principal.AxMap1.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)

                ' The drawing handle goes into loc3_hndl so the next press and ListBox1_MouseUp
                ' can clear it. The list is screen-referenced, so its coordinates are pixels,
                ' which is why ProjToPixel is used below.
                If [myClass] = "Point" Then

                    'Coordonnées du point sélectionné
                    Dim xmin As Double = selshapefile.Shape(id).Extents.xMin
                    Dim xmax As Double = selshapefile.Shape(id).Extents.xMax
                    Dim ymin As Double = selshapefile.Shape(id).Extents.yMin
                    Dim ymax As Double = selshapefile.Shape(id).Extents.yMax

                    ' For a single point, the bounding-box midpoint is the point's own position.
                    Xzi = (xmin + xmax) / 2
                    Yzi = (ymin + ymax) / 2

                End If

                ' Polygons put the cross on their centroid, which can lie outside a concave shape.
                If [myClass] = "Polygon" Then

                    Xzi = selshapefile.Shape(id).Centroid.x
                    Yzi = selshapefile.Shape(id).Centroid.y

                End If

                If [myClass] = "Line" Then

                    'Barycentre des seuls points aux extrémités d'une Line (pas des points intermédiaires car "bizarre")

                    Dim shp As MapWinGIS.Shape
                    shp = selshapefile.Shape(id)

                    'Coordonnées de tous les points
                    Dim SerializeN As Integer
                    Dim SerializeM As Integer

                    ' The text after the last ";" of the serialized shape is split on "|" into
                    ' Tableau.
                    SerializeN = InStrRev(shp.SerializeToString, ";")

                    Dim Serialize As String
                    Serialize = shp.SerializeToString
                    SerializeM = Len(Serialize) - SerializeN
                    Dim ShapeXY As String
                    ShapeXY = Strings.Mid(Serialize, SerializeN + 1, SerializeM)

                    Dim Tableau = ShapeXY.Split(CType("|", Char))

                    Dim N As Double
                    ' N is half the element count minus one, then reduced to an even index. For
                    ' example, 9 elements give N = 4, which is even, so N becomes 2. The centre is
                    ' then the mean of elements 2 and 4 for X and of 3 and 5 for Y. Seven elements
                    ' give N = 3, which is odd, so N also becomes 2.
                    N = (Tableau.Length - 1) / 2

                    If N Mod 2 = 0 Then
                        N = N - 2
                    Else
                        N = N - 1
                    End If

                    Xzi = (Double.Parse(Tableau(N)) + Double.Parse(Tableau(N + 2))) / 2
                    Yzi = (Double.Parse(Tableau(N + 1)) + Double.Parse(Tableau(N + 3))) / 2

                End If

                'Tracé de la croix
                'Ext des Map : xmin2, xmax2, ymin2, ymax2
                'Pixel des Location en Pixels (petit carré image visibles dans le viewer)
                Principal.AxMap1.ProjToPixel(xmin2, Yzi, X1, Y1)
                ' The horizontal bar runs from the left to the right edge of the view at height
                ' Yzi, and the vertical bar from bottom to top at Xzi, so the cross always crosses
                ' the whole map.
                Principal.AxMap1.ProjToPixel(xmax2, Yzi, X2, Y2)
                Principal.AxMap1.ProjToPixel(Xzi, ymin2, X3, Y3)
                Principal.AxMap1.ProjToPixel(Xzi, ymax2, X4, Y4)

                'Couleur RGB : A voir...
                Principal.AxMap1.DrawLine(X1, Y1, X2, Y2, 1, RGB(255, 0, 0))
                Principal.AxMap1.DrawLine(X3, Y3, X4, Y4, 1, RGB(255, 0, 0))

                ' Refresh is needed for the new drawing to appear.
                Principal.AxMap1.Refresh()

            End If

            If tabselect = 1 Then

                If Interfacex = 2 Or Interfacex = 3 Then

                    ' Same sequence as for AxMap1: zoom or recentre, read the view, and draw the
                    ' full-size red cross at the point, centroid or line midpoint.
                    If modetable = 1 Then
                        Principal.AxMap2.ZoomToShape(lay, id)
                    End If

                    If modetable = 0 Then

                        Dim xmin As Double = selshapefile.Shape(id).Extents.xMin
                        Dim xmax As Double = selshapefile.Shape(id).Extents.xMax
                        Dim ymin As Double = selshapefile.Shape(id).Extents.yMin
                        Dim ymax As Double = selshapefile.Shape(id).Extents.yMax
                        Dim Xp As Double = (xmin + xmax) / 2
                        Dim Yp As Double = (ymin + ymax) / 2
                        XY_x = Xp
                        XY_y = Yp

                        Dim ext As Extents = Principal.AxMap2.Extents
                        Dim xmin1 As Double = ext.xMin
                        Dim ymax1 As Double = ext.yMax
                        Dim xmax1 As Double = ext.xMax
                        Dim ymin1 As Double = ext.yMin

                        Dim dx As Double = xmax1 - xmin1
                        Dim dy As Double = ymax1 - ymin1

                        xmin1 = XY_x - dx / 2
                        xmax1 = XY_x + dx / 2
                        ymax1 = XY_y + dy / 2
                        ymin1 = XY_y - dy / 2
                        ext.SetBounds(xmin1, ymax1, 0, xmax1, ymin1, 0)
                        Principal.AxMap2.Extents = ext

                    End If

                    Dim ext2 As Extents = Principal.AxMap2.Extents
                    Dim xmax2 As Double = ext2.xMax
                    Dim xmin2 As Double = ext2.xMin
                    Dim ymax2 As Double = ext2.yMax
                    Dim ymin2 As Double = ext2.yMin

                    'Centrage du point
                    Dim Xzi As Double
                    Dim Yzi As Double
                    Dim X1 As Double
                    Dim Y1 As Double
                    Dim X2 As Double
                    Dim Y2 As Double
                    Dim X3 As Double
                    Dim Y3 As Double
                    Dim X4 As Double
                    Dim Y4 As Double

                    'Nouveau calque de dessin
                    loc3_hndl = Principal.AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)

                    If [myClass] = "Point" Then

                        'Coordonnées du point sélectionné
                        Dim xmin As Double = selshapefile.Shape(id).Extents.xMin
                        Dim xmax As Double = selshapefile.Shape(id).Extents.xMax
                        Dim ymin As Double = selshapefile.Shape(id).Extents.yMin
                        Dim ymax As Double = selshapefile.Shape(id).Extents.yMax

                        Xzi = (xmin + xmax) / 2
                        Yzi = (ymin + ymax) / 2

                    End If

                    If [myClass] = "Polygon" Then

                        Xzi = selshapefile.Shape(id).Centroid.x
                        Yzi = selshapefile.Shape(id).Centroid.y

                    End If

                    If [myClass] = "Line" Then

                        'Barycentre des seuls points aux extrémités d'une Line (pas des points intermédiaires car "bizarre")

                        Dim shp As MapWinGIS.Shape
                        shp = selshapefile.Shape(id)

                        'Coordonnées de tous les points
                        Dim SerializeN As Integer
                        Dim SerializeM As Integer

                        SerializeN = InStrRev(shp.SerializeToString, ";")

                        Dim Serialize As String
                        Serialize = shp.SerializeToString
                        SerializeM = Len(Serialize) - SerializeN
                        Dim ShapeXY As String
                        ShapeXY = Strings.Mid(Serialize, SerializeN + 1, SerializeM)

                        Dim Tableau = ShapeXY.Split(CType("|", Char))

                        Dim N As Double
                        N = (Tableau.Length - 1) / 2

                        If N Mod 2 = 0 Then
                            N = N - 2
                        Else
                            N = N - 1
                        End If

                        Xzi = (Double.Parse(Tableau(N)) + Double.Parse(Tableau(N + 2))) / 2
                        Yzi = (Double.Parse(Tableau(N + 1)) + Double.Parse(Tableau(N + 3))) / 2

                    End If

                    'Tracé de la croix
                    'Ext des Map : xmin2, xmax2, ymin2, ymax2
                    'Pixel des Location en Pixels (petit carré image visibles dans le viewer)
                    Principal.AxMap2.ProjToPixel(xmin2, Yzi, X1, Y1)
                    Principal.AxMap2.ProjToPixel(xmax2, Yzi, X2, Y2)
                    Principal.AxMap2.ProjToPixel(Xzi, ymin2, X3, Y3)
                    Principal.AxMap2.ProjToPixel(Xzi, ymax2, X4, Y4)

                    'Couleur RGB : A voir...
                    Principal.AxMap2.DrawLine(X1, Y1, X2, Y2, 1, RGB(255, 0, 0))
                    Principal.AxMap2.DrawLine(X3, Y3, X4, Y4, 1, RGB(255, 0, 0))

                    Principal.AxMap2.Refresh()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs after ListBox1_MouseDown. For non-image layers it copies idcible into idview, calls
    ''' selectenregtable and wipes the cross that MouseDown drew. It then puts the ListBox1
    ''' selection back on idlist1 and clears both click flags.
    ''' </summary>
    Private Sub ListBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseUp

        If LN = "FR" Then

            ' Which image name is excluded depends on LN: French excludes Images_EM, English
            ' excludes Images_MS, and both exclude images_EG. ListBox1_SelectedIndexChanged calls
            ' selectenregtable for all three image names.
            If nom <> "Images_EM" And nom <> "images_EG" Then

                'sera numéro du code image pour le test de projection ACP inverse
                idview = idcible

                'Procédure pour lier les données ouvertes de la table à la carte
                selectenregtable()

            End If

        Else

            If nom <> "Images_MS" And nom <> "images_EG" Then

                'sera numéro du code image pour le test de projection ACP inverse
                idview = idcible

                'Procédure pour lier les données ouvertes de la table à la carte
                selectenregtable()

            End If

        End If

        ' For non-image layers the cross therefore lasts only while the button is held. For image
        ' layers it stays until the next press.
        If LN = "FR" Then

            If nom <> "images_EG" And nom <> "Images_EM" Then
                Principal.AxMap1.ClearDrawing(loc3_hndl)
                Principal.AxMap2.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)
            End If
        Else

            If nom <> "images_EG" And nom <> "Images_MS" Then

                Principal.AxMap1.ClearDrawing(loc3_hndl)
                Principal.AxMap2.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)

            End If
        End If

        'Condition de sortie
        If ListBox1.Items.Count = 0 Then

            nouvellesel = False
            clictable = False

            Exit Sub

        End If
        ' When MouseDown found no selected row, the first row is selected instead.
        If idlist1 = -1 Then
            idlist1 = 0
        End If

        ' Setting a different index raises ListBox1_SelectedIndexChanged, which calls
        ' selectenregtable for the three image layers.
        ListBox1.SelectedIndex = idlist1

        ' The flags return to False only after that change handler has run.
        nouvellesel = False
        clictable = False

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)

        maj_ident()

    End Sub

    ''' <summary>
    ''' Copies the selected rows of the attributes list, or of the geometry list on any other tab,
    ''' one per line. Nothing is copied when no row is selected, because Clipboard.SetText rejects
    ''' an empty string.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click

        If TabControl1.SelectedIndex = 0 Then
            Dim sb = New System.Text.StringBuilder()
            For Each v In ListBox2.SelectedItems
                sb.AppendLine(v.ToString())
            Next

            If sb.Length > 0 Then
                Clipboard.SetText(sb.ToString())
            End If

        Else
            Dim sb1 = New System.Text.StringBuilder()
            For Each v In ListBox3.SelectedItems
                sb1.AppendLine(v.ToString())
            Next

            If sb1.Length > 0 Then
                Clipboard.SetText(sb1.ToString())
            End If

        End If

    End Sub

    ''' <summary>
    ''' Only the three image layers link a selection change to selectenregtable here. The event also
    ''' fires for keyboard moves and for changes made in code, such as the one in ListBox1_MouseUp.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged

        If (nom = "Images_EM" Or nom = "images_EG" Or nom = "Images_MS") Then

            selectenregtable()

        End If

    End Sub

    Private Sub TabPage1_Enter(sender As Object, e As EventArgs) Handles TabPage1.Enter

        ' Every tab switch calls selectident. Copying is enabled only on the attributes and
        ' geometry tabs, and the scan buttons only on the scan tab.
        selectident()
        Me.Button1.Enabled = True
        Me.Button2.Enabled = False
        Me.Button3.Enabled = False
        Me.Button4.Enabled = False
        Me.Button5.Enabled = False

    End Sub

    Private Sub TabPage2_Enter(sender As Object, e As EventArgs) Handles TabPage2.Enter

        selectident()
        Me.Button1.Enabled = True
        Me.Button2.Enabled = False
        Me.Button3.Enabled = False
        Me.Button4.Enabled = False
        Me.Button5.Enabled = False

    End Sub

    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged


    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

        ' ComboBox2's index becomes modetable, which ListBox1_MouseDown reads: 0 recentres, 1
        ' zooms to the shape, and 2 only marks it. Every open Table form shows the same mode name
        ' on its split button.
        If ComboBox2.SelectedIndex = 0 Then
            modetable = 0

            ' tables is read from 1 to Count, so it is indexed from 1.
            For i As Integer = 1 To tables.Count

                Dim tbl As Table = tables(i)
                If LN = "FR" Then

                    tbl.ToolStripSplitButton2.Text = "Se déplacer"
                Else
                    tbl.ToolStripSplitButton2.Text = "Move"
                End If

            Next i

        End If

        If ComboBox2.SelectedIndex = 1 Then
            modetable = 1

            For i As Integer = 1 To tables.Count

                Dim tbl As Table = tables(i)
                If LN = "FR" Then

                    tbl.ToolStripSplitButton2.Text = "Zoomer"
                Else
                    tbl.ToolStripSplitButton2.Text = "Zoom"
                End If

            Next i

        End If

        If ComboBox2.SelectedIndex = 2 Then

            modetable = 2

            For i As Integer = 1 To tables.Count

                Dim tbl As Table = tables(i)
                If LN = "FR" Then

                    tbl.ToolStripSplitButton2.Text = "Situer"
                Else
                    tbl.ToolStripSplitButton2.Text = "Locate"
                End If

            Next i

        End If

    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs) Handles TabPage1.Click

    End Sub


    ''' <summary>
    ''' Buttons 2 to 5 act on this form's own scan viewer, not on the main window's maps, and they
    ''' are disposed in interface 1.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        AxMap1.CursorMode = tkCursorMode.cmPan

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        AxMap1.CursorMode = tkCursorMode.cmZoomIn

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        AxMap1.CursorMode = tkCursorMode.cmZoomOut

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        AxMap1.ZoomToMaxExtents()

    End Sub

    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged

    End Sub

    Private Sub TabPage3_Enter(sender As Object, e As EventArgs) Handles TabPage3.Enter

        selectident()
        ' The scan tab has nothing to copy, so copying is turned off and navigation turned on.
        Me.Button1.Enabled = False
        Me.Button2.Enabled = True
        Me.Button3.Enabled = True
        Me.Button4.Enabled = True
        Me.Button5.Enabled = True

    End Sub

    Private Sub AxMap1_MouseDownEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MouseDownEvent) Handles AxMap1.MouseDownEvent

    End Sub

    Private Sub Identifier_Leave(sender As Object, e As EventArgs) Handles Me.Leave

    End Sub

End Class
