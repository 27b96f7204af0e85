' Shows or hides the model window TestEspaceTangent2 from a toolbar toggle, and when the window
' opens it redraws that window's map for the currently selected individual. The individual's
' points are rebuilt as mean coordinates plus two scores times two interleaved loading rows, and
' each point's shift from the mean is measured. A linear system built on the distances between the
' mean points turns those shifts into one x weight and one y weight per point. ACP.interpol then
' uses these weights to deform the grid cells of sfscg and, optionally, the illustration shapes of
' sfsc, and the results are drawn on AxMap2. The steps run in a fixed order, reconstruction then
' displacement then solve then interpolation then drawing, and share many form-level arrays and
' flags.
Imports MapWinGIS

Partial Public Class Principal
    Inherits Form

    ''' <summary>
    ''' Each click flips the model flag, so the first branch closes the window and the second opens
    ''' it and recomputes everything.
    ''' </summary>
    Private Sub ToolStripButton55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton55.Click

        ' Closing clears both model and model2, so the next click opens and recomputes again.
        If model = True Then
            Me.Cursor = Cursors.Default
            ToolStripButton55.Checked = False
            model = False
            model2 = False
            TestEspaceTangent2.Hide()
            Exit Sub
        Else
            ToolStripButton55.Checked = True
            TestEspaceTangent2.Show()
            model = True
            model2 = True
            ACP.Close()
            clicd = False
            ' RGB(255, 255, 0) gives a yellow selection fill, applied to all four layers before
            ' their selection appearance is switched to use these drawing options.
            Dim rgb3 As UInteger = Convert.ToUInt32(RGB(255, 255, 0))
            CType(activshapefile, IShapefile).SelectionDrawingOptions.FillColor = rgb3
            CType(selshapefile, IShapefile).SelectionDrawingOptions.FillColor = rgb3
            CType(selshapefile2, IShapefile).SelectionDrawingOptions.FillColor = rgb3
            CType(selshapefile3, IShapefile).SelectionDrawingOptions.FillColor = rgb3
            CType(activshapefile, IShapefile).SelectionAppearance = tkSelectionAppearance.saDrawingOptions
            CType(selshapefile, IShapefile).SelectionAppearance = tkSelectionAppearance.saDrawingOptions
            CType(selshapefile2, IShapefile).SelectionAppearance = tkSelectionAppearance.saDrawingOptions
            CType(selshapefile3, IShapefile).SelectionAppearance = tkSelectionAppearance.saDrawingOptions

            If LN = "FR" Then
                ' VB evaluates And before Or, so the Images_EM.shp file check and Interfacex = 2
                ' apply only to selshapefile; any selection in selshapefile2 or selshapefile3 is
                ' enough by itself.
                If Strings.Right(CType(selshapefile, IShapefile).Filename, 13) = "Images_EM.shp" And CType(selshapefile, IShapefile).NumSelected > 0 And Interfacex = 2 _
                Or CType(selshapefile3, IShapefile).NumSelected > 0 Or CType(selshapefile2, IShapefile).NumSelected > 0 Then
                    croixpremEMEG()
                    TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image :  " & CType(sfACP_P, IShapefile).CellValue(1, idview).ToString
                Else
                    ' scorexb and scoreyb still hold the values stored before this click, because
                    ' they are only reassigned further down in this method.
                    TestEspaceTangent2.Text = "Approximation par le modèle ACP / x : " & scorexb & " / y : " & scoreyb
                End If

            Else
                ' Same test as the French branch, but checking for Images_MS.shp.
                If Strings.Right(CType(selshapefile, IShapefile).Filename, 13) = "Images_MS.shp" And CType(selshapefile, IShapefile).NumSelected > 0 And Interfacex = 2 _
                Or CType(selshapefile3, IShapefile).NumSelected > 0 Or CType(selshapefile2, IShapefile).NumSelected > 0 Then
                    croixpremEMEG()
                    TestEspaceTangent2.Text = "Approximation by the PCA model /image code :  " & CType(sfACP_P, IShapefile).CellValue(1, idview).ToString
                Else
                    TestEspaceTangent2.Text = "Approximation by the PCA model /x : " & scorexb & " / y : " & scoreyb
                End If

            End If
            ' Everything below runs only when selectok is set; otherwise the window opens with
            ' just its title updated.
            If selectok Then

                Dim ii As Long
                Dim j As Long
                Dim k As Long
                Dim y, z As Double
                Dim paraRND2(,) As Double
                Dim cpy As Long
                Dim cpt As Long
                Dim x1, y1, yp, dp As Double
                Dim memx, memy As Double
                Dim stoc, stocy As Double
                Dim compteb As Long
                Dim n As Long
                Dim ena() As Object

                If shapes Is Nothing Then
                    TestEspaceTangent2.AxMap2.ClearDrawing(locmodel_hndl)
                    TestEspaceTangent2.AxMap2.Refresh()
                Else
                    ' With more than one selected entity nothing is computed: a red message is
                    ' drawn in the centre of AxMap2 in screen coordinates (half its width and
                    ' height), and the method returns.
                    If shapes.Length > 1 Then
                        TestEspaceTangent2.AxMap2.ClearDrawing(locmodel_hndl)
                        TestEspaceTangent2.AxMap2.RemoveAllLayers()
                        locmodel_hndl = TestEspaceTangent2.AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
                        Dim locx As Long
                        Dim locy As Long
                        locx = TestEspaceTangent2.AxMap2.Width / 2
                        locy = TestEspaceTangent2.AxMap2.Height / 2
                        If LN = "FR" Then
                            TestEspaceTangent2.AxMap2.AddDrawingLabel(locmodel_hndl, "La sélection contient plusieurs entités", Convert.ToUInt32(RGB(255, 0, 0)), locx, locy, tkHJustification.hjNone)
                        Else
                            TestEspaceTangent2.AxMap2.AddDrawingLabel(locmodel_hndl, "The selection contains several entities", Convert.ToUInt32(RGB(255, 0, 0)), locx, locy, tkHJustification.hjNone)
                        End If
                        TestEspaceTangent2.AxMap2.Refresh()
                        Exit Sub
                    Else
                        TestEspaceTangent2.AxMap2.RemoveAllLayers()
                        TestEspaceTangent2.AxMap2.ClearDrawing(locmodel_hndl)
                        TestEspaceTangent2.AxMap2.Refresh()
                    End If
                End If

                ' Only row 0 of paraRND2 is used; it holds the two scores projX3 and projY3, read
                ' below as y and z.
                ReDim paraRND2(1, 1)
                ' Columns are reserved for four times the shape count, but only the first
                ' sfpb.NumShapes columns are filled: row 0 holds the point id, rows 1 and 2 hold
                ' the rebuilt x and y.
                Dim size As Long = sfpb.NumShapes * 4
                Dim tab1_acp(2, size) As String
                paraRND2(0, 0) = projX3
                paraRND2(0, 1) = projY3
                Dim cpt2 As Long
                cpt2 = 0
                If Chargement.RadioButton1.Checked = True Then

                    Dim ligne As Integer = 0
                    y = paraRND2(ligne, 0)
                    z = paraRND2(ligne, 1)
                    Dim cptv As Long = 0

                    ' Each point l maps through memocherch to row k of tab1b_acp, whose columns 2
                    ' and 3 hold its mean x and y. For example, mean x 10, y = 2, loading 0.5, z =
                    ' -1 and loading 0.2 give 10 + 1 - 0.2 = 10.8.
                    For l As Integer = 0 To sfpb.NumShapes - 1
                        k = memocherch(l)
                        Dim ddx, ddy As Double
                        ddx = Double.Parse(tab1b_acp(2, k))
                        ddy = Double.Parse(tab1b_acp(3, k))
                        tab1_acp(0, cpt2) = tab1b_acp(0, k)
                        ' The loading rows FX and FY store x and y interleaved, so point l uses
                        ' columns 2l and 2l + 1, which is why cptv advances by 2 per point.
                        tab1_acp(1, cpt2) = ddx + y * vecto(FX, cptv) + z * vecto(FY, cptv)
                        tab1_acp(2, cpt2) = ddy + y * vecto(FX, cptv + 1) + z * vecto(FY, cptv + 1)

                        cpt2 = cpt2 + 1
                        cptv = cptv + 2

                    Next l
                    ' The scores used are saved so the window title can show them next time.
                    scorexb = y
                    scoreyb = z
                End If
                If Chargement.RadioButton3.Checked = True Then

                    Dim ligne As Integer = 0
                    y = paraRND2(ligne, 0)
                    z = paraRND2(ligne, 1)
                    Dim cptv As Long = 0

                    For l As Integer = 0 To sfpb.NumShapes - 1
                        k = memocherch(l)
                        Dim ddx, ddy As Double
                        ddx = Double.Parse(tab1b_acp(2, k))
                        ddy = Double.Parse(tab1b_acp(3, k))

                        ' Same reconstruction as above; only the id in row 0 comes from moyajust
                        ' instead of tab1b_acp.
                        tab1_acp(0, cpt2) = moyajust(memocherch(l), 0)
                        tab1_acp(1, cpt2) = ddx + y * vecto(FX, cptv) + z * vecto(FY, cptv)
                        tab1_acp(2, cpt2) = ddy + y * vecto(FX, cptv + 1) + z * vecto(FY, cptv + 1)

                        cpt2 = cpt2 + 1
                        cptv = cptv + 2

                    Next l
                    scorexb = y
                    scoreyb = z
                End If


                ' Rebuilds the polyline layer of connecting lines. Line a6 has modelb(a6, 0)
                ' points, and illustr(a6, l) gives the column of tab1_acp holding each point's
                ' rebuilt coordinates.
                If Chargement.ListBox3.Items.Count > 0 And acpliaisbol = True Then
                    result = shapillust2.Close()
                    TestEspaceTangent2.AxMap2.RemoveLayer(0)
                    TestEspaceTangent2.AxMap2.Refresh()
                    TestEspaceTangent2.AxMap2.Update()
                    result = shapillust2.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POLYLINE)
                    Dim fid3 As Field
                    fid3 = New Field
                    fid3.Name = "ID"
                    fid3.Type = FieldType.INTEGER_FIELD
                    shapillust2.EditInsertField(fid3, 0)
                    Dim a5, a6 As Integer
                    a5 = 0
                    For a6 = 0 To nblignetot - 1

                        Dim shp2 As New Shape
                        shp2.Create(ShpfileType.SHP_POLYLINE)
                        For l As Integer = 1 To modelb(a6, 0)
                            Dim p2 As New Point
                            Dim dx As Double
                            Dim dy As Double

                            dx = CDbl(tab1_acp(1, illustr(a6, l)))
                            dy = CDbl(tab1_acp(2, illustr(a6, l)))

                            p2.x = CDbl(tab1_acp(1, illustr(a6, l)))
                            p2.y = CDbl(tab1_acp(2, illustr(a6, l)))
                            shp2.InsertPoint(p2, a5)
                            a5 = a5 + 1
                        Next l
                        Dim msg3 As Boolean = shapillust2.EditInsertShape(shp2, a6)
                    Next a6
                End If

                Dim tab2Backup(3, sfpb.NumShapes) As Double
                Dim tab1Backup(3, sfpb.NumShapes) As String
                Dim nbl As Long
                Dim m, p, cpt4, cpt3 As Integer
                Dim ser As String

                m = 0
                cpy = 0
                p = 0
                cpt4 = 0
                nbl = 0
                ' The body runs before the test, copying the first sfpb.NumShapes rebuilt points
                ' into tab1Backup as x, y, id.
                Do
                    tab1Backup(0, nbl) = tab1_acp(1, p)
                    tab1Backup(1, nbl) = tab1_acp(2, p)
                    tab1Backup(2, nbl) = tab1_acp(0, p)
                    p = p + 1
                    nbl = nbl + 1
                    cpt4 = cpt4 + 1
                Loop Until cpt4 = sfpb.NumShapes
                cpt3 = 0

                ' For each rebuilt point, the mean point with the same id string is found in
                ' tab1b_acp. cpt3 moves only on a match, so rows of tab2Backup line up with
                ' tab1Backup only when every id matches exactly once.
                For k2 As Integer = 0 To sfpb.NumShapes - 1
                    ser = tab1Backup(2, k2)
                    For k3 As Integer = 0 To sfpb.NumShapes - 1
                        If tab1b_acp(0, k3) = ser Then
                            tab2Backup(0, cpt3) = Double.Parse(tab1b_acp(2, k3))
                            tab2Backup(1, cpt3) = Double.Parse(tab1b_acp(3, k3))
                            tab2Backup(2, cpt3) = Double.Parse(tab1b_acp(0, k3))
                            cpt3 = cpt3 + 1
                        End If
                    Next k3
                Next k2

                cpt = nbl
                ReDim delta(cpt, 2)
                param = 1
                ' delta is the rebuilt position minus the mean position of each point; for
                ' example, rebuilt (10.8, 5) over mean (10, 4) gives (0.8, 1).
                For idx As Long = 0 To cpt - 1
                    delta(idx, 0) = Double.Parse(tab1Backup(0, idx)) - tab2Backup(0, idx)
                    delta(idx, 1) = Double.Parse(tab1Backup(1, idx)) - tab2Backup(1, idx)
                Next idx

                ' cof6 becomes the symmetric matrix of Euclidean distances between mean points.
                ' Its diagonal is zero because each point is at distance 0 from itself.
                Dim cof6(cpt, cpt) As Double
                ReDim dist2(cpt, cpt)


                For ii = 0 To cpt - 1

                    x1 = tab2Backup(0, ii)
                    y1 = tab2Backup(1, ii)
                    For col As Long = 0 To cpt - 1
                        Dim xp As Double = x1 - tab2Backup(0, col)
                        yp = y1 - tab2Backup(1, col)
                        dp = (xp * xp + yp * yp) ^ 0.5
                        cof6(ii, col) = dp
                    Next col
                Next ii
                ' Row 0 is kept in dist2 so rows 0 and 1 can be swapped below.
                For ii = 0 To cpt - 1
                    dist2(0, ii) = cof6(0, ii)
                Next ii

                'delta*dist nvx calc 
                Dim tint, cpt6 As Long
                Dim sx As Double
                memx = delta(0, 0)
                memy = delta(0, 1)
                ' Swapping rows 0 and 1, together with their delta rows, avoids the zero first
                ' pivot cof6(0, 0). For two points 5 apart the matrix [[0,5],[5,0]] becomes
                ' [[5,0],[0,5]], which gives the weights w0 = delta1 / 5 and w1 = delta0 / 5.
                For ii = 0 To cpt - 1
                    cof6(0, ii) = cof6(1, ii)
                    cof6(1, ii) = dist2(0, ii)
                Next ii
                delta(0, 0) = delta(1, 0)
                delta(1, 0) = memx
                delta(0, 1) = delta(1, 1)
                delta(1, 1) = memy

                tint = 0
                cpt6 = 0

                ' Forward elimination with no pivot search clears column cpt6 below row tint at
                ' each step. A zero pivot here gives Infinity or NaN, since Double division does
                ' not throw.
                For etape As Long = 0 To cpt - 1
                    For lig As Long = tint + 1 To cpt - 1

                        ' The same multiplier is applied to both right-hand columns, so the x and
                        ' y systems are solved together on one matrix.
                        sx = cof6(lig, cpt6) / cof6(tint, cpt6)
                        For cpt7 As Long = 0 To cpt - 1
                            cof6(lig, cpt7) = cof6(lig, cpt7) - sx * cof6(tint, cpt7)
                        Next cpt7
                        delta(lig, 0) = delta(lig, 0) - sx * delta(tint, 0)
                        delta(lig, 1) = delta(lig, 1) - sx * delta(tint, 1)
                    Next lig
                    tint = tint + 1
                    cpt6 = cpt6 + 1
                Next etape

                '
                ' Colonnes La boucle du bas remonte la colonne k
                ' de la matrice triangulaire et divise le deuxième
                ' membre par l'élément principal.

                Dim nvx(), nvy() As Double

                ReDim nvx(cpt)
                ReDim nvy(cpt)
                Dim te As Long

                te = cpt - 1

                ' Back substitution starts from the last unknown of the now upper-triangular
                ' system.
                nvx(cpt - 1) = delta(cpt - 1, 0) / cof6(cpt - 1, cpt - 1)
                nvy(cpt - 1) = delta(cpt - 1, 1) / cof6(cpt - 1, cpt - 1)

                'remontée pour trouver les autres inconnues.

                For j = cpt - 2 To 0 Step -1
                    nvx(j) = delta(j, 0)
                    nvy(j) = delta(j, 1)
                    stoc = 0
                    stocy = 0

                    ' Before row j is processed, te equals j + 1, so the sum covers the already
                    ' solved unknowns j + 1 to cpt - 1. te then drops to j, so the division uses
                    ' the diagonal element cof6(j, j).
                    For k = cpt - 1 To te Step -1
                        stoc = stoc + cof6(j, k) * nvx(k)
                        stocy = stocy + cof6(j, k) * nvy(k)

                    Next k
                    te = te - 1
                    nvx(j) = (nvx(j) - stoc) / cof6(j, te)
                    nvy(j) = (nvy(j) - stocy) / cof6(j, te)

                Next j

                ' The solved weights are scaled by paramacp before interpolation.
                For j = 0 To cpt - 1
                    nvx(j) = nvx(j) * paramacp
                    nvy(j) = nvy(j) * paramacp
                Next j
                Dim nbpmax3 As Long = 0
                Dim nbpmax As Integer
                ' QuickPoints is called only to read each grid shape's vertex count into nbpmax,
                ' keeping the largest.
                If sfscg.NumShapes > 0 Then

                    For j = 0 To sfscg.NumShapes - 1
                        sfscg.QuickPoints(j, nbpmax)
                        If nbpmax > nbpmax3 Then nbpmax3 = nbpmax
                    Next j
                End If
                ' Rows 0 to 2 hold metadata and each vertex takes two rows, so 5 vertices need
                ' indices up to 12; 2 * 5 + 5 = 15 rows leaves room.
                nbpmax3 = nbpmax3 * 2
                nbpmax3 = nbpmax3 + 5
                compteb = 0

                ReDim tab10cs(nbpmax3, sfscg.NumShapes)
                ReDim tab1ics(sfscg.NumShapes)
                If sfscg.NumShapes > 0 Then
                    For numrec3 As Integer = 0 To sfscg.NumShapes - 1
                        s = sfscg.Shape(numrec3)
                        ' The text after the last ";" of the serialized shape is the x|y|x|y|
                        ' coordinate list. Its trailing "|" yields one extra empty element, so
                        ' "1|2|3|4|" splits into 5 parts and gives (5 - 1) / 2 = 2 vertices.
                        posdeb = InStrRev(s.SerializeToString, ";")
                        ch = s.SerializeToString

                        n = Len(ch) - posdeb
                        coord = Mid(ch, posdeb + 1, n)
                        Dim nomformeb As String
                        Dim nombre As String
                        nomformeb = sfscg.CellValue(0, numrec3)

                        nombre = sfscg.CellValue(-1, numrec3)
                        tab1ics(compteb) = nombre
                        tab10cs(1, compteb) = nomformeb

                        ena = coord.Split("|")
                        Dim n3 As Double
                        n3 = ena.Length - 1
                        n3 = n3 / 2

                        ' Layout per column: row 1 is the value of field 0, row 2 the vertex
                        ' count, and rows 3 onward alternate x and y.
                        tab10cs(2, compteb) = n3
                        Dim iocs As Integer
                        iocs = 0
                        Dim n2 As Integer
                        n2 = 2 + n3 * 2
                        For p3 As Integer = 3 To n2
                            tab10cs(p3, compteb) = ena(iocs)
                            iocs = iocs + 1
                        Next p3

                        compteb = compteb + 1
                    Next numrec3
                End If

                ReDim indobcs(nbpmax3, compteb)
                ReDim interpol1cs(nbpmax3, compteb)

                Dim abc3 As Long
                abc3 = 0
                If sfscg.NumShapes > 0 Then
                    ' indobcs receives the same layout, which is the form ACP.interpol takes.
                    For i2 As Long = 0 To compteb - 1
                        indobcs(1, abc3) = tab10cs(1, i2)
                        indobcs(2, abc3) = tab10cs(2, i2)
                        For i4 As Integer = 3 To 2 + (indobcs(2, abc3) * 2)

                            indobcs(i4, abc3) = tab10cs(i4, i2)
                        Next i4
                        abc3 = abc3 + 1
                    Next i2
                End If


                If sfscg.NumShapes <= 0 Then

                Else
                    ReDim transfert(nbpmax3, abc3)
                    ' ACP.interpol receives the weights, the mean points and their count cpt. Its
                    ' result is read in the same column layout, with row 1 replaced by individu2.
                    transfert = ACP.interpol(nvx, nvy, tab2Backup, indobcs, cpt, abc3, nbpmax3, m)
                    For k4 As Long = 0 To abc3 - 1
                        interpol1cs(0, cpy) = transfert(0, k4)
                        interpol1cs(1, cpy) = individu2
                        interpol1cs(2, cpy) = transfert(2, k4)
                        For i3 As Long = 3 To 2 + Long.Parse(transfert(2, k4)) * 2
                            interpol1cs(i3, cpy) = transfert(i3, k4)
                        Next i3
                        cpy = cpy + 1
                    Next k4

                    transfert = Nothing
                End If

                tab10cs = Nothing
                tab1ics = Nothing

                ReDim SERIZcs(compteb * 1)
                ' Line colour, width and dash style for the connecting lines come from fcolorbis,
                ' fepaiss and fimage.
                If acpliaisbol = True Then
                    shapillust2.DefaultDrawingOptions.LineColor = fcolorbis
                    shapillust2.DefaultDrawingOptions.LineWidth = fepaiss
                    shapillust2.DefaultDrawingOptions.LineStipple = fimage
                    shapillust2.DefaultDrawingOptions.LineColor = fcolorbis
                    fcont = True
                    If fcont = True Then
                        shapillust2.DefaultDrawingOptions.LineVisible = True
                    Else
                        shapillust2.DefaultDrawingOptions.LineVisible = False
                    End If

                    shapillust2.DefaultDrawingOptions.LineWidth = fepaiss
                    ' fimage codes 0 to 4 select solid, dot, dash-dot-dot, dash-dot and dash;
                    ' other values keep the raw fimage assigned above.
                    If fimage = 0 Then
                        shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsSolid
                    End If
                    If fimage = 1 Then
                        shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDot
                    End If
                    If fimage = 2 Then
                        shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDotDot
                    End If
                    If fimage = 3 Then
                        shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDot
                    End If
                    If fimage = 4 Then
                        shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDash
                    End If
                End If
                ' The deformed-grid layer is recreated empty on every run, with its outline made
                ' almost fully transparent.
                sfgrillemodel.Close()
                sfgrillemodel.CreateNewWithShapeID("", ShpfileType.SHP_POLYGON)
                sfgrillemodel.DefaultDrawingOptions.LineTransparency = 254

                Dim sfmap5 As New Shapefile
                Dim position1 As Integer

                ' The interpolated grid layer on the main map is found by its file path, in either
                ' the French or the English folder name, and its fill visibility and colour are
                ' copied. The first category is used when categories exist, otherwise the default
                ' options.
                For couche As Integer = 0 To AxMap1.NumLayers - 1
                    position1 = AxMap1.get_LayerPosition(couche)
                    Dim handle3Map1 As Integer
                    handle3Map1 = AxMap1.get_LayerHandle(position1)
                    sfmap5 = AxMap1.get_Shapefile(handle3Map1)
                    If sfmap5.Filename = PathPROJET & "\Données interpolées\Grille_G_ITP.shp" Or sfmap5.Filename = PathPROJET & "\Interpolated data\Grid_G_ITP.shp" Then
                        If sfmap5.Categories.Count > 0 Then
                            If sfmap5.Categories.Item(0).DrawingOptions.FillVisible = True Then
                                sfgrillemodel.DefaultDrawingOptions.FillVisible = True
                            Else
                                sfgrillemodel.DefaultDrawingOptions.FillVisible = False
                            End If

                            sfgrillemodel.DefaultDrawingOptions.FillColor = sfmap5.Categories.Item(0).DrawingOptions.FillColor
                        Else
                            If sfmap5.DefaultDrawingOptions.FillVisible = True Then
                                sfgrillemodel.DefaultDrawingOptions.FillVisible = True
                            Else
                                sfgrillemodel.DefaultDrawingOptions.FillVisible = False
                            End If

                            sfgrillemodel.DefaultDrawingOptions.FillColor = sfmap5.DefaultDrawingOptions.FillColor
                        End If
                    End If
                Next couche


                Dim sers(cpy) As Object

                ' Each grid cell is rebuilt from exactly ten values, five x/y pairs in rows 3 to
                ' 12, as a polygon string; the vertex count in row 2 is not consulted.
                For q As Long = 0 To cpy - 1

                    sers(q) = "5;0;"
                    For kkk As Integer = 3 To 12
                        sers(q) = sers(q) & interpol1cs(kkk, q) & "|"
                    Next kkk

                Next q

                For q As Long = 0 To cpy - 1
                    Dim shpillust4 As New Shape
                    shpillust4.CreateFromString(sers(q))

                    Dim msg4 As Boolean = sfgrillemodel.EditInsertShape(shpillust4, q)

                Next q
                TestEspaceTangent2.AxMap2.AddLayer(sfgrillemodel, True)

                If acpliaisbol = True Then
                    TestEspaceTangent2.AxMap2.AddLayer(shapillust2, True)
                End If
                ' When illustrations will be drawn, the refresh is left to that later block.
                If acpillbol = False Then
                    TestEspaceTangent2.AxMap2.Update()
                    TestEspaceTangent2.AxMap2.Refresh()
                End If

                ' A second pass deforms the illustration shapes of sfsc with the same weights.
                If sfsc.NumShapes > 0 And acpillbol = True Then

                    ' The row count comes from dimtab1cs2 instead of being measured from the
                    ' shapes as above.
                    nbpmax3 = dimtab1cs2
                    compteb = 0
                    ReDim tab10cs(nbpmax3, sfsc.NumShapes)
                    ReDim tab1ics(sfsc.NumShapes)
                    For numrec As Integer = 0 To sfsc.NumShapes - 1
                        s = sfsc.Shape(numrec)
                        posdeb = InStrRev(s.SerializeToString, ";")
                        ch = s.SerializeToString

                        n = Len(ch) - posdeb
                        coord = Mid(ch, posdeb + 1, n)

                        ena = coord.Split("|")


                        Dim n3 As Double

                        n3 = ena.Length - 1
                        n3 = n3 / 2

                        tab10cs(2, compteb) = n3

                        Dim n2 As Integer
                        n2 = 2 + n3 * 2
                        ii = 0
                        For p3 As Integer = 3 To n2

                            tab10cs(p3, compteb) = ena(ii)
                            ii = ii + 1
                        Next p3

                        compteb = compteb + 1
                    Next numrec
                    ReDim indobcs(nbpmax3, compteb)
                    ReDim interpol1cs(nbpmax3, compteb)

                    abc3 = 0
                    For i2 As Long = 0 To compteb - 1

                        indobcs(2, abc3) = tab10cs(2, i2)


                        For p3 As Integer = 3 To 2 + (indobcs(2, abc3) * 2)

                            indobcs(p3, abc3) = tab10cs(p3, i2)
                        Next p3

                        abc3 = abc3 + 1
                    Next i2
                    cpy = 0
                    ReDim transfert(nbpmax3, abc3)
                    ' The same weights and mean points are reused; only the last argument differs,
                    ' "0" instead of m.
                    transfert = ACP.interpol(nvx, nvy, tab2Backup, indobcs, cpt, abc3, nbpmax3, "0")
                    For i2 As Long = 0 To abc3 - 1

                        interpol1cs(2, cpy) = transfert(2, i2)


                        For i3 As Long = 3 To 2 + Long.Parse(transfert(2, i2)) * 2
                            interpol1cs(i3, cpy) = transfert(i3, i2)
                        Next i3

                        cpy = cpy + 1
                    Next i2
                    transfert = Nothing
                    Dim sers3(cpy) As Object
                    ' Assigning a new Shapefile leaves the connecting-line object already added to
                    ' AxMap2 untouched, and the illustrations go into a separate object.
                    If acpliaisbol = True Then shapillust2 = New Shapefile
                    shapillust2.Close()
                    For q As Long = 0 To cpy - 1
                        ' The serialized prefix follows the source type: "1;" for points, "3;0;"
                        ' for polylines, "5;0;" for polygons.
                        If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POINT Then sers3(q) = "1;"
                        If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYLINE Then sers3(q) = "3;0;"
                        If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYGON Then sers3(q) = "5;0;"

                        Dim nbpR As Long
                        nbpR = interpol1cs(2, q)
                        ' Unlike the grid cells, the number of values read here follows each
                        ' shape's own vertex count in row 2.
                        For i3 As Long = 3 To 3 + (nbpR * 2) - 1

                            sers3(q) = sers3(q) & interpol1cs(i3, q) & "|"

                        Next i3
                    Next q

                    shapillust2.CreateNewWithShapeID("", sfsc.ShapefileType)
                    For q As Long = 0 To cpy - 1
                        Dim shpillust3 As New Shape
                        shpillust3.CreateFromString(sers3(q))

                        Dim msg3 As Boolean = shapillust2.EditInsertShape(shpillust3, q)

                    Next q
                    TestEspaceTangent2.AxMap2.AddLayer(shapillust2, True)
                    TestEspaceTangent2.AxMap2.Redraw()

                    TestEspaceTangent2.AxMap2.Refresh()
                End If

                ' The view is fitted to everything drawn in the model window.
                TestEspaceTangent2.AxMap2.ZoomToMaxExtents()

                Erase tab10cs
                Erase tab1ics

                Erase cof6
                Erase dist2
                Erase delta
                Erase indobcs
                Erase nvx
                Erase nvy
                Erase ena

                ' When none of the three selection layers holds any shape, the model map is
                ' emptied again.
                If CType(selshapefile, IShapefile).NumShapes = 0 And CType(selshapefile2, IShapefile).NumShapes = 0 And CType(selshapefile3, IShapefile).NumShapes = 0 Then
                    TestEspaceTangent2.AxMap2.RemoveAllLayers()
                    TestEspaceTangent2.AxMap2.Update()
                    TestEspaceTangent2.AxMap2.Refresh()
                End If
            End If

        End If
    End Sub
End Class
