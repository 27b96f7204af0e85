Imports System.IO
Imports System.Numerics
Imports System.Reflection
Imports MapMorphy.My
Imports MapWinGIS

''' <summary>
''' The analysis after loading, step by step through Principal's menus and the forms' buttons:
''' Ajustement, Grilles, ACP, the model and its stepping, the tangent-space test.
''' </summary>
Public Class PipelineTests
    ''' <summary>Loads a project and runs Ajustement with the given options (Nothing keeps the form's choice).</summary>
    Private Function Ajuster(type As Integer, Optional total As Boolean? = Nothing, Optional taille As Boolean? = Nothing) As String
        Dim data As String = Project.Load(type)
        Run(Sub() MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage)
        ' Discards the messages queued while loading, so the later `Assert.Empty(TakeMessages())`
        ' checks see only what Ajustement itself reports.
        TakeMessages()
        Run(Sub()
                MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                Dim a = MyProject.Forms.Ajustement
                ' Nothing leaves the form's current choice. Both radio buttons are set explicitly
                ' so the pair stays exclusive: total = True checks RadioButton2 and clears
                ' RadioButton1, and False does the reverse.
                If taille.HasValue Then a.CheckBox1.Checked = taille.Value
                If total.HasValue Then
                    a.RadioButton1.Checked = Not total.Value
                    a.RadioButton2.Checked = total.Value
                End If
                ' The options and the click happen inside one Run call, so Button1 starts the
                ' adjustment with exactly the choices set above.
                Click(a.Button1)
            End Sub)
        ' The folder returned by Project.Load holds the data; the project being analysed is its
        ' "essai" subfolder, and every other method here reads its outputs from there.
        Return Path.Combine(data, "essai")
    End Function

    ''' <summary>
    ''' Runs Ajustement with the form's own defaults and then Project.Pca, giving the later tests a
    ''' project whose "ACP" folder and ACP.txt report already exist.
    ''' </summary>
    Private Function Acp(type As Integer) As String
        Dim proj As String = Ajuster(type)
        Run(Sub() Project.Pca())
        Return proj
    End Function

    Friend Shared Function Ouvrir(chemin As String) As Shapefile
        Dim sf As New Shapefile
        ' The assertion carries the path as its message, so a missing layer names itself. The
        ' caller owns the opened shapefile and must Close it.
        Assert.True(sf.Open(chemin), chemin)
        Return sf
    End Function

    ''' <summary>
    ''' Centres the points on their centroid and scales them so the summed squared distance to it is
    ''' 1. Example: 0 and 2 give centroid 1 and s = √2, so the result is −1/√2 and 1/√2. On an empty
    ''' array, Aggregate throws.
    ''' </summary>
    Private Shared Function Norme(z As Complex()) As Complex()
        Dim c As Complex = z.Aggregate(Function(a, b) a + b) / z.Length
        Dim s As Double = Math.Sqrt(z.Sum(Function(p) (p - c).Magnitude ^ 2))
        Return z.Select(Function(p) (p - c) / s).ToArray()
    End Function

    ''' <summary>Solves a·x = b by Gauss elimination with partial pivoting.</summary>
    Private Shared Function Resoudre(a As Double(,), b As Double()) As Double()
        Dim n As Integer = b.Length
        ' Augmented matrix: n rows, with b copied into the extra column n. The caller's a and b
        ' are left untouched.
        Dim m(n - 1, n) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                m(i, j) = a(i, j)
            Next
            m(i, n) = b(i)
        Next
        For c As Integer = 0 To n - 1
            ' Partial pivoting: picks, among rows c to n−1, the one with the largest |m(r, c)|.
            ' OrderByDescending is stable, so on a tie the lowest row index wins.
            Dim p As Integer = Enumerable.Range(c, n - c).OrderByDescending(Function(r) Math.Abs(m(r, c))).First()
            ' Swaps the whole row, including the right-hand column n, so the equations stay paired
            ' with their values.
            For j As Integer = 0 To n
                Dim t As Double = m(c, j) : m(c, j) = m(p, j) : m(p, j) = t
            Next
            For r As Integer = c + 1 To n - 1
                Dim f As Double = m(r, c) / m(c, c)
                ' Starts at column c because every column left of c is already zero below the
                ' diagonal.
                For j As Integer = c To n
                    m(r, j) -= f * m(c, j)
                Next
            Next
        Next
        Dim x(n - 1) As Double
        ' Back substitution from the last row up. Each x(i) uses only the x(j) already found for j
        ' > i. A singular matrix divides by zero here and yields infinities or NaN rather than an
        ' exception.
        For i As Integer = n - 1 To 0 Step -1
            Dim s As Double = m(i, n)
            For j As Integer = i + 1 To n - 1
                s -= m(i, j) * x(j)
            Next
            x(i) = s / m(i, i)
        Next
        Return x
    End Function

    ''' <summary>The distance-weighted warp that takes the points src onto dst, applied to p.</summary>
    Friend Shared Function Deformer(src As Complex(), dst As Complex(), p As Complex) As Complex
        ' Builds a warp q(p) = p + Σ w_l·|p − src_l|, with one complex weight per source point.
        ' The weights are chosen so each src(i) lands exactly on dst(i).
        Dim n As Integer = src.Length
        Dim d(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                ' Kernel matrix of pairwise distances between source points. It is symmetric with
                ' a zero diagonal. Duplicate source points give equal rows and make it singular.
                d(i, j) = (src(i) - src(j)).Magnitude
            Next
        Next
        ' Solves d·w = displacement separately for x and y, because q(src_i) = src_i + Σ_l
        ' d(i,l)·w_l must equal dst_i. Example: src {0, 1} and dst {0, 2} give wx = {1, 0}, so
        ' q(p) = p + |p| and q(1) = 2.
        Dim wx = Resoudre(d, Enumerable.Range(0, n).Select(Function(i) dst(i).Real - src(i).Real).ToArray())
        Dim wy = Resoudre(d, Enumerable.Range(0, n).Select(Function(i) dst(i).Imaginary - src(i).Imaginary).ToArray())
        Dim q As Complex = p
        For l As Integer = 0 To n - 1
            ' There is no affine term, so the added displacement grows with the distance from each
            ' source point.
            q += New Complex(wx(l), wy(l)) * (p - src(l)).Magnitude
        Next
        Return q
    End Function

    ''' <summary>Eigenvalues of a symmetric matrix (cyclic Jacobi), largest first, and their unit eigenvectors.</summary>
    Friend Shared Function ValeursPropres(a As Double(,), Optional ByRef vecteurs As Double()() = Nothing) As Double()
        ' Works on a itself: a is an array, so the caller's matrix is left nearly diagonal
        ' afterwards. The tests pass a freshly built covariance matrix.
        Dim n As Integer = a.GetLength(0)
        ' v starts as the identity and accumulates every rotation, so its columns end as the
        ' eigenvectors of the original a.
        Dim v(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            v(i, i) = 1
        Next
        For sweep As Integer = 1 To 100
            For p As Integer = 0 To n - 2
                For q As Integer = p + 1 To n - 1
                    If Math.Abs(a(p, q)) < 1.0E-30 Then Continue For
                    ' This angle satisfies tan 2θ = 2a(p,q) / (a(q,q) − a(p,p)). With the column
                    ' rotation followed by the row rotation below, that makes the new a(p,q) and
                    ' a(q,p) zero.
                    Dim th As Double = 0.5 * Math.Atan2(2 * a(p, q), a(q, q) - a(p, p))
                    Dim c As Double = Math.Cos(th), s As Double = Math.Sin(th)
                    ' Column rotation of a, applied in the same pass to the eigenvector matrix v
                    ' so that v tracks the product of all rotations.
                    For k As Integer = 0 To n - 1
                        Dim akp As Double = a(k, p), akq As Double = a(k, q)
                        a(k, p) = c * akp - s * akq : a(k, q) = s * akp + c * akq
                        Dim vkp As Double = v(k, p), vkq As Double = v(k, q)
                        v(k, p) = c * vkp - s * vkq : v(k, q) = s * vkp + c * vkq
                    Next
                    ' Row rotation, done after the column pass so the pair together forms Jᵀ·a·J
                    ' and a stays symmetric.
                    For k As Integer = 0 To n - 1
                        Dim apk As Double = a(p, k), aqk As Double = a(q, k)
                        a(p, k) = c * apk - s * aqk : a(q, k) = s * apk + c * aqk
                    Next
                Next
            Next
        Next
        ' Sorts by diagonal value, largest first. Vectors and values are then both taken in this
        ' order, so vecteurs(k) goes with the k-th returned value.
        Dim ordre As Integer() = Enumerable.Range(0, n).OrderByDescending(Function(i) a(i, i)).ToArray()
        ' Each vector is column j of v, read down its rows. When the caller omits the argument,
        ' the assignment simply goes to the unused optional.
        vecteurs = ordre.Select(Function(j) Enumerable.Range(0, n).Select(Function(k) v(k, j)).ToArray()).ToArray()
        Return ordre.Select(Function(i) a(i, i)).ToArray()
    End Function

    ''' <summary>The adjusted (projected) coordinates of each image in image order, x and y by point code, and the reference's.</summary>
    Friend Shared Function Coordonnees(proj As String, ByRef ref As Double()) As Double()()
        Dim pp As Shapefile = Ouvrir(Path.Combine(proj, "Images ajustées", "Points_images_projetés_AJ.shp"))
        ' Reads each projected adjusted point: column 1 of the layer is the image code, column 0
        ' is the point code, and the point's first vertex gives x and y.
        Dim lignes = Enumerable.Range(0, pp.NumShapes).Select(Function(i) New With {.img = CStr(pp.CellValue(1, i)), .code = CInt(pp.CellValue(0, i)), .x = pp.Shape(i).Point(0).x, .y = pp.Shape(i).Point(0).y}).ToList()
        pp.Close()
        Dim sr As Shapefile = Ouvrir(Path.Combine(proj, "Références", "Points_de_référence.shp"))
        ' Single fails the test unless exactly one field is named "Code_pt" or "CODE_POINT".
        Dim champ As Integer = Enumerable.Range(0, sr.NumFields).Single(Function(f) sr.Field(f).Name = "Code_pt" OrElse sr.Field(f).Name = "CODE_POINT")
        ' Reference coordinates ordered by point code and flattened as x0, y0, x1, y1 and so on.
        ' This matches the layout of each image row returned below, so index k names the same
        ' variable in both.
        ref = Enumerable.Range(0, sr.NumShapes).OrderBy(Function(i) CInt(sr.CellValue(champ, i))).SelectMany(Function(i) {sr.Shape(i).Point(0).x, sr.Shape(i).Point(0).y}).ToArray()
        sr.Close()
        ' One row per image: the groups are sorted numerically by image code and the points inside
        ' each by point code. Each image must carry the same codes as the reference for the
        ' columns to line up.
        Return lignes.GroupBy(Function(l) l.img).OrderBy(Function(g) CInt(g.Key)).Select(Function(g) g.OrderBy(Function(l) l.code).SelectMany(Function(l) {l.x, l.y}).ToArray()).ToArray()
    End Function

    ''' <summary>
    ''' Population covariance between the columns of obs (divided by n, not n−1). Both means are
    ''' recomputed for every pair (a, b). An empty obs throws at obs(0).
    ''' </summary>
    Friend Shared Function Covariance(obs As Double()()) As Double(,)
        Dim nv As Integer = obs(0).Length
        Dim cov(nv - 1, nv - 1) As Double
        For a As Integer = 0 To nv - 1
            For b As Integer = 0 To nv - 1
                Dim ma As Double = obs.Average(Function(o) o(a)), mb As Double = obs.Average(Function(o) o(b))
                cov(a, b) = obs.Sum(Function(o) (o(a) - ma) * (o(b) - mb)) / obs.Length
            Next
        Next
        Return cov
    End Function

    ''' <summary>Drags a selection box over the whole map, as a user does with the selection tool.</summary>
    Friend Shared Sub Encadrer(m As Control)
        Dim t As Control = m
        ' Climbs the parents up to the nearest TabControl. If there is none, t becomes Nothing and
        ' t.Parent throws.
        Do Until TypeOf t Is TabControl
            t = t.Parent
        Loop
        ' OnMouseEnter is protected, so it is called through reflection on the enclosing tab
        ' control before the drag is sent to the map.
        GetType(Control).GetMethod("OnMouseEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {EventArgs.Empty})
        ' Press at (1, 1), then move and release at the opposite corner inset by 2 pixels. The
        ' dragged box covers nearly the whole control.
        For Each e In {("OnMouseDown", 1, 1), ("OnMouseMove", m.Width - 2, m.Height - 2), ("OnMouseUp", m.Width - 2, m.Height - 2)}
            GetType(Control).GetMethod(e.Item1, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {New MouseEventArgs(MouseButtons.Left, 1, e.Item2, e.Item3, 0)})
        Next
    End Sub

    ''' <summary>Selects every image on the PCA map: selection tool (23), a box over the map, then 22; on the program's thread.</summary>
    Friend Shared Sub SelectionnerImages()
        Dim p = MyProject.Forms.Principal
        p.ToolStripButton23.PerformClick()
        Encadrer(p.AxMap2)
        ' Raises MouseDown on ToolStripButton22, rather than a click, through reflection, since
        ' ToolStripItem.OnMouseDown is protected.
        GetType(ToolStripItem).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p.ToolStripButton22, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
    End Sub

    <Fact>
    Public Sub Ajustement_fits_each_image_to_the_reference_by_least_squares()
        ' The reference is normalised to its centroid and unit size. Its centroid is then 0, so a
        ' fit onto it needs no reference translation.
        Dim refz As Complex() = Norme(Enumerable.Range(0, 5).Select(Function(k) New Complex(Data.RefX(k), Data.RefY(k))).ToArray())
        Dim img As Complex() = Enumerable.Range(0, 5).Select(Function(k) New Complex(Data.ImagePoint(2, k)(0), Data.ImagePoint(2, k)(1))).ToArray()
        Dim ci As Complex = img.Aggregate(Function(a, b) a + b) / 5
        ' Least-squares complex similarity: w = Σ conj(img_k − ci)·refz_k / Σ|img_k − ci|². |w| is
        ' the scale and arg w the rotation.
        Dim w As Complex = Enumerable.Range(0, 5).Select(Function(k) Complex.Conjugate(img(k) - ci) * refz(k)).Aggregate(Function(a, b) a + b) / img.Sum(Function(p) (p - ci).Magnitude ^ 2)
        ' Because refz is centred at 0, the translation is the one that sends the image centroid
        ' ci to the origin.
        Dim t As Complex = -w * ci
        ' Residual sum of squares after the fit. The total sum of squares of refz is 1 after
        ' Norme, so 1 − sse is the r² checked at v(8).
        Dim sse As Double = Enumerable.Range(0, 5).Sum(Function(k) (refz(k) - (w * img(k) + t)).Magnitude ^ 2)

        'Superposition totale avec ajustement de la taille : la similitude elle-même
        Dim proj As String = Ajuster(2, total:=True, taille:=True)
        Assert.Empty(TakeMessages())
        ' Picks the single grid row whose column 1 is "2". Single fails if image 2 appears zero
        ' times or more than once.
        Dim row As String() = Run(Function() MyProject.Forms.Principal.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(1).Value) = "2").Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray()).Single())
        ' After skipping the first two cells, v(0) and v(1) are the translation, v(4) the scale,
        ' v(5) the rotation in degrees, v(8) r² and v(10) the root mean squared residual.
        Dim v As Double() = row.Skip(2).Select(Function(s) Double.Parse(s)).ToArray()
        Assert.Equal(t.Real, v(0), 9)
        Assert.Equal(t.Imaginary, v(1), 9)
        Assert.Equal(w.Magnitude, v(4), 9)
        Assert.Equal(w.Phase * 180 / Math.PI, v(5), 7)
        ' A band of ±3° around −0.2 rad, which is about −11.46°.
        Assert.InRange(v(5), -0.2 * 180 / Math.PI - 3, -0.2 * 180 / Math.PI + 3)
        Assert.Equal(1 - sse, v(8), 9)
        Assert.Equal(Math.Sqrt(sse / 5), v(10), 9)
        Dim lignes As String() = File.ReadAllLines(Path.Combine(proj, "Ajustement.txt"))
        Assert.Equal(7, lignes.Length)
        Assert.Equal(String.Join(vbTab, row), lignes(2))
        Dim aj As Shapefile = Ouvrir(Path.Combine(proj, "Images ajustées", "Points_images_AJ.shp"))
        ' 30 shapes means 6 images of 5 points each. With image 2 holding indices 5 to 9, shape 9
        ' is its point 4, which is compared with w·img(4) + t.
        Assert.Equal(30, aj.NumShapes)
        Dim q As Complex = w * img(4) + t
        Assert.Equal(q.Real, aj.Shape(9).Point(0).x, 9)
        Assert.Equal(q.Imaginary, aj.Shape(9).Point(0).y, 9)
        aj.Close()

        'Superposition partielle, avec et sans taille : même rotation, table et couches écrites
        For Each taille As Boolean In {True, False}
            ' Partial superposition, with and without size. The rotation and the report length
            ' must match the total fit above.
            proj = Ajuster(2, total:=False, taille:=taille)
            Assert.Empty(TakeMessages())
            Dim theta As Double = Run(Function() Double.Parse(CStr(MyProject.Forms.Principal.DataGridView1.Rows(1).Cells(7).Value)))
            Assert.Equal(w.Phase * 180 / Math.PI, theta, 7)
            Assert.Equal(7, File.ReadAllLines(Path.Combine(proj, "Ajustement.txt")).Length)
            Dim echelle As Double = Run(Function() Double.Parse(CStr(MyProject.Forms.Principal.DataGridView1.Rows(1).Cells(6).Value)))
            ' With size adjustment, the expected scale column is |w| times the image's centroid
            ' size √Σ|z − ci|². Without it, the expected value is |w| alone.
            Assert.Equal(w.Magnitude * If(taille, Math.Sqrt(img.Sum(Function(z) (z - ci).Magnitude ^ 2)), 1), echelle, 9)
            ' After Ajustement the Grilles form must be showing and the interpolation menu item
            ' enabled.
            Assert.True(Run(Function() MyProject.Forms.Grilles.Visible AndAlso MyProject.Forms.Principal.InterpolationToolStripMenuItem1.Enabled))
        Next
    End Sub

    <Fact>
    Public Sub Type_3_fits_turned_and_scaled_images_to_the_consensus_or_the_external_reference()
        ' Each tuple gives (consensus reference, centring, interface language). Together they
        ' cover a consensus run in French, an external reference in English, and one without
        ' centring.
        For Each c As (consensus As Boolean, centre As Boolean, ln As String) In {(True, True, "FR"), (False, True, "EN"), (False, False, "FR")}
            Dim proj As String = Path.Combine(Project.Load(3, c.ln, c.consensus, c.centre), "essai")
            TakeMessages()
            Run(Sub()
                    MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage
                    MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                    Click(MyProject.Forms.Ajustement.Button1)
                End Sub)
            Assert.Empty(TakeMessages())
            'Projection sur l'espace tangent proposée et faite avec le centrage, comme en type 2
            Assert.Equal(c.centre, Run(Function() MyProject.Forms.Ajustement.CheckBox2.Checked))
            'r² de chaque image : l'unique ajustement, ou la dernière itération du consensus
            Dim r2 As Double() = Run(Function() MyProject.Forms.Principal.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) IsNumeric(r.Cells(10).Value)).Select(Function(r) CDbl(r.Cells(10).Value)).Reverse().Take(Data.Images).ToArray())
            Assert.Equal(Data.Images, r2.Length)
            Assert.All(r2, Sub(v) Assert.InRange(v, 0.99, 1))
            ' The layer's folder and file names depend on the interface language.
            Assert.True(File.Exists(If(c.ln = "FR", Path.Combine(proj, "Images ajustées", "Points_images_projetés_AJ.shp"), Path.Combine(proj, "Adjusted images", "Projected_image_points_AJ.shp"))))
        Next
    End Sub

    <Fact>
    Public Sub Grilles_warps_the_reference_grid_onto_each_adjusted_image()
        Dim proj As String = Ajuster(2)
        ' Running Grilles is what enables the ACP menu item, checked next.
        Run(Sub() Click(MyProject.Forms.Grilles.Button1))
        Assert.True(Run(Function() MyProject.Forms.Principal.ACPToolStripMenuItem.Enabled))
        Dim sref As Shapefile = Ouvrir(Path.Combine(proj, "Références", "Points_de_référence.shp"))
        ' Source points are taken in the reference file's own order. The codes read below let the
        ' image points be placed in that same order.
        Dim src As Complex() = Enumerable.Range(0, 5).Select(Function(k) New Complex(sref.Shape(k).Point(0).x, sref.Shape(k).Point(0).y)).ToArray()
        Dim champ As Integer = Enumerable.Range(0, sref.NumFields).Single(Function(f) sref.Field(f).Name = "Code_pt")
        Dim codes As Integer() = Enumerable.Range(0, 5).Select(Function(k) CInt(sref.CellValue(champ, k))).ToArray()
        sref.Close()
        Dim aj As Shapefile = Ouvrir(Path.Combine(proj, "Images ajustées", "Points_images_AJ.shp"))
        Dim dst(4) As Complex
        For i As Integer = 0 To aj.NumShapes - 1
            ' In this layer, column 3 is the image and column 2 the point code. Each point of
            ' image 2 goes to the slot of its code in codes.
            If CStr(aj.CellValue(3, i)) = "2" Then dst(Array.IndexOf(codes, CInt(aj.CellValue(2, i)))) = New Complex(aj.Shape(i).Point(0).x, aj.Shape(i).Point(0).y)
        Next
        aj.Close()
        Dim g As Shapefile = Ouvrir(Path.Combine(proj, "Grilles", "Grille_G.shp"))
        ' Vertex 2 of grid shape 23 is the node whose warped position is predicted with Deformer.
        Dim node As New Complex(g.Shape(23).Point(2).x, g.Shape(23).Point(2).y)
        g.Close()
        Dim expected As Complex = Deformer(src, dst, node)
        Dim itp As Shapefile = Ouvrir(Path.Combine(proj, "Données interpolées", "Grille_G_ITP.shp"))
        ' The interpolated grid row is found by image "2" in column 3 and source shape index 23 in
        ' column 3 of the layer.
        Dim r As Integer = Enumerable.Range(0, itp.NumShapes).Single(Function(i) CStr(itp.CellValue(2, i)) = "2" AndAlso CInt(itp.CellValue(3, i)) = 23)
        Assert.Equal(expected.Real, itp.Shape(r).Point(2).x, 6)
        Assert.Equal(expected.Imaginary, itp.Shape(r).Point(2).y, 6)
        ' Guards against a passing result where the grid was copied unwarped: the node must have
        ' moved at three decimals.
        Assert.NotEqual(node.Real, expected.Real, 3)
        itp.Close()
    End Sub
    <Fact>
    Public Sub ACP_eigenvalues_scores_clusters_and_scree_chart_match_the_residuals()
        Dim proj As String = Acp(2)
        Assert.Empty(TakeMessages())
        'Covariance (sur n images) des coordonnées ajustées projetées, variables x, y par code de point
        Dim ref As Double() = Nothing
        Dim obs As Double()() = Coordonnees(proj, ref)
        Assert.Equal(6, obs.Length)
        Dim nv As Integer = obs(0).Length
        Dim cov As Double(,) = Covariance(obs)
        Dim trace As Double = Enumerable.Range(0, nv).Sum(Function(i) cov(i, i))
        Dim vp As Double() = ValeursPropres(cov)
        Dim rapport As String() = File.ReadAllLines(Path.Combine(proj, "ACP.txt"))
        ' The eigenvalue rows start two lines below the "Valeurs propres" heading. Column 1 holds
        ' the value and column 3 the cumulative percentage of the trace.
        Dim debut As Integer = Array.IndexOf(rapport, "Valeurs propres") + 2
        Dim cumul As Double = 0
        For k As Integer = 0 To 4
            Dim c As String() = rapport(debut + k).Split(ControlChars.Tab)
            cumul += vp(k) / trace * 100
            Assert.Equal(vp(k), Double.Parse(c(1)), 1.0E-8)
            Assert.Equal(cumul, Double.Parse(c(3)), 4)
        Next
        'Scores : la variance des scores sur F1 est la première valeur propre ; grille des scores
        Dim em As Shapefile = Ouvrir(Path.Combine(proj, "ACP", "Images_EM.shp"))
        Assert.Equal(6, em.NumShapes)
        'Rapport : chaque ligne de scores porte le numéro et le code de son image
        Dim scores As Integer = Array.FindIndex(rapport, Function(l) l.StartsWith("ID_image" & vbTab)) + 1
        For i As Integer = 0 To 5
            Assert.Equal({CStr(i), CStr(em.CellValue(1, i))}, rapport(scores + i).Split(ControlChars.Tab).Take(2))
        Next
        Assert.Equal({"1", "2", "3", "4", "5", "6"}, Enumerable.Range(0, 6).Select(Function(i) CStr(em.CellValue(1, i))).OrderBy(Function(x) x))
        Dim f1 As Double() = Enumerable.Range(0, 6).Select(Function(i) em.Shape(i).Point(0).x).ToArray()
        ' The scores are projections on a unit eigenvector, and Covariance divides by n, so their
        ' population variance must equal the first eigenvalue.
        Assert.Equal(vp(0), f1.Sum(Function(v) (v - f1.Average()) ^ 2) / 6, 1.0E-8)
        Dim grille As String = Run(Function() String.Join(vbTab, MyProject.Forms.Principal.DataGridView3.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value))))
        ' The fourth image's F1 score must appear, as text, in column 2 of DataGridView3.
        Assert.Contains(CStr(f1(3)), grille)
        'k-means (2 clusters, départ PAM) refait sur les scores F1, F2 : mêmes groupes
        Dim pts As Complex() = Enumerable.Range(0, 6).Select(Function(i) New Complex(em.Shape(i).Point(0).x, em.Shape(i).Point(0).y)).ToArray()
        Dim champ As Integer = Enumerable.Range(0, em.NumFields).Single(Function(f) em.Field(f).Name = "Cluster")
        Dim lab As String() = Enumerable.Range(0, 6).Select(Function(i) CStr(em.CellValue(champ, i))).ToArray()
        em.Close()
        ' PAM-style cost: the sum over all points of the squared distance to the nearest medoid.
        Dim cout = Function(meds As IEnumerable(Of Integer)) pts.Sum(Function(z) meds.Min(Function(m) (z - pts(m)).Magnitude ^ 2))
        Dim m1 As Integer = Enumerable.Range(0, 6).OrderBy(Function(m) cout({m})).First()
        ' Greedy start: m1 is the best single medoid, and m2 is the point that, added to m1,
        ' lowers the cost most.
        Dim m2 As Integer = Enumerable.Range(0, 6).Where(Function(m) m <> m1).OrderBy(Function(m) cout({m1, m})).First()
        Dim centres As Complex() = {pts(m1), pts(m2)}
        Dim groupe(5) As Integer
        ' Always 50 k-means passes. Ties go to cluster 0 through <=. A cluster left empty would
        ' make Aggregate throw.
        For iter As Integer = 1 To 50
            groupe = pts.Select(Function(z) If((z - centres(0)).Magnitude <= (z - centres(1)).Magnitude, 0, 1)).ToArray()
            centres = Enumerable.Range(0, 2).Select(Function(c) Enumerable.Range(0, 6).Where(Function(i) groupe(i) = c).Select(Function(i) pts(i)).Aggregate(Function(x, y) x + y) / groupe.Count(Function(g) g = c)).ToArray()
        Next
        For i As Integer = 1 To 5
            ' Compares partitions, not label names: image i is with image 0 in the recomputed
            ' clustering exactly when it has the same label in the file.
            Assert.Equal(groupe(i) = groupe(0), lab(i) = lab(0))
        Next
        Assert.Equal(2, lab.Distinct().Count())
        Dim hulls As Shapefile = Ouvrir(Path.Combine(proj, "ACP", "Clusters.shp"))
        Assert.Equal(2, hulls.NumShapes)
        hulls.Close()
        'Éboulis : part de chaque facteur, puis les N premiers choisis dans ComboBox5
        Dim serie As Double() = Run(Function() MyProject.Forms.ACP.Chart1.Series(0).Points.Select(Function(p) p.YValues(0)).ToArray())
        ' The scree chart holds 10 points. Its first five must be each factor's share of the trace
        ' in percent.
        Assert.Equal(10, serie.Length)
        For k As Integer = 0 To 4
            Assert.Equal(vp(k) / trace * 100, serie(k), 4)
        Next
    End Sub
    <Fact>
    Public Sub An_axis_factor_beyond_those_computed_takes_the_last_computed_factor()
        Dim proj As String = Ajuster(2)
        Run(Sub()
                Click(MyProject.Forms.Grilles.Button1)
                MyProject.Forms.Principal.ACPToolStripMenuItem.PerformClick()
                ' Index 99 is past every computed factor. The expected message says the horizontal
                ' axis falls back to the last computed factor.
                MyProject.Forms.ACP.ComboBox1.SelectedIndex = 99
                Click(MyProject.Forms.ACP.Button1)
            End Sub)
        Assert.Contains(TakeMessages(), Function(m) m.StartsWith("Le facteur de l'axe horizontal n'est pas calculé"))
        'Abscisse de chaque image : son score sur le dernier facteur calculé, dernière colonne des scores du rapport
        Dim rapport As String() = File.ReadAllLines(Path.Combine(proj, "ACP.txt"))
        Dim scores As Integer = Array.FindIndex(rapport, Function(l) l.StartsWith("ID_image" & vbTab)) + 1
        Dim em As Shapefile = Ouvrir(Path.Combine(proj, "ACP", "Images_EM.shp"))
        For i As Integer = 0 To 5
            ' The last non-empty field of each score row is the score on the last computed factor.
            ' It must equal that image's x on the map layer.
            Dim dernier As String = rapport(scores + i).Split(ControlChars.Tab).Last(Function(c) c <> "")
            Assert.Equal(Double.Parse(dernier), em.Shape(i).Point(0).x, 8)
        Next
        ' Rules out the case where every abscissa is zero, which would otherwise agree with an
        ' all-zero report column.
        Assert.NotEqual(0.0, Enumerable.Range(0, 6).Sum(Function(i) Math.Abs(em.Shape(i).Point(0).x)))
        em.Close()
    End Sub
    <Fact>
    Public Sub Model_shows_the_PCA_model_of_each_image_stepped_to()
        Dim proj As String = Acp(2)
        Run(Sub() MyProject.Forms.Principal.ToolStripButton55.PerformClick())
        Assert.True(Run(Function() MyProject.Forms.TestEspaceTangent2.Visible))
        Run(Sub()
                Dim p = MyProject.Forms.Principal
                ' Selects all images, then ToolStripButton30 and ToolStripButton32 step the model,
                ' expected to land on idcible 1, titled with image code 2.
                SelectionnerImages()
                p.ToolStripButton30.PerformClick()
                p.ToolStripButton32.PerformClick()
            End Sub)
        Assert.Empty(TakeMessages())
        Assert.Equal(1, Run(Function() MapMorphy.Module1.idcible))
        Assert.EndsWith(": 2", Run(Function() MyProject.Forms.TestEspaceTangent2.Text))
        'Modèle : référence + projection du résidu de l'image 2 sur F1, F2 ; la grille suit cette déformation
        Dim ref As Double() = Nothing
        Dim obs As Double()() = Coordonnees(proj, ref)
        Dim v As Double()() = Nothing
        ValeursPropres(Covariance(obs), v)
        ' Residual of the image at sorted index 1 (code 2) from the reference, in the x, y by
        ' point code layout.
        Dim r As Double() = obs(1).Select(Function(x, k) x - ref(k)).ToArray()
        ' Model = reference + Σ over F1 and F2 of v_f·(v_f·r). This is the residual projected onto
        ' the span of the first two orthonormal eigenvectors.
        Dim pred As Double() = ref.Select(Function(x, k) x + Enumerable.Range(0, 2).Sum(Function(f) v(f)(k) * r.Select(Function(y, j) y * v(f)(j)).Sum())).ToArray()
        Dim src As Complex() = Enumerable.Range(0, 5).Select(Function(k) New Complex(ref(2 * k), ref(2 * k + 1))).ToArray()
        Dim dst As Complex() = Enumerable.Range(0, 5).Select(Function(k) New Complex(pred(2 * k), pred(2 * k + 1))).ToArray()
        Dim g As Shapefile = Ouvrir(Path.Combine(proj, "Grilles", "Grille_G.shp"))
        ' The model grid is expected to be Grille_G's node 23, vertex 2, warped from the reference
        ' points onto the predicted ones.
        Dim expected As Complex = Deformer(src, dst, New Complex(g.Shape(23).Point(2).x, g.Shape(23).Point(2).y))
        Assert.Equal(g.NumShapes, Run(Function() MapMorphy.Module2.sfgrillemodel.NumShapes))
        g.Close()
        Assert.Equal(expected.Real, Run(Function() MapMorphy.Module2.sfgrillemodel.Shape(23).Point(2).x), 6)
        Assert.Equal(expected.Imaginary, Run(Function() MapMorphy.Module2.sfgrillemodel.Shape(23).Point(2).y), 6)
        Assert.Equal(1, Run(Function() MyProject.Forms.TestEspaceTangent2.AxMap2.NumLayers))
        'Copie d'écran du modèle : titre de l'image, carte sous le titre
        Dim png As String = Path.Combine(proj, "modele.png")
        ' ToolStripButton7 opens the title dialog. The proposed title is read before Button1 saves
        ' the image to the chosen file.
        Dim titre As String = Run(Function()
                                      MyProject.Forms.TestEspaceTangent2.ToolStripButton7.PerformClick()
                                      Dim s = MyProject.Forms.Saisie_du_titre
                                      Dim t As String = s.TextBox1.Text
                                      s.SaveFileDialog1.FileName = png
                                      Click(s.Button1)
                                      Return t
                                  End Function)
        Assert.Equal("Code image :2", titre)
        Using b As New Drawing.Bitmap(png)
            ' The saved picture is 40 pixels taller than the map, leaving room for the title above
            ' it.
            Assert.Equal(Run(Function() MyProject.Forms.TestEspaceTangent2.AxMap2.Height) + 40, b.Height)
        End Using
    End Sub
    <Fact>
    Public Sub Tangent_space_test_correlates_fitted_and_PCA_distances()
        Dim proj As String = Acp(2)
        Run(Sub()
                MyProject.Forms.Principal.ToolStripButton55.PerformClick()
                Click(MyProject.Forms.TestEspaceTangent2.Button1)
            End Sub)
        Assert.Empty(TakeMessages())
        Assert.True(Run(Function() MyProject.Forms.Test_espacetangent.Visible))
        'Distances entre images : somme des écarts des points ajustés, et distance des scores F1, F2
        Dim ref As Double() = Nothing
        Dim obs As Double()() = Coordonnees(proj, ref)
        Dim em As Shapefile = Ouvrir(Path.Combine(proj, "ACP", "Images_EM.shp"))
        Dim sc As Complex() = Enumerable.Range(0, 6).Select(Function(i) New Complex(em.Shape(i).Point(0).x, em.Shape(i).Point(0).y)).ToArray()
        em.Close()
        Dim x As New List(Of Double), y As New List(Of Double)
        For i As Integer = 0 To 5
            For k As Integer = 0 To 5
                ' Distance between fitted images: the sum over the 5 points of their Euclidean
                ' gaps. It is taken over all 36 ordered pairs, including i = k (zero) and both
                ' orders.
                x.Add(Enumerable.Range(0, 5).Sum(Function(j) New Complex(obs(i)(2 * j) - obs(k)(2 * j), obs(i)(2 * j + 1) - obs(k)(2 * j + 1)).Magnitude))
                y.Add((sc(i) - sc(k)).Magnitude)
            Next
        Next
        Dim mx As Double = x.Average(), my As Double = y.Average()
        ' Pearson correlation of the fitted distances with the F1, F2 score distances. Label4 must
        ' show it to six decimals.
        Dim r As Double = Enumerable.Range(0, 36).Sum(Function(i) (x(i) - mx) * (y(i) - my)) / Math.Sqrt(x.Sum(Function(v) (v - mx) ^ 2) * y.Sum(Function(v) (v - my) ^ 2))
        Assert.Equal(r, Double.Parse(Run(Function() MyProject.Forms.Test_espacetangent.Label4.Text)), 6)
        Assert.True(File.Exists(Path.Combine(proj, "Test ACP", "test_pt.shp")))
    End Sub
    <Fact>
    Public Sub In_English_the_tangent_space_test_and_Grille_géo_write_into_the_project_s_English_folders()
        Dim data As String = Project.Load(3, "EN")
        Run(Sub()
                MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage
                MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                Click(MyProject.Forms.Ajustement.Button1)
                Project.Pca()
                MyProject.Forms.Principal.ToolStripButton55.PerformClick()
                Click(MyProject.Forms.TestEspaceTangent2.Button1)
                MyProject.Forms.Principal.CartographieToolStripMenuItem.PerformClick()
                MyProject.Forms.Grille_géo.TextBox2.Text = "5"
                Click(MyProject.Forms.Grille_géo.Button2)
            End Sub)
        ' The only message expected from the whole English sequence is the warning that only one
        ' grid will be distorted.
        Assert.Equal({"No additional files. Only one grid will be distorted by the treatments. Continue ?"}, TakeMessages())
        Dim proj As String = Path.Combine(data, "essai")
        ' Each output must be written under the English folder names "PCA test" and "Grids".
        For Each f In {Path.Combine("PCA test", "test_pt.shp"), Path.Combine("PCA test", "test_Axes.shp"), Path.Combine("PCA test", "test_Reg.shp"), Path.Combine("Grids", "Grillegeo_G.shp"), Path.Combine("Grids", "Grillegeo2_G.shp")}
            Assert.True(File.Exists(Path.Combine(proj, f)), f)
        Next
    End Sub
    <Fact>
    Public Sub Type_1_fits_the_image_and_warps_grid_and_illustration()
        ' Builds a type 1 project through the loading form: an image layer, a reference with its
        ' code field, and a contour.
        Dim data As String = Project.Start(1)
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "image1.shp"))
        Run(Sub() MyProject.Forms.Chargement.RadioButton1.Checked = True)
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINTb, Path.Combine(data, "reference.shp"))
        Run(Sub() Commit(MyProject.Forms.Chargement.ComboBox1b, "Code_pt"))
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonC, Path.Combine(data, "contour.shp"))
        Run(Sub()
                Click(MyProject.Forms.Chargement.Button3)
                MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage
                MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                Click(MyProject.Forms.Ajustement.Button1)
                Click(MyProject.Forms.Grilles.Button1)
            End Sub)
        Assert.Empty(TakeMessages())
        Dim proj As String = Path.Combine(data, "essai")
        'Similitude de moindres carrés de l'image sur la référence telle quelle
        Dim src As Complex() = Enumerable.Range(0, 5).Select(Function(k) New Complex(MapMorphy.Tests.Data.RefX(k), MapMorphy.Tests.Data.RefY(k))).ToArray()
        Dim img As Complex() = Enumerable.Range(0, 5).Select(Function(k) New Complex(MapMorphy.Tests.Data.ImagePoint(1, k)(0), MapMorphy.Tests.Data.ImagePoint(1, k)(1))).ToArray()
        Dim ci As Complex = img.Aggregate(Function(a, b) a + b) / 5, cr As Complex = src.Aggregate(Function(a, b) a + b) / 5
        ' Same least-squares similarity as before. The translation is cr − w·ci, checked at row(0)
        ' and row(1).
        Dim w As Complex = Enumerable.Range(0, 5).Select(Function(k) Complex.Conjugate(img(k) - ci) * (src(k) - cr)).Aggregate(Function(a, b) a + b) / img.Sum(Function(p) (p - ci).Magnitude ^ 2)
        Dim row As Double() = Run(Function() MyProject.Forms.Principal.DataGridView1.Rows(0).Cells.Cast(Of DataGridViewCell).Skip(2).Select(Function(c) Double.Parse(CStr(c.Value))).ToArray())
        Assert.Equal((cr - w * ci).Real, row(0), 9)
        Assert.Equal((cr - w * ci).Imaginary, row(1), 9)
        Assert.Equal(w.Magnitude, row(4), 9)
        Assert.Equal(w.Phase * 180 / Math.PI, row(5), 7)
        'Illustration : un sommet du contour suit la déformation de la référence vers l'image ajustée
        Dim aj As Shapefile = Ouvrir(Path.Combine(proj, "Images ajustées", "Points_images_AJ.shp"))
        ' The first five adjusted shapes are the single image's points, in the same order as src.
        Dim dst As Complex() = Enumerable.Range(0, 5).Select(Function(k) New Complex(aj.Shape(k).Point(0).x, aj.Shape(k).Point(0).y)).ToArray()
        aj.Close()
        Dim ill As Shapefile = Ouvrir(Path.Combine(proj, "Données interpolées", "contour_IL_ITP.shp"))
        ' The illustration's shape 0, vertex 2, is expected to be the point (9, 9) warped from the
        ' reference onto the adjusted image.
        Dim expected As Complex = Deformer(src, dst, New Complex(9, 9))
        Assert.Equal(expected.Real, ill.Shape(0).Point(2).x, 6)
        Assert.Equal(expected.Imaginary, ill.Shape(0).Point(2).y, 6)
        ill.Close()
        Assert.True(File.Exists(Path.Combine(proj, "Données interpolées", "Grille_G_ITP.shp")))
    End Sub
End Class
