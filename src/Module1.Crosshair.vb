' Draws a red crosshair on the map views, centred on the chosen shape, and fills an identification
' window with that shape's details. croixpremEMEG picks the shape index from the selection or from
' the shared idcible. It draws on AxMap2, and also on AxMap3 when Interfacex = 3, then updates the
' toolbar buttons. majcroix decides whether to redraw or only clear. selectident fills
' Identifier's list boxes with attributes, geometry or a scanned image for the record that
' Identifier.ListBox1 points to in shapes. All of them share module-level state such as
' selshapefile, loc3_hndl, idcible, shapes and the LN language flag.
Imports MapWinGIS
Imports System.IO

Partial Module Module1


    Sub croixpremEMEG()

        ' Clearing runs before the early exits below, so an aborted call still removes the old
        ' crosshair; the one loc3_hndl value is cleared on all three maps.
        Principal.AxMap1.ClearDrawing(loc3_hndl)
        Principal.AxMap1.ClearDrawing(loc6_hndl)
        Principal.AxMap2.ClearDrawing(loc3_hndl)
        Principal.AxMap3.ClearDrawing(loc3_hndl)

        ' id is a Double but is used as a shape index; it stays 0 when nothing below assigns it.
        Dim id As Double
        Dim xmax As Double
        Dim xmin As Double
        Dim ymax As Double
        Dim ymin As Double
        Dim newxmax As Double
        Dim newxmin As Double
        Dim newymax As Double
        Dim newymin As Double
        Dim newxcen As Double
        Dim newycen As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim x3 As Double
        Dim y3 As Double
        Dim x4 As Double
        Dim y4 As Double

        ' VB's And does not short-circuit, so selshapefile.NumShapes is called even when
        ' Interfacex is not 2, and both selshapefile2 and selshapefile3 are read on the next line;
        ' these objects must exist here.
        If (Interfacex = 2 And selshapefile.NumShapes() = 0) Then Exit Sub
        If (Interfacex = 3 And (selshapefile2.NumShapes() = 0 Or selshapefile3.NumShapes() = 0)) Then Exit Sub
        If (Interfacex = 2 And selshapefile.NumSelected() = 0) Then Exit Sub

        If (LN = "FR") Then

            If (Interfacex = 2) Then
                ' The filename suffix picks the layer for each language: "Images_EM.shp" under FR
                ' and "Images_MS.shp" otherwise. The loop never exits early, so id ends as the
                ' highest selected index. For example, with shapes 2 and 5 selected, id = 5.
                If (Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected() > 0) Then
                    Dim i As Integer
                    For i = 0 To selshapefile.NumShapes - 1
                        If selshapefile.ShapeSelected(i) = True Then
                            id = i
                        End If
                    Next
                End If
            End If

        Else

            If (Interfacex = 2) Then
                If (Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected() > 0) Then
                    Dim i As Integer
                    For i = 0 To selshapefile.NumShapes - 1
                        If selshapefile.ShapeSelected(i) = True Then
                            id = i
                        End If
                    Next
                End If
            End If

        End If

        ' When the call is not from a fresh selection and the table is open, the index in idcible
        ' replaces the one found from the selection.
        If nouvellesel = False Then
            If tableouverte = True Then
                id = idcible
            End If
        End If

        idview = id

        If tableopen = True Then
            selectenregtable()
        End If

        ' Drawing needs shape id to be selected, so an index taken from idcible that is outside
        ' the selection draws nothing here.
        If (Interfacex = 2 And selshapefile.ShapeSelected(id) = True) Then
            xmax = Principal.AxMap2.Extents.xMax
            xmin = Principal.AxMap2.Extents.xMin
            ymax = Principal.AxMap2.Extents.yMax
            ymin = Principal.AxMap2.Extents.yMin
            ' A screen-referenced drawing list takes pixel coordinates, hence the ProjToPixel
            ' conversions before DrawLine; the handle is kept in loc3_hndl so later calls can
            ' clear it.
            loc3_hndl = Principal.AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
            newxmin = selshapefile.Shape(id).Extents.xMin
            newxmax = selshapefile.Shape(id).Extents.xMax
            newymin = selshapefile.Shape(id).Extents.yMin
            newymax = selshapefile.Shape(id).Extents.yMax
            ' The lines cross at the centre of the shape's bounding box and span the whole visible
            ' extent. Example: view x 0..100, y 0..50 and shape x 40..60, y 10..30 give centre
            ' (50, 20), a horizontal line (0,20)-(100,20) and a vertical line (50,0)-(50,50), each
            ' converted to pixels.
            newxcen = (newxmin + newxmax) / 2
            newycen = (newymin + newymax) / 2
            Principal.AxMap2.ProjToPixel(xmin, newycen, x1, y1)
            Principal.AxMap2.ProjToPixel(xmax, newycen, x2, y2)
            Principal.AxMap2.ProjToPixel(newxcen, ymin, x3, y3)
            Principal.AxMap2.ProjToPixel(newxcen, ymax, x4, y4)
            Principal.AxMap2.DrawLine(x1, y1, x2, y2, 1, RGB(255, 0, 0))
            Principal.AxMap2.DrawLine(x3, y3, x4, y4, 1, RGB(255, 0, 0))
            Principal.AxMap2.Refresh()

            afficherformchoix()

        End If

        ' This layout draws on two maps at the same record position: AxMap2 from selshapefile3 and
        ' AxMap3 from selshapefile2. Unlike the branch above, it does not check the selection
        ' first.
        If (Interfacex = 3) Then

            id100 = id

            xmax = Principal.AxMap2.Extents.xMax
            xmin = Principal.AxMap2.Extents.xMin
            ymax = Principal.AxMap2.Extents.yMax
            ymin = Principal.AxMap2.Extents.yMin
            loc3_hndl = Principal.AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
            newxmin = selshapefile3.Shape(id).Extents.xMin
            newxmax = selshapefile3.Shape(id).Extents.xMax
            newymin = selshapefile3.Shape(id).Extents.yMin
            newymax = selshapefile3.Shape(id).Extents.yMax
            newxcen = (newxmin + newxmax) / 2
            newycen = (newymin + newymax) / 2
            Principal.AxMap2.ProjToPixel(xmin, newycen, x1, y1)
            Principal.AxMap2.ProjToPixel(xmax, newycen, x2, y2)
            Principal.AxMap2.ProjToPixel(newxcen, ymin, x3, y3)
            Principal.AxMap2.ProjToPixel(newxcen, ymax, x4, y4)
            Principal.AxMap2.DrawLine(x1, y1, x2, y2, 1, RGB(255, 0, 0))
            Principal.AxMap2.DrawLine(x3, y3, x4, y4, 1, RGB(255, 0, 0))
            Principal.AxMap2.Refresh()

            xmax = Principal.AxMap3.Extents.xMax
            xmin = Principal.AxMap3.Extents.xMin
            ymax = Principal.AxMap3.Extents.yMax
            ymin = Principal.AxMap3.Extents.yMin
            ' loc3_hndl is overwritten here, so after this branch it holds the handle from AxMap3,
            ' and later ClearDrawing calls pass that one value to every map.
            loc3_hndl = Principal.AxMap3.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
            newxmin = selshapefile2.Shape(id).Extents.xMin
            newxmax = selshapefile2.Shape(id).Extents.xMax
            newymin = selshapefile2.Shape(id).Extents.yMin
            newymax = selshapefile2.Shape(id).Extents.yMax
            newxcen = (newxmin + newxmax) / 2
            newycen = (newymin + newymax) / 2
            Principal.AxMap3.ProjToPixel(xmin, newycen, x1, y1)
            Principal.AxMap3.ProjToPixel(xmax, newycen, x2, y2)
            Principal.AxMap3.ProjToPixel(newxcen, ymin, x3, y3)
            Principal.AxMap3.ProjToPixel(newxcen, ymax, x4, y4)
            Principal.AxMap3.DrawLine(x1, y1, x2, y2, 1, RGB(255, 0, 0))
            Principal.AxMap3.DrawLine(x3, y3, x4, y4, 1, RGB(255, 0, 0))
            Principal.AxMap3.Refresh()

            afficherformchoix()

        End If

        ' With selectok set, the shown index becomes idcible and selectident refreshes the
        ' identification window for it.
        If selectok = True Then
            idcible = id
            selectident()
        End If

        Dim idx As Integer

        ' The position of idcible in shapes sets which buttons are enabled; if idcible is absent,
        ' idx stays 0 and counts as the first position.
        If Interfacex <> 1 Then

            For index As Integer = 0 To shapes.Count - 1
                If shapes(index) = idcible Then
                    idx = index
                    Exit For
                End If
            Next

            ' princ chooses which group of four buttons is updated. In each group all four are
            ' enabled, then the second is disabled at the first position and the third at the
            ' last, so a one-item list disables both.
            If princ = "form" Then
                Principal.ToolStripButton26.Enabled = True
                Principal.ToolStripButton27.Enabled = True
                Principal.ToolStripButton28.Enabled = True
                Principal.ToolStripButton29.Enabled = True
                If idx = 0 Then
                    Principal.ToolStripButton27.Enabled = False
                End If
                If idx = shapes.Count - 1 Then
                    Principal.ToolStripButton28.Enabled = False
                End If
            End If

            If princ = "acp" Then
                Principal.ToolStripButton30.Enabled = True
                Principal.ToolStripButton31.Enabled = True
                Principal.ToolStripButton32.Enabled = True
                Principal.ToolStripButton33.Enabled = True
                If idx = 0 Then
                    Principal.ToolStripButton31.Enabled = False
                End If
                If idx = shapes.Count - 1 Then
                    Principal.ToolStripButton32.Enabled = False
                End If
            End If

            If princ = "geo" Then
                Principal.ToolStripButton34.Enabled = True
                Principal.ToolStripButton35.Enabled = True
                Principal.ToolStripButton36.Enabled = True
                Principal.ToolStripButton37.Enabled = True
                If idx = 0 Then
                    Principal.ToolStripButton35.Enabled = False
                End If
                If idx = shapes.Count - 1 Then
                    Principal.ToolStripButton36.Enabled = False
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows the record at ListBox1's selected position: attributes on tab 0, geometry on tab 1, a
    ''' matching scanned image on tab 2. When ident is set, it first moves ListBox1 to the record
    ''' whose first field equals idcible.
    ''' </summary>
    Sub selectident()

        Dim labels As String
        Dim findrec As Long
        Dim idtmp As Integer

        ' The first attribute column is parsed and compared with idcible; Integer.Parse throws on
        ' a non-numeric cell, and with no match findrec stays 0, so record 0's label is used.
        For l As Integer = 0 To selshapefile.NumShapes - 1
            Dim stext As String = CStr(selshapefile.CellValue(0, l))
            If Integer.Parse(stext) = idcible Then
                findrec = l
                Exit For
            End If
        Next

        labels = selshapefile.CellValue(0, findrec)

        ' Position i is found by comparing the first attribute of shape shapes(i) with the label,
        ' so ListBox1 positions are read as positions in the shapes array.
        If ident = True And selshapefile.NumSelected > 0 Then
            For i = 0 To shapes.Length - 1
                If selshapefile.CellValue(0, shapes(i)) = labels Then
                    Identifier.ListBox1.SelectedIndex = i
                    Exit For
                End If
            Next
        End If

        For k = 0 To selshapefile.NumShapes - 1
            Dim etiq As String = selshapefile.CellValue(labindex, k)
        Next

        If selshapefile Is Nothing Then
            Return
        End If

        Dim tabl() As String

        Identifier.ListBox2.Items.Clear()
        Identifier.ListBox3.Items.Clear()

        Dim idx As Integer
        Dim idxx As Integer
        Dim ined As Integer

        ' Everything below follows ListBox1's selection, whether set above or left by the user; -1
        ' leaves both detail lists empty.
        idx = Identifier.ListBox1.SelectedIndex

        If idx <> -1 Then

            idtmp = shapes(idx)
            ' Storing the record in idcible and setting tableouverte lets a later croixpremEMEG
            ' call with nouvellesel false use it.
            tableouverte = True
            idcible = idtmp

            If Identifier.TabControl1.SelectedIndex = 0 Then

                For idxx = 0 To selshapefile.NumFields - 1
                    ' Once executed, On Error Resume Next stays active for the rest of the
                    ' procedure, so any later failing statement, including the parses and file
                    ' access below, is skipped and execution continues.
                    On Error Resume Next
                    Dim elemtable As String = selshapefile.CellValue(idxx, idtmp)
                    Dim cov As String = selshapefile.Field(idxx).Name
                    elemtable = (cov & " : " & elemtable)
                    Identifier.ListBox2.Items.Add(elemtable)
                Next

            End If

            For idxx = 0 To selshapefile.NumFields - 1
                On Error Resume Next
                Dim elemtable As String = selshapefile.Field(idxx).Name
                ' The image code comes from the last field named CodeImage or ImageCode; if
                ' neither exists, ined stays 0. Tab 2 matches it against scan file names.
                If elemtable = "CodeImage" Or elemtable = "ImageCode" Then
                    ined = selshapefile.CellValue(idxx, idtmp)
                End If
            Next

            If Identifier.TabControl1.SelectedIndex = 1 Then
                If selshapefile.ShapefileType = ShpfileType.SHP_MULTIPOINT Or selshapefile.ShapefileType = ShpfileType.SHP_MULTIPOINTM Or selshapefile.ShapefileType = ShpfileType.SHP_MULTIPOINTZ Or selshapefile.ShapefileType = ShpfileType.SHP_POINT Or selshapefile.ShapefileType = ShpfileType.SHP_POINTM Or selshapefile.ShapefileType = ShpfileType.SHP_POINTZ Then
                    On Error Resume Next
                    ' Point coordinates are read from the serialized shape text: the first two
                    ' characters are dropped, the rest is split on "|", and the first two tokens
                    ' are parsed as X and Y.
                    Dim tpt As String = selshapefile.Shape(idtmp).SerializeToString
                    tpt = Right(tpt, Len(tpt) - 2)
                    tabl = Split(tpt, "|")
                    Dim cord1 As Double
                    Dim cord2 As Double
                    cord1 = Double.Parse(tabl(0))
                    cord2 = Double.Parse(tabl(1))
                    Dim aff As String = "X : " & CStr(cord1)
                    Identifier.ListBox3.Items.Add(aff)
                    aff = "Y : " & CStr(cord2)
                    Identifier.ListBox3.Items.Add(aff)
                End If
                ' For lines and polygons the measures come from the Shape object, and each vertex
                ' is listed as "Point n" followed by its X and Y.
                If selshapefile.ShapefileType = ShpfileType.SHP_POLYLINE Or selshapefile.ShapefileType = ShpfileType.SHP_POLYLINEM Or selshapefile.ShapefileType = ShpfileType.SHP_POLYLINEZ Then
                    Dim shp As Shape
                    shp = New Shape
                    shp = selshapefile.Shape(idtmp)
                    If LN = "FR" Then
                        Identifier.ListBox3.Items.Add("Longueur : " & CStr(shp.Length))
                    Else
                        Identifier.ListBox3.Items.Add("Length: " & CStr(shp.Length))
                    End If
                    Identifier.ListBox3.Items.Add("----------------")
                    If LN = "FR" Then
                        Identifier.ListBox3.Items.Add("Coordonnées des points ")
                    Else
                        Identifier.ListBox3.Items.Add("Point coordinates")
                    End If
                    Identifier.ListBox3.Items.Add("----------------")
                    For i = 0 To shp.numPoints - 1
                        Dim pt As MapWinGIS.Point = shp.Point(i)
                        Identifier.ListBox3.Items.Add("Point " & CStr(i))
                        Identifier.ListBox3.Items.Add("X : " & CStr(pt.x))
                        Identifier.ListBox3.Items.Add("Y : " & CStr(pt.y))
                    Next
                End If
                If selshapefile.ShapefileType = ShpfileType.SHP_POLYGON Or selshapefile.ShapefileType = ShpfileType.SHP_POLYGONM Or selshapefile.ShapefileType = ShpfileType.SHP_POLYGONZ Then
                    Dim shp As Shape
                    shp = New Shape
                    shp = selshapefile.Shape(idtmp)
                    If LN = "FR" Then
                        Identifier.ListBox3.Items.Add("Périmètre : " & CStr(shp.Perimeter))
                        Identifier.ListBox3.Items.Add("Surface : " & CStr(shp.Area))
                        Identifier.ListBox3.Items.Add("----------------")
                        Identifier.ListBox3.Items.Add("Coordonnées des points ")
                        Identifier.ListBox3.Items.Add("----------------")
                    Else
                        Identifier.ListBox3.Items.Add("Perimeter: " & CStr(shp.Perimeter))
                        Identifier.ListBox3.Items.Add("Surface: " & CStr(shp.Area))
                        Identifier.ListBox3.Items.Add("----------------")
                        Identifier.ListBox3.Items.Add("Coordinates of points ")
                        Identifier.ListBox3.Items.Add("----------------")
                    End If
                    For i = 0 To shp.numPoints - 1
                        Dim pt As MapWinGIS.Point = shp.Point(i)
                        Identifier.ListBox3.Items.Add("Point " & CStr(i))
                        Identifier.ListBox3.Items.Add("X : " & CStr(pt.x))
                        Identifier.ListBox3.Items.Add("Y : " & CStr(pt.y))
                    Next
                End If
            End If

            If Identifier.TabControl1.SelectedIndex = 2 Then
                Dim fil As String
                ' A PathNUM of "Aucun" or "None" means there is no scan folder, reported in the
                ' current language.
                If PathNUM = "Aucun" Or PathNUM = "None" Then
                    If LN = "FR" Then
                        MsgBox("Aucune numérisation disponible")
                    Else
                        MsgBox("No scan available")
                    End If
                Else
                    Dim partab As String() = Directory.GetFiles(PathNUM)
                    Dim idxfin As Integer
                    For Each fichier As String In partab
                        ' The name is cut after the last backslash, with slashes normalised first,
                        ' and its last four characters are removed; the rest must parse to ined.
                        ' Example: "scans\0042.tif" gives "0042.tif", then "0042", which matches
                        ' ined = 42.
                        idxfin = InStrRev(fichier.Replace("/", "\"), "\")
                        fil = Right(fichier, Len(fichier) - idxfin)
                        fil = Left(fil, Len(fil) - 4)
                        Dim numfil As Integer
                        If Integer.TryParse(fil, numfil) AndAlso numfil = ined Then
                            ' On a match the viewer's layers are replaced by the image; if several
                            ' files match, each replaces the previous one, so the last in the
                            ' listing stays shown.
                            Identifier.AxMap1.RemoveAllLayers()
                            Identifier.AxMap1.Refresh()
                            Identifier.AxMap1.Update()
                            Dim opic As New MapWinGIS.Image
                            opic.Open(fichier)
                            Identifier.AxMap1.AddLayer(opic, True)
                            Identifier.AxMap1.ZoomToLayer(0)
                        End If
                    Next
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Redraws the crosshair through croixpremEMEG only while clicdown is true and a relevant
    ''' selection exists; otherwise it clears the crosshair handle on the maps.
    ''' </summary>
    Sub majcroix()
        If (LN = "FR") Then
            ' And binds tighter than Or, so this reads as (name matches And selection And
            ' Interfacex = 2) Or selshapefile3 selected Or selshapefile2 selected; with no
            ' short-circuiting, all three shapefiles must exist.
            If (Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected() > 0 And Interfacex = 2 Or selshapefile3.NumSelected() > 0 Or selshapefile2.NumSelected() > 0) Then
                If (clicdown = True) Then
                    croixpremEMEG()
                Else
                    ' Without a held click only AxMap3 and AxMap2 are cleared, while the
                    ' no-selection branch also clears AxMap1.
                    Principal.AxMap3.ClearDrawing(loc3_hndl)
                    Principal.AxMap2.ClearDrawing(loc3_hndl)
                End If
            Else
                Principal.AxMap1.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)
                Principal.AxMap2.ClearDrawing(loc3_hndl)
            End If
        Else
            ' Same test as the FR branch, using the "Images_MS.shp" layer name.
            If (Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected() > 0 And Interfacex = 2 Or selshapefile3.NumSelected() > 0 Or selshapefile2.NumSelected() > 0) Then
                If (clicdown = True) Then
                    croixpremEMEG()
                Else
                    Principal.AxMap3.ClearDrawing(loc3_hndl)
                    Principal.AxMap2.ClearDrawing(loc3_hndl)
                End If
            Else
                Principal.AxMap1.ClearDrawing(loc3_hndl)
                Principal.AxMap3.ClearDrawing(loc3_hndl)
                Principal.AxMap2.ClearDrawing(loc3_hndl)
            End If
        End If
    End Sub

End Module
