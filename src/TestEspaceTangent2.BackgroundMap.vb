' Switches the background layer of the PCA approximation window when the toolbar combo box
' changes, and captures the drawing style to reuse for it. On a real change of selection the
' handler clears AxMap2, then maps the chosen data file to its background shapefile under
' PathPROJET, opens it into the shared sfsc and splits its multipart shapes. It sizes dimtab1cs2
' from the largest vertex count. It then finds the matching interpolated layer on Principal.AxMap1
' and copies that layer's style, read through optionsdessin, into shared fields such as fcolor,
' fcont, fepaiss, fpsize and fimage. These fields and sfsc belong to the partial class, so their
' values stay set after the handler returns.
Imports MapWinGIS
Imports System.Math
Imports System.Windows.Forms
Partial Public Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Style of a main-map layer copied to the model: its first category's drawing options, or its
    ''' default drawing options when it has no category.
    ''' </summary>
    Private Shared Function optionsdessin(sf As Shapefile) As ShapeDrawingOptions
        ' Count is tested first, so Item(0) is never requested from an empty category collection.
        Return If(sf.Categories.Count > 0, sf.Categories.Item(0).DrawingOptions, sf.DefaultDrawingOptions)
    End Function

    'MODULE DE CONTROLE DE LA QUALITE DE L APPROXIMATION PAR ACP

    '********** 1) Changer de fond de carte *********
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged

        ' The map is cleared only when the index differs from the one stored last time; picking
        ' the same entry again keeps the layers but still reloads sfsc and the style fields below.
        If ToolStripComboBox2.SelectedIndex <> illliaisindex Then
            AxMap2.RemoveAllLayers()
            AxMap2.Update()
            If LN = "FR" Then
                Me.Text = "Approximation par le modèle ACP"
            Else
                Me.Text = "Approximation by the PCA model"
            End If

        End If
        ' Stores the current index so the next change event can tell whether the selection really
        ' moved.
        illliaisindex = ToolStripComboBox2.SelectedIndex

        Contrôle.Legend1.Refresh()
        Contrôle.Legend1.Update()

        ' Releases the previously opened shapefile before sfsc is reopened on another file.
        sfsc.Close()

        Dim aa As String
        ' The combo index is used directly as an index into Chargement.ListBox1, so both lists
        ' must hold their entries in the same order.
        aa = Chargement.ListBox1.Items(ToolStripComboBox2.SelectedIndex)

        If LN = "FR" Then
            ' Right(aa, Len - InStrRev) keeps only the file name after the last backslash, or the
            ' whole string when there is none; e.g. C:\data\roads.shp gives roads.shp.
            aa = PathPROJET & "\Illustrations\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
            ' Drops the last four characters (the extension) and appends the suffix, so roads.shp
            ' becomes PathPROJET\Illustrations\roads_IL.shp; the English branch gives
            ' PathPROJET\Background\roads_BG.shp.
            aa = Strings.Left(aa, Len(aa) - 4) & "_IL.shp"
        Else
            aa = PathPROJET & "\Background\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
            aa = Strings.Left(aa, Len(aa) - 4) & "_BG.shp"
        End If

        sfsc.Open(aa)
        ' ExplodeShapes(False) processes all shapes, not only selected ones, and returns a new
        ' shapefile in which each multipart shape becomes separate single-part shapes; sfsc is
        ' then pointed at that result.
        sfexplo_mod = sfsc.ExplodeShapes(False)
        sfsc = sfexplo_mod

        Dim lpos1data As Integer
        Dim lpos2data As Integer
        Dim numpoints As Integer
        Dim hdle1data As Integer
        Dim hdle2data As Integer
        Dim shp2 As New Shapefile
        Dim shp1 As New Shapefile

        ' dimtab1cs2 is reset so that the maximum below is taken over the new file only.
        dimtab1cs2 = 0
        If sfsc.NumShapes > 0 Then
            For idshpcont = 0 To sfsc.NumShapes - 1
                ' QuickPoints sets numpoints to the vertex count of the shape at this index.
                sfsc.QuickPoints(idshpcont, numpoints)

                If numpoints > dimtab1cs2 Then
                    dimtab1cs2 = numpoints
                End If
            Next
        End If
        ' Example: if the largest shape has 10 vertices, dimtab1cs2 = 10 * 2 + 5 = 25; an empty
        ' shapefile gives 5.
        dimtab1cs2 = dimtab1cs2 * 2 + 5

        Dim aaa As String
        Dim dopt As ShapeDrawingOptions
        ' Walks the main map's layers in drawing order, converting each position to a handle to
        ' get its shapefile.
        For idlayer = 0 To Principal.AxMap1.NumLayers - 1

            lpos1data = Principal.AxMap1.LayerPosition(idlayer)
            hdle1data = Principal.AxMap1.LayerHandle(lpos1data)
            shp1 = Principal.AxMap1.Shapefile(hdle1data)

            ' The branch is chosen by the geometry type of the exploded background file; only the
            ' main-map layer whose Filename equals aa takes part.
            If sfsc.ShapefileType = ShpfileType.SHP_POLYGON Then
                If shp1.Filename = aa Then

                    If LN = "FR" Then
                        aaa = PathPROJET & "\Données interpolées\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
                    Else
                        aaa = PathPROJET & "\Interpolated data\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
                    End If
                    ' The interpolated name is built from aa, which already carries its suffix, so
                    ' roads_BG.shp becomes Interpolated data\roads_BG_ITP.shp (FR: Données
                    ' interpolées\roads_IL_ITP.shp).
                    aaa = Strings.Left(aaa, Len(aaa) - 4) & "_ITP.shp"

                    For idlayber = 0 To Principal.AxMap1.NumLayers - 1
                        lpos2data = Principal.AxMap1.LayerPosition(idlayber)
                        hdle2data = Principal.AxMap1.LayerHandle(lpos2data)
                        shp2 = Principal.AxMap1.Shapefile(hdle2data)

                        If shp2.Filename = aaa Then
                            ' Polygons copy fill colour and visibility as well as the outline
                            ' settings.
                            dopt = optionsdessin(shp2)
                            fcolor = dopt.FillColor

                            If dopt.FillVisible = False Then
                                ffill = False
                            Else
                                ffill = True
                            End If

                            fcolorbis = dopt.LineColor

                            If dopt.LineVisible = True Then
                                fcont = True
                            Else
                                fcont = False
                            End If
                            fepaiss = CInt(dopt.LineWidth)

                            ' fimage encodes the dash style as 0 to 4; any other stipple leaves
                            ' fimage at its previous value.
                            If dopt.LineStipple = tkDashStyle.dsSolid Then
                                fimage = 0
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDot Then
                                fimage = 1
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDashDotDot Then
                                fimage = 2
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDashDot Then
                                fimage = 3
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDash Then
                                fimage = 4
                            End If

                            ' Stops at the first layer with that file name, so later duplicates
                            ' are ignored.
                            Exit For

                        End If
                    Next
                End If
            End If

            ' Polylines copy only outline colour, visibility, width and dash code; ffill and
            ' fcolor keep their previous values.
            If sfsc.ShapefileType = ShpfileType.SHP_POLYLINE Then
                If shp1.Filename = aa Then

                    If LN = "FR" Then
                        aaa = PathPROJET & "\Données interpolées\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
                    Else
                        aaa = PathPROJET & "\Interpolated data\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
                    End If
                    aaa = Strings.Left(aaa, Len(aaa) - 4) & "_ITP.shp"

                    For idlayber = 0 To Principal.AxMap1.NumLayers - 1
                        lpos2data = Principal.AxMap1.LayerPosition(idlayber)
                        hdle2data = Principal.AxMap1.LayerHandle(lpos2data)
                        shp2 = Principal.AxMap1.Shapefile(hdle2data)

                        If shp2.Filename = aaa Then
                            dopt = optionsdessin(shp2)
                            fcolorbis = dopt.LineColor

                            If dopt.LineVisible = True Then
                                fcont = True
                            Else
                                fcont = False
                            End If
                            fepaiss = CInt(dopt.LineWidth)

                            If dopt.LineStipple = tkDashStyle.dsSolid Then
                                fimage = 0
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDot Then
                                fimage = 1
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDashDotDot Then
                                fimage = 2
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDashDot Then
                                fimage = 3
                            End If
                            If dopt.LineStipple = tkDashStyle.dsDash Then
                                fimage = 4
                            End If

                            Exit For

                        End If
                    Next
                End If
            End If

            ' Points also copy point size and map the marker shape to fimage codes 0 to 13.
            If sfsc.ShapefileType = ShpfileType.SHP_POINT Then
                If shp1.Filename = aa Then

                    If LN = "FR" Then
                        aaa = PathPROJET & "\Données interpolées\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
                    Else
                        aaa = PathPROJET & "\Interpolated data\" & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
                    End If
                    aaa = Strings.Left(aaa, Len(aaa) - 4) & "_ITP.shp"

                    For idlayber = 0 To Principal.AxMap1.NumLayers - 1
                        lpos2data = Principal.AxMap1.LayerPosition(idlayber)
                        hdle2data = Principal.AxMap1.LayerHandle(lpos2data)
                        shp2 = Principal.AxMap1.Shapefile(hdle2data)

                        If shp2.Filename = aaa Then
                            dopt = optionsdessin(shp2)
                            fcolor = dopt.FillColor
                            fcolorbis = dopt.LineColor
                            If dopt.LineVisible = True Then
                                fcont = True
                            Else
                                fcont = False
                            End If
                            fepaiss = CInt(dopt.LineWidth)

                            ' CInt rounds the size to the nearest integer, e.g. 7.5 becomes 8
                            ' (banker's rounding).
                            fpsize = CInt(dopt.PointSize)

                            ' Every test below is a separate If evaluated in order, so when
                            ' several match, the last one wins; rotations and ratios are compared
                            ' exactly as Double values.
                            If (dopt.PointShape = tkPointShapeType.ptShapeRegular And dopt.PointSidesCount = 4 And dopt.PointRotation = 45) Then
                                fimage = 0
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeCross) Then
                                fimage = 1
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeRegular And dopt.PointSidesCount = 4 And dopt.PointRotation = 0) Then
                                fimage = 2
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeRegular And dopt.PointSidesCount = 3 And dopt.PointRotation = 90) Then
                                fimage = 3
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeRegular And dopt.PointSidesCount = 3 And dopt.PointRotation = 30) Then
                                fimage = 4
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeRegular And dopt.PointSidesCount = 3 And dopt.PointRotation = 60) Then
                                fimage = 5
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeRegular And dopt.PointSidesCount = 3 And dopt.PointRotation = 0) Then
                                fimage = 6
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeStar And dopt.PointSidesCount = 4 And dopt.PointRotation = 0 And dopt.PointSidesRatio = 0.5) Then
                                fimage = 7
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeStar And dopt.PointSidesCount = 4 And dopt.PointRotation = 45 And dopt.PointSidesRatio = 0.5) Then
                                fimage = 8
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeCircle And dopt.PointSidesCount = 5 And dopt.PointRotation = 18 And dopt.PointSidesRatio = 0.5) Then
                                fimage = 9
                            End If
                            ' This test ignores side count and rotation, so a 4-sided star at
                            ' rotation 45 with ratio 0.1 first gets 10 here and then 11 on the
                            ' next test.
                            If (dopt.PointShape = tkPointShapeType.ptShapeStar And dopt.PointSidesRatio < 0.2) Then
                                fimage = 10
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeStar And dopt.PointSidesCount = 4 And dopt.PointRotation = 45 And dopt.PointSidesRatio < 0.2) Then
                                fimage = 11
                            End If
                            If (dopt.PointShape = tkPointShapeType.ptShapeStar And dopt.PointSidesCount = 6 And dopt.PointRotation = 0 And dopt.PointSidesRatio = 0.5) Then
                                fimage = 12
                            End If
                            ' The double negation makes this true exactly when the shape is a
                            ' 6-sided star at rotation 0 with ratio below 0.2, which overrides the
                            ' 10 set above with 13.
                            If ((Not (dopt.PointShape = tkPointShapeType.ptShapeStar And dopt.PointSidesCount = 6 And dopt.PointRotation = 0 And dopt.PointSidesRatio < 0.2)) = False) Then
                                fimage = 13
                            End If

                            Exit For

                        End If
                    Next
                End If
            End If

        Next

        ' Redraws AxMap2 after any layer removal made at the start.
        AxMap2.Update()

        ' Resumes drawing of the combo box's item list.
        ToolStripComboBox2.EndUpdate()

    End Sub


    Private Sub ToolStripComboBox2_Click(sender As Object, e As System.EventArgs) Handles ToolStripComboBox2.Click

    End Sub

End Class
