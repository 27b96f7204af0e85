' When a mouse button goes down on a data row of DataGridView1, the handler reads the integer in
' the row's first cell, finds the shape whose field 0 holds that value, and brings it into view on
' one of the three maps of Principal. The values nom, Interfacex and tabactif pick the shapefile
' and the map, and modetable picks between ZoomToShape (1) and recentering at the current scale
' (0). In every branch but the first image branch, a selected shape also gets a red crosshair
' through its center. The crosshair sits on a new screen-referenced drawing whose handle goes into
' loc3_hndl, and the next call clears that drawing from all three maps before anything else.
' Results are left in shared fields such as idcible, XY_x, XY_y, tableouverte, clictable and
' loc3_hndl rather than returned.
Option Strict Off
Option Explicit On
Imports MapWinGIS
Imports Accord.Math
Imports Accord.Statistics.Models.Markov
Imports Accord
Imports Accord.MachineLearning
Imports Accord.MachineLearning.DecisionTrees
Imports Accord.MachineLearning.DecisionTrees.Learning
Imports Accord.MachineLearning.DecisionTrees.Rules
Imports Accord.Statistics.Filters
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports Accord.Statistics.Analysis
Imports System.Math
Partial Public Class Table
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs on every button press in the grid, including the header row. Each lookup below scans
    ''' the shapefile linearly, so its cost grows with NumShapes.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown


        ' center_x and center_y start at 0 and are shared by every block below. When myClass is
        ' none of Point, Polygon or Line, the crosshair code uses whatever an earlier step left
        ' here: the bounding-box center after recentering, or 0 when modetable is 1.
        Dim center_x, center_y As Double
        ' Pixel end points of the crosshair: the first two pairs span the view horizontally, the
        ' last two vertically.
        Dim lx, ly, lx2, ly2, lx3, ly3, lx4, ly4 As Double
        'on efface la sélection de la carte 
        Dim id As Integer
        ' layactif and tabact run before any shared value used below, such as nom, tabactif,
        ' activshapefile or lay, is read.
        layactif()
        tabact()
        If Interfacex = 2 Or editmode = True Then
            clicdown = False
        End If
        clictable = True
        ' The previous crosshair is cleared on every map because loc3_hndl may belong to any of
        ' them. This happens before the row check, so a header click also clears it.
        Principal.AxMap1.ClearDrawing(loc3_hndl)
        Principal.AxMap2.ClearDrawing(loc3_hndl)
        Principal.AxMap3.ClearDrawing(loc3_hndl)
        ' RowIndex is -1 for the column header, so only data rows reach the lookup.
        If Not (e.RowIndex = -1) Then
            tableouverte = True
            nouvellesel = False


            ' Image layers in the three-map interface: the key is looked up in selshapefile2 for
            ' AxMap3 and then in selshapefile3 for AxMap2. This branch draws no crosshair.
            If (nom = "images_EG" Or nom = "Images_EM") And Interfacex = 3 Then
                Dim cellvalue As Integer = e.RowIndex
                Dim rowlistindex As Integer
                ' The first column must hold integer text. An empty cell makes Value Nothing so
                ' ToString fails, and non-numeric text makes CInt throw.
                rowlistindex = CInt(DataGridView1.Rows(cellvalue).Cells(0).Value.ToString)
                Dim i As Integer
                Dim trouve As Boolean = False
                ' Only a shape that matches the key and is also selected counts; the first such
                ' index wins.
                For i = 0 To selshapefile2.NumShapes - 1
                    If selshapefile2.CellValue(0, i) = rowlistindex And selshapefile2.ShapeSelected(i) Then
                        id = i
                        trouve = True
                        Exit For
                    End If
                Next
                ' With no selected match, the handler returns with idcible and all maps as they
                ' were.
                If Not trouve Then
                    Exit Sub
                End If

                ' idcible keeps the shape index for other code in the class, and it is set only
                ' once a selected match exists.
                idcible = id
                tableouverte = True

                If selshapefile2.ShapeSelected(id) Then

                    ' modetable 1 zooms to the shape's extent. modetable 0 below keeps the current
                    ' scale and only moves the view.
                    If modetable = 1 Then

                        Principal.AxMap3.ZoomToShape(lay, id)
                    End If
                    If modetable = 0 Then
                        Dim xmin, xmax, ymin, ymax As Double

                        xmin = selshapefile2.Shape(id).Extents.xMin
                        xmax = selshapefile2.Shape(id).Extents.xMax
                        ymin = selshapefile2.Shape(id).Extents.yMin
                        ymax = selshapefile2.Shape(id).Extents.yMax
                        ' This is the bounding-box center: for example, xmin 10, xmax 30, ymin 5
                        ' and ymax 15 give (20, 10).
                        center_x = (xmin + xmax) / 2
                        center_y = (ymin + ymax) / 2
                        XY_x = center_x
                        XY_y = center_y

                        Dim vue As MapWinGIS.Extents = Principal.AxMap3.Extents
                        With vue
                            Dim dx As Double = .xMin
                            Dim dy As Double = .yMax
                            Dim dx2 As Double = .xMax
                            Dim dy2 As Double = .yMin
                            Dim width As Double = dx2 - dx
                            Dim height As Double = dy - dy2
                            ' The view keeps its width and height and is re-centered on XY_x,
                            ' XY_y. A view from x 0 to 100 and y 0 to 50, with center (200, 80),
                            ' becomes x 150 to 250 and y 55 to 105.
                            dx = XY_x - width / 2
                            dx2 = XY_x + width / 2
                            dy = XY_y + height / 2
                            dy2 = XY_y - height / 2
                            .SetBounds(dx, dy, 0, dx2, dy2, 0)
                        End With
                        Principal.AxMap3.Extents = vue
                    End If

                End If

                ' The same row key is read again for the lookup in selshapefile3, which drives
                ' AxMap2.
                Dim cellvalue2 As Integer = e.RowIndex
                Dim rowlistindex2 As Integer
                rowlistindex2 = CInt(DataGridView1.Rows(cellvalue2).Cells(0).Value.ToString)
                ' This search does not require the shape to be selected. With no match, AxMap2 is
                ' left as it is.
                trouve = False
                For i = 0 To selshapefile3.NumShapes - 1
                    If selshapefile3.CellValue(0, i) = rowlistindex2 Then
                        id = i
                        trouve = True
                        Exit For
                    End If
                Next

                ' AndAlso skips ShapeSelected when nothing matched, because id then still holds
                ' the index found in selshapefile2.
                If trouve AndAlso selshapefile3.ShapeSelected(id) Then

                    If modetable = 1 Then

                        Principal.AxMap2.ZoomToShape(lay, id)

                    End If
                    ' In modetable 0 the AxMap2 view is recentered on this shape, and XY_x and
                    ' XY_y are overwritten with its center.
                    If modetable = 0 Then
                        Dim xmin, xmax, ymin, ymax As Double
                        xmin = selshapefile3.Shape(id).Extents.xMin
                        xmax = selshapefile3.Shape(id).Extents.xMax
                        ymin = selshapefile3.Shape(id).Extents.yMin
                        ymax = selshapefile3.Shape(id).Extents.yMax
                        center_x = (xmin + xmax) / 2
                        center_y = (ymin + ymax) / 2
                        XY_x = center_x
                        XY_y = center_y
                        Dim vue As MapWinGIS.Extents = Principal.AxMap2.Extents
                        With vue
                            Dim dx As Double = .xMin
                            Dim dy As Double = .yMax
                            Dim dx2 As Double = .xMax
                            Dim dy2 As Double = .yMin
                            Dim width As Double = dx2 - dx
                            Dim height As Double = dy - dy2
                            dx = XY_x - width / 2
                            dx2 = XY_x + width / 2
                            dy = XY_y + height / 2
                            dy2 = XY_y - height / 2
                            .SetBounds(dx, dy, 0, dx2, dy2, 0)
                        End With
                        Principal.AxMap2.Extents = vue


                        Exit Sub
                    End If

                End If

            ElseIf (nom = "Images_EM" Or nom = "Images_MS") And Interfacex = 2 Then
                ' Image layers in the two-map interface: the key is looked up among the selected
                ' shapes of selshapefile, AxMap2 follows the shape, and a crosshair marks its
                ' bounding-box center.
                Dim cellvalue2 As Integer = e.RowIndex
                Dim rowlistindex2 As Integer
                rowlistindex2 = CInt(DataGridView1.Rows(cellvalue2).Cells(0).Value.ToString)
                Dim i As Integer
                Dim trouve As Boolean = False
                For i = 0 To selshapefile.NumShapes - 1
                    If selshapefile.CellValue(0, i) = rowlistindex2 And selshapefile.ShapeSelected(i) Then
                        id = i
                        trouve = True
                        Exit For
                    End If
                Next
                ' With no selected match, nothing is zoomed or drawn and idcible keeps its earlier
                ' value.
                If Not trouve Then
                    Exit Sub
                End If

                tableouverte = True

                idcible = id
                If selshapefile.ShapeSelected(id) Then

                    If modetable = 1 Then

                        Principal.AxMap2.ZoomToShape(lay, id)
                    End If
                    If modetable = 0 Then
                        Dim xmin, xmax, ymin, ymax As Double

                        xmin = selshapefile.Shape(id).Extents.xMin
                        xmax = selshapefile.Shape(id).Extents.xMax
                        ymin = selshapefile.Shape(id).Extents.yMin
                        ymax = selshapefile.Shape(id).Extents.yMax
                        center_x = (xmin + xmax) / 2
                        center_y = (ymin + ymax) / 2
                        XY_x = center_x
                        XY_y = center_y
                        Dim vue As MapWinGIS.Extents = Principal.AxMap2.Extents
                        With vue
                            Dim dx As Double = .xMin
                            Dim dy As Double = .yMax
                            Dim dx2 As Double = .xMax
                            Dim dy2 As Double = .yMin
                            Dim width As Double = dx2 - dx
                            Dim height As Double = dy - dy2
                            dx = XY_x - width / 2
                            dx2 = XY_x + width / 2
                            dy = XY_y + height / 2
                            dy2 = XY_y - height / 2
                            .SetBounds(dx, dy, 0, dx2, dy2, 0)
                        End With
                        Principal.AxMap2.Extents = vue
                    End If
                    ' The extents are read after any zoom or recentering, so the crosshair lines
                    ' run edge to edge across the view as it now stands.
                    Dim vue_xmax, vue_xmin, vue_ymax, vue_ymin As Double
                    With CType(Principal.AxMap2.Extents, MapWinGIS.Extents)
                        vue_xmax = .xMax
                        vue_xmin = .xMin
                        vue_ymax = .yMax
                        vue_ymin = .yMin

                    End With
                    ' The drawing is screen-referenced, so its lines take pixel coordinates, which
                    ' is why the map points go through ProjToPixel below. Keeping the handle lets
                    ' the next call clear this drawing.
                    loc3_hndl = Principal.AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
                    Dim xmin2, xmax2, ymin2, ymax2 As Double
                    xmin2 = selshapefile.Shape(id).Extents.xMin
                    xmax2 = selshapefile.Shape(id).Extents.xMax
                    ymin2 = selshapefile.Shape(id).Extents.yMin
                    ymax2 = selshapefile.Shape(id).Extents.yMax
                    center_x = (xmin2 + xmax2) / 2
                    center_y = (ymin2 + ymax2) / 2

                    ' Four map points become pixels: the left and right view edges at the center's
                    ' y, and the bottom and top view edges at the center's x.
                    Principal.AxMap2.ProjToPixel(vue_xmin, center_y, lx, ly)
                    Principal.AxMap2.ProjToPixel(vue_xmax, center_y, lx2, ly2)
                    Principal.AxMap2.ProjToPixel(center_x, vue_ymin, lx3, ly3)
                    Principal.AxMap2.ProjToPixel(center_x, vue_ymax, lx4, ly4)


                    ' Two one-pixel red lines, horizontal then vertical, cross at the shape
                    ' center. RGB packs red into the low byte of the color value passed as UInt32.
                    Principal.AxMap2.DrawLine(lx, ly, lx2, ly2, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap2.DrawLine(lx3, ly3, lx4, ly4, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap2.Refresh()
                End If
            Else
                ' General case: the key is looked up in activshapefile, and tabactif decides
                ' whether AxMap1, AxMap2 or AxMap3 follows the shape. AxMap2 and AxMap3 are used
                ' only in the interfaces that show them.
                Dim cellvalue2 As Integer = e.RowIndex
                Dim rowlistindex2 As Integer
                rowlistindex2 = CInt(DataGridView1.Rows(cellvalue2).Cells(0).Value.ToString)
                Dim i As Integer
                ' Unlike the image branches, this search needs no selected shape and does not stop
                ' when nothing matches; each map block below checks ShapeSelected(id) itself.
                For i = 0 To activshapefile.NumShapes - 1
                    If activshapefile.CellValue(0, i) = rowlistindex2 Then
                        id = i
                        Exit For
                    End If
                Next
                tableouverte = True
                ' tabactif 0 targets AxMap1 in any interface. The And operator evaluates
                ' ShapeSelected(id) even when tabactif is not 0.
                If tabactif = 0 And activshapefile.ShapeSelected(id) Then
                    If modetable = 1 Then
                        Principal.AxMap1.ZoomToShape(lay, id)
                    End If
                    If modetable = 0 Then
                        Dim xmin, xmax, ymin, ymax As Double
                        xmin = activshapefile.Shape(id).Extents.xMin
                        xmax = activshapefile.Shape(id).Extents.xMax
                        ymin = activshapefile.Shape(id).Extents.yMin
                        ymax = activshapefile.Shape(id).Extents.yMax
                        center_x = (xmin + xmax) / 2
                        center_y = (ymin + ymax) / 2
                        XY_x = center_x
                        XY_y = center_y
                        Dim vue As MapWinGIS.Extents = Principal.AxMap1.Extents
                        With vue
                            Dim dx As Double = .xMin
                            Dim dy As Double = .yMax
                            Dim dx2 As Double = .xMax
                            Dim dy2 As Double = .yMin
                            Dim width As Double = dx2 - dx
                            Dim height As Double = dy - dy2
                            dx = XY_x - width / 2
                            dx2 = XY_x + width / 2
                            dy = XY_y + height / 2
                            dy2 = XY_y - height / 2
                            .SetBounds(dx, dy, 0, dx2, dy2, 0)
                        End With
                        Principal.AxMap1.Extents = vue
                    End If
                    Dim vue_xmax, vue_xmin, vue_ymax, vue_ymin As Double
                    With CType(Principal.AxMap1.Extents, MapWinGIS.Extents)
                        vue_xmax = .xMax
                        vue_xmin = .xMin
                        vue_ymax = .yMax
                        vue_ymin = .yMin
                    End With

                    loc3_hndl = Principal.AxMap1.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
                    Dim xmin2, xmax2, ymin2, ymax2 As Double

                    ' The crosshair center depends on the geometry type in myClass: bounding-box
                    ' center for points, centroid for polygons, and a midpoint read from the
                    ' serialized vertices for lines.
                    If [myClass] = "Point" Then

                        xmin2 = activshapefile.Shape(id).Extents.xMin
                        xmax2 = activshapefile.Shape(id).Extents.xMax
                        ymin2 = activshapefile.Shape(id).Extents.yMin
                        ymax2 = activshapefile.Shape(id).Extents.yMax
                        center_x = (xmin2 + xmax2) / 2
                        center_y = (ymin2 + ymax2) / 2
                    End If
                    If [myClass] = "Polygon" Then

                        ' A polygon's centroid can differ from the bounding-box center used to
                        ' recenter the view (an L shape, for example), so the crosshair need not
                        ' sit in the middle of the view.
                        center_x = activshapefile.Shape(id).Centroid.x
                        center_y = activshapefile.Shape(id).Centroid.y

                    End If

                    If [myClass] = "Line" Then

                        ' The shape is serialized to text, cut after its last semicolon and split
                        ' on vertical bars, and the parts are read as alternating x and y values.
                        Dim lineShape As MapWinGIS.Shape = activshapefile.Shape(id)
                        Dim lastpair, lenseg As Integer
                        lastpair = InStrRev(lineShape.SerializeToString, ";")
                        Dim act_resultat As String = lineShape.SerializeToString
                        lenseg = Len(act_resultat) - lastpair
                        Dim geometrie() As String = Mid(act_resultat, lastpair + 1, lenseg).Split("|"c)
                        ' m2 is moved down to an even index so that it starts an x,y pair, and the
                        ' center is the midpoint of that vertex and the next. With 7 parts holding
                        ' 0,0,10,0,10,10 and an empty last part, m2 is 3 and becomes 2, giving
                        ' ((10+10)/2, (0+10)/2) = (10, 5). m2 is a Double that is converted
                        ' wherever it indexes the array.
                        Dim m2 As Double = (geometrie.Length - 1) / 2
                        If m2 Mod 2 = 0 Then
                            m2 = m2 - 2
                        Else : m2 = m2 - 1
                        End If
                        ' Double.Parse reads the numbers in the current culture's format. The
                        ' parts at indexes m2 through m2+3 must exist and be numeric.
                        center_x = (Double.Parse(geometrie(m2)) + Double.Parse(geometrie(m2 + 2))) / 2
                        center_y = (Double.Parse(geometrie(m2 + 1)) + Double.Parse(geometrie(m2 + 3))) / 2

                    End If

                    Principal.AxMap1.ProjToPixel(vue_xmin, center_y, lx, ly)
                    Principal.AxMap1.ProjToPixel(vue_xmax, center_y, lx2, ly2)
                    Principal.AxMap1.ProjToPixel(center_x, vue_ymin, lx3, ly3)
                    Principal.AxMap1.ProjToPixel(center_x, vue_ymax, lx4, ly4)


                    Principal.AxMap1.DrawLine(lx, ly, lx2, ly2, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap1.DrawLine(lx3, ly3, lx4, ly4, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap1.Refresh()

                End If

                ' tabactif 1 targets AxMap2 and applies only when Interfacex is 2 or 3; the steps
                ' match the AxMap1 block above.
                If tabactif = 1 And activshapefile.ShapeSelected(id) And (Interfacex = 2 Or Interfacex = 3) Then

                    If modetable = 1 Then

                        Principal.AxMap2.ZoomToShape(lay, id)
                    End If
                    If modetable = 0 And activshapefile.ShapeSelected(id) Then
                        Dim xmin, xmax, ymin, ymax As Double

                        xmin = activshapefile.Shape(id).Extents.xMin
                        xmax = activshapefile.Shape(id).Extents.xMax
                        ymin = activshapefile.Shape(id).Extents.yMin
                        ymax = activshapefile.Shape(id).Extents.yMax
                        center_x = (xmin + xmax) / 2
                        center_y = (ymin + ymax) / 2
                        XY_x = center_x
                        XY_y = center_y
                        ' This is the same recentering as above, applied to AxMap2's current view.
                        Dim vue As MapWinGIS.Extents = Principal.AxMap2.Extents
                        With vue
                            Dim dx As Double = .xMin
                            Dim dy As Double = .yMax
                            Dim dx2 As Double = .xMax
                            Dim dy2 As Double = .yMin
                            Dim width As Double = dx2 - dx
                            Dim height As Double = dy - dy2
                            dx = XY_x - width / 2
                            dx2 = XY_x + width / 2
                            dy = XY_y + height / 2
                            dy2 = XY_y - height / 2
                            .SetBounds(dx, dy, 0, dx2, dy2, 0)
                        End With
                        Principal.AxMap2.Extents = vue
                    End If
                    Dim vue_xmax, vue_xmin, vue_ymax, vue_ymin As Double
                    With CType(Principal.AxMap2.Extents, MapWinGIS.Extents)
                        vue_xmax = .xMax
                        vue_xmin = .xMin
                        vue_ymax = .yMax
                        vue_ymin = .yMin
                    End With
                    ' A new screen-referenced drawing on AxMap2; its handle replaces the one in
                    ' loc3_hndl for the next clear.
                    loc3_hndl = Principal.AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
                    Dim xmin2, xmax2, ymin2, ymax2 As Double
                    If [myClass] = "Point" Then

                        xmin2 = activshapefile.Shape(id).Extents.xMin
                        xmax2 = activshapefile.Shape(id).Extents.xMax
                        ymin2 = activshapefile.Shape(id).Extents.yMin
                        ymax2 = activshapefile.Shape(id).Extents.yMax
                        center_x = (xmin2 + xmax2) / 2
                        center_y = (ymin2 + ymax2) / 2
                    End If
                    If [myClass] = "Polygon" Then

                        center_x = activshapefile.Shape(id).Centroid.x
                        center_y = activshapefile.Shape(id).Centroid.y

                    End If

                    ' Same midpoint rule as in the AxMap1 block: an even start index, then the
                    ' average of two consecutive vertices.
                    If [myClass] = "Line" Then

                        Dim lineShape As MapWinGIS.Shape = activshapefile.Shape(id)
                        Dim lastpair, lenseg As Integer
                        lastpair = InStrRev(lineShape.SerializeToString, ";")
                        Dim act_resultat As String = lineShape.SerializeToString
                        lenseg = Len(act_resultat) - lastpair
                        Dim geometrie() As String = Mid(act_resultat, lastpair + 1, lenseg).Split("|"c)
                        Dim m2 As Double = (geometrie.Length - 1) / 2
                        If m2 Mod 2 = 0 Then
                            m2 = m2 - 2
                        Else : m2 = m2 - 1
                        End If
                        center_x = (Double.Parse(geometrie(m2)) + Double.Parse(geometrie(m2 + 2))) / 2
                        center_y = (Double.Parse(geometrie(m2 + 1)) + Double.Parse(geometrie(m2 + 3))) / 2

                    End If


                    ' The crosshair on AxMap2 spans the view extents read just above.
                    Principal.AxMap2.ProjToPixel(vue_xmin, center_y, lx, ly)
                    Principal.AxMap2.ProjToPixel(vue_xmax, center_y, lx2, ly2)
                    Principal.AxMap2.ProjToPixel(center_x, vue_ymin, lx3, ly3)
                    Principal.AxMap2.ProjToPixel(center_x, vue_ymax, lx4, ly4)

                    Principal.AxMap2.DrawLine(lx, ly, lx2, ly2, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap2.DrawLine(lx3, ly3, lx4, ly4, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap2.Refresh()

                End If
                ' tabactif 2 targets AxMap3 and applies only in the three-map interface.
                If tabactif = 2 And activshapefile.ShapeSelected(id) And Interfacex = 3 Then

                    If modetable = 1 Then

                        Principal.AxMap3.ZoomToShape(lay, id)
                    End If
                    If modetable = 0 And activshapefile.ShapeSelected(id) Then
                        Dim xmin, xmax, ymin, ymax As Double

                        xmin = activshapefile.Shape(id).Extents.xMin
                        xmax = activshapefile.Shape(id).Extents.xMax
                        ymin = activshapefile.Shape(id).Extents.yMin
                        ymax = activshapefile.Shape(id).Extents.yMax
                        center_x = (xmin + xmax) / 2
                        center_y = (ymin + ymax) / 2
                        XY_x = center_x
                        XY_y = center_y
                        Dim vue As MapWinGIS.Extents = Principal.AxMap3.Extents
                        With vue
                            Dim dx As Double = .xMin
                            Dim dy As Double = .yMax
                            Dim dx2 As Double = .xMax
                            Dim dy2 As Double = .yMin
                            Dim width As Double = dx2 - dx
                            Dim height As Double = dy - dy2
                            dx = XY_x - width / 2
                            dx2 = XY_x + width / 2
                            dy = XY_y + height / 2
                            dy2 = XY_y - height / 2
                            .SetBounds(dx, dy, 0, dx2, dy2, 0)
                        End With
                        Principal.AxMap3.Extents = vue

                    End If
                    Dim vue_xmax, vue_xmin, vue_ymax, vue_ymin As Double
                    With CType(Principal.AxMap3.Extents, MapWinGIS.Extents)
                        vue_xmax = .xMax
                        vue_xmin = .xMin
                        vue_ymax = .yMax
                        vue_ymin = .yMin
                    End With
                    ' The drawing on AxMap3 is the one the next call clears through loc3_hndl.
                    loc3_hndl = Principal.AxMap3.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
                    Dim xmin2, xmax2, ymin2, ymax2 As Double
                    If [myClass] = "Point" Then

                        xmin2 = activshapefile.Shape(id).Extents.xMin
                        xmax2 = activshapefile.Shape(id).Extents.xMax
                        ymin2 = activshapefile.Shape(id).Extents.yMin
                        ymax2 = activshapefile.Shape(id).Extents.yMax
                        center_x = (xmin2 + xmax2) / 2
                        center_y = (ymin2 + ymax2) / 2
                    End If
                    If [myClass] = "Polygon" Then

                        center_x = activshapefile.Shape(id).Centroid.x
                        center_y = activshapefile.Shape(id).Centroid.y

                    End If

                    If [myClass] = "Line" Then

                        Dim lineShape As MapWinGIS.Shape = activshapefile.Shape(id)
                        Dim lastpair, lenseg As Integer
                        lastpair = InStrRev(lineShape.SerializeToString, ";")
                        Dim act_resultat As String = lineShape.SerializeToString
                        lenseg = Len(act_resultat) - lastpair
                        Dim geometrie() As String = Mid(act_resultat, lastpair + 1, lenseg).Split("|"c)
                        Dim m2 As Double = (geometrie.Length - 1) / 2
                        If m2 Mod 2 = 0 Then
                            m2 = m2 - 2
                        Else : m2 = m2 - 1
                        End If
                        center_x = (Double.Parse(geometrie(m2)) + Double.Parse(geometrie(m2 + 2))) / 2
                        center_y = (Double.Parse(geometrie(m2 + 1)) + Double.Parse(geometrie(m2 + 3))) / 2

                    End If
                    ' Pixel end points on AxMap3 for the horizontal and vertical lines through the
                    ' center.
                    Principal.AxMap3.ProjToPixel(vue_xmin, center_y, lx, ly)
                    Principal.AxMap3.ProjToPixel(vue_xmax, center_y, lx2, ly2)
                    Principal.AxMap3.ProjToPixel(center_x, vue_ymin, lx3, ly3)
                    Principal.AxMap3.ProjToPixel(center_x, vue_ymax, lx4, ly4)

                    Principal.AxMap3.DrawLine(lx, ly, lx2, ly2, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap3.DrawLine(lx3, ly3, lx4, ly4, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                    Principal.AxMap3.Refresh()

                End If
            End If
        End If

    End Sub

End Class
