' Superimposes homologous points digitised on several images by least-squares similarity fits, and
' writes the results as shapefiles, a tab-separated report and grid rows. The load and CheckBox1
' handlers only preset options according to the mode chosen in Chargement. Button1_Click runs
' everything in order: optional per-image centring of sfp, then either an iterative consensus fit
' (Chargement.RadioButton3) or one fit onto the reference layer sfpb (Chargement.RadioButton1),
' then adjusted points, displacement vectors, link shapes and optional tangent-space projections.
' Later stages read shared tables (tab10_acp, tab1I_acp) that earlier stages fill and reorder.
' Each image's points must be contiguous in sfp, and invalid input ends the application.
Imports System.IO
Imports System.Text
Imports MapWinGIS

Public Class Ajustement

    ''' <summary>
    ''' Captions are set from LN, then the controls take one of three layouts. Consensus mode
    ''' (Chargement.RadioButton3) enables the threshold and the iteration limit. Otherwise, without
    ''' Chargement.CheckBox2, superimposition is locked to full and projection to off. With it,
    ''' partial superimposition and projection are preselected while the consensus controls stay
    ''' disabled. CheckBox1_CheckedChanged reproduces these layouts when size adjustment is switched
    ''' back on, so a change to one layout has to be made in both places.
    ''' </summary>
    Private Sub Ajustement_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Owner is set before CenterToParent, so the form is centred over Principal and stays in
        ' front of it.
        Me.Owner = Principal
        CenterToParent()

        If LN = "FR" Then
            Me.Text = "Ajustement des images"
            CheckBox1.Text = "Ajuster la taille"
            GroupBox2.Text = "Superposition"
            RadioButton1.Text = "Partielle"
            RadioButton2.Text = "Totale"
            CheckBox2.Text = "Projection orthogonale sur l'espace tangent"
            GroupBox1.Text = "Calcul du consensus"
            Label5.Text = "Seuil :"
            Label3.Text = "Itérations maximum :"
            Label1.Text = "Itération :"

        Else
            Me.Text = "Adjustment of images"
            CheckBox1.Text = "Adjust the size"
            GroupBox2.Text = "Superimposition"
            RadioButton1.Text = "Partial"
            RadioButton2.Text = "Full"
            CheckBox2.Text = "Orthogonal projection onto tangent space"
            GroupBox1.Text = "Consensus calculation"
            Label5.Text = "Threshold :"
            Label3.Text = "Maximum iterations:"
            Label1.Text = "Iteration:"
        End If
        ' Size adjustment starts checked in every mode; the branches below only decide which other
        ' options are open.
        CheckBox1.Checked = True
        ' Consensus mode enables the iteration counter labels, the iteration limit and the
        ' threshold list, and preselects partial superimposition with tangent-space projection.
        If Chargement.RadioButton3.Checked = True Then
            CheckBox2.Checked = True
            RadioButton1.Checked = True
            Label1.Enabled = True
            Label3.Enabled = True
            NumericUpDown1.Enabled = True
            Label5.Enabled = True
            ComboBox1.Enabled = True
            GroupBox1.Enabled = True
            ' Index 2 selects 0.0001; Button1_Click parses the selected text as the convergence
            ' threshold.
            ComboBox1.Items.Add("0.01")
            ComboBox1.Items.Add("0.001")
            ComboBox1.Items.Add("0.0001")
            ComboBox1.Items.Add("0.00001")
            ComboBox1.SelectedIndex = 2
        Else
            ' Without Chargement.CheckBox2, superimposition and projection are locked to full and
            ' off. With it, partial superimposition and projection are preselected, but the
            ' consensus controls stay disabled because the iterative loop only runs in consensus
            ' mode.
            If Chargement.CheckBox2.Checked = False Then
                GroupBox2.Enabled = False
                CheckBox2.Checked = False
                GroupBox1.Enabled = False
                CheckBox2.Enabled = False
                RadioButton2.Checked = True
                Label1.Enabled = False
                Label3.Enabled = False
                NumericUpDown1.Enabled = False
                Label5.Enabled = False
                ComboBox1.Enabled = False
            Else
                CheckBox2.Checked = True
                RadioButton1.Checked = True
                Label1.Enabled = False
                Label3.Enabled = False
                GroupBox1.Enabled = False
                GroupBox2.Enabled = True
                Label5.Enabled = False
                ComboBox1.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs the whole adjustment in one call, in a fixed order. cd is counted first, and the
    ''' optional centring rewrites sfp before any fit reads it. The chosen fit then fills tabaj,
    ''' tabres and the report text res. The output stages read those arrays and the shared tab*_acp
    ''' tables, which the link stage sorts and the projection stage overwrites. Validation failures
    ''' show a message and call End, which closes the application instead of returning to the form.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim nbobj As Long
        Dim nbaj As Long
        Dim indexss As Integer
        Dim nba As Long
        Dim res As String
        Dim indexmin As Long

        ' Button1 stays disabled until the last lines of this handler re-enable it; any path that
        ' calls End leaves before then.
        Cursor = Cursors.WaitCursor
        Button1.Enabled = False
        cd = 0
        Dim cpt As Long = 0
        ' cd counts the leading run of shapes in sfp that share the first image identifier, by
        ' comparing each identifier with the next. Example: identifiers A, A, A, B give two equal
        ' pairs before the loop exits, so cd is 2 here and 3 after the increment below.
        For it As Integer = 0 To sfp.NumShapes - 1
            If sfp.CellValue(fieldpointID_I, cpt) <> sfp.CellValue(fieldpointID_I, cpt + 1) Then
                Exit For
            End If
            cpt = cpt + 1
            cd = cd + 1
        Next
        ' The increment adds the first point of the run, since the loop only counted equal
        ' neighbour pairs.
        cd = cd + 1

        ' Only the first image is compared with the reference count here: cd - 1 points for
        ' Interfacex 1, exactly cd for Interfacex 2 and 3 in reference mode. Later images are checked
        ' during the fit, and only against the upper bound and the minimum of three.
        If Interfacex = 1 Then
            If LN = "FR" Then
                If sfpb.NumShapes <> cd - 1 Then
                    MsgBox("Le nombre de points images homologues est différent de celui des points de référence homologues. Le programme va s'arrêter.")
                    End
                End If
            Else
                If sfpb.NumShapes <> cd - 1 Then
                    MsgBox("The number of homologous image points is different from that of homologous reference points. The program will stop.")
                    End
                End If
            End If
        End If
        If (Interfacex = 2 Or Interfacex = 3) And Chargement.RadioButton1.Checked = True Then
            If LN = "FR" Then
                If sfpb.NumShapes <> cd Then
                    MsgBox("Le nombre de points images homologues est différent de celui des points de référence homologues. Le programme va s'arrêter.")
                    End
                End If
            Else
                If sfpb.NumShapes <> cd Then
                    MsgBox("The number of homologous image points is different from that of homologous reference points. The program will stop.")
                    End
                End If
            End If
        End If

        System.Threading.Thread.Sleep(500)
        ' Arrays sized with NumShapes get NumShapes + 1 slots because VB bounds are inclusive. The
        ' spare last slot of tabid1 (and of tabidi below) is never filled. It therefore differs
        ' from every non-empty identifier and stops each per-image Do While scan after the last
        ' image.
        Dim m3(5, sfp.NumShapes) As String
        Dim tabid1(sfp.NumShapes) As String
        Dim k(5, sfp.NumShapes) As String
        ' sdftp (reference side) and sdftp2 (image side) hold the paired points of one image at a
        ' time, so they are sized from cd, the first image's point count; the reference mode
        ' redimensions them to dimmax.
        Dim sdftp(3, cd) As String
        Dim sdftp2(3, cd) As String
        Dim tabaj(2, sfp.NumShapes) As Double
        Dim tabres(3, sfp.NumShapes) As String
        Dim tabres2(3, sfp.NumShapes) As String
        Dim tabparam(5, sfp.NumShapes) As String
        Dim zar8(sfp.NumShapes) As String
        Dim nbvect As Long = 0
        Dim bareplace(cd) As String
        ' dimmax is one more than the larger point count of sfp and sfpb, so arrays sized with it
        ' can index every point of either layer, plus one spare slot.
        Dim dimmax As Long = sfp.NumShapes + 1
        Dim dimref As Long = sfpb.NumShapes + 1
        If dimref > dimmax Then
            dimmax = dimref
        End If
        ReDim tab1I2_acp(dimmax)

        'SUPERPOSITION PAR PROJECTION ORTHOGONALE

        If (Interfacex = 2 Or Interfacex = 3) And Chargement.CheckBox2.Checked = True Then
            ' Pre-step for Interfacex 2 or 3 with Chargement.CheckBox2. Each image's points are
            ' centred on their own centroid and divided by its centroid size. The new coordinates
            ' are written into sfp and saved, so the fits below read the rewritten points. With
            ' full superimposition (RadioButton2) the coordinates are written back unchanged.
            chemimg.LastIndexOf("\")
            Dim Nom0 As String
            If LN = "FR" Then
                Nom0 = "\Points_images.shp"
            Else
                Nom0 = "\Image_points.shp"
            End If

            Dim tabfor(5, sfp.NumShapes) As String
            Dim tabidi(sfp.NumShapes) As String
            l = 0
            Dim gh As Long = 0
            ' indexnom becomes the index of the column named nomimage; with several matches the
            ' last one wins, and with none it keeps the value it already had.
            For i2 As Integer = 0 To sfp.NumFields - 1
                If sfp.Field(i2).Name = nomimage Then
                    indexnom = i2
                End If
            Next
            'Lecture de la couche des images
            For h As Integer = 0 To sfp.NumShapes - 1
                s = sfp.Shape(h)
                ' The coordinates are the text after the last ';' of the serialized shape, an
                ' 'x|y|' list with one pair per vertex.
                posdeb = InStrRev(s.SerializeToString(), ";")
                ch = s.SerializeToString()
                Dim Fin As Long = Len(ch) - posdeb
                coord = Mid(ch, posdeb + 1, Fin)
                tabfor(0, l) = s.ShapeType.ToString()
                Dim id1 As String = sfp.CellValue(fieldpointID, h)
                Dim idN11 As String = sfp.CellValue(fieldpointID_I, h)
                ' In VB a String compared with Nothing is also equal when it is empty, so blank
                ' cells stop the program just as missing ones do.
                If id1 = Nothing Then
                    If LN = "FR" Then
                        MsgBox("Il manque au moins un identificateur de point image !", MsgBoxStyle.Critical)
                    Else
                        MsgBox("At least one image point identifier is missing!", MsgBoxStyle.Critical)
                    End If
                    Cursor = Cursors.Arrow
                    End
                End If
                If idN11 = Nothing Then
                    If LN = "FR" Then
                        MsgBox("Il manque au moins un identificateur d'image !", MsgBoxStyle.Critical)
                    Else
                        MsgBox("At least one image identifier is missing!", MsgBoxStyle.Critical)
                    End If
                    Cursor = Cursors.Arrow
                    End
                End If
                tabidi(l) = idN11
                tabfor(1, l) = id1

                Dim T() As String = coord.Split("|")

                ' x is the number of vertices. A point serializes as 'x|y|', which splits into
                ' three items with an empty last one, so (3 − 1) / 2 = 1 and nb_views = 4, and
                ' T(0) and T(1) land in tabfor rows 3 and 4.
                Dim x = (T.Length - 1) / 2
                tabfor(2, l) = x
                Dim nb_views = 2 + (x * 2)
                Dim c As Integer = 0

                For i As Integer = 3 To nb_views
                    tabfor(i, l) = T(c)
                    c += 1
                Next

                l = l + 1
                gh = gh + 1
            Next

            Dim iu As Long = 0
            Dim db As Long = 0

            Dim table6b(4, sfp.NumShapes) As String
            ' Walks the points one image at a time. db is the first index of the current image, iu
            ' advances while the identifier matches the one at db, and iu2 counts the image's
            ' points. The outer loop ends when iu reaches NumShapes.
            Do
                If iu = sfp.NumShapes Then
                    Exit Do
                End If
                Dim iu2 As Long = 0
                Dim ok1 As String = tabidi(db)
                Do While tabidi(iu) = ok1
                    table6b(0, iu2) = tabidi(iu)
                    table6b(1, iu2) = tabfor(1, iu)
                    table6b(2, iu2) = tabfor(3, iu)
                    table6b(3, iu2) = tabfor(4, iu)
                    iu2 = iu2 + 1
                    iu += 1
                Loop
                ' Sdx and Sdy become the image centroid, the mean x and y of its points.
                Dim Sdx = 0.0
                Dim Sdy = 0.0
                Dim BZ3 As Integer
                For BZ3 = 0 To iu2 - 1
                    Sdx += Double.Parse(table6b(2, BZ3))
                    Sdy += Double.Parse(table6b(3, BZ3))
                Next
                Sdx = Sdx / iu2
                Sdy = Sdy / iu2

                Dim dx = 0.0
                Dim dy = 0.0
                Dim D = 0.0

                For i As Long = 0 To iu2 - 1
                    dx = (Double.Parse(table6b(2, i)) - Sdx) * (Double.Parse(table6b(2, i)) - Sdx)
                    dy = (Double.Parse(table6b(3, i)) - Sdy) * (Double.Parse(table6b(3, i)) - Sdy)
                    D = D + dx + dy
                Next
                ' conso is the centroid size, the square root of the summed squared distances to
                ' the centroid. Example: points (0,0), (2,0) and (1,3) have centroid (1,1) and
                ' squared distances 2, 2 and 4, so conso = √8 ≈ 2.83.
                Dim conso = Math.Sqrt(D)

                ' With size adjustment off the divisor is 1, so partial superimposition only
                ' centres the points.
                If CheckBox1.Checked = False Then
                    ajusttaille = True
                    conso = 1
                End If

                'Ajustement de la taille des formes
                If RadioButton1.Checked = True Then
                    ' Only partial superimposition transforms the points. In the example, (0,0)
                    ' becomes ((0 − 1) / 2.83, (0 − 1) / 2.83) ≈ (−0.35, −0.35), and the group
                    ' ends with centroid (0,0) and centroid size 1.
                    For i As Long = 0 To iu2 - 1
                        Dim tx = (Double.Parse(table6b(2, i)) - Sdx) / conso
                        Dim ty = (Double.Parse(table6b(3, i)) - Sdy) / conso
                        table6b(2, i) = tx.ToString
                        table6b(3, i) = ty.ToString
                    Next
                End If

                Dim f704 = 0
                ' The transformed group is copied back into tabfor at the same positions, db
                ' through db + iu2 − 1, before db moves on to the next image.
                For i As Long = db To db + iu2 - 1
                    tabfor(3, i) = table6b(2, f704)
                    tabfor(4, i) = table6b(3, f704)
                    f704 += 1
                Next

                db = db + iu2

            Loop

            'Remplacement des coordonnées dans le shapefile

            sfp.StartEditingShapes(True)
            ' Only the first vertex of each shape is moved, which is the whole geometry of a
            ' point. db equals NumShapes here because db and iu advanced together over every
            ' group.
            For i As Long = 0 To db - 1
                Dim shpp2 As New MapWinGIS.Shape
                shpp2 = sfp.Shape(i)
                shpp2.Point(0).x = Double.Parse(tabfor(3, i))
                shpp2.Point(0).y = Double.Parse(tabfor(4, i))
            Next

            ' The edits are committed and saved. sfp is then reopened from the project's Images
            ' folder under the name in Nom0, so later reads see the saved coordinates.
            sfp.StopEditingShapes(True)
            sfp.Save()
            sfp.Close()
            sfp.Open(PathPROJET & "\Images" & Nom0)
        End If

        'SUPERPOSITION PAR AJUSTEMENT SIMILITUDE AVEC CALCUL DU CONSENSUS

        If Chargement.RadioButton3.Checked = True Then

            ' Consensus mode starts from the first image as reference and fits every image to the
            ' current reference. The fitted points are averaged into a new consensus. This repeats
            ' until the change in distance between successive consensus shapes is no larger than
            ' the threshold, or until the iteration limit is reached.
            Dim seuil As Double
            ' The invariant culture makes the dot-separated list items parse the same whatever the
            ' current culture is.
            seuil = Double.Parse(CStr(ComboBox1.SelectedItem), System.Globalization.CultureInfo.InvariantCulture)

            ' ech holds the previous pass's distance between successive consensus shapes. The
            ' first pass is compared with its starting value: 1 for full and 1.41 for partial
            ' superimposition.
            Dim ech As Double
            If RadioButton2.Checked = True Then
                ech = 1
            Else
                ech = 1.41
            End If

            ' voyant turns True once the stopping test succeeds. The loop then makes one more pass
            ' that refits all images onto the final consensus without recomputing it, and exits at
            ' the end of that pass.
            Dim voyant As Boolean = False

            l = 0

            Dim gh9999 As Long = 0

            'Séparation des points par image dans les tableaux
            For i2 As Integer = 0 To sfp.NumFields - 1
                If sfp.Field(i2).Name = nomimage Then
                    indexnom = i2
                End If
            Next
            ' This mode reads the image points without the missing-identifier checks made in the
            ' other two readings.
            For h As Integer = 0 To sfp.NumShapes - 1
                s = sfp.Shape(h)
                posdeb = InStrRev(s.SerializeToString(), ";")
                ch = s.SerializeToString()
                Dim np As Long = Len(ch) - posdeb
                coord = Mid(ch, posdeb + 1, np)
                m3(0, l) = s.ShapeType.ToString()
                Dim nppf1 As String = sfp.CellValue(fieldpointID, h)
                Dim idN12 As String = sfp.CellValue(fieldpointID_I, h)
                tabid1(l) = idN12
                ' tab1I2_acp keeps each point's image code (the nomimage column) in sfp order for
                ' the link stage.
                tab1I2_acp(l) = sfp.CellValue(indexnom, h)
                m3(1, l) = nppf1
                Dim coordsplit() As String = coord.Split("|")
                Dim o = (coordsplit.Length - 1) / 2
                m3(2, l) = o
                Dim nb_views = 2 + (o * 2)
                Dim c As Integer = 0

                For i As Integer = 3 To nb_views
                    m3(i, l) = coordsplit(c)
                    c += 1
                Next

                l = l + 1
                gh9999 = gh9999 + 1

            Next

            ' The first image's points become the starting reference k. Example with identifiers
            ' A, A, A, B: the loop copies rows 0 and 1 while neighbours match and stops at s23 = 3
            ' because B differs. The copy after the loop takes row 2, so lb = 3.
            Dim s23 = 1
            Dim zc2222 = 0

            Do While tabid1(s23) = tabid1(s23 - 1)
                k(0, zc2222) = m3(0, zc2222)
                k(1, zc2222) = m3(1, zc2222)
                k(2, zc2222) = m3(2, zc2222)
                k(3, zc2222) = Double.Parse(m3(3, zc2222))
                k(4, zc2222) = Double.Parse(m3(4, zc2222))
                s23 = s23 + 1
                zc2222 = zc2222 + 1
            Loop

            k(0, zc2222) = m3(0, zc2222)
            k(1, zc2222) = m3(1, zc2222)
            k(2, zc2222) = m3(2, zc2222)
            k(3, zc2222) = Double.Parse(m3(3, zc2222))
            k(4, zc2222) = Double.Parse(m3(4, zc2222))
            ' lb, the first image's point count, is the reference point count for the rest of this
            ' mode: every image is checked against it, and the consensus has lb points.
            lb = s23

            'Calcul du barycentre du témoin
            Dim barcx = 0.0
            Dim barcy = 0.0
            ' Centroid of the starting reference, subtracted below to centre it.
            For BZ3 As Integer = 0 To lb - 1
                barcx = barcx + Double.Parse(k(3, BZ3))
                barcy = barcy + Double.Parse(k(4, BZ3))
            Next
            barcx = barcx / lb
            barcy = barcy / lb

            Dim sdx = 0.0
            Dim sdy = 0.0
            For i As Long = 0 To lb - 1
                sdx = sdx + (Double.Parse(k(3, i)) - barcx) * (Double.Parse(k(3, i)) - barcx)
                sdy = sdy + (Double.Parse(k(4, i)) - barcy) * (Double.Parse(k(4, i)) - barcy)
            Next

            ' sconso is the reference's centroid size, computed the same way as conso in the
            ' pre-step.
            Dim sconso = Math.Sqrt(sdx + sdy)

            'Ajustement des témoins
            If CheckBox1.Checked = False Then
                sconso = 1
            End If
            For i As Long = 0 To lb - 1
                ' k is a String array, so this arithmetic relies on VB converting the text to
                ' numbers implicitly, and the centred, scaled result is stored back as text.
                k(3, i) = (k(3, i) - barcx) / sconso
                k(4, i) = (k(4, i) - barcy) / sconso
            Next

            Dim a8 As Long = 0
            Dim a9 = 0.0
            Dim a99 As Integer = 0
            ' memtest8 receives the consensus x and y for each of the lb reference points on every
            ' pass.
            Dim memtest8(2, lb) As String
            Dim a87 As Integer = 0
            Dim p4P As Long = 0

            cpiter = 0

            If LN = "FR" Then
                ' The report begins with a 13-column tab-separated header. Each pass then adds an
                ' iteration line followed by one row per image, and every line after the header
                ' becomes a grid row at the end.
                res = "ID" & Chr(9) & "code Image" & Chr(9) & "alpha1" & Chr(9) & "alpha2" & Chr(9) & "beta1" & Chr(9) & "beta2" & Chr(9) & "scale" & Chr(9) & "theta" & Chr(9) & "deltax" & Chr(9) & "deltay" & Chr(9) & "rsquare" & Chr(9) & "DI" & Chr(9) & "RMSE" & vbNewLine
            Else
                res = "ID" & Chr(9) & "image code" & Chr(9) & "alpha1" & Chr(9) & "alpha2" & Chr(9) & "beta1" & Chr(9) & "beta2" & Chr(9) & "scale" & Chr(9) & "theta" & Chr(9) & "deltax" & Chr(9) & "deltay" & Chr(9) & "rsquare" & Chr(9) & "DI" & Chr(9) & "RMSE" & vbNewLine
            End If
            ' One pass fits every image onto k, averages the fitted points into a consensus,
            ' normalises it and measures how far it moved from k. cpiter is incremented before the
            ' test, so an iteration limit of 10 allows ten passes before the final refit.
            Do
                Label2.Text = cpiter + 1
                Label2.Update()
                p4P = p4P + 1

                nbobj = sfp.NumShapes
                Dim nbptsource As Long = lb
                Dim a485 As Long = 0
                Dim a5 As Long = 0
                Dim a85 As Long = 0
                nbaj = 0
                Dim a11 As Long = 0
                nbvect = 0
                Dim a21 As Long = 0

                If LN = "FR" Then
                    res = res & "Itération : " & cpiter & vbNewLine
                Else
                    res = res & "Iteration: " & cpiter & vbNewLine
                End If
                cpiter = cpiter + 1

                'Calcul des parametres de similitude par image
                Do While a5 <> nbobj

                    ' identob2 is the identifier of the image that starts at a5. The first shape
                    ' carrying it gives indexss, whose nomimage cell becomes the image code in the
                    ' report row.
                    Dim identob2 As String = tabid1(a5)
                    tabparam(0, a11) = identob2
                    a485 = 0
                    Dim idportsr As String = identob2
                    For y As Integer = 0 To sfp.NumShapes - 1
                        If sfp.CellValue(fieldpointID_I, y) = idportsr Then
                            indexss = y
                            Exit For
                        End If
                    Next
                    Dim idrefsr As String = sfp.CellValue(indexnom, indexss)
                    ' Collects this image's points in file order and finds each one's partner in k
                    ' by equal point code, so sdftp2 (image) and sdftp (reference) stay paired by
                    ' index a485.
                    Do While tabid1(a5) = identob2
                        Dim trouve As Boolean = False
                        sdftp2(0, a485) = m3(3, a5)
                        sdftp2(1, a485) = m3(4, a5)
                        sdftp2(2, a485) = m3(1, a5)

                        For i3 As Long = 0 To nbptsource - 1
                            If k(1, i3) = m3(1, a5) Then
                                sdftp(0, a485) = k(3, i3)
                                sdftp(1, a485) = k(4, i3)
                                sdftp(2, a485) = k(1, i3)
                                trouve = True
                                Exit For
                            End If
                        Next

                        ' A point code absent from the reference stops the program, since each
                        ' image point needs a paired reference point in sdftp.
                        If trouve = False Then
                            If LN = "FR" Then
                                MsgBox("Un point image n'a pas de correspondance avec les points de référence (image " & identob2 & ") !", MsgBoxStyle.Critical)
                            Else
                                MsgBox("An image point has no correspondence with the points of the reference points (image " & identob2 & ") !", MsgBoxStyle.Critical)
                            End If
                            Cursor = Cursors.Arrow
                            End
                        End If
                        a5 = a5 + 1
                        a485 = a485 + 1
                        a85 = a85 + 1
                    Loop
                    ' Every point here matched a reference code, so more points than lb means a
                    ' code is repeated within this image. Images with fewer than three points are
                    ' rejected by the next test.
                    If a485 > nbptsource Then
                        If LN = "FR" Then
                            MsgBox("Nombre de points images supérieur au nombre de points de référence pour l'image " & identob2 & " !", MsgBoxStyle.Critical)
                        Else
                            MsgBox("Number of image points greater than the number of reference points for the image " & identob2 & " !", MsgBoxStyle.Critical)
                        End If
                        Cursor = Cursors.Arrow
                        End
                    End If
                    If a485 < 3 Then
                        If LN = "FR" Then
                            MsgBox("Le nombre de points images ne doit pas être inférieur à trois (image " & identob2 & ") !", MsgBoxStyle.Critical)
                        Else
                            MsgBox("The number of image points must not be less than three (image " & identob2 & ") !", MsgBoxStyle.Critical)
                        End If
                        Cursor = Cursors.Arrow
                        End
                    End If

                    nba = a485

                    Dim sdx1 = 0.0
                    Dim sdy1 = 0.0
                    Dim sdx2 = 0.0
                    Dim sdy2 = 0.0
                    ' Xbar1, Ybar1 is the image centroid and Xbar2, Ybar2 the centroid of the
                    ' paired reference points.
                    For i2 As Long = 0 To nba - 1 '(2) Calcul des centres de gravité
                        sdx1 = sdx1 + Double.Parse(sdftp2(0, i2))
                        sdy1 = sdy1 + Double.Parse(sdftp2(1, i2))
                        sdx2 = sdx2 + Double.Parse(sdftp(0, i2))
                        sdy2 = sdy2 + Double.Parse(sdftp(1, i2))
                    Next
                    Dim Xbar1 = sdx1 / Double.Parse(nba)
                    Dim Ybar1 = sdy1 / Double.Parse(nba)
                    Dim Xbar2 = sdx2 / Double.Parse(nba)
                    Dim Ybar2 = sdy2 / Double.Parse(nba)

                    Dim stemp1 = 0.0
                    Dim stemp2 = 0.0
                    Dim stemp3 = 0.0
                    Dim stemp4 = 0.0
                    Dim ssort3 = 0.0
                    Dim ssort4 = 0.0
                    Dim sStemp1 = 0.0
                    Dim sStemp2 = 0.0
                    Dim variation3 = 0.0
                    Dim variation4 = 0.0

                    For i2 As Long = 0 To nba - 1
                        stemp1 = stemp1 + (Double.Parse(sdftp2(0, i2)) - Xbar1) * (Double.Parse(sdftp(0, i2)) - Xbar2)
                        stemp2 = stemp2 + (Double.Parse(sdftp2(1, i2)) - Ybar1) * (Double.Parse(sdftp(1, i2)) - Ybar2)
                        stemp3 = stemp3 + (Double.Parse(sdftp2(0, i2)) - Xbar1) * (Double.Parse(sdftp(1, i2)) - Ybar2)
                        stemp4 = stemp4 + (Double.Parse(sdftp2(1, i2)) - Ybar1) * (Double.Parse(sdftp(0, i2)) - Xbar2)
                        ssort3 += Math.Pow(Double.Parse(sdftp2(0, i2)) - Xbar1, 2)
                        ssort4 += Math.Pow(Double.Parse(sdftp2(1, i2)) - Ybar1, 2)
                        sStemp1 += Math.Pow(Double.Parse(sdftp(0, i2)) - Xbar2, 2)
                        sStemp2 += Math.Pow(Double.Parse(sdftp(1, i2)) - Ybar2, 2)
                    Next

                    ' a and b are the least-squares similarity coefficients mapping the centred
                    ' image points onto the centred reference points: a = Σ(x·X + y·Y) / Σ(x² +
                    ' y²) and b = Σ(x·Y − y·X) / Σ(x² + y²), where lower case is the image and
                    ' upper case the reference. Example: image (0,0), (1,0), (0,1) against
                    ' reference (0,0), (2,0), (0,2) gives a = 2 and b = 0.
                    Dim a = (stemp1 + stemp2) / (ssort3 + ssort4)
                    Dim b = (stemp3 - stemp4) / (ssort3 + ssort4)
                    ' ech1 is the similarity's scale and theta its rotation in degrees; Atan2
                    ' keeps the correct quadrant when a is negative. In the example ech1 = 2 and
                    ' theta = 0.
                    Dim ech1 = Math.Pow(a ^ 2 + b ^ 2, 0.5)
                    a9 = a9 + ech1
                    Dim theta = 180 * Math.Atan2(b, a) / Math.PI
                    ' c and d carry the image centroid onto the reference centroid, so that c +
                    ' a·Xbar1 − b·Ybar1 = Xbar2. In the example, c = 2/3 − 2 · 1/3 + 0 = 0, and
                    ' likewise d = 0.
                    Dim c = Xbar2 - (a * Xbar1) + (b * Ybar1)
                    Dim d = Ybar2 - (b * Xbar1) - (a * Ybar1)

                    Dim variation = 0.0
                    Dim variation2 = 0.0
                    Dim variation2b = 0.0

                    ' tabparam keeps the raw fitted c, d, a and b of each image, before the
                    ' mode-specific changes below.
                    tabparam(1, a11) = c
                    tabparam(2, a11) = d
                    tabparam(3, a11) = a
                    tabparam(4, a11) = b

                    ' Partial superimposition drops the translation, so the points are only
                    ' rotated and scaled about the origin, and the report row shows 0 for alpha1
                    ' and alpha2.
                    If RadioButton1.Checked = True Then
                        c = 0
                        d = 0
                    End If
                    ' Full superimposition with size adjustment divides by 1 and keeps the fitted
                    ' scale. Every other case divides by ech1, which removes the scale and also
                    ' divides any translation by ech1. In the example, partial mode maps (1,0) to
                    ' (2,0) / 2 = (1,0). The scale column reports the divisor actually used.
                    If RadioButton2.Checked = True And CheckBox1.Checked = True Then
                        ech1 = 1
                    Else
                        ech1 = ech1
                    End If
                    For ouh As Long = 0 To nba - 1
                        ' Applies x' = (c + a·x − b·y) / ech1 and y' = (d + b·x + a·y) / ech1.
                        ' nbaj runs across all images, so tabaj and tabres hold the fitted points
                        ' in sfp order.
                        tabaj(0, nbaj) = Double.Parse(c + (a * Double.Parse(sdftp2(0, ouh))) - (b * Double.Parse(sdftp2(1, ouh)))) / ech1
                        tabaj(1, nbaj) = Double.Parse(d + (b * Double.Parse(sdftp2(0, ouh))) + (a * Double.Parse(sdftp2(1, ouh)))) / ech1

                        tabres(0, nbaj) = identob2
                        ' tabres row 0 holds the image identifier, row 1 the point code and row 2
                        ' the residual distance.
                        tabres(1, nbaj) = sdftp2(2, ouh)

                        variation3 += tabaj(0, nbaj)
                        variation4 += tabaj(1, nbaj)

                        Dim fi = Double.Parse(sdftp(0, ouh)) - tabaj(0, nbaj)
                        Dim sd = Double.Parse(sdftp(1, ouh)) - tabaj(1, nbaj)

                        ' The residual is the Euclidean distance between the reference point and
                        ' its fitted image point.
                        tabres(2, nbaj) = Math.Sqrt(fi ^ 2 + sd ^ 2)
                        ' variation accumulates the residual sum of squares. variation2 plus
                        ' variation2b is the total sum of squares of the reference points about
                        ' their centroid.
                        variation += fi ^ 2 + sd ^ 2
                        variation2 += (Double.Parse(sdftp(0, ouh)) - Xbar2) ^ 2
                        variation2b += (Double.Parse(sdftp(1, ouh)) - Ybar2) ^ 2

                        nbaj = nbaj + 1
                    Next

                    ' xbarA and xbarB are the mean fitted position minus the image centroid, that
                    ' is, how far the image's centroid moved.
                    Dim xbarA = variation3 / nba - Xbar1
                    Dim xbarB = variation4 / nba - Ybar1

                    ' rsquare = 1 − SSres / SStot and DI = SSres / SStot; Ecart_total squares a
                    ' square root, which gives SStot back. RMSE = √(SSres / n). Example: SSres
                    ' 0.02, SStot 2 and 4 points give rsquare 0.99, DI 0.01 and RMSE ≈ 0.071.
                    Dim rsquare = 1 - (variation / (variation2 + variation2b))
                    Dim RMSE0 = Math.Sqrt(variation)
                    Dim Ecart_total As Double = Math.Sqrt(variation2 + variation2b) ^ 2
                    Dim RMSE = Math.Sqrt(variation / nba)
                    Dim DI = variation / Ecart_total

                    res = res & identob2 & Chr(9) & idrefsr & Chr(9) & c & Chr(9) & d & Chr(9) & a & Chr(9) & b & Chr(9) & ech1 & Chr(9) & theta & Chr(9) & xbarA & Chr(9) & xbarB & Chr(9) & rsquare & Chr(9) & DI & Chr(9) & RMSE & vbNewLine

                    a11 = a11 + 1
                    a21 += 1
                Loop
                ' nbindiv2 is the number of images fitted in this pass; the link stage multiplies
                ' it by the line count to size its arrays.
                nbindiv2 = a21

                Dim iH2 As Integer
                ' tabres is backed up because the regrouping below blanks its point codes as it
                ' consumes them; it is restored right after.
                For d25 As Integer = 0 To sfp.NumShapes - 1
                    iH2 = 0
                    Do
                        tabres2(iH2, d25) = tabres(iH2, d25)
                        iH2 = iH2 + 1
                    Loop While iH2 <= 3
                Next

                Dim memtest6(2, sfp.NumShapes) As String
                Dim b52b2 As Long = 0

                ' Regroups the fitted points by point code into memtest6, in the order the codes
                ' first appear, taking each code's copies from all images before moving on.
                ' Example: A-P1, A-P2, B-P1, B-P2 becomes A-P1, B-P1, A-P2, B-P2. A code already
                ' blanked is never matched again.
                For d26 As Integer = 0 To sfp.NumShapes - 1
                    Dim idb As String = tabres(1, d26)
                    For jkHjk As Integer = 0 To sfp.NumShapes - 1
                        If tabres(1, jkHjk) = idb And tabres(1, jkHjk) <> "" Then
                            memtest6(0, b52b2) = tabaj(0, jkHjk)
                            memtest6(1, b52b2) = tabaj(1, jkHjk)
                            tabres(1, jkHjk) = ""
                            b52b2 = b52b2 + 1
                        End If
                    Next
                Next

                For ii4 As Integer = 0 To sfp.NumShapes - 1
                    iH2 = 0
                    Do
                        tabres(iH2, ii4) = tabres2(iH2, ii4)
                        iH2 = iH2 + 1
                    Loop While iH2 <= 3
                Next

                'Calcul du consensus
                Dim variation999 = 0.0
                Dim variation9999 = 0.0
                Dim c88 As Integer = 0
                ' T1 is the number of images when each image has lb points. With 30 points and lb
                ' = 10 it is 3, so each consensus point averages three fitted points.
                Dim T1 = sfp.NumShapes / lb
                Dim c77 As Integer = 0
                Dim nbptsmoy As Long = 0
                If voyant = False Then

                    ' The first image comes first in tabres, so the code groups follow its order,
                    ' which is also the order in which k was built. Consensus row i therefore
                    ' pairs with row i of k.
                    For aza22 As Long = 0 To lb - 1

                        variation999 = 0.0
                        variation9999 = 0.0

                        For aza As Double = c77 To c77 + T1 - 1
                            variation999 += Double.Parse(memtest6(0, aza))
                            variation9999 += Double.Parse(memtest6(1, aza))
                            nbptsmoy = nbptsmoy + 1
                        Next

                        ' Each consensus point is the mean of its T1 fitted copies; c77 then skips
                        ' to the next code group in memtest6.
                        memtest8(0, c88) = variation999 / T1
                        memtest8(1, c88) = variation9999 / T1
                        c88 = c88 + 1
                        c77 = c77 + T1
                    Next

                End If

                Dim barcx88 = 0.0
                Dim barcy88 = 0.0
                ' With size adjustment on, the consensus is divided by its centroid size so that
                ' this size becomes 1. The centroid is used only to measure the size; the points
                ' are not shifted. On the final refit pass this step is skipped, and memtest8
                ' keeps the last consensus.
                If CheckBox1.Checked = True And voyant = False Then
                    For barcx8 As Long = 0 To lb - 1
                        barcx88 = barcx88 + memtest8(0, barcx8)
                        barcy88 = barcy88 + memtest8(1, barcx8)
                    Next
                    barcx88 = barcx88 / lb
                    barcy88 = barcy88 / lb

                    Dim sd77 = 0.0
                    For i As Long = 0 To lb - 1
                        Dim sdx88 = (Double.Parse(memtest8(0, i)) - barcx88) * (Double.Parse(memtest8(0, i)) - barcx88)
                        Dim sdy88 = (Double.Parse(memtest8(1, i)) - barcy88) * (Double.Parse(memtest8(1, i)) - barcy88)
                        sd77 = sd77 + sdx88 + sdy88
                    Next

                    Dim conso99 As Double = Math.Sqrt(sd77)

                    For i As Long = 0 To lb - 1
                        memtest8(0, i) = Double.Parse(memtest8(0, i)) / conso99
                        memtest8(1, i) = Double.Parse(memtest8(1, i)) / conso99
                    Next

                End If

                Dim variation888 As Double = 0.0

                ' RMSE2 is the square root of the summed squared distances between the current
                ' reference k and the new consensus, taken point by point.
                For i7 As Long = 0 To lb - 1
                    Dim monpoint As Double = Double.Parse(k(3, i7))
                    Dim monpoint999 As Double = Double.Parse(k(4, i7))
                    Dim monpoint7 As Double = Double.Parse(memtest8(0, i7))
                    Dim monpoint99 As Double = Double.Parse(memtest8(1, i7))
                    variation888 = variation888 + (monpoint - monpoint7) * (monpoint - monpoint7) + (monpoint999 - monpoint99) * (monpoint999 - monpoint99)
                Next
                Dim RMSE2 = Math.Sqrt(variation888)
                ' The stopping test compares this distance with the previous pass's distance, not
                ' with zero. Example with threshold 0.0001: ech 1 and RMSE2 0.05 give ecart 0.95,
                ' so the loop continues with ech = 0.05. A next RMSE2 of 0.04999 gives 0.00001, so
                ' voyant is set.
                Dim ecart = Math.Abs(ech - RMSE2)

                If ecart > seuil And cpiter < NumericUpDown1.Value And voyant = False Then
                    For iis As Long = 0 To lb - 1
                        k(3, iis) = memtest8(0, iis)
                        k(4, iis) = memtest8(1, iis)
                    Next

                    For y7j As Integer = 0 To sfp.NumShapes - 1
                        ' The fitted coordinates replace the image points in m3, so the next pass
                        ' fits the already fitted points onto the new reference.
                        m3(3, y7j) = tabaj(0, y7j)
                        m3(4, y7j) = tabaj(1, y7j)
                    Next

                    a8 = a8 + 1

                    ech = RMSE2

                    a9 = 0
                    a99 = a99 + 1
                    a87 = a87 + 1
                Else
                    ' Reached on convergence or at the iteration limit. The first time, the
                    ' consensus is adopted and voyant is set, which leaves one more pass; the
                    ' second time, the loop exits.
                    If voyant = False Then

                        voyant = True

                        For iis5 As Long = 0 To lb - 1
                            k(3, iis5) = memtest8(0, iis5)
                            k(4, iis5) = memtest8(1, iis5)
                        Next

                        For y7j2 As Integer = 0 To sfp.NumShapes - 1
                            m3(3, y7j2) = tabaj(0, y7j2)
                            m3(4, y7j2) = tabaj(1, y7j2)
                        Next

                    Else
                        Exit Do
                    End If

                End If
            Loop

            ' After the loop k holds the final consensus and m3 the last fitted points. The final
            ' pass left memtest8 unchanged, so k is the same consensus the images were refitted
            ' to.
            For p1b As Long = 0 To lb - 1
                k(3, p1b) = memtest8(0, p1b)
                k(4, p1b) = memtest8(1, p1b)
            Next

            For y71 As Integer = 0 To sfp.NumShapes - 1
                m3(3, y71) = tabaj(0, y71)
                m3(4, y71) = tabaj(1, y71)
            Next

            nbvect = 0
            Dim y5 As Long = 0

            ' Builds one two-vertex polyline per fitted point, from consensus point y88 to fitted
            ' point y5. Pairing is by position, so it relies on every image listing its points in
            ' the same order as the first image; nba is the last image's point count.
            For y9 As Double = 0 To sfp.NumShapes / lb - 1
                For y88 As Long = 0 To nba - 1
                    ' '3;0;' here and '1;' below start serialized shape strings for
                    ' CreateFromString; 3 and 1 are the shapefile type codes for polyline and
                    ' point.
                    zar8(nbvect) = "3;0;" & Double.Parse(k(3, y88)) & "|" & Double.Parse(k(4, y88)) & "|" & tabaj(0, y5) & "|" & tabaj(1, y5) & "|"
                    nbvect = nbvect + 1
                    y5 = y5 + 1
                Next
            Next

            For y6 As Long = 0 To lb - 1
                bareplace(y6) = "1;" & k(3, y6) & "|" & k(4, y6) & "|"
            Next

            fieldpointIDb = 1
            If LN = "FR" Then
                outputpath = PathPROJET & "\Références\Points_de_référence"
            Else
                outputpath = PathPROJET & "\References\Reference_points"
            End If

            Dim outputshp As String = outputpath & ".shp"
            Dim outputdbf As String = outputpath & ".dbf"
            Dim outputshx As String = outputpath & ".shx"
            Dim outputmwd As String = outputpath & ".mwd"
            Dim outputmwx As String = outputpath & ".mwx"
            Dim outputprj As String = outputpath & ".prj"
            ' The reference layer is overwritten with the consensus; its component files are
            ' deleted first so that CreateNew starts from an empty file set.
            If File.Exists(outputshp) Then
                File.Delete(outputshp)
            End If
            If File.Exists(outputdbf) Then
                File.Delete(outputdbf)
            End If
            If File.Exists(outputshx) Then
                File.Delete(outputshx)
            End If
            If File.Exists(outputmwd) Then
                File.Delete(outputmwd)
            End If
            If File.Exists(outputmwx) Then
                File.Delete(outputmwx)
            End If
            If File.Exists(outputprj) Then
                File.Delete(outputprj)
            End If

            ' sfpb now holds the lb consensus points, so later uses of sfpb.NumShapes and chemref
            ' refer to the consensus layer.
            sfpb.CreateNew(outputshp, ShpfileType.SHP_POINT)
            chemref = outputshp
            sfpb.StartEditingShapes()
            sfpb.StartEditingTable()
            Dim fieldref As New Field
            If LN = "FR" Then
                fieldref.Name = "CODE_POINT"
            Else
                fieldref.Name = "POINT_CODE"
            End If

            fieldref.Type = FieldType.INTEGER_FIELD

            sfpb.EditInsertField(fieldref, 0)
            ' The new layer has its point code in column 0, so fieldpointIDb is set to 0 for later
            ' reads of sfpb.
            fieldpointIDb = 0

            For i56 As Long = 0 To lb - 1
                Dim shp1 = New MapWinGIS.Shape
                shp1.ShapeType = ShpfileType.SHP_POINT
                shp1.CreateFromString(bareplace(i56))
                sfpb.EditInsertShape(shp1, i56)

                sfpb.EditCellValue(0, i56, k(1, i56))
            Next
            sfpb.StopEditingShapes()
            sfpb.StopEditingTable()

            'Affichage du shapefile

            Dim fm4 = New MapWinGIS.Shapefile
            ' The layer is added through the legend and renamed with a ' (0/N)' suffix, where N is
            ' its shape count.
            Contrôle.Legend1.Map = Principal.AxMap1.GetOcx()
            fm4.Open(outputshp)
            Dim hand5 As Integer
            hand5 = Contrôle.Legend1.Layers.Add(fm4, True, 2)
            Contrôle.Legend1.Map.LayerName(hand5) = Path.GetFileNameWithoutExtension(fm4.Filename)
            Cursor = Cursors.WaitCursor
            Dim latext6 As String
            latext6 = Contrôle.Legend1.Map.LayerName(hand5) & " (0/" & fm4.NumShapes.ToString() & ")"
            Contrôle.Legend1.Map.LayerName(hand5) = latext6
            Contrôle.Legend1.SelectedLayer = lay
            Contrôle.Legend1.Refresh()
            ' For each reference point, tab1b_acp rows 0 to 3 hold k's code, vertex count, x and
            ' y; the projection stage reads rows 2 and 3.
            ReDim tab1b_acp(5, sfpb.NumShapes - 1)
            ReDim tab10_acp(3, dimmax)
            ReDim tab1I_acp(dimmax)
            For i As Integer = 0 To sfpb.NumShapes - 1
                For j As Integer = 0 To 3
                    tab1b_acp(j, i) = k(j + 1, i)
                Next
            Next
            For i As Integer = 0 To sfp.NumShapes - 1
                ' tab1I_acp keeps the image identifier of every point, in sfp order, for the link
                ' and projection stages.
                tab1I_acp(i) = tabid1(i)
            Next
            handleref = lay
            Principal.AxMap1.ZoomToLayer(lay)

        End If

        'SUPERPOSITION PAR AJUSTEMENT SIMILITUDE SUR LES REFERENCES

        If Chargement.RadioButton1.Checked = True Then
            ' Reference mode reads the reference layer sfpb as it is, without centring, and fits
            ' each image once onto it, so the fitted points are expressed in the reference's
            ' coordinates.
            nbvect = 0
            Cursor = Cursors.WaitCursor
            lb = 0
            ' ReDim without Preserve empties k and the shared tables before they are refilled.
            ReDim k(5, dimmax)
            ReDim tab1I_acp(dimmax)
            ReDim tab1I2_acp(dimmax)

            ReDim tab1b_acp(5, sfpb.NumShapes - 1)

            Dim chem8 = sfp.Filename

            If LN = "FR" Then
                res = "ID" & Chr(9) & "code Image" & Chr(9) & "alpha1" & Chr(9) & "alpha2" & Chr(9) & "beta1" & Chr(9) & "beta2" & Chr(9) & "scale" & Chr(9) & "theta" & Chr(9) & "deltax" & Chr(9) & "deltay" & Chr(9) & "rsquare" & Chr(9) & "DI" & Chr(9) & "RMSE" & vbNewLine
            Else
                res = "ID" & Chr(9) & "image code" & Chr(9) & "alpha1" & Chr(9) & "alpha2" & Chr(9) & "beta1" & Chr(9) & "beta2" & Chr(9) & "scale" & Chr(9) & "theta" & Chr(9) & "deltax" & Chr(9) & "deltay" & Chr(9) & "rsquare" & Chr(9) & "DI" & Chr(9) & "RMSE" & vbNewLine
            End If

            ' An empty reference layer, a missing point code or a repeated code stops the program.
            If sfpb.NumShapes = 0 Then
                If LN = "FR" Then
                    MsgBox("Pas d'objet dans le fichier des références !", MsgBoxStyle.Critical)
                Else
                    MsgBox("No object in the reference file!", MsgBoxStyle.Critical)
                End If

                Cursor = Cursors.Arrow
                End
            Else
                For h As Integer = 0 To sfpb.NumShapes - 1
                    sb = sfpb.Shape(h)
                    posdebb = InStrRev(sb.SerializeToString(), ";")
                    chb = sb.SerializeToString()
                    Dim Finb As Long = Len(chb) - posdebb
                    coordb = Mid(chb, posdebb + 1, Finb)
                    k(0, lb) = sb.ShapeType.ToString()
                    Dim idN12b As String = sfpb.CellValue(fieldpointIDb, h)
                    If idN12b = Nothing Then
                        If LN = "FR" Then
                            MsgBox("Il manque au moins un identificateur de point de référence !", MsgBoxStyle.Critical)
                        Else
                            MsgBox("At least one reference point identifier is missing!", MsgBoxStyle.Critical)
                        End If

                        Cursor = Cursors.Arrow
                        End
                    End If

                    ' Each code is compared with every later one, so duplicates are found wherever
                    ' they sit, at a cost that grows with the square of the point count.
                    For i5 As Integer = h + 1 To sfpb.NumShapes - 1

                        If CStr(sfpb.CellValue(fieldpointIDb, i5)) = idN12b Then

                            If LN = "FR" Then
                                MsgBox("Doublons dans les points de référence ( entité " & idN12b & ") !", MsgBoxStyle.Critical)
                            Else
                                MsgBox("Duplicates in reference points( entity " & idN12b & ") !", MsgBoxStyle.Critical)
                            End If

                            Cursor = Cursors.Arrow
                            End
                        End If
                    Next i5

                    k(1, lb) = idN12b
                    Dim coordsplitb() As String = coordb.Split("|")
                    ' The vertex count follows the same rule as for the image points: 'x|y|' gives
                    ' one vertex, stored in k rows 3 and 4.
                    Dim pb = (coordsplitb.Length - 1) / 2
                    k(2, lb) = pb
                    Dim cbsplit = 0

                    For ib As Integer = 3 To 2 + (pb * 2)
                        k(ib, lb) = coordsplitb(cbsplit)
                        cbsplit += 1
                    Next

                    lb = lb + 1

                Next
            End If

            ' tab1b_acp takes k rows 1 to 4 (code, count, x, y) for each reference point, as in
            ' consensus mode.
            For mb As Integer = 0 To sfpb.NumShapes - 1
                For ib As Integer = 0 To 3
                    tab1b_acp(ib, mb) = k(ib + 1, mb)
                Next
            Next

            ' nbptsource, the reference point count, is the upper bound on the number of points
            ' per image.
            Dim nbptsource As Long = sfpb.NumShapes
            ReDim m3(5, dimmax)
            ReDim tabid1(dimmax)
            l = 0
            Dim gh9999 As Long = 0
            'Lecture de la couche des images

            If sfp.NumShapes = 0 Then
                ' The image layer is read as in the pre-step, with the same identifier checks,
                ' filling m3, tabid1 and tab1I2_acp.
                If LN = "FR" Then
                    MsgBox("Aucun point dans le fichier des images !", MsgBoxStyle.Critical)
                Else
                    MsgBox("No points in the image file!", MsgBoxStyle.Critical)
                End If
                Cursor = Cursors.Arrow
                End
            Else
                For i2 As Integer = 0 To sfp.NumFields - 1
                    If sfp.Field(i2).Name = nomimage Then
                        indexnom = i2
                    End If
                Next
                For h As Integer = 0 To sfp.NumShapes - 1
                    s = sfp.Shape(h)
                    posdeb = InStrRev(s.SerializeToString(), ";")
                    ch = s.SerializeToString()
                    Dim Fin As Long = Len(ch) - posdeb
                    coord = Mid(ch, posdeb + 1, Fin)
                    m3(0, l) = s.ShapeType.ToString()
                    Dim id1 As String = sfp.CellValue(fieldpointID, h)
                    Dim idN1 As String = sfp.CellValue(fieldpointID_I, h)
                    If id1 = Nothing Then
                        If LN = "FR" Then
                            MsgBox("Il manque au moins un identificateur de point image !", MsgBoxStyle.Critical)
                        Else
                            MsgBox("At least one image point identifier is missing!", MsgBoxStyle.Critical)
                        End If
                        Cursor = Cursors.Arrow
                        End
                    End If
                    If idN1 = Nothing Then
                        If LN = "FR" Then
                            MsgBox("Il manque au moins un identificateur d'image !", MsgBoxStyle.Critical)
                        Else
                            MsgBox("At least one image identifier is missing!", MsgBoxStyle.Critical)
                        End If
                        Cursor = Cursors.Arrow
                        End
                    End If
                    tabid1(l) = idN1
                    tab1I2_acp(l) = sfp.CellValue(indexnom, h)
                    m3(1, l) = id1
                    Dim coordsplit() As String = coord.Split("|")
                    Dim x = (coordsplit.Length - 1) / 2
                    m3(2, l) = x
                    Dim nb_views = 2 + (x * 2)
                    Dim c As Integer = 0

                    For i As Integer = 3 To nb_views
                        m3(i, l) = coordsplit(c)
                        c += 1
                    Next

                    l = l + 1
                    gh9999 = gh9999 + 1
                Next

            End If

            ' tab1I_acp copies the image identifiers for the link and projection stages.
            For mb As Integer = 0 To sfp.NumShapes - 1
                tab1I_acp(mb) = tabid1(mb)
            Next

            ' nbobj is the number of image points; the loop below ends when a5 reaches it.
            nbobj = gh9999
            Dim a485 As Long = 0
            ReDim sdftp(3, dimmax)
            ReDim sdftp2(3, dimmax)
            Dim a5 As Long = 0
            ReDim tabaj(2, dimmax)
            ReDim tabres(3, dimmax)
            Dim a85 As Long = 0
            nbaj = 0
            ReDim tabparam(5, dimmax)
            Dim a11 As Long = 0
            ReDim zar8(l)
            Do

                If a5 = nbobj Then
                    Exit Do
                End If
                Dim identob1 As String = tabid1(a5)
                tabparam(0, a11) = identob1
                a485 = 0
                Dim idportsr As String = identob1
                For y As Integer = 0 To sfp.NumShapes - 1
                    If sfp.CellValue(fieldpointID_I, y) = idportsr Then
                        indexss = y
                        Exit For
                    End If
                Next
                Dim idrefsr As String = sfp.CellValue(indexnom, indexss)

                Do While tabid1(a5) = identob1
                    ' Here voyant is a local found-flag for the current point, unrelated to the
                    ' flag of the consensus loop.
                    Dim voyant As Boolean = False
                    sdftp2(0, a485) = m3(3, a5)
                    sdftp2(1, a485) = m3(4, a5)
                    sdftp2(2, a485) = m3(1, a5)

                    ' Each image point looks up its reference partner by point code, so sdftp2 and
                    ' sdftp stay paired by index.
                    For h As Long = 0 To nbptsource - 1
                        If k(1, h) = m3(1, a5) Then
                            sdftp(0, a485) = k(3, h)
                            sdftp(1, a485) = k(4, h)
                            sdftp(2, a485) = k(1, h)
                            voyant = True
                            Exit For
                        End If
                    Next

                    If voyant = False Then
                        If LN = "FR" Then
                            MsgBox("Un point image n'a pas de correspondance avec les points du référentiel (image " & identob1 & ") !", MsgBoxStyle.Critical)
                        Else
                            MsgBox("An image point has no correspondence with the reference points (image " & identob1 & ") !", MsgBoxStyle.Critical)
                        End If
                        Cursor = Cursors.Arrow
                        End
                    End If

                    a5 = a5 + 1
                    a485 = a485 + 1
                    a85 = a85 + 1

                Loop
                If a485 > nbptsource Then
                    If LN = "FR" Then
                        MsgBox("Nombre de points images supérieur au nombre de points de référence pour l'image " & identob1 & " !", MsgBoxStyle.Critical)
                    Else
                        MsgBox("Number of image points greater than the number of reference points for the image" & identob1 & " !", MsgBoxStyle.Critical)
                    End If
                    Cursor = Cursors.Arrow
                    End
                End If
                If a485 < 3 Then
                    If LN = "FR" Then
                        MsgBox("Le nombre de points images ne doit pas être inférieur à trois (image " & identob1 & ") !", MsgBoxStyle.Critical)
                    Else
                        MsgBox("The number of image points must not be less than three (image " & identob1 & ") !", MsgBoxStyle.Critical)
                    End If

                    Cursor = Cursors.Arrow
                    End
                End If
                nba = a485

                Dim Stempbis5 = 0.0
                Dim Stempbis6 = 0.0
                Dim Stempbis7 = 0.0
                Dim Stempbis8 = 0.0

                For i2 As Long = 0 To nba - 1 '(2) Calcul des centres de gravité
                    Stempbis5 = Stempbis5 + Double.Parse(sdftp2(0, i2))
                    Stempbis6 = Stempbis6 + Double.Parse(sdftp2(1, i2))
                    Stempbis7 = Stempbis7 + Double.Parse(sdftp(0, i2))
                    Stempbis8 = Stempbis8 + Double.Parse(sdftp(1, i2))
                Next
                Dim Xbar1 = Stempbis5 / Double.Parse(nba)
                Dim Ybar1 = Stempbis6 / Double.Parse(nba)
                Dim Xbar2 = Stempbis7 / Double.Parse(nba)
                Dim Ybar2 = Stempbis8 / Double.Parse(nba)

                Dim Stempbis = 0.0
                Dim Stempbis2 = 0.0
                Dim Stempbis3 = 0.0
                Dim Stempbis4 = 0.0
                Dim SSortbis3 = 0.0
                Dim SSortbis4 = 0.0
                Dim psortbis1 = 0.0
                Dim psortbis2 = 0.0
                Dim psortbisV1 = 0.0
                Dim psortbisV2 = 0.0

                For i2 As Long = 0 To nba - 1
                    Stempbis = Stempbis + (Double.Parse(sdftp2(0, i2)) - Xbar1) * (Double.Parse(sdftp(0, i2)) - Xbar2)
                    Stempbis2 = Stempbis2 + (Double.Parse(sdftp2(1, i2)) - Ybar1) * (Double.Parse(sdftp(1, i2)) - Ybar2)
                    Stempbis3 = Stempbis3 + (Double.Parse(sdftp2(0, i2)) - Xbar1) * (Double.Parse(sdftp(1, i2)) - Ybar2)
                    Stempbis4 = Stempbis4 + (Double.Parse(sdftp2(1, i2)) - Ybar1) * (Double.Parse(sdftp(0, i2)) - Xbar2)
                    SSortbis3 += Math.Pow(Double.Parse(sdftp2(0, i2)) - Xbar1, 2)
                    SSortbis4 += Math.Pow(Double.Parse(sdftp2(1, i2)) - Ybar1, 2)

                    psortbis1 += Math.Pow(Double.Parse(sdftp(0, i2)) - Xbar2, 2)
                    psortbis2 += Math.Pow(Double.Parse(sdftp(1, i2)) - Ybar2, 2)
                Next

                ' Same least-squares similarity as in consensus mode: a and b come from the
                ' centred cross-products, and c and d carry the image centroid onto the reference
                ' centroid.
                Dim a = (Stempbis + Stempbis2) / (SSortbis3 + SSortbis4)
                Dim b = (Stempbis3 - Stempbis4) / (SSortbis3 + SSortbis4)
                Dim ech1 = Math.Pow(a ^ 2 + b ^ 2, 0.5)
                Dim theta = 180 * Math.Atan2(b, a) / Math.PI
                Dim c = Xbar2 - (a * Xbar1) + (b * Ybar1)
                Dim d = Ybar2 - (b * Xbar1) - (a * Ybar1)

                Dim Aafin = 0.0
                Dim Abfin = 0.0
                Dim Abfin2 = 0.0

                tabparam(1, a11) = c
                tabparam(2, a11) = d
                tabparam(3, a11) = a
                tabparam(4, a11) = b

                For i As Long = 0 To nba - 1
                    ' Interfacex 1 always keeps the fitted scale. Interfacex 2 and 3 keep it when size
                    ' adjustment is on and either Chargement.CheckBox2 is unchecked or full
                    ' superimposition is chosen. In every other case the result is divided by the
                    ' scale. Unlike the consensus mode, the translation is kept in all cases.
                    If Interfacex = 1 Or ((Interfacex = 2 Or Interfacex = 3) And Chargement.CheckBox2.Checked = False And CheckBox1.Checked = True) Or
                    ((Interfacex = 2 Or Interfacex = 3) And Chargement.CheckBox2.Checked = True And RadioButton2.Checked = True And CheckBox1.Checked = True) Then
                        tabaj(0, nbaj) = Double.Parse(c + (a * Double.Parse(sdftp2(0, i))) - (b * Double.Parse(sdftp2(1, i)))) / 1
                        tabaj(1, nbaj) = Double.Parse(d + (b * Double.Parse(sdftp2(0, i))) + (a * Double.Parse(sdftp2(1, i)))) / 1
                    Else
                        tabaj(0, nbaj) = Double.Parse(c + (a * Double.Parse(sdftp2(0, i))) - (b * Double.Parse(sdftp2(1, i)))) / ech1
                        tabaj(1, nbaj) = Double.Parse(d + (b * Double.Parse(sdftp2(0, i))) + (a * Double.Parse(sdftp2(1, i)))) / ech1
                    End If

                    tabres(0, nbaj) = identob1
                    tabres(1, nbaj) = sdftp2(2, i)

                    psortbisV1 += tabaj(0, nbaj)
                    psortbisV2 += tabaj(1, nbaj)

                    ' Displacement vectors in this mode run from the reference point matched by
                    ' code to the fitted point, so they do not depend on point order.
                    zar8(nbvect) = "3;0;" & Double.Parse(sdftp(0, i)) & "|" & Double.Parse(sdftp(1, i)) & "|" & tabaj(0, nbaj) & "|" & tabaj(1, nbaj) & "|"
                    nbvect = nbvect + 1

                    Dim fi = Double.Parse(sdftp(0, i)) - tabaj(0, nbaj)
                    Dim sd = Double.Parse(sdftp(1, i)) - tabaj(1, nbaj)
                    tabres(2, nbaj) = Math.Sqrt(fi ^ 2 + sd ^ 2)

                    Aafin += fi ^ 2 + sd ^ 2
                    Abfin += (Double.Parse(sdftp(0, i)) - Xbar2) ^ 2
                    Abfin2 += (Double.Parse(sdftp(1, i)) - Ybar2) ^ 2

                    nbaj = nbaj + 1
                Next

                Dim xbarA = psortbisV1 / nba - Xbar1
                Dim xbarB = psortbisV2 / nba - Ybar1
                Dim rsquare = 1 - (Aafin / (Abfin + Abfin2))
                Dim varsquare = Math.Sqrt(Aafin)
                Dim Ecart_total As Double = Math.Sqrt(Abfin + Abfin2) ^ 2
                Dim RMSE = Math.Sqrt(Aafin / nba)
                Dim DI = Aafin / Ecart_total

                ' One report row per image; this mode writes no iteration lines.
                res = res & identob1 & Chr(9) & idrefsr & Chr(9) & c & Chr(9) & d & Chr(9) & a & Chr(9) & b & Chr(9) & ech1 & Chr(9) & theta & Chr(9) & xbarA & Chr(9) & xbarB & Chr(9) & rsquare & Chr(9) & DI & Chr(9) & RMSE & vbNewLine

                a11 = a11 + 1

            Loop

        End If

        ' tab10_acp is emptied and resized here; it is filled from the fitted points while the
        ' adjusted layer is written.
        ReDim tab10_acp(3, dimmax)
        ReDim tab10_acp_ET0(3, dimmax)
        ' dimtabtri records the size used for the sort buffer in the link stage.
        dimtabtri = dimmax

        listaj = ""

        Principal.DataGridView1.Columns.Clear()
        Dim PATH1 As String

        If LN = "FR" Then
            PATH1 = PathPROJET & "\Ajustement.txt"
        Else
            PATH1 = PathPROJET & "\Adjustment.txt"
        End If

        SaveFileDialog1.OverwritePrompt = True

        Dim Unicode44 As UnicodeEncoding = New UnicodeEncoding()
        ' The report is written in UTF-16 to Ajustement.txt or Adjustment.txt, then read back
        ' below to fill the grid.
        File.WriteAllText(PATH1, res, Unicode44)

        ' Columns are recreated only when ouverture is False; they were cleared above in either
        ' case.
        If ouverture = False Then
            Principal.DataGridView1.Columns.Add("ID", "ID")

            If LN = "FR" Then
                Principal.DataGridView1.Columns.Add("Code image", "Code image")
            Else
                Principal.DataGridView1.Columns.Add("Image code", "Image code")
            End If

            Principal.DataGridView1.Columns.Add("alpha1", "alpha1")
            Principal.DataGridView1.Columns.Add("alpha2", "alpha2")
            Principal.DataGridView1.Columns.Add("beta1", "beta1")
            Principal.DataGridView1.Columns.Add("beta2", "beta2")
            Principal.DataGridView1.Columns.Add("scale", "scale")
            Principal.DataGridView1.Columns.Add("theta", "theta")
            Principal.DataGridView1.Columns.Add("deltax", "deltax")
            Principal.DataGridView1.Columns.Add("deltay", "deltay")
            Principal.DataGridView1.Columns.Add("rsquare", "rsquare")
            Principal.DataGridView1.Columns.Add("DI", "DI")
            Principal.DataGridView1.Columns.Add("RMSE", "RMSE")
        End If
        Dim reader100 As New System.IO.StreamReader(PATH1)
        Dim spl01 As String()
        Dim nn11 As Integer = 0

        ' nn11 skips the header line. Every later line, including the iteration lines of consensus
        ' mode, is split on tabs into one grid row.
        Do While Not reader100.EndOfStream
            Dim aline1 As String = reader100.ReadLine()
            If nn11 > 0 Then
                spl01 = aline1.Split(vbTab)
                Principal.DataGridView1.Rows.Add(spl01)
            End If
            nn11 = 1
        Loop

        reader100.Close()

        ReDim bareplace(dimmax)
        ' Each fitted point becomes a '1;x|y|' point string for CreateFromString.
        For cc575 As Long = 0 To nbaj - 1
            bareplace(cc575) = "1;" & tabaj(0, cc575) & "|" & tabaj(1, cc575) & "|"
        Next

        'Création du shapefile des points ajustés

        SaveFileDialog1.Filter = Nothing
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.InitialDirectory = PathPROJET

        If LN = "FR" Then
            outputpath = PathPROJET & "\Images ajustées\Points_images"
        Else
            outputpath = PathPROJET & "\Adjusted images\Image_points"
        End If

        Dim outputpath2 As String = outputpath & "_AJ"
        Dim outputshp2 As String = outputpath & "_AJ.shp"
        Dim outputdbf2 As String = outputpath & "_AJ.dbf"
        Dim outputshx2 As String = outputpath & "_AJ.shx"
        Dim outputmwd2 As String = outputpath & "_AJ.mwd"
        Dim outputmwx2 As String = outputpath & "_AJ.mwx"
        Dim outputprj2 As String = outputpath & "_AJ.prj"

        ' sfag_P is closed before its files are deleted and recreated under the same name.
        sfag_P.Close()

        If File.Exists(outputshp2) Then
            File.Delete(outputshp2)
        End If
        If File.Exists(outputdbf2) Then
            File.Delete(outputdbf2)
        End If
        If File.Exists(outputshx2) Then
            File.Delete(outputshx2)
        End If
        If File.Exists(outputmwd2) Then
            File.Delete(outputmwd2)
        End If
        If File.Exists(outputmwx2) Then
            File.Delete(outputmwx2)
        End If
        If File.Exists(outputprj2) Then
            File.Delete(outputprj2)
        End If

        sfag_P.CreateNewWithShapeID(outputshp2, ShpfileType.SHP_POINT)
        sfag_P.StartEditingShapes()
        sfag_P.StartEditingTable()
        Dim field10 As New Field
        Dim field11 As New Field
        Dim field12 As New Field
        Dim field13 As New Field
        Dim field14 As New Field

        field14.Type = FieldType.STRING_FIELD
        If LN = "FR" Then
            field14.Name = "Code_Image"
        Else
            field14.Name = "Image_Code"
        End If

        field13.Type = FieldType.INTEGER_FIELD
        field13.Name = "ID"
        field12.Type = FieldType.STRING_FIELD
        If LN = "FR" Then
            field12.Name = "Ecart"
        Else
            field12.Name = "Gap"
        End If

        field11.Type = FieldType.STRING_FIELD
        If LN = "FR" Then
            field11.Name = "ID_Image"
        Else
            field11.Name = "Image_ID"
        End If
        field10.Type = FieldType.STRING_FIELD
        If LN = "FR" Then
            field10.Name = "Code_Point"
        Else
            field10.Name = "Point_Code"
        End If

        ' Fields are inserted at ascending indices, so the final order is ID, image identifier,
        ' point code, image code, gap.
        sfag_P.EditInsertField(field13, 0)
        sfag_P.EditInsertField(field11, 1)
        sfag_P.EditInsertField(field10, 2)
        sfag_P.EditInsertField(field14, 3)
        sfag_P.EditInsertField(field12, 4)

        Dim indexaj As Integer = 0

        For i56 As Long = 0 To nbaj - 1
            Dim shp1 = New MapWinGIS.Shape
            shp1.ShapeType = ShpfileType.SHP_POINT
            shp1.CreateFromString(bareplace(i56))
            sfag_P.EditInsertShape(shp1, indexaj)
            sfag_P.EditCellValue(0, indexaj, i56)
            sfag_P.EditCellValue(1, indexaj, tabres(0, i56))
            ' The image code is read from sfp at the same index; this lines up because tabaj was
            ' filled in sfp order. The gap is the residual distance from tabres row 2.
            sfag_P.EditCellValue(3, indexaj, sfp.CellValue(indexnom, i56))
            sfag_P.EditCellValue(2, indexaj, tabres(1, i56))
            sfag_P.EditCellValue(4, indexaj, tabres(2, i56))

            ' tab10_acp rows 0 to 3 receive the image identifier, point code, fitted x and fitted
            ' y for the link and projection stages.
            tab10_acp(0, i56) = tabres(0, i56)
            tab10_acp(1, i56) = tabres(1, i56)
            tab10_acp(2, i56) = tabaj(0, i56)
            tab10_acp(3, i56) = tabaj(1, i56)

            indexaj = indexaj + 1
        Next
        sfag_P.StopEditingTable()
        sfag_P.StopEditingShapes(True)

        ' The layer is added to the map only if it received shapes.
        If sfag_P.NumShapes > 0 Then
            Dim sfaj As New MapWinGIS.Shapefile

            'Affichage shapefile
            Contrôle.Legend1.Map = Principal.AxMap1.GetOcx
            sfaj.Open(outputshp2)
            Dim ha2 As Integer
            ha2 = Contrôle.Legend1.Layers.Add(sfaj, True, 2)
            Contrôle.Legend1.Map.LayerName(ha2) = Path.GetFileNameWithoutExtension(sfaj.Filename)
            Cursor = Cursors.WaitCursor
            Dim sext As String
            sext = Contrôle.Legend1.Map.LayerName(ha2) & " (0/" & sfaj.NumShapes.ToString() & ")"
            Contrôle.Legend1.Map.LayerName(ha2) = sext
            Contrôle.Legend1.SelectedLayer = lay
            Contrôle.Legend1.Refresh()
            Principal.AxMap1.ZoomToLayer(lay)
        End If

        Fajust = sfag_P.Filename

        ' Writes one polyline per image point from zar8, the displacement from the reference or
        ' consensus position to the fitted position. Each polyline carries its index, image
        ' identifier, point code and image code.
        If sfp.NumShapes > 0 Then
            If LN = "FR" Then
                outputpath = PathPROJET & "\Vecteurs de déplacement\" & "Déplacements"
            Else
                outputpath = PathPROJET & "\Displacement vectors\Displacements"
            End If

            Dim outputpath3 As String = outputpath & "_V"
            Dim outputshp1 As String = outputpath & "_V.shp"
            Dim outputdbf1 As String = outputpath & "_V.dbf"
            Dim outputshx1 As String = outputpath & "_V.shx"
            Dim outputmwd1 As String = outputpath & "_V.mwd"
            Dim outputmwx1 As String = outputpath & "_V.mwx"
            Dim outputprj1 As String = outputpath & "_V.prj"
            sfagal_L.Close()
            If File.Exists(outputshp1) Then
                File.Delete(outputshp1)
            End If
            If File.Exists(outputdbf1) Then
                File.Delete(outputdbf1)
            End If
            If File.Exists(outputshx1) Then
                File.Delete(outputshx1)
            End If
            If File.Exists(outputmwd1) Then
                File.Delete(outputmwd1)
            End If
            If File.Exists(outputmwx1) Then
                File.Delete(outputmwx1)
            End If
            If File.Exists(outputprj1) Then
                File.Delete(outputprj1)
            End If
            'Création du shapefile des vecteurs de déplacement
            sfagal_L.CreateNew(outputshp1, ShpfileType.SHP_POLYLINE)

            sfagal_L.StartEditingShapes()
            sfagal_L.StartEditingTable()
            Dim field4 As New Field
            Dim field41 As New Field
            Dim field51 As New Field
            Dim field511 As New Field

            field51.Type = FieldType.INTEGER_FIELD
            field51.Name = "ID"
            field41.Type = FieldType.STRING_FIELD
            If LN = "FR" Then
                field41.Name = "ID_Image"
            Else
                field41.Name = "Image_ID"
            End If
            field4.Type = FieldType.STRING_FIELD
            If LN = "FR" Then
                field4.Name = "Code_Point"
            Else
                field4.Name = "Point_Code"
            End If
            field511.Type = FieldType.STRING_FIELD
            If LN = "FR" Then
                field511.Name = "Code_Image"
            Else
                field511.Name = "Image_Code"
            End If

            sfagal_L.EditInsertField(field51, 0)
            sfagal_L.EditInsertField(field41, 1)
            sfagal_L.EditInsertField(field4, 2)
            sfagal_L.EditInsertField(field511, 3)
            Dim BC78 As Integer = 0

            ' l is the number of image points read, so one shape is written per zar8 entry.
            For j As Long = 0 To l - 1
                Dim shp = New MapWinGIS.Shape
                shp.ShapeType = ShpfileType.SHP_POLYLINE
                shp.CreateFromString(zar8(j))
                sfagal_L.EditInsertShape(shp, BC78)
                sfagal_L.EditCellValue(0, BC78, j)
                sfagal_L.EditCellValue(1, BC78, tabid1(j))
                sfagal_L.EditCellValue(2, BC78, m3(1, j))
                sfagal_L.EditCellValue(3, BC78, sfp.CellValue(indexnom, j))
                BC78 += 1
            Next
            sfagal_L.StopEditingTable()
            sfagal_L.StopEditingShapes(True)

            If sfagal_L.NumShapes > 0 Then
                Dim sfagal1 As New MapWinGIS.Shapefile

                'Affichage shapefile
                Contrôle.Legend1.Map = Principal.AxMap1.GetOcx
                sfagal1.Open(outputshp1)
                Dim ha232 As Integer
                ha232 = Contrôle.Legend1.Layers.Add(sfagal1, True, 2)
                Contrôle.Legend1.Map.LayerName(ha232) = Path.GetFileNameWithoutExtension(sfagal1.Filename)
                Cursor = Cursors.WaitCursor
                Dim sext23 As String
                sext23 = Contrôle.Legend1.Map.LayerName(ha232) & " (0/" & sfagal1.NumShapes.ToString() & ")"
                Contrôle.Legend1.Map.LayerName(ha232) = sext23
                Contrôle.Legend1.SelectedLayer = lay
                Contrôle.Legend1.Refresh()

                Cursor = Cursors.WaitCursor

            End If
        End If

        Cursor = Cursors.WaitCursor
        ' m3, k and tabid1 are released; the remaining stages use only the tab*_acp tables,
        ' bareplace, nbaj and the point counts of sfp and sfpb.
        m3 = Nothing
        k = Nothing
        tabid1 = Nothing

        Dim Sukap As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\MapMorphy 1.1"
        Cursor = Cursors.Arrow

        'Création des shapefiles de liaison

        If nbtablist3 > 0 Then
            ' For each link layer in tablist3, a text file liaisonN.txt or linkN.txt (N being the
            ' layer's index) lists a vertex count and point codes on each line. For every image,
            ' one shape per line is built from that image's adjusted points and saved as a new
            ' layer of the link layer's type.
            For bz As Integer = 0 To nbtablist3 - 1
                Dim chemliaison As String = tablist3(bz)
                sfsc.Open(tablist3(bz))
                ' Multipart shapes are exploded and the result replaces sfsc; below, only its
                ' shape type is used.
                sfexplo = sfsc.ExplodeShapes(False)
                sfsc.Close()
                sfsc = sfexplo
                Dim typesc As String = sfsc.ShapefileType
                Dim nbsc As Long = sfsc.NumShapes
                Dim lignes() As String
                If LN = "FR" Then
                    lignes = File.ReadAllLines(PathPROJET & "\liaison" & bz.ToString() & ".txt")
                Else
                    lignes = File.ReadAllLines(PathPROJET & "\link" & bz.ToString() & ".txt")
                End If
                ' nblignes, the line count, sets the rows of modela and the number of shapes built
                ' per image.
                Dim nblignes As Integer = lignes.Length
                Dim ligne As String = ""
                Dim lecteur As System.IO.StreamReader
                If LN = "FR" Then
                    lecteur = New System.IO.StreamReader(PathPROJET & "\liaison" & bz.ToString() & ".txt")
                Else
                    lecteur = New System.IO.StreamReader(PathPROJET & "\link" & bz.ToString() & ".txt")
                End If
                ' The first pass over the text file finds nbcolmax, the largest field count on any
                ' line.
                Dim nbcolmax As Long = 0
                Dim nbcol As Long = 0
                ' One slot per line per image, plus the spare slot of the inclusive bound.
                Dim nbliaisons As Long = nblignes * nbindiv2
                Dim liaisonid(1, nbliaisons) As Object
                Dim liaisonshp(nbliaisons) As Object
                Dim champs() As String
                Do While ligne IsNot Nothing
                    ligne = lecteur.ReadLine()
                    If ligne <> Nothing Then
                        For md As Integer = 0 To nblignes - 1
                            champs = ligne.Split(";")
                            nbcol = champs.Length
                            If nbcol >= nbcolmax Then
                                nbcolmax = nbcol
                            End If
                        Next
                    End If
                Loop
                lecteur.Close()
                ligne = ""
                ' Each line reads "count;code1;…;codeN", and row bounds are inclusive. The column
                ' bound nbcolmax − 1 fits the count plus N codes, with or without a trailing ";".
                ' For example, "3;A;B;C" splits into 4 fields, giving
                ' bound 3 for slots 0 to 3.
                ReDim modela(nblignes, nbcolmax - 1)
                Dim nligne As Long = 0
                Dim ncol As Long = 0
                If LN = "FR" Then
                    lecteur = New System.IO.StreamReader(PathPROJET & "\liaison" & bz.ToString() & ".txt")
                Else
                    lecteur = New System.IO.StreamReader(PathPROJET & "\link" & bz.ToString() & ".txt")
                End If
                ' The second pass stores each line's fields into its row of modela.
                Do While ligne IsNot Nothing
                    ligne = lecteur.ReadLine()
                    If ligne <> Nothing Then
                        champs = ligne.Split(";")
                        Dim nchamp As Long = 0
                        ' Field 0 gives the last column to fill, so '3;A;B;C' stores all four
                        ' fields in columns 0 to 3.
                        For ncol = 0 To champs(0)
                            modela(nligne, ncol) = champs(nchamp)
                            nchamp = nchamp + 1
                        Next
                        nligne = nligne + 1
                    End If
                Loop

                'Tri des points par image
                Dim tabtri(3, dimtabtri) As Double
                ' tabtemp holds one image block of sfpb.NumShapes points, and tabtri collects the
                ' sorted blocks one after another.
                Dim tabtemp(3, sfpb.NumShapes - 1) As Double
                Dim debut As Long = 0
                Dim ntemp As Long = 0
                Dim ntri As Long = 0
                ' A selection sort inside each image block orders the points by ascending point
                ' code, and the blocks keep their order. Example: codes 3, 1, 2 give 1 first,
                ' which is then marked, then 2, then 3.
                Do
                    ntemp = 0
                    For mg As Long = debut To debut + sfpb.NumShapes - 1
                        tabtemp(0, ntemp) = Double.Parse(tab10_acp(0, mg))
                        tabtemp(1, ntemp) = Double.Parse(tab10_acp(1, mg))
                        tabtemp(2, ntemp) = Double.Parse(tab10_acp(2, mg))
                        tabtemp(3, ntemp) = Double.Parse(tab10_acp(3, mg))
                        ntemp = ntemp + 1
                    Next
                    For mi As Integer = 0 To sfpb.NumShapes - 1
                        ' valmin starts above any expected code. A chosen entry is marked with
                        ' 1.0E+16, which exceeds that start, so it is never chosen again. On ties,
                        ' '<=' picks the last equal entry. Image identifiers and point codes must
                        ' both parse as numbers here.
                        Dim valmin As Long = 999999999999999
                        For ml As Integer = 0 To sfpb.NumShapes - 1
                            If tabtemp(1, ml) <= valmin Then
                                valmin = tabtemp(1, ml)
                                indexmin = ml
                            End If
                        Next
                        tabtri(0, ntri) = tabtemp(0, indexmin)
                        tabtri(1, ntri) = tabtemp(1, indexmin)
                        tabtri(2, ntri) = tabtemp(2, indexmin)
                        tabtri(3, ntri) = tabtemp(3, indexmin)
                        ntri = ntri + 1
                        tabtemp(1, indexmin) = 1.0E+16
                    Next
                    ' The loop stops only when debut equals sfp.NumShapes exactly, so it requires
                    ' every image to hold exactly sfpb.NumShapes points.
                    debut = debut + sfpb.NumShapes
                Loop While debut <> sfp.NumShapes

                ' The sorted rows replace tab10_acp. tab1I_acp and tab1I2_acp are not reordered;
                ' they still line up because sorting moved entries only within an image block,
                ' where their values are constant.
                For mn As Integer = 0 To sfp.NumShapes
                    tab10_acp(0, mn) = tabtri(0, mn)
                    tab10_acp(1, mn) = tabtri(1, mn)
                    tab10_acp(2, mn) = tabtri(2, mn)
                    tab10_acp(3, mn) = tabtri(3, mn)
                Next

                ' Walks tab10_acp one image at a time and collects that image's identifier, image
                ' code, point code and x, y into tabgroup.
                Dim ptr As Long = 0
                Dim nbref As Long = sfpb.NumShapes
                Dim tabgroup(4, sfpb.NumShapes) As Object
                Dim ngroup As Long = 0
                Dim nshp As Long = 0
                Do
                    ' idgroup is read before the end test; index nbobj exists because tab10_acp is
                    ' sized with dimmax.
                    Dim idgroup As String = tab10_acp(0, ptr)
                    If ptr = nbobj Then
                        Exit Do
                    End If
                    ngroup = 0
                    Do While tab10_acp(0, ptr) = idgroup
                        tabgroup(0, ngroup) = tab1I_acp(ptr)
                        tabgroup(1, ngroup) = tab1I2_acp(ptr)
                        tabgroup(2, ngroup) = tab10_acp(1, ptr)
                        tabgroup(3, ngroup) = tab10_acp(2, ptr)
                        tabgroup(4, ngroup) = tab10_acp(3, ptr)
                        ngroup = ngroup + 1
                        ptr = ptr + 1
                    Loop
                    ' For each link line, a shape string starts with the type prefix (1 point, 3
                    ' polyline, 5 polygon) and gets the x|y of each listed code found in this
                    ' image. A code absent from the image is skipped, which leaves the shape with
                    ' fewer vertices.
                    For mp As Integer = 0 To nblignes - 1
                        Dim nbsommets As Long = modela(mp, 0)
                        If sfsc.ShapefileType = ShpfileType.SHP_POINT Then
                            liaisonshp(nshp) = "1;"
                        End If
                        If sfsc.ShapefileType = ShpfileType.SHP_POLYLINE Then
                            liaisonshp(nshp) = "3;0;"
                        End If
                        If sfsc.ShapefileType = ShpfileType.SHP_POLYGON Then
                            liaisonshp(nshp) = "5;0;"
                        End If
                        For mr As Long = 1 To nbsommets
                            Dim idsommet As String = modela(mp, mr)
                            For mt As Integer = 0 To sfpb.NumShapes - 1
                                Dim idgr As String = tabgroup(2, mt)
                                If idsommet = idgr Then
                                    Dim xs As Double = Double.Parse(tabgroup(3, mt))
                                    Dim ys As Double = Double.Parse(tabgroup(4, mt))
                                    liaisonshp(nshp) = liaisonshp(nshp) & xs & "|" & ys & "|"
                                    liaisonid(0, nshp) = tabgroup(0, mt)
                                    liaisonid(1, nshp) = tabgroup(1, mt)
                                End If
                            Next
                        Next
                        nshp = nshp + 1
                    Next
                Loop

                ' nomliaison is the link file's name with its leading backslash and without a
                ' three-character extension. Example: 'C:\d\roads.shp' has its last backslash at
                ' index 4, so Right keeps 10 characters, '\roads.shp', and Remove leaves '\roads',
                ' which gives Liaisons\roads_LIA.shp.
                Dim posnom As Integer = chemliaison.LastIndexOf("\")
                Dim nomliaison As String = Strings.Right(chemliaison, Len(chemliaison) - posnom)
                nomliaison = nomliaison.Remove(Len(nomliaison) - 4)
                bz.ToString()
                If LN = "FR" Then
                    outputpath = PathPROJET & "\Liaisons" & nomliaison
                Else
                    outputpath = PathPROJET & "\Links" & nomliaison
                End If
                Dim outputpath4 As String = outputpath & "_LIA"
                Dim outputshp3 As String = outputpath & "_LIA.shp"
                Dim outputdbf3 As String = outputpath & "_LIA.dbf"
                Dim outputshx3 As String = outputpath & "_LIA.shx"
                Dim outputmwd3 As String = outputpath & "_LIA.mwd"
                Dim outputmwx3 As String = outputpath & "_LIA.mwx"
                Dim outputprj3 As String = outputpath & "_LIA.prj"
                ' Any error while deleting jumps to L0, where it is reported and the program stops.
                ' The handler is switched off at L0, so later run-time errors are not redirected.
                On Error GoTo L0
                If File.Exists(outputshp3) Then
                    File.Delete(outputshp3)
                End If
                If File.Exists(outputdbf3) Then
                    File.Delete(outputdbf3)
                End If
                If File.Exists(outputshx3) Then
                    File.Delete(outputshx3)
                End If
                If File.Exists(outputmwd3) Then
                    File.Delete(outputmwd3)
                End If
                If File.Exists(outputmwx3) Then
                    File.Delete(outputmwx3)
                End If
                If File.Exists(outputprj3) Then
                    File.Delete(outputprj3)
                End If
L0:
                ' L0 is also reached by falling through after the deletions; Err.Number is then 0,
                ' so nothing is reported.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Critical)
                    Cursor = Cursors.Arrow
                    End
                End If
                On Error GoTo 0
                Dim sfliaison As New MapWinGIS.Shapefile
                ' The output layer takes the same shape type as the link layer, which matches the
                ' prefixes used in liaisonshp.
                If sfsc.ShapefileType = ShpfileType.SHP_POLYGON Then
                    sfliaison.CreateNew(outputshp3, ShpfileType.SHP_POLYGON)
                End If
                If sfsc.ShapefileType = ShpfileType.SHP_POLYLINE Then
                    sfliaison.CreateNew(outputshp3, ShpfileType.SHP_POLYLINE)
                End If
                If sfsc.ShapefileType = ShpfileType.SHP_POINT Then
                    sfliaison.CreateNew(outputshp3, ShpfileType.SHP_POINT)
                End If
                sfliaison.StartEditingShapes()
                sfliaison.StartEditingTable()
                Dim fieldid As New Field
                Dim fieldcode As New Field
                Dim fieldimage As New Field
                fieldimage.Type = FieldType.STRING_FIELD
                If LN = "FR" Then
                    fieldimage.Name = "ID_Image"
                Else
                    fieldimage.Name = "Image_ID"
                End If
                fieldcode.Type = FieldType.STRING_FIELD
                If LN = "FR" Then
                    fieldcode.Name = "Code_Image"
                Else
                    fieldcode.Name = "Image_Code"
                End If
                fieldid.Type = FieldType.INTEGER_FIELD
                fieldid.Name = "ID"
                ' Field order: ID, image identifier, image code.
                sfliaison.EditInsertField(fieldid, 0)
                sfliaison.EditInsertField(fieldimage, 1)
                sfliaison.EditInsertField(fieldcode, 2)
                Dim indexlia As Integer = 0
                For mw As Long = 0 To nshp - 1
                    Dim shplia As New MapWinGIS.Shape
                    If sfsc.ShapefileType = ShpfileType.SHP_POLYGON Then
                        shplia.ShapeType = ShpfileType.SHP_POLYGON
                    End If
                    If sfsc.ShapefileType = ShpfileType.SHP_POLYLINE Then
                        shplia.ShapeType = ShpfileType.SHP_POLYLINE
                    End If
                    If sfsc.ShapefileType = ShpfileType.SHP_POINT Then
                        shplia.ShapeType = ShpfileType.SHP_POINT
                    End If
                    ' Each stored string becomes one shape, with its running index and the
                    ' identifier and code of the image it was built from.
                    shplia.CreateFromString(liaisonshp(mw))
                    sfliaison.EditInsertShape(shplia, indexlia)
                    sfliaison.EditCellValue(0, indexlia, mw)
                    sfliaison.EditCellValue(1, indexlia, liaisonid(0, mw))
                    sfliaison.EditCellValue(2, indexlia, liaisonid(1, mw))
                    shplia = Nothing
                    indexlia = indexlia + 1
                Next
                sfliaison.StopEditingTable()
                sfliaison.StopEditingShapes(True)
                fieldid = Nothing
                fieldcode = Nothing
                fieldimage = Nothing

                If sfliaison.NumShapes > 0 Then
                    Contrôle.Legend1.Map = Principal.AxMap1.GetOcx
                    sfliaison.Open(outputshp3)
                    Dim halia As Integer
                    halia = Contrôle.Legend1.Layers.Add(sfliaison, True, 2)
                    Contrôle.Legend1.Map.LayerName(halia) = Path.GetFileNameWithoutExtension(sfliaison.Filename)
                    Dim sextlia As String
                    sextlia = Contrôle.Legend1.Map.LayerName(halia) & " (0/" & sfliaison.NumShapes.ToString() & ")"
                    Contrôle.Legend1.Map.LayerName(halia) = sextlia
                    Contrôle.Legend1.Refresh()
                    Cursor = Cursors.WaitCursor
                End If
                If sfliaison.ShapefileType = ShpfileType.SHP_POLYGON Or sfliaison.ShapefileType = ShpfileType.SHP_POLYLINE Then
                    sfliaison.DefaultDrawingOptions.LineTransparency = 254
                End If
                sfsc.Close()
                sfexplo.Close()
                lecteur.Close()
                sfsc.Close()
                ' nshp restarts at 0, so the next link layer fills its own arrays from the first
                ' slot.
                nshp = 0
            Next
        End If

        ' tab10_acp_ET0 keeps the fitted coordinates before the tangent-space projection
        ' overwrites tab10_acp.
        For mz As Integer = 0 To sfp.NumShapes - 1
            tab10_acp_ET0(2, mz) = tab10_acp(2, mz)
            tab10_acp_ET0(3, mz) = tab10_acp(3, mz)
        Next
        ' In reference mode without Chargement.CheckBox2, projection is switched off whatever the
        ' checkbox showed.
        If Chargement.RadioButton1.Checked = True And Chargement.CheckBox2.Checked = False Then
            CheckBox2.Checked = False
        End If

        'Projection orthogonale sur l'espace tangent

        If Interfacex = 2 Or Interfacex = 3 Then
            ' Projects each image's shape vector onto the space orthogonal to the reference vector
            ' and writes the result back into tab10_acp.
            If CheckBox2.Checked = True Then
                Dim nbcoord As Long = sfpb.NumShapes * 2
                Dim nbimg As Long = sfp.NumShapes / sfpb.NumShapes
                Dim nbpts As Long = sfp.NumShapes
                Dim vectref(nbcoord) As Double
                Dim jkl3 As Long = 0
                ' vectref interleaves the reference coordinates as x1, y1, x2, y2, … from
                ' tab1b_acp rows 2 and 3.
                For jkl1 As Double = 0 To nbcoord / 2 - 1
                    vectref(jkl3) = Double.Parse(tab1b_acp(2, jkl1))
                    vectref(jkl3 + 1) = Double.Parse(tab1b_acp(3, jkl1))
                    jkl3 = jkl3 + 2
                Next

                ' Abat is the outer product v·vᵀ, and Bbat below is I − v·vᵀ. When v has length 1,
                ' Bbat is the orthogonal projector onto the hyperplane perpendicular to v.
                Dim Abat(nbcoord, nbcoord) As Double
                For z As Long = 0 To nbcoord - 1
                    For z2 As Long = 0 To nbcoord - 1
                        Abat(z, z2) = vectref(z2) * vectref(z)
                    Next
                Next

                Dim identitymatrix(nbcoord, nbcoord) As Integer
                For ygfy As Long = 0 To nbcoord - 1
                    For ygfy2 As Long = 0 To nbcoord - 1
                        If ygfy = ygfy2 Then
                            identitymatrix(ygfy, ygfy2) = 1
                        Else
                            identitymatrix(ygfy, ygfy2) = 0
                        End If
                    Next
                Next

                Dim Bbat(nbcoord, nbcoord) As Double
                For ygfy As Long = 0 To nbcoord - 1
                    For ygfy2 As Long = 0 To nbcoord - 1
                        Bbat(ygfy, ygfy2) = identitymatrix(ygfy, ygfy2) - Abat(ygfy, ygfy2)
                    Next
                Next

                Dim salut(3, nbcoord / 2) As Double

                Dim bonjour As Long = 0
                Dim bonjour2 As Long = 0

                ' Takes one image at a time by walking tab1I_acp; salut gathers its fitted x and y
                ' in the current order of tab10_acp, and array_xy then takes one point per
                ' reference point.
                Do
                    If bonjour = nbpts Then
                        Exit Do
                    End If
                    Dim tomate As Long = 0
                    Dim cobo As String = tab1I_acp(bonjour)

                    Do While tab1I_acp(bonjour) = cobo
                        salut(2, tomate) = Double.Parse(tab10_acp(2, bonjour))
                        salut(3, tomate) = Double.Parse(tab10_acp(3, bonjour))
                        tomate = tomate + 1
                        bonjour = bonjour + 1
                    Loop

                    Dim array_xy(nbcoord) As Double
                    Dim jkl4 As Long = 0

                    For jkl2 As Double = 0 To nbcoord / 2 - 1
                        array_xy(jkl4) = salut(2, jkl2)
                        array_xy(jkl4 + 1) = salut(3, jkl2)
                        jkl4 = jkl4 + 2
                    Next

                    Dim Aresultdedux(nbcoord) As Double

                    Dim Abis2 = 0.0
                    ' Multiplies the row vector array_xy by the symmetric Bbat, which gives x −
                    ' (v·x)v. Example with one point, v = (0.6, 0.8) and x = (1, 0): v·x = 0.6, so
                    ' the result is (1 − 0.36, −0.48) = (0.64, −0.48), which is perpendicular to
                    ' v.
                    For buy3 As Long = 0 To nbcoord - 1
                        Abis2 = 0.0
                        For yuh As Long = 0 To nbcoord - 1
                            Abis2 = Abis2 + array_xy(yuh) * Bbat(yuh, buy3)
                        Next
                        Aresultdedux(buy3) = Abis2
                    Next

                    Dim tombeau As Long = 0
                    Dim tf8 As Long = 0

                    ' The projected coordinates overwrite the image's own rows, starting at
                    ' bonjour2, its first index; bonjour2 then jumps to the start of the next
                    ' image.
                    For hg As Double = 0 To nbcoord / 2 - 1
                        tab10_acp(2, bonjour2) = Aresultdedux(tombeau)
                        tab10_acp(3, bonjour2) = Aresultdedux(tombeau + 1)
                        tf8 = tf8 + 1
                        tombeau = tombeau + 2
                        bonjour2 = bonjour2 + 1
                    Next
                    bonjour2 = bonjour

                Loop

            End If

            ' This layer is written whenever Interfacex is 2 or 3. With projection off, it holds the
            ' unprojected fitted points.
            ReDim bareplace(dimmax)
            ' Each row of tab10_acp becomes a point string, so this layer follows the order of
            ' tab10_acp, which the link stage may have sorted.
            For y6 As Long = 0 To nbaj - 1
                bareplace(y6) = "1;" & tab10_acp(2, y6) & "|" & tab10_acp(3, y6) & "|"
            Next

            SaveFileDialog1.Filter = Nothing
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.InitialDirectory = PathPROJET

            If LN = "FR" Then
                outputpath = PathPROJET & "\Images ajustées\Points_images_projetés"
            Else
                outputpath = PathPROJET & "\Adjusted images\Projected_image_points"
            End If

            Dim outputpath5 As String = outputpath & "_AJ"
            outputshp2 = outputpath & "_AJ.shp"
            outputdbf2 = outputpath & "_AJ.dbf"
            outputshx2 = outputpath & "_AJ.shx"
            outputmwd2 = outputpath & "_AJ.mwd"
            outputmwx2 = outputpath & "_AJ.mwx"
            outputprj2 = outputpath & "_AJ.prj"

            ' sfag_PP is closed before its files are deleted and recreated under the same name.
            sfag_PP.Close()

            If File.Exists(outputshp2) Then
                File.Delete(outputshp2)
            End If
            If File.Exists(outputdbf2) Then
                File.Delete(outputdbf2)
            End If
            If File.Exists(outputshx2) Then
                File.Delete(outputshx2)
            End If
            If File.Exists(outputmwd2) Then
                File.Delete(outputmwd2)
            End If
            If File.Exists(outputmwx2) Then
                File.Delete(outputmwx2)
            End If
            If File.Exists(outputprj2) Then
                File.Delete(outputprj2)
            End If

            sfag_PP.CreateNewWithShapeID(outputshp2, ShpfileType.SHP_POINT)
            sfag_PP.StartEditingShapes()
            sfag_PP.StartEditingTable()
            Dim fieldpt As New Field
            Dim fieldimg As New Field

            fieldimg.Type = FieldType.STRING_FIELD
            If LN = "FR" Then
                fieldimg.Name = "Code_Image"
            Else
                fieldimg.Name = "Image_Code"
            End If
            fieldpt.Type = FieldType.STRING_FIELD
            If LN = "FR" Then
                fieldpt.Name = "Code_Point"
            Else
                fieldpt.Name = "Point_Code"
            End If

            sfag_PP.EditInsertField(fieldpt, 0)
            sfag_PP.EditInsertField(fieldimg, 1)

            indexaj = 0
            For ou As Long = 0 To nbaj - 1
                Dim shpp = New MapWinGIS.Shape
                shpp.ShapeType = ShpfileType.SHP_POINT
                shpp.CreateFromString(bareplace(ou))
                sfag_PP.EditInsertShape(shpp, indexaj)
                ' Field 0 is written twice and keeps the second value, the point code from
                ' tab10_acp row 1; field 1 receives the image identifier from row 0.
                sfag_PP.EditCellValue(0, indexaj, ou)
                sfag_PP.EditCellValue(0, indexaj, tab10_acp(1, ou))
                sfag_PP.EditCellValue(1, indexaj, tab10_acp(0, ou))
                indexaj = indexaj + 1
            Next
            sfag_PP.StopEditingTable()
            sfag_PP.StopEditingShapes(True)
        End If

        Cursor = Cursors.Arrow
        Principal.AjustementToolStripMenuItem1.Enabled = False
        Principal.InterpolationToolStripMenuItem1.Enabled = True
        Principal.ACPToolStripMenuItem.Enabled = False
        Cursor = Cursors.Arrow
        ' The form is hidden rather than closed, so its controls keep their current state.
        Me.Visible = False
        axmap1coul()
        Principal.ToolStripButton23.Enabled = False
        Button1.Enabled = True
        Cursor = Cursors.Default
        Principal.AxMap1.ZoomToMaxExtents()
        Principal.AxMap1.ZoomOut(0.3)
        Grilles.Show()
        ' With programmatic sort mode, clicking a column header does not reorder the rows by
        ' itself.
        For Each col As DataGridViewColumn In Principal.DataGridView1.Columns
            col.SortMode = DataGridViewColumnSortMode.Programmatic
            System.Threading.Thread.Sleep(100)
        Next
    End Sub

    ''' <summary>
    ''' Outside reference mode, projection follows size adjustment: unchecking CheckBox1 unchecks
    ''' and locks CheckBox2, and checking it re-enables and checks CheckBox2. Only a user click
    ''' raises this event, not an assignment to Checked in code.
    ''' </summary>
    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click

        If Chargement.RadioButton1.Checked = False Then
            If CheckBox1.Checked = False Then
                CheckBox2.Checked = False
                CheckBox2.Enabled = False
            Else
                CheckBox2.Enabled = True
                CheckBox2.Checked = True
            End If
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged

    End Sub

    Private Sub GroupBox2_Enter(sender As Object, e As EventArgs) Handles GroupBox2.Enter

    End Sub

    ''' <summary>
    ''' Rebuilds the option layout whenever CheckBox1 changes, including the assignment in the load
    ''' handler when that changes the value. The checked branch repeats the three load-time layouts.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            If Chargement.RadioButton3.Checked = True Then
                GroupBox2.Enabled = True
                CheckBox2.Checked = True
                RadioButton1.Checked = True
                Label1.Enabled = True
                Label3.Enabled = True
                NumericUpDown1.Enabled = True
                Label5.Enabled = True
                ComboBox1.Enabled = True
                GroupBox1.Enabled = True
                ComboBox1.Items.Clear()
                ComboBox1.Items.Add("0.01")
                ComboBox1.Items.Add("0.001")
                ComboBox1.Items.Add("0.0001")
                ComboBox1.Items.Add("0.00001")
                ComboBox1.SelectedIndex = 2
            ElseIf Chargement.CheckBox2.Checked = False Then
                GroupBox2.Enabled = False
                CheckBox2.Checked = False
                GroupBox1.Enabled = False
                CheckBox2.Enabled = False
                RadioButton2.Checked = True
                Label1.Enabled = False
                Label3.Enabled = False
                NumericUpDown1.Enabled = False
                Label5.Enabled = False
                ComboBox1.Enabled = False
            Else
                CheckBox2.Checked = True
                RadioButton1.Checked = True
                Label1.Enabled = False
                Label3.Enabled = False
                GroupBox1.Enabled = False
                GroupBox2.Enabled = True
                Label5.Enabled = False
                ComboBox1.Enabled = False
            End If

        Else
            ' Unchecked in consensus mode: the iteration controls stay on and the threshold list
            ' is rebuilt, so the selection returns to 0.0001, while superimposition is locked to
            ' partial and projection is turned off.
            If Chargement.RadioButton3.Checked = True Then
                RadioButton1.Checked = True
                GroupBox2.Enabled = False
                CheckBox2.Checked = False
                CheckBox2.Enabled = False
                Label1.Enabled = True
                Label3.Enabled = True
                NumericUpDown1.Enabled = True
                Label5.Enabled = True
                ComboBox1.Enabled = True
                ComboBox1.Items.Clear()
                ComboBox1.Items.Add("0.01")
                ComboBox1.Items.Add("0.001")
                ComboBox1.Items.Add("0.0001")
                ComboBox1.Items.Add("0.00001")
                ComboBox1.SelectedIndex = 2
            Else
                ' In the other modes, unchecking locks both the superimposition and the consensus
                ' groups, with partial superimposition selected and projection off.
                If Chargement.CheckBox2.Checked = False Then
                    GroupBox1.Enabled = False
                    Label1.Enabled = False
                    Label3.Enabled = False
                    NumericUpDown1.Enabled = False
                    Label5.Enabled = False
                    ComboBox1.Enabled = False
                    CheckBox2.Enabled = False
                    CheckBox2.Checked = False
                    RadioButton1.Checked = True
                    GroupBox2.Enabled = False
                Else
                    CheckBox2.Checked = False
                    CheckBox2.Enabled = False
                    RadioButton1.Checked = True
                    GroupBox2.Enabled = False
                    GroupBox1.Enabled = False
                    ComboBox1.Enabled = False
                    Label1.Enabled = False
                    Label3.Enabled = False
                    Label5.Enabled = False
                End If
            End If

        End If
    End Sub
End Class
