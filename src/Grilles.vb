Imports System.IO
Imports MapWinGIS

''' <summary>
''' Interpolation step: builds the regular grid over the reference configuration, then warps it, its
''' cell centres and the illustrations onto each image's adjusted points with the distance-matrix
''' solve and interpol of the PCA model.
''' </summary>
Public Class Grilles

    ''' <summary>
    ''' The form is owned by Principal and centred on it. Only the captions of the form, Label1,
    ''' Label2 and Button2 follow LN; Button1 keeps its designer text.
    ''' </summary>
    Private Sub Grilles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        CenterToParent()
        If LN = "FR" Then
            Me.Text = "Grilles de déformation"
            Label1.Text = "Nombre de mailles :"
            Label2.Text = "Amplification de la déformation :"
            Button2.Text = "Annuler"
        Else
            Me.Text = "Deformation grids"
            Label1.Text = "Number of cells:"
            Label2.Text = "Deformation amplification:"
            Button2.Text = "Cancel"
        End If
    End Sub

    ''' <summary>
    ''' Hides the form instead of closing it, so both spin boxes keep their values for the next
    ''' opening.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Visible = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Cursor = Cursors.WaitCursor
        ' paramacp must be set before construire runs, because coefficients multiplies every
        ' solved weight by it. nbmaillepub only keeps the cell count in the shared variable.
        nbmaillepub = NumericUpDown1.Value
        paramacp = NumericUpDown2.Value
        ' Layers go to the legend in the order construire returns them: the grids first and the
        ' interpolated illustrations last.
        For Each chemin As String In construire(nbmaillepub, Chargement.ListBox1.Items)
            ajouter(chemin)
        Next
        axmap1coul()
        Principal.AxMap1.ZoomToMaxExtents()
        Principal.AxMap1.Redraw()
        ' Once the grids exist, the interpolation menu item is switched off and the ACP item on.
        ' The mapping item opens only when Interfacex is 3.
        Principal.InterpolationToolStripMenuItem1.Enabled = False
        Principal.ACPToolStripMenuItem.Enabled = True
        If Interfacex = 3 Then
            Principal.CartographieToolStripMenuItem.Enabled = True
        End If
        Cursor = Cursors.Default
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Writes the grids and the interpolated layers and returns the paths of those that go on the
    ''' map. n is the number of cells on the longer side; illustrations holds the source paths of
    ''' the illustrations, as Chargement.ListBox1 does.
    ''' </summary>
    Friend Function construire(n As Integer, illustrations As IList) As List(Of String)
        ' Every folder, file and field name below depends on LN, so the project's folders and
        ' attribute names on disk must match the current language setting.
        Dim dossG, dossI, fref, faj, dossIL, sufIL As String
        Dim nG, nCG, nGC, nGV, nACP, nITP, cImg, cIdImg, cMaille, cDil As String
        If LN = "FR" Then
            dossG = PathPROJET & "\Grilles\"
            dossI = PathPROJET & "\Données interpolées\"
            fref = PathPROJET & "\Références\Points_de_référence.shp"
            faj = PathPROJET & "\Images ajustées\Points_images_AJ.shp"
            dossIL = PathPROJET & "\Illustrations\"
            sufIL = "_IL.shp"
            nG = "Grille_G" : nCG = "Grille_CG" : nGC = "Grille_G_C_ITP" : nGV = "Grille_G_V_ITP" : nACP = "Grille_ACP_G" : nITP = "Grille_G_ITP"
            cImg = "Code_Image" : cIdImg = "ID_Image" : cMaille = "Maille" : cDil = "Dilatation"
        Else
            dossG = PathPROJET & "\Grids\"
            dossI = PathPROJET & "\Interpolated data\"
            fref = PathPROJET & "\References\Reference_points.shp"
            faj = PathPROJET & "\Adjusted images\Image_points_AJ.shp"
            dossIL = PathPROJET & "\Background\"
            sufIL = "_BG.shp"
            nG = "Grid_G" : nCG = "Grid_CG" : nGC = "Grid_G_C_ITP" : nGV = "Grid_G_V_ITP" : nACP = "PCA_Grid_G" : nITP = "Grid_G_ITP"
            cImg = "Image_Code" : cIdImg = "Image_ID" : cMaille = "Cell" : cDil = "Expansion"
        End If

        'Points de référence : x, y, code
        Dim sfr As New Shapefile
        ' Each reference shape contributes only its first vertex. Column i of ref holds x, y and
        ' the point code from field fieldpointIDb, and the bounds found in the loop size the grid.
        sfr.Open(fref)
        Dim nref As Long = sfr.NumShapes
        Dim ref(2, nref) As Double
        Dim xmin As Double = Double.MaxValue, ymin As Double = Double.MaxValue
        Dim xmax As Double = -Double.MaxValue, ymax As Double = -Double.MaxValue
        For i As Integer = 0 To nref - 1
            ref(0, i) = sfr.Shape(i).Point(0).x
            ref(1, i) = sfr.Shape(i).Point(0).y
            ref(2, i) = CDbl(sfr.CellValue(fieldpointIDb, i))
            xmin = Math.Min(xmin, ref(0, i)) : xmax = Math.Max(xmax, ref(0, i))
            ymin = Math.Min(ymin, ref(1, i)) : ymax = Math.Max(ymax, ref(1, i))
        Next
        sfr.Close()

        'Grille régulière : n mailles carrées sur le plus grand côté, marge de 10 %, lignes de bas en haut
        Dim L As Double = Math.Max(xmax - xmin, ymax - ymin)
        ' For a 100 by 50 bounding box and n = 10: L = 100 and taille = 12, so ncol = ceil(120 /
        ' 12) = 10 and nlig = ceil(70 / 12) = 6. The 120 by 72 grid is centred on the box and
        ' overhangs it by 10 in x and 11 in y. The tiny subtraction stops a quotient like
        ' 10.0000000001 from adding a column.
        Dim taille As Double = 1.2 * L / n
        Dim ncol As Integer = Math.Ceiling((xmax - xmin + 0.2 * L) / taille - 0.000000001)
        Dim nlig As Integer = Math.Ceiling((ymax - ymin + 0.2 * L) / taille - 0.000000001)
        Dim x0 As Double = (xmin + xmax) / 2 - ncol * taille / 2
        Dim y0 As Double = (ymin + ymax) / 2 - nlig * taille / 2
        ' The grid extent is kept in the shared _G_ACP bounds.
        xmin_G_ACP = x0 : xmax_G_ACP = x0 + ncol * taille
        ymin_G_ACP = y0 : ymax_G_ACP = y0 + nlig * taille
        Dim nmail As Long = ncol * nlig
        ' Column id of maille describes cell id: row 1 the id, row 2 the vertex count 5, and rows
        ' 3 to 12 five x,y pairs. They go up the left side, across the top and down the right side
        ' back to the start, so each ring is closed. centre holds the cell's middle point in rows
        ' 3 and 4.
        Dim maille(14, nmail) As Double
        Dim centre(6, nmail) As Double
        For r As Integer = 0 To nlig - 1
            For c As Integer = 0 To ncol - 1
                Dim id As Integer = r * ncol + c
                Dim xa As Double = x0 + c * taille, ya As Double = y0 + r * taille
                Dim xb As Double = xa + taille, yb As Double = ya + taille
                maille(1, id) = id : maille(2, id) = 5
                maille(3, id) = xa : maille(4, id) = ya
                maille(5, id) = xa : maille(6, id) = yb
                maille(7, id) = xb : maille(8, id) = yb
                maille(9, id) = xb : maille(10, id) = ya
                maille(11, id) = xa : maille(12, id) = ya
                centre(1, id) = id : centre(2, id) = 1
                centre(3, id) = xa + taille / 2 : centre(4, id) = ya + taille / 2
            Next
        Next

        ' The same grid is written as both the nG and the nACP layer, with its centres in nCG.
        ' Record j and its ID field both carry cell id j.
        Dim sfG As Shapefile = nouvelle(dossG & nG & ".shp", ShpfileType.SHP_POLYGON, {"ID"}, {FieldType.INTEGER_FIELD})
        Dim sfACP As Shapefile = nouvelle(dossG & nACP & ".shp", ShpfileType.SHP_POLYGON, {"ID"}, {FieldType.INTEGER_FIELD})
        Dim sfCG As Shapefile = nouvelle(dossG & nCG & ".shp", ShpfileType.SHP_POINT, {"ID"}, {FieldType.INTEGER_FIELD})
        For j As Integer = 0 To nmail - 1
            sfG.EditInsertShape(forme(ShpfileType.SHP_POLYGON, maille, j), j)
            sfG.EditCellValue(0, j, j)
            sfACP.EditInsertShape(forme(ShpfileType.SHP_POLYGON, maille, j), j)
            sfACP.EditCellValue(0, j, j)
            sfCG.EditInsertShape(forme(ShpfileType.SHP_POINT, centre, j), j)
            sfCG.EditCellValue(0, j, j)
        Next
        fermer(sfG) : fermer(sfACP) : fermer(sfCG)

        'Illustrations éclatées en parties simples
        Dim nbil As Integer = illustrations.Count
        Dim cheminIL(nbil), cheminITP(nbil) As String
        Dim sfIL(nbil), sfILITP(nbil) As Shapefile
        Dim matIL(nbil)(,) As Double
        Dim colIL(nbil) As Long
        For b As Integer = 0 To nbil - 1
            Dim aa As String = illustrations(b)
            ' A source ending in "\plan.shp" is read from dossIL as plan plus sufIL and written to
            ' dossI as plan_IL_ITP.shp (plan_BG_ITP.shp in English). The last four characters are
            ' always dropped as the extension.
            aa = dossIL & Strings.Right(aa, Len(aa) - InStrRev(aa, "\"))
            cheminIL(b) = Strings.Left(aa, Len(aa) - 4) & sufIL
            cheminITP(b) = dossI & Strings.Right(cheminIL(b), Len(cheminIL(b)) - InStrRev(cheminIL(b), "\"))
            cheminITP(b) = Strings.Left(cheminITP(b), Len(cheminITP(b)) - 4) & "_ITP.shp"
            Dim sfo As New Shapefile
            sfo.Open(cheminIL(b))
            ' Multi-part shapes are split into single parts, so each column of matIL holds one
            ' part's vertices in the same layout as maille and can go through interpol and forme.
            sfIL(b) = sfo.ExplodeShapes(False)
            Dim nbpmax As Integer = 0
            For s1 As Integer = 0 To sfIL(b).NumShapes - 1
                nbpmax = Math.Max(nbpmax, sfIL(b).Shape(s1).numPoints)
            Next
            ' The row count leaves room for the longest part's 2 × nbpmax coordinates from row 3
            ' on. Shorter parts leave their extra rows at 0.
            colIL(b) = nbpmax * 2 + 5
            matIL(b) = New Double(colIL(b), sfIL(b).NumShapes) {}
            For s1 As Integer = 0 To sfIL(b).NumShapes - 1
                Dim shp As Shape = sfIL(b).Shape(s1)
                matIL(b)(1, s1) = s1
                matIL(b)(2, s1) = shp.numPoints
                For p As Integer = 0 To shp.numPoints - 1
                    matIL(b)(3 + 2 * p, s1) = shp.Point(p).x
                    matIL(b)(4 + 2 * p, s1) = shp.Point(p).y
                Next
            Next
            sfILITP(b) = nouvelle(cheminITP(b), sfIL(b).ShapefileType, {"ID", cIdImg, cImg}, {FieldType.INTEGER_FIELD, FieldType.STRING_FIELD, FieldType.STRING_FIELD})
        Next

        ' These output layers are created once and shared by all images. nITPs numbers their
        ' records consecutively across images, and nILs does the same for each illustration.
        Dim sfITP As Shapefile = nouvelle(dossI & nITP & ".shp", ShpfileType.SHP_POLYGON, {"ID", cIdImg, cImg, cMaille}, {FieldType.INTEGER_FIELD, FieldType.STRING_FIELD, FieldType.STRING_FIELD, FieldType.INTEGER_FIELD})
        Dim sfGC As Shapefile = nouvelle(dossG & nGC & ".shp", ShpfileType.SHP_POINT, {"ID", cIdImg, cImg, cMaille, cDil}, {FieldType.INTEGER_FIELD, FieldType.STRING_FIELD, FieldType.STRING_FIELD, FieldType.INTEGER_FIELD, FieldType.DOUBLE_FIELD})
        Dim sfGV As Shapefile = nouvelle(dossG & nGV & ".shp", ShpfileType.SHP_POLYLINE, {"ID", cIdImg, cImg, cMaille}, {FieldType.INTEGER_FIELD, FieldType.STRING_FIELD, FieldType.STRING_FIELD, FieldType.INTEGER_FIELD})
        Dim nITPs As Integer = 0
        Dim nILs(nbil) As Integer

        'Pour chaque image : points de référence appariés par code aux points ajustés, puis interpolation
        Dim sfa As New Shapefile
        ' Adjusted points are taken in runs of equal image id in field 1, so each image's points
        ' must be consecutive; a later run of an id already seen becomes a new image. Field 2
        ' holds the point code matched against reference codes, and field 3 the image code copied
        ' to the outputs.
        sfa.Open(faj)
        Dim debut As Integer = 0
        Dim g As Integer = 0
        Do While debut < sfa.NumShapes
            Dim idimg As String = CStr(sfa.CellValue(1, debut))
            Dim codeimg As String = CStr(sfa.CellValue(3, debut))
            Dim fin As Integer = debut
            Do While fin < sfa.NumShapes AndAlso CStr(sfa.CellValue(1, fin)) = idimg
                fin += 1
            Loop
            Dim tab2Backup(3, fin - debut) As Double
            Dim delta(fin - debut, 2) As Double
            Dim cpt As Long = 0
            ' Each adjusted point pairs with every reference point of equal code, and a code with
            ' no reference adds nothing. tab2Backup gets the reference position and delta the
            ' shift from reference to adjusted position; cpt counts the pairs.
            For j As Integer = debut To fin - 1
                Dim code As Double = CDbl(sfa.CellValue(2, j))
                For r As Integer = 0 To nref - 1
                    If ref(2, r) = code Then
                        tab2Backup(0, cpt) = ref(0, r)
                        tab2Backup(1, cpt) = ref(1, r)
                        tab2Backup(2, cpt) = code
                        delta(cpt, 0) = sfa.Shape(j).Point(0).x - ref(0, r)
                        delta(cpt, 1) = sfa.Shape(j).Point(0).y - ref(1, r)
                        cpt += 1
                    End If
                Next
            Next
            Dim nvx(), nvy() As Double
            ' nvx and nvy come back with one weight per pair for the x and y shifts. The solve
            ' overwrites delta.
            coefficients(tab2Backup, delta, cpt, nvx, nvy)

            ' Grid corners and centres are warped with the same weights, and g, the run number, is
            ' passed as text. The results are read with the layout of maille and centre.
            Dim gi(,) As Double = ACP.interpol(nvx, nvy, tab2Backup, maille, cpt, nmail, 14, CStr(g))
            Dim gc(,) As Double = ACP.interpol(nvx, nvy, tab2Backup, centre, cpt, nmail, 6, CStr(g))
            For j As Integer = 0 To nmail - 1
                ' This is a shoelace sum over the four edges of the warped ring: vertex p sits at
                ' rows 3+2p and 4+2p, and the next vertex two rows further. Half its absolute
                ' value divided by taille² is the area ratio, so a cell stretched to 1.5 times its
                ' width at unchanged height gets 1.5. Abs makes ring orientation irrelevant.
                Dim aire As Double = 0
                For p As Integer = 0 To 3
                    aire += gi(3 + 2 * p, j) * gi(6 + 2 * p, j) - gi(5 + 2 * p, j) * gi(4 + 2 * p, j)
                Next
                sfITP.EditInsertShape(forme(ShpfileType.SHP_POLYGON, gi, j), nITPs)
                sfGC.EditInsertShape(forme(ShpfileType.SHP_POINT, gc, j), nITPs)
                ' The vector runs from the cell's original centre to its warped centre.
                Dim vect As New Shape
                vect.Create(ShpfileType.SHP_POLYLINE)
                Dim p0 As New MapWinGIS.Point, p1 As New MapWinGIS.Point
                p0.x = centre(3, j) : p0.y = centre(4, j)
                p1.x = gc(3, j) : p1.y = gc(4, j)
                vect.InsertPoint(p0, 0)
                vect.InsertPoint(p1, 1)
                sfGV.EditInsertShape(vect, nITPs)
                ' Fields 0 to 3 mean the same in all three layers, so one loop fills them. Field 4
                ' exists only in the centre layer.
                For Each sf As Shapefile In {sfITP, sfGC, sfGV}
                    sf.EditCellValue(0, nITPs, nITPs)
                    sf.EditCellValue(1, nITPs, idimg)
                    sf.EditCellValue(2, nITPs, codeimg)
                    sf.EditCellValue(3, nITPs, j)
                Next
                sfGC.EditCellValue(4, nITPs, Math.Abs(aire / 2) / (taille * taille))
                nITPs += 1
            Next

            For b As Integer = 0 To nbil - 1
                Dim nb As Long = sfIL(b).NumShapes
                ' An illustration with no parts is skipped, so its output layer gets nothing for
                ' this image.
                If nb > 0 Then
                    Dim gl(,) As Double = ACP.interpol(nvx, nvy, tab2Backup, matIL(b), cpt, nb, colIL(b), CStr(g))
                    For s1 As Integer = 0 To nb - 1
                        ' Each warped part keeps the illustration's geometry type.
                        sfILITP(b).EditInsertShape(forme(sfIL(b).ShapefileType, gl, s1), nILs(b))
                        sfILITP(b).EditCellValue(0, nILs(b), nILs(b))
                        sfILITP(b).EditCellValue(1, nILs(b), idimg)
                        sfILITP(b).EditCellValue(2, nILs(b), codeimg)
                        nILs(b) += 1
                    Next
                End If
            Next
            debut = fin
            g += 1
        Loop
        sfa.Close()
        ' Closing saves the edits. The exploded sfIL copies are closed only after every image has
        ' used them.
        fermer(sfITP) : fermer(sfGC) : fermer(sfGV)
        For b As Integer = 0 To nbil - 1
            fermer(sfILITP(b))
            sfIL(b).Close()
        Next

        Dim couches As New List(Of String) From {dossG & nG & ".shp", dossG & nCG & ".shp", dossI & nITP & ".shp", dossG & nGV & ".shp", dossG & nGC & ".shp"}
        ' The path arrays have one slot more than nbil, so Take keeps only the filled paths.
        couches.AddRange(cheminITP.Take(nbil))
        Return couches
    End Function

    ' Same solve as the PCA model (Principal.PcaModel.vb): distance matrix of the reference points, rows 0
    ' and 1 swapped, elimination without pivoting, back substitution, weights times paramacp.
    Private Sub coefficients(tab2Backup(,) As Double, delta(,) As Double, cpt As Long, ByRef nvx() As Double, ByRef nvy() As Double)
        ' The solve finds weights w with cof6·w equal to the x shifts, and separately to the y
        ' shifts, over the cpt paired reference points.
        Dim cof6(cpt, cpt) As Double
        Dim dist2(cpt, cpt) As Double
        Dim memx, memy, sx, stoc, stocy As Double
        For ii As Long = 0 To cpt - 1
            For col As Long = 0 To cpt - 1
                Dim xp As Double = tab2Backup(0, ii) - tab2Backup(0, col)
                Dim yp As Double = tab2Backup(1, ii) - tab2Backup(1, col)
                cof6(ii, col) = (xp * xp + yp * yp) ^ 0.5
            Next
        Next
        For ii As Long = 0 To cpt - 1
            dist2(0, ii) = cof6(0, ii)
        Next
        ' cof6(0,0) is the distance of point 0 to itself, which is zero. Swapping rows 0 and 1,
        ' with their delta rows, puts a nonzero first pivot in place. The swapped row 1 then
        ' starts with 0, so the first step leaves it unchanged and its pivot is the distance
        ' between points 0 and 1. This needs at least two pairs at distinct positions.
        memx = delta(0, 0)
        memy = delta(0, 1)
        For ii As Long = 0 To cpt - 1
            cof6(0, ii) = cof6(1, ii)
            cof6(1, ii) = dist2(0, ii)
        Next
        delta(0, 0) = delta(1, 0)
        delta(1, 0) = memx
        delta(0, 1) = delta(1, 1)
        delta(1, 1) = memy
        Dim tint As Long = 0, cpt6 As Long = 0
        ' Step k pivots on row tint and column cpt6, both equal to k, and clears that column below
        ' the pivot. The same row operations are applied to both delta columns.
        For etape As Long = 0 To cpt - 1
            For lig As Long = tint + 1 To cpt - 1
                sx = cof6(lig, cpt6) / cof6(tint, cpt6)
                For cpt7 As Long = 0 To cpt - 1
                    cof6(lig, cpt7) = cof6(lig, cpt7) - sx * cof6(tint, cpt7)
                Next
                delta(lig, 0) = delta(lig, 0) - sx * delta(tint, 0)
                delta(lig, 1) = delta(lig, 1) - sx * delta(tint, 1)
            Next
            tint = tint + 1
            cpt6 = cpt6 + 1
        Next
        ReDim nvx(cpt)
        ReDim nvy(cpt)
        ' te follows the diagonal as j goes down, so the sum covers the already solved weights k >
        ' j and the division is by cof6(j, j).
        Dim te As Long = cpt - 1
        nvx(cpt - 1) = delta(cpt - 1, 0) / cof6(cpt - 1, cpt - 1)
        nvy(cpt - 1) = delta(cpt - 1, 1) / cof6(cpt - 1, cpt - 1)
        For j As Long = cpt - 2 To 0 Step -1
            nvx(j) = delta(j, 0)
            nvy(j) = delta(j, 1)
            stoc = 0
            stocy = 0
            For k As Long = cpt - 1 To te Step -1
                stoc = stoc + cof6(j, k) * nvx(k)
                stocy = stocy + cof6(j, k) * nvy(k)
            Next
            te = te - 1
            nvx(j) = (nvx(j) - stoc) / cof6(j, te)
            nvy(j) = (nvy(j) - stocy) / cof6(j, te)
        Next
        ' Scaling the weights scales the fitted shifts by the same factor: with paramacp = 2, a
        ' weight of 0.3 becomes 0.6.
        For j As Long = 0 To cpt - 1
            nvx(j) = nvx(j) * paramacp
            nvy(j) = nvy(j) * paramacp
        Next
    End Sub

    ' Shape from column j of a coordinate table: row 2 the point count, rows 3 onward x and y.
    Private Function forme(type As ShpfileType, m(,) As Double, j As Long) As Shape
        ' Points are inserted at positions 0, 1, 2 in table order, so polygon tables must repeat
        ' their first vertex as the last, as maille does.
        Dim shp As New Shape
        shp.Create(type)
        For p As Integer = 0 To CInt(m(2, j)) - 1
            Dim pt As New MapWinGIS.Point
            pt.x = m(3 + 2 * p, j)
            pt.y = m(4 + 2 * p, j)
            Dim k As Integer = p
            shp.InsertPoint(pt, k)
        Next
        Return shp
    End Function

    Private Function nouvelle(chemin As String, type As ShpfileType, champs() As String, types() As FieldType) As Shapefile
        ' The last four characters are taken as ".shp". Old files with the same base and any of
        ' these six extensions are deleted first, so no stale sidecar such as an old .prj stays
        ' beside the new layer.
        Dim base As String = Strings.Left(chemin, Len(chemin) - 4)
        For Each ext As String In {".shp", ".dbf", ".shx", ".mwd", ".mwx", ".prj"}
            If File.Exists(base & ext) Then
                File.Delete(base & ext)
            End If
        Next
        Dim sf As New Shapefile
        sf.CreateNewWithShapeID(chemin, type)
        ' The layer is returned in edit mode with its fields inserted in the given order, so field
        ' index i holds champs(i). Callers must finish it with fermer.
        sf.StartEditingShapes()
        sf.StartEditingTable()
        For i As Integer = 0 To champs.Length - 1
            Dim f As New Field
            f.Name = champs(i)
            f.Type = types(i)
            sf.EditInsertField(f, i)
        Next
        Return sf
    End Function

    Private Sub fermer(sf As Shapefile)
        ' StopEditingShapes(True) saves the edits to disk before the layer is closed.
        sf.StopEditingTable()
        sf.StopEditingShapes(True)
        sf.Close()
    End Sub

    Private Sub ajouter(chemin As String)
        Dim sf As New Shapefile
        ' Legend1 is pointed at the main map before adding, so the layer lands on AxMap1. Its
        ' legend name is the file name followed by "(0/" and the shape count.
        Contrôle.Legend1.Map = Principal.AxMap1.GetOcx
        sf.Open(chemin)
        Dim h As Integer = Contrôle.Legend1.Layers.Add(sf, True, 2)
        Contrôle.Legend1.Map.LayerName(h) = Path.GetFileNameWithoutExtension(sf.Filename) & " (0/" & sf.NumShapes.ToString() & ")"
        Contrôle.Legend1.Refresh()
    End Sub

End Class
