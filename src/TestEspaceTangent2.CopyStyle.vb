' Handles a toolbar click that copies display styles from the main map into this form's shared
' state. It first copies the fill and line settings of the interpolated grid layer onto
' sfgrillemodel. It then reopens sfsc on the illustration or background shapefile picked in
' ToolStripComboBox2, splits it into single-part shapes and sizes dimtab1cs2 from its largest
' shape. Last, it finds the matching "_ITP" layer on Principal.AxMap1 and copies that layer's
' first-category colours, line settings, point size and a symbol code into fcolor, fcolorbis,
' ffill, fcont, fepaiss, fpsize and fimage.
Imports Accord.MachineLearning
Imports System.Resources
Imports System.Math
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The selected index of ToolStripComboBox2 is used directly as an index into
    ''' Chargement.ListBox1, so both lists must list the same files in the same order. sfsc must
    ''' already hold a shapefile object, because it is closed before being reopened.
    ''' </summary>
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        ' Receives, by reference from QuickPoints, the point count of each shape.
        Dim ctemp As Integer
        Contrôle.Legend1.Refresh()
        Contrôle.Legend1.Update()
        Dim hndl As Integer
        Dim lyr As Integer
        Dim ilyr As Integer
        Dim sfi As New MapWinGIS.Shapefile
        ' The grid layer is matched under both its French and English folder and file names, so
        ' either project language is recognised.
        For ilyr = 0 To Principal.AxMap1.NumLayers - 1
            hndl = Principal.AxMap1.get_LayerPosition(ilyr)
            lyr = Principal.AxMap1.get_LayerHandle(hndl)
            sfi = Principal.AxMap1.get_Shapefile(lyr)

            If sfi.Filename = PathPROJET + "\Données interpolées\Grille_G_ITP.shp" Or _
            sfi.Filename = PathPROJET + "\Interpolated data\Grid_G_ITP.shp" Then
                ' A categorised grid layer takes its style from category 0 alone; an uncategorised
                ' one falls back to its default drawing options.
                If sfi.Categories.Count > 0 Then
                    sfgrillemodel.DefaultDrawingOptions.FillColor = sfi.Categories.Item(0).DrawingOptions.FillColor
                    sfgrillemodel.DefaultDrawingOptions.LineColor = sfi.Categories.Item(0).DrawingOptions.LineColor
                    sfgrillemodel.DefaultDrawingOptions.LineWidth = sfi.Categories.Item(0).DrawingOptions.LineWidth
                    sfgrillemodel.DefaultDrawingOptions.LineVisible = sfi.Categories.Item(0).DrawingOptions.LineVisible
                    sfgrillemodel.DefaultDrawingOptions.FillVisible = sfi.Categories.Item(0).DrawingOptions.FillVisible
                Else
                    sfgrillemodel.DefaultDrawingOptions.FillColor = sfi.DefaultDrawingOptions.FillColor
                    sfgrillemodel.DefaultDrawingOptions.LineColor = sfi.DefaultDrawingOptions.LineColor
                    sfgrillemodel.DefaultDrawingOptions.LineWidth = sfi.DefaultDrawingOptions.LineWidth
                    sfgrillemodel.DefaultDrawingOptions.LineVisible = sfi.DefaultDrawingOptions.LineVisible
                    sfgrillemodel.DefaultDrawingOptions.FillVisible = sfi.DefaultDrawingOptions.FillVisible
                End If
            End If
        Next
        ' The previous shapefile is closed before sfsc is reopened on the newly chosen path.
        sfsc.Close()
        Dim pathdessin As String
        pathdessin = Chargement.ListBox1.Items(ToolStripComboBox2.SelectedIndex)
        If LN = "FR" Then
            ' Example: item "C:\data\Roads.shp" has length 17 and its last backslash at position
            ' 8, so Right keeps 9 characters, "Roads.shp". With LN "FR" this gives
            ' PathPROJET\Illustrations\Roads.shp, and the next line drops the last 4 characters to
            ' give ...\Roads_IL.shp. The trim assumes a three-letter extension.
            pathdessin = PathPROJET + "\Illustrations\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
            pathdessin = Strings.Left(pathdessin, Len(pathdessin) - 4) + "_IL" + ".shp"
        Else
            ' Any LN value other than "FR" takes this branch, using the Background folder and the
            ' "_BG" suffix.
            pathdessin = PathPROJET + "\Background\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
            pathdessin = Strings.Left(pathdessin, Len(pathdessin) - 4) + "_BG" + ".shp"
        End If
        sfsc.Open(pathdessin, Nothing)

        ' ExplodeShapes(False) works on every shape, not only selected ones, splitting multi-part
        ' shapes into separate shapes in a new shapefile object. That object replaces sfsc after
        ' the opened file is closed, so everything below reads the exploded shapes.
        sfexplo_mod = sfsc.ExplodeShapes(False)
        sfsc.Close()
        sfsc = sfexplo_mod

        Dim sfori As New MapWinGIS.Shapefile
        Dim sfmod As New MapWinGIS.Shapefile

        Dim lyr1 As Integer
        Dim lyr2 As Integer
        Dim hndl1 As Integer

        ' Reset before scanning, so an empty shapefile leaves the maximum at 0.
        dimtab1cs2 = 0
        If sfsc.NumShapes > 0 Then
            For i As Integer = 0 To sfsc.NumShapes - 1
                ' Only the point count written to ctemp is kept; the returned coordinates are
                ' discarded.
                sfsc.QuickPoints(i, ctemp)
                If ctemp > dimtab1cs2 Then dimtab1cs2 = ctemp
            Next i
        End If

        ' Example: if the largest shape has 12 points, dimtab1cs2 = 2 * 12 + 5 = 29; an empty
        ' shapefile gives 5.
        dimtab1cs2 = 2 * dimtab1cs2 + 5

        ' The branch taken depends on the geometry type of sfsc, not of the layer being tested.
        ' Any other type, such as multipoint, matches no branch and leaves every style field
        ' untouched.
        For lyr1 = 0 To Principal.AxMap1.NumLayers - 1
            lyr2 = Principal.AxMap1.get_LayerPosition(lyr1)
            hndl1 = Principal.AxMap1.get_LayerHandle(lyr2)
            sfori = Principal.AxMap1.get_Shapefile(hndl1)
            If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYGON Then 'Shape polygone
                ' An exact string comparison, so the layer's stored path must match pathdessin
                ' character for character.
                If sfori.Filename = pathdessin Then 'Identification du shape de changement
                    Dim CheminITP As String
                    If LN = "FR" Then
                        CheminITP = PathPROJET + "\Données interpolées\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
                    Else
                        CheminITP = PathPROJET + "\Interpolated data\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
                    End If
                    ' The ITP name is built from the already suffixed file name, e.g. Roads_IL.shp
                    ' becomes ...\Données interpolées\Roads_IL_ITP.shp.
                    CheminITP = Strings.Left(CheminITP, Len(CheminITP) - 4) + "_ITP" + ".shp"
                    ' This inner search reuses ilyr, hndl and lyr from the grid loop; the outer
                    ' loop runs on lyr1, so the two loops do not interfere.
                    For ilyr = 0 To Principal.AxMap1.NumLayers - 1
                        hndl = Principal.AxMap1.get_LayerPosition(ilyr)
                        lyr = Principal.AxMap1.get_LayerHandle(hndl)
                        sfmod = Principal.AxMap1.get_Shapefile(lyr)
                        If sfmod.Filename = CheminITP Then
                            ' Only category 0 is read, so the ITP layer needs at least one
                            ' category here. Unlike the grid layer above, it has no fallback to
                            ' default drawing options.
                            fcolor = sfmod.Categories.Item(0).DrawingOptions.FillColor
                            If sfmod.Categories.Item(0).DrawingOptions.FillVisible = False Then
                                ffill = False
                            Else
                                ffill = True
                            End If
                            fcolorbis = sfmod.Categories.Item(0).DrawingOptions.LineColor
                            If sfmod.Categories.Item(0).DrawingOptions.LineVisible Then
                                fcont = True
                            Else
                                fcont = False
                            End If
                            fepaiss = sfmod.Categories.Item(0).DrawingOptions.LineWidth
                            ' Each dash style maps to one code from 0 to 4. A style outside these
                            ' five leaves fimage at whatever value it held before.
                            If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsSolid Then fimage = 0
                            If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDot Then fimage = 1
                            If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDotDot Then fimage = 2
                            If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDot Then fimage = 3
                            If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDash Then fimage = 4
                            ' Leaves the inner search at the first matching layer; the outer loop
                            ' still continues over the remaining layers.
                            GoTo suitpoly
                        End If
                    Next ilyr
                End If
suitpoly:
            Else
                ' Polyline layers copy only line settings, so fcolor and ffill keep their earlier
                ' values.
                If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYLINE Then
                    If sfori.Filename = pathdessin Then 'Identification du shape de changement
                        Dim CheminITP As String
                        If LN = "FR" Then
                            CheminITP = PathPROJET + "\Données interpolées\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
                        Else
                            CheminITP = PathPROJET + "\Interpolated data\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
                        End If
                        CheminITP = Strings.Left(CheminITP, Len(CheminITP) - 4) + "_ITP" + ".shp"
                        For ilyr = 0 To Principal.AxMap1.NumLayers - 1
                            hndl = Principal.AxMap1.get_LayerPosition(ilyr)
                            lyr = Principal.AxMap1.get_LayerHandle(hndl)
                            sfmod = Principal.AxMap1.get_Shapefile(lyr)
                            If sfmod.Filename = CheminITP Then
                                ' Same lookup as the polygon branch, minus the fill colour and
                                ' fill visibility.
                                fcolorbis = sfmod.Categories.Item(0).DrawingOptions.LineColor
                                If sfmod.Categories.Item(0).DrawingOptions.LineVisible Then
                                    fcont = True
                                Else
                                    fcont = False
                                End If
                                fepaiss = sfmod.Categories.Item(0).DrawingOptions.LineWidth
                                If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsSolid Then fimage = 0
                                If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDot Then fimage = 1
                                If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDotDot Then fimage = 2
                                If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDot Then fimage = 3
                                If sfmod.Categories.Item(0).DrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDash Then fimage = 4

                                ' Leaves the inner search at the first match, as in the polygon
                                ' branch.
                                GoTo suitpoly2
                            End If
                        Next ilyr
                    End If
suitpoly2:
                Else
                    ' Point layers copy the fill colour but not fill visibility, so ffill is left
                    ' unchanged.
                    If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POINT Then
                        If sfori.Filename = pathdessin Then 'Identification du shape de changement
                            Dim CheminITP As String
                            If LN = "FR" Then
                                CheminITP = PathPROJET + "\Données interpolées\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
                            Else
                                CheminITP = PathPROJET + "\Interpolated data\" + Strings.Right(pathdessin, Len(pathdessin) - InStrRev(pathdessin, "\"))
                            End If
                            CheminITP = Strings.Left(CheminITP, Len(CheminITP) - 4) + "_ITP" + ".shp"
                            For ilyr = 0 To Principal.AxMap1.NumLayers - 1
                                hndl = Principal.AxMap1.get_LayerPosition(ilyr)
                                lyr = Principal.AxMap1.get_LayerHandle(hndl)
                                sfmod = Principal.AxMap1.get_Shapefile(lyr)
                                If sfmod.Filename = CheminITP Then
                                    fcolor = sfmod.Categories.Item(0).DrawingOptions.FillColor
                                    fcolorbis = sfmod.Categories.Item(0).DrawingOptions.LineColor
                                    If sfmod.Categories.Item(0).DrawingOptions.LineVisible Then
                                        fcont = True
                                    Else
                                        fcont = False
                                    End If
                                    fepaiss = sfmod.Categories.Item(0).DrawingOptions.LineWidth

                                    ' fpsize is set only in this branch; polygon and polyline
                                    ' layers leave it as it was.
                                    fpsize = sfmod.Categories.Item(0).DrawingOptions.PointSize
                                    ' The tests below run in order and the last match wins. A
                                    ' regular four-sided shape gives 0 at rotation 45 and 2 at
                                    ' rotation 0. Triangles are told apart by rotation alone: 90,
                                    ' 30, 60 and 0 give 3 to 6.
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeRegular And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 4 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 45 Then fimage = 0
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeCircle Then fimage = 1
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeRegular And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 4 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 0 Then fimage = 2
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeRegular And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 3 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 90 Then fimage = 3
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeRegular And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 3 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 30 Then fimage = 4
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeRegular And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 3 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 60 Then fimage = 5
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeRegular And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 3 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 0 Then fimage = 6

                                    ' The 0.5 ratio tests use exact equality on the stored value,
                                    ' so a ratio of 0.49 matches none of them.
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeCross And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 4 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 0 And sfmod.Categories.Item(0).DrawingOptions.PointSidesRatio = 0.5 Then fimage = 7
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeCross And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 4 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 45 And sfmod.Categories.Item(0).DrawingOptions.PointSidesRatio = 0.5 Then fimage = 8
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeStar And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 5 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 18 And sfmod.Categories.Item(0).DrawingOptions.PointSidesRatio = 0.5 Then fimage = 9
                                    ' This broad test is narrowed by the next lines. A cross with
                                    ' 4 sides, rotation 45 and ratio 0.1 matches here (10) and
                                    ' then below (11), ending at 11. A 6-sided cross at rotation 0
                                    ' with ratio 0.1 ends at 13. Any other cross with a ratio
                                    ' under 0.2 stays at 10.
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeCross And sfmod.Categories.Item(0).DrawingOptions.PointSidesRatio < 0.2 Then fimage = 10
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeCross And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 4 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 45 And sfmod.Categories.Item(0).DrawingOptions.PointSidesRatio < 0.2 Then fimage = 11
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeCross And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 6 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 0 And sfmod.Categories.Item(0).DrawingOptions.PointSidesRatio = 0.5 Then fimage = 12
                                    If sfmod.Categories.Item(0).DrawingOptions.PointShape = MapWinGIS.tkPointShapeType.ptShapeCross And sfmod.Categories.Item(0).DrawingOptions.PointSidesCount = 6 And sfmod.Categories.Item(0).DrawingOptions.PointRotation = 0 And sfmod.Categories.Item(0).DrawingOptions.PointSidesRatio < 0.2 Then fimage = 13

                                    ' Leaves the inner search at the first match; shapes that
                                    ' match no test keep the previous fimage.
                                    GoTo suitpoly3
                                End If
                            Next ilyr
                        End If
suitpoly3:
                    End If

                End If
            End If

        Next lyr1
        ' Repaints this form's map after the style fields and shapefiles have changed.
        AxMap2.Update()
        ToolStripComboBox2.EndUpdate()
    End Sub
End Class
