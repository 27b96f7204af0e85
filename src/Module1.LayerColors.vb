' Styles the shapefile layers shown in the two map controls by testing each layer's name for fixed
' substrings and writing colors, point shapes, sizes, widths and transparency into its drawing
' options. The first loop walks Legend1's layers and the matching AxMap1 handles. The second loop
' runs only when Interfacex is 2; it walks Legend2 and AxMap2, and for two layer families it also
' builds unique-value categories and labels. Interfacex also decides whether per-category drawing
' options or the layer's default options are written. The name tests are separate If blocks with
' no Else, so a name that matches several patterns gets each block's settings in turn, and later
' blocks win.
Imports MapWinGIS
Imports System.Drawing
Imports System.Math
Imports Accord.Math
Imports Accord.Math.Geometry
Imports System.IO.Path
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Color

Partial Module Module1


    ''' <summary>
    ''' Takes no arguments and returns nothing; it reads the shared color triplets
    ''' (RbleuF/GbleuF/BbleuF and Rblanc/Gblanc/Bblanc), Interfacex and k2, and works only by
    ''' mutating the layer objects held by the map controls, then adjusting the toolbar and tab
    ''' control.
    ''' </summary>
    Public Sub axmap1coul()
        'Mise en couleur des couches images dans map1
        Dim shpfil1 As New Shapefile
        ' Positions 0 to Count-1 of Legend1 are turned into AxMap1 layer handles, because layer
        ' names and layer objects are looked up by handle, not by position.
        For i As Integer = 0 To Contrôle.Legend1.Layers.Count - 1
            Dim layerhandle As Integer = Principal.AxMap1.LayerHandle(i)
            Dim nomcouc As String = Contrôle.Legend1.Map.LayerName(layerhandle)
            ' DirectCast requires every layer at these positions to be a Shapefile; any other
            ' layer object here raises InvalidCastException and ends the whole method.
            shpfil1 = DirectCast(Principal.AxMap1.GetObject(layerhandle), Shapefile)


            'Mise en couleur des polygones d'ITP en line color 
            If (nomcouc.Contains("_V")) And Not nomcouc.Contains("_Image_") Then
                ' VB's RGB packs red into the low byte, green into the next and blue into the
                ' third, e.g. RGB(10,20,30) = 10 + 20*256 + 30*65536 = 1971210; it is never
                ' negative, so the conversion to UInteger always succeeds.
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                ' With Interfacex = 2 the settings go into each existing category, because
                ' categorized layers draw with category options rather than the defaults; if the
                ' layer has no categories, the loop runs zero times and nothing changes.
                If Interfacex = 2 Then
                    For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                        shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol
                        shpfil1.Categories(i3).DrawingOptions.LineWidth = 2
                        ' Transparency uses a 0–255 scale, so 150 keeps the outline partly
                        ' see-through over the imagery underneath.
                        shpfil1.Categories(i3).DrawingOptions.LineTransparency = 150
                    Next
                Else
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol
                    shpfil1.DefaultDrawingOptions.LineWidth = 2
                    shpfil1.DefaultDrawingOptions.LineTransparency = 150
                End If
            End If

            'Mise en couleur des points AJ
            If (nomcouc.Contains("Points_images_AJ") Or nomcouc.Contains("Image_points_AJ")) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                If Interfacex = 2 Then
                    For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                        shpfil1.Categories(i3).DrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                        shpfil1.Categories(i3).DrawingOptions.PointSize = 3
                        shpfil1.Categories(i3).DrawingOptions.FillColor = itpcol
                        shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol
                    Next
                Else
                    shpfil1.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                    shpfil1.DefaultDrawingOptions.PointSize = 3
                    shpfil1.DefaultDrawingOptions.FillColor = itpcol
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol
                End If
            End If

            'Mise en couleur des points de ref
            If (nomcouc.Contains("Points_de_référence") Or nomcouc.Contains("Reference_points")) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                shpfil1.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                shpfil1.DefaultDrawingOptions.PointSize = 6
                shpfil1.DefaultDrawingOptions.FillColor = itpcol
                shpfil1.DefaultDrawingOptions.LineColor = itpcol
            End If

            'Mise en couleur des lignes contours d'individus

            If (nomcouc.Contains("_LIA")) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))

                For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                    shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol
                    shpfil1.Categories(i3).DrawingOptions.LineWidth = 2
                    shpfil1.Categories(i3).DrawingOptions.LineTransparency = 150
                Next
            End If

            'Mise en couleur des points Image
            If (nomcouc.Contains("Points_images") Or nomcouc.Contains("Image_points")) And Not nomcouc.Contains("_AJ") And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                If Interfacex = 2 Then
                    For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                        shpfil1.Categories(i3).DrawingOptions.PointShape = tkPointShapeType.ptShapeCross
                        shpfil1.Categories(i3).DrawingOptions.PointSize = 5
                        shpfil1.Categories(i3).DrawingOptions.FillColor = itpcol
                        shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol
                    Next
                Else
                    shpfil1.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCross
                    shpfil1.DefaultDrawingOptions.PointSize = 5
                    shpfil1.DefaultDrawingOptions.FillColor = itpcol
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol
                End If
            End If

            'Mise en couleur des points de grille avec val
            If ((nomcouc.Contains("Grille_G_C_ITP")) Or (nomcouc.Contains("Grid_G_C_ITP"))) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                If Interfacex = 2 Then
                    For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                        shpfil1.Categories(i3).DrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                        shpfil1.Categories(i3).DrawingOptions.PointSize = 5
                        shpfil1.Categories(i3).DrawingOptions.FillColor = itpcol
                        shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol
                    Next
                Else
                    shpfil1.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                    shpfil1.DefaultDrawingOptions.PointSize = 5
                    shpfil1.DefaultDrawingOptions.FillColor = itpcol
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol
                End If
            End If

            ' Only the line color is set here. For a name like "Grid_G_V_ITP", the "_V" block has
            ' already set width 2 and transparency 150 with the RbleuF color; this block swaps in
            ' the Rblanc color and leaves width and transparency as they were.
            If ((nomcouc.Contains("Grille_G_V_ITP")) Or (nomcouc.Contains("Grid_G_V_ITP"))) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                If Interfacex = 2 Then
                    For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                        shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol
                    Next
                Else
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol
                End If
            End If
            'Mise en couleur des polygones de grille d'ITP
            If ((nomcouc.Contains("Grille_G_ITP")) Or (nomcouc.Contains("Grid_G_ITP"))) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                Dim itpcol2 As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                If Interfacex = 2 Then
                    For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                        shpfil1.Categories(i3).DrawingOptions.FillColor = itpcol
                        shpfil1.Categories(i3).DrawingOptions.FillVisible = False
                        shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol2
                        shpfil1.Categories(i3).DrawingOptions.LineTransparency = 150
                    Next
                Else
                    shpfil1.DefaultDrawingOptions.FillColor = itpcol
                    shpfil1.DefaultDrawingOptions.FillVisible = False
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol2
                    shpfil1.DefaultDrawingOptions.LineTransparency = 150
                End If
            End If

            'Mise en couleur des polygones de grille classique
            If ((nomcouc.Contains("Grille_CG")) Or (nomcouc.Contains("Grid_CG"))) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                shpfil1.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular
                shpfil1.DefaultDrawingOptions.PointSize = 8
                shpfil1.DefaultDrawingOptions.FillColor = itpcol
                shpfil1.DefaultDrawingOptions.LineColor = itpcol
            End If

            ' This catches grid names that are not ITP grids; "Grille_CG" does not contain
            ' "Grille_G", so classic grids are styled only by the block above. Every ITP grid name
            ' contains "_ITP" and is excluded.
            If ((nomcouc.Contains("Grille_G") Or nomcouc.Contains("Grid_G")) And Not nomcouc.Contains("_ITP")) And Not nomcouc.Contains("_Image_") Then
                Dim itpcol As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                Dim itpcol2 As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                shpfil1.DefaultDrawingOptions.FillColor = itpcol
                shpfil1.DefaultDrawingOptions.FillVisible = False
                shpfil1.DefaultDrawingOptions.LineColor = itpcol2
            End If

            'Mise en couleur des points IL et BG d'ITP    
            If (nomcouc.Contains("IL_ITP") And Not nomcouc.Contains("_Image_")) Or (nomcouc.Contains("BG_ITP") And Not nomcouc.Contains("_Image_")) Then
                ' Points become size-10 circles with only the fill set, so the outline keeps
                ' whatever color it already had.
                If shpfil1.ShapefileType = ShpfileType.SHP_POINT Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    If Interfacex = 2 Then
                        For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                            shpfil1.Categories(i3).DrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                            shpfil1.Categories(i3).DrawingOptions.PointSize = 10
                            shpfil1.Categories(i3).DrawingOptions.FillColor = itpcol
                        Next
                    Else
                        shpfil1.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                        shpfil1.DefaultDrawingOptions.PointSize = 10
                        shpfil1.DefaultDrawingOptions.FillColor = itpcol
                    End If
                End If
                If shpfil1.ShapefileType = ShpfileType.SHP_POLYLINE Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    If Interfacex = 2 Then
                        For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                            shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol
                            shpfil1.Categories(i3).DrawingOptions.LineTransparency = 150
                        Next
                    Else
                        shpfil1.DefaultDrawingOptions.LineColor = itpcol
                        shpfil1.DefaultDrawingOptions.LineTransparency = 150
                    End If
                End If
                ' Polygons are drawn as a width-2 outline only, because FillVisible is False.
                If shpfil1.ShapefileType = ShpfileType.SHP_POLYGON Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    Dim itpcol2 As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    If Interfacex = 2 Then
                        For i3 As Integer = 0 To shpfil1.Categories.Count - 1
                            shpfil1.Categories(i3).DrawingOptions.FillColor = itpcol
                            shpfil1.Categories(i3).DrawingOptions.FillVisible = False
                            shpfil1.Categories(i3).DrawingOptions.LineColor = itpcol2
                            shpfil1.Categories(i3).DrawingOptions.LineWidth = 2
                            shpfil1.Categories(i3).DrawingOptions.LineTransparency = 150
                        Next
                    Else
                        shpfil1.DefaultDrawingOptions.FillColor = itpcol
                        shpfil1.DefaultDrawingOptions.FillVisible = False
                        shpfil1.DefaultDrawingOptions.LineColor = itpcol2
                        shpfil1.DefaultDrawingOptions.LineWidth = 2
                        shpfil1.DefaultDrawingOptions.LineTransparency = 150
                    End If
                End If
            End If

            'Mise en couleur des points IL et BG de grille
            If (nomcouc.Contains("_IL") And Not nomcouc.Contains("ITP") And Not nomcouc.Contains("_Image_")) Or (nomcouc.Contains("_BG") And Not nomcouc.Contains("ITP") And Not nomcouc.Contains("_Image_")) Then
                If shpfil1.ShapefileType = ShpfileType.SHP_POINT Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                    shpfil1.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                    shpfil1.DefaultDrawingOptions.PointSize = 10
                    shpfil1.DefaultDrawingOptions.FillColor = itpcol
                End If
                If shpfil1.ShapefileType = ShpfileType.SHP_POLYLINE Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol
                    shpfil1.DefaultDrawingOptions.LineTransparency = 150
                End If
                If shpfil1.ShapefileType = ShpfileType.SHP_POLYGON Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                    Dim itpcol2 As UInteger = Convert.ToUInt32(RGB(RbleuF, GbleuF, BbleuF))
                    shpfil1.DefaultDrawingOptions.FillColor = itpcol
                    shpfil1.DefaultDrawingOptions.FillVisible = False
                    shpfil1.DefaultDrawingOptions.LineColor = itpcol2
                    shpfil1.DefaultDrawingOptions.LineWidth = 2
                    shpfil1.DefaultDrawingOptions.LineTransparency = 150
                End If


            End If
        Next

        'Mise en couleur des couches images dans map2
        If Interfacex = 2 Then
            Dim shpfil As New Shapefile
            For i As Integer = 0 To Contrôle.Legend2.Layers.Count - 1
                Dim layerhandle As Integer = Principal.AxMap2.LayerHandle(i)
                Dim nomcouc As String = Contrôle.Legend2.Map.LayerName(layerhandle)
                shpfil = DirectCast(Principal.AxMap2.GetObject(layerhandle), Shapefile)

                ' Three spellings of the link-layer name are accepted. The lines are drawn with
                ' transparency 200, more opaque than the 150 used on the first map.
                If nomcouc.Contains("Liaisons_ACP") Or nomcouc.Contains("PCA_links") Or nomcouc.Contains("PCAlinks") Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    shpfil.DefaultDrawingOptions.LineColor = itpcol
                    shpfil.DefaultDrawingOptions.LineTransparency = 200
                    ' fcolorbis, fcont and fimage are shared values outside this method; they are
                    ' left holding the settings assigned to the last layer matched here.
                    fcolorbis = itpcol
                    fcont = True
                    fimage = 0
                End If
                ' Background illustration layers are dispatched on geometry type. Each branch sets
                ' both the layer's drawing options and the shared f-values for that geometry.
                If nomcouc.Contains("IllustrationsACP") Or nomcouc.Contains("PCA_Background") Or nomcouc.Contains("Illustrations_ACP") Then
                    If shpfil.ShapefileType = ShpfileType.SHP_POLYGON Then
                        Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        Dim itpcol2 As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        shpfil.DefaultDrawingOptions.FillColor = itpcol
                        shpfil.DefaultDrawingOptions.FillVisible = False
                        shpfil.DefaultDrawingOptions.LineColor = itpcol2
                        shpfil.DefaultDrawingOptions.LineWidth = 1
                        shpfil.DefaultDrawingOptions.LineTransparency = 200
                        fcolor = itpcol
                        fcolorbis = itpcol
                        fcont = True
                        fimage = 0
                    End If
                    If shpfil.ShapefileType = ShpfileType.SHP_POLYLINE Then
                        Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        shpfil.DefaultDrawingOptions.LineColor = itpcol
                        shpfil.DefaultDrawingOptions.LineWidth = 1
                        shpfil.DefaultDrawingOptions.LineTransparency = 200
                        fcolorbis = itpcol
                        fcont = True
                        fepaiss = 1
                        fimage = 0
                    End If
                    If shpfil.ShapefileType = ShpfileType.SHP_POINT Then
                        Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        shpfil.DefaultDrawingOptions.LineColor = itpcol
                        shpfil.DefaultDrawingOptions.FillColor = itpcol
                        shpfil.DefaultDrawingOptions.PointSize = 4
                        shpfil.DefaultDrawingOptions.LineTransparency = 200
                        fcolor = itpcol
                        fcont = True
                        fimage = 0
                        ' fimage is assigned twice in this branch, so for point layers it ends as
                        ' 1, while the other branches leave it at 0.
                        fpsize = 6
                        fimage = 1
                    End If
                End If
                'Mise en couleur des polygones de grille ACP d'ITP
                If nomcouc.Contains("Grilles_ACP_ITP") Or nomcouc.Contains("PCA_Grid_ITP") Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    Dim itpcol2 As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    shpfil.DefaultDrawingOptions.FillColor = itpcol
                    shpfil.DefaultDrawingOptions.FillVisible = False
                    shpfil.DefaultDrawingOptions.LineColor = itpcol2
                    shpfil.DefaultDrawingOptions.LineWidth = 1
                    shpfil.DefaultDrawingOptions.LineTransparency = 150
                End If

                'Mise en couleur des EM
                If nomcouc.Contains("Images_EM") Or nomcouc.Contains("Images_MS") Then
                    If k2 > 1 Then
                        Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        shpfil.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
                        shpfil.DefaultDrawingOptions.PointSize = 6
                        shpfil.DefaultDrawingOptions.FillColor = itpcol
                        shpfil.DefaultDrawingOptions.LineColor = itpcol
                        'Mise en libellé
                        Dim numclass As String
                        Dim valmim, valmax, cmim, cvx, cvy As Double
                        Dim itpcol0 As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        ' Each shape gets one label; field index 1 supplies the text, so the table
                        ' must have at least two fields.
                        For pp As Integer = 0 To shpfil.NumShapes - 1
                            numclass = CStr(shpfil.CellValue(1, pp))
                            valmim = shpfil.Shape(pp).Extents.xMin
                            valmax = shpfil.Shape(pp).Extents.xMax
                            Dim algo As Double = shpfil.Shape(pp).Extents.yMin
                            cmim = shpfil.Shape(pp).Extents.yMax
                            ' The label anchor is the centre of the shape's bounding box; extents
                            ' x 2..6 and y 1..3 give (4, 2). For a point shape the box has no
                            ' size, so the anchor is the point itself.
                            cvx = (valmim + valmax) / 2
                            cvy = (algo + cmim) / 2
                            Dim angl As Object = 0
                            numclass = CStr(shpfil.CellValue(1, pp))

                            ' hjLeft starts the text at the centre point rather than centring the
                            ' text on it, and the angle is 0, so labels are horizontal.
                            Principal.AxMap2.AddLabelEx(layerhandle, numclass, itpcol0, cvx, cvy, tkHJustification.hjLeft, angl)

                            ' The label color of the layer is set again on every pass with the
                            ' same value; the outcome is the same as setting it once after the
                            ' loop.
                            Principal.AxMap2.LabelColor(layerhandle, itpcol0)
                        Next
                        ' These settings replace the size 6 set above, and hiding the outline
                        ' leaves only the filled points.
                        shpfil.DefaultDrawingOptions.PointSize = 8
                        shpfil.DefaultDrawingOptions.LineVisible = False
                        ' Unique-value categories are built from the last field of the table, with
                        ' k2 as the category count. ApplyExpressions then assigns each shape to
                        ' its category, which must happen before colors are given per category.
                        shpfil.Categories.Generate(shpfil.NumFields - 1, tkClassificationType.ctUniqueValues, k2)
                        shpfil.Categories.ApplyExpressions()
                        ' scheme is shared outside this method, so it is cleared first to stop
                        ' breaks from an earlier call from piling up.
                        scheme.Clear()
                        Dim iii As New Random
                        Dim itpcol2, itpcolr, itpcolv, itpcolb As Integer
                        ' Breaks are added at steps of 0.1 from 0 toward 1, each with a random
                        ' color. Random.Next(0, 255) returns 0 to 254, and a new Random is made on
                        ' each call, so the colors differ from run to run.
                        For iblue As Double = 0 To 1 Step 0.1
                            itpcolr = iii.Next(0, 255)
                            itpcolv = iii.Next(0, 255)
                            itpcolb = iii.Next(0, 255)
                            itpcol2 = CInt(Convert.ToUInt32(RGB(itpcolr, itpcolv, itpcolb)))
                            scheme.AddBreak(iblue, CUInt(itpcol2))
                        Next
                        ' The random scheme first colors all categories; the fixed values below
                        ' then replace the colors of the leading categories.
                        shpfil.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeRandom, scheme)
                        ' Fixed fill colors are written by index 0..k2-1, so the layer must hold
                        ' at least k2 categories for these lines. When k2 is 8 or more, only the
                        ' first eight get fixed colors and any further categories keep their
                        ' random ones.
                        If k2 = 2 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                        End If
                        If k2 = 3 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                        End If

                        If k2 = 4 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                        End If

                        If k2 = 5 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                        End If

                        If k2 = 6 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                            shpfil.Categories(5).DrawingOptions.FillColor = &H80FF
                        End If
                        ' With k2 = 7, category 6 receives the same value as category 0, so those
                        ' two classes share one fill.
                        If k2 = 7 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                            shpfil.Categories(5).DrawingOptions.FillColor = &H80FF
                            shpfil.Categories(6).DrawingOptions.FillColor = &HFF00
                        End If
                        If k2 >= 8 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                            shpfil.Categories(5).DrawingOptions.FillColor = &H80FF
                            shpfil.Categories(6).DrawingOptions.FillColor = &HFFFF
                            shpfil.Categories(7).DrawingOptions.FillColor = &HB300
                        End If
                    End If
                End If

                ' Cluster layers are classified and colored the same way as the EM layers above,
                ' but they get no labels. They keep a visible outline, and their fill transparency
                ' is 50 of 255.
                If nomcouc.Contains("Clusters") Then
                    If k2 > 1 Then
                        Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        shpfil.DefaultDrawingOptions.FillColor = itpcol
                        shpfil.DefaultDrawingOptions.LineColor = itpcol
                        shpfil.DefaultDrawingOptions.FillTransparency = 50
                        Dim itpcole As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                        shpfil.DefaultDrawingOptions.LineVisible = True
                        shpfil.Categories.Generate(shpfil.NumFields - 1, tkClassificationType.ctUniqueValues, k2)
                        shpfil.Categories.ApplyExpressions()
                        scheme.Clear()
                        Dim iii As New Random
                        Dim itpcol2, itpcolr, itpcolv, itpcolb As Integer
                        For iblue As Double = 0 To 1 Step 0.1
                            itpcolr = iii.Next(0, 255)
                            itpcolv = iii.Next(0, 255)
                            itpcolb = iii.Next(0, 255)
                            itpcol2 = CInt(Convert.ToUInt32(RGB(itpcolr, itpcolv, itpcolb)))
                            scheme.AddBreak(iblue, CUInt(itpcol2))
                        Next
                        shpfil.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeRandom, scheme)
                        If k2 = 2 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                        End If
                        If k2 = 3 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                        End If
                        If k2 = 4 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                        End If
                        If k2 = 5 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                        End If
                        If k2 = 6 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                            shpfil.Categories(5).DrawingOptions.FillColor = &H80FF
                        End If
                        If k2 = 7 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                            shpfil.Categories(5).DrawingOptions.FillColor = &H80FF
                            shpfil.Categories(6).DrawingOptions.FillColor = &HFF00
                        End If
                        If k2 >= 8 Then
                            shpfil.Categories(0).DrawingOptions.FillColor = &HFF00
                            shpfil.Categories(1).DrawingOptions.FillColor = &HFF00FF
                            shpfil.Categories(2).DrawingOptions.FillColor = &HA00000
                            shpfil.Categories(3).DrawingOptions.FillColor = &HFFFF00
                            shpfil.Categories(4).DrawingOptions.FillColor = &HFF
                            shpfil.Categories(5).DrawingOptions.FillColor = &H80FF
                            shpfil.Categories(6).DrawingOptions.FillColor = &HFFFF
                            shpfil.Categories(7).DrawingOptions.FillColor = &HB300
                        End If
                    End If
                End If

                ' Axes are drawn as fully opaque (255) width-1 lines.
                If nomcouc.Contains("Axes") Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    shpfil.DefaultDrawingOptions.LineColor = itpcol
                    shpfil.DefaultDrawingOptions.LineWidth = 1
                    shpfil.DefaultDrawingOptions.LineTransparency = 255
                End If

                ' Both spellings are accepted; borders are drawn as an opaque width-1 outline with
                ' no fill.
                If nomcouc.Contains("Bordure") Or nomcouc.Contains("Border") Then
                    Dim itpcol As UInteger = Convert.ToUInt32(RGB(Rblanc, Gblanc, Bblanc))
                    shpfil.DefaultDrawingOptions.FillVisible = False
                    shpfil.DefaultDrawingOptions.LineColor = itpcol
                    shpfil.DefaultDrawingOptions.LineWidth = 1
                    shpfil.DefaultDrawingOptions.LineTransparency = 255
                End If
            Next
        End If
        ' The toolbar button is enabled in both modes; Interfacex picks tab 1 in the two-map mode
        ' and tab 0 otherwise.
        If Interfacex = 2 Then
            Principal.ToolStripButton23.Enabled = True
            Contrôle.TabControl1.SelectedIndex = 1
        Else
            Principal.ToolStripButton23.Enabled = True
            Contrôle.TabControl1.SelectedIndex = 0
        End If
    End Sub


End Module
