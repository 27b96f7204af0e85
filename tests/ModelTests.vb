Imports System.IO
Imports System.Numerics
Imports System.Reflection
Imports MapMorphy.My
Imports MapWinGIS

''' <summary>
''' The PCA model window (Principal ToolStripButton55 → TestEspaceTangent2): its distance chart, its exports,
''' links of a type-2 project, stepping through the images; the PCA scree chart of a set with more landmarks.
''' </summary>
Public Class ModelTests
    ''' <summary>A type-2 project with links (internal reference) or the illustration (external reference), taken to the PCA;
    ''' the model window open when asked. Returns the project folder.</summary>
    Private Shared Function Projet(liens As Boolean, Optional modele As Boolean = True, Optional points As String = "points.shp", Optional reference As String = "reference.shp") As String
        Dim data As String = Project.Start(2)
        ' Any points file other than points.shp needs WriteSixLandmarks run on the data folder
        ' first; the scree test passes points6.shp.
        If points <> "points.shp" Then MapMorphy.Tests.Data.WriteSixLandmarks(data)
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, points))
        If liens Then
            Run(Sub() MyProject.Forms.Chargement.RadioButton3.Checked = True)
            Project.Choose(Function() MyProject.Forms.Chargement.Button1, Path.Combine(data, "links.shp"))
            Run(Sub()
                    Dim c = MyProject.Forms.Chargement.ComboBox3
                    c.SelectedIndex = 0
                    ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so
                    ' OnSelectionChangeCommitted is invoked by reflection as a user choice would
                    ' do.
                    GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
                End Sub)
        Else
            Run(Sub() MyProject.Forms.Chargement.RadioButton1.Checked = True)
            Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINTb, Path.Combine(data, reference))
            Run(Sub() Commit(MyProject.Forms.Chargement.ComboBox1b, "Code_pt"))
            ' The external-reference case also loads contour.shp through ButtonC; this is the
            ' illustration that the export test deforms.
            Project.Choose(Function() MyProject.Forms.Chargement.ButtonC, Path.Combine(data, "contour.shp"))
        End If
        Run(Sub()
                Click(MyProject.Forms.Chargement.Button3)
                MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage
            End Sub)
        ' The test data has no scanned files, so loading is expected to ask this one question and
        ' raise nothing else.
        Assert.Equal({"Aucun fichier scanné détecté. Continuer ?"}, TakeMessages())
        Run(Sub()
                MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                Click(MyProject.Forms.Ajustement.Button1)
                Project.Pca()
                ' The model window opens only when modele is True; the grid and scree tests pass
                ' False.
                If modele Then MyProject.Forms.Principal.ToolStripButton55.PerformClick()
            End Sub)
        Return Path.Combine(data, "essai")
    End Function

    ''' <summary>Selects every image on the PCA map with the selection tool, then steps to the first one.</summary>
    Private Shared Sub Selectionner()
        Run(Sub()
                Dim p = MyProject.Forms.Principal
                PipelineTests.SelectionnerImages()
                ' Every image is selected first, so stepping can start; ToolStripButton30 then
                ' steps to the first one.
                p.ToolStripButton30.PerformClick()
            End Sub)
    End Sub

    ''' <summary>The PCA model (F1, F2) of image i (0-based) computed here: reference plus the projection of its residual.</summary>
    Private Shared Function Predit(proj As String, i As Integer, ByRef ref As Complex()) As Complex()
        Dim r0 As Double() = Nothing
        ' Each row of obs is one image's fitted coordinates as x0, y0, x1, y1 and so on, and r0 is
        ' filled with the reference in the same layout.
        Dim obs As Double()() = PipelineTests.Coordonnees(proj, r0)
        Dim v As Double()() = Nothing
        PipelineTests.ValeursPropres(PipelineTests.Covariance(obs), v)
        Dim r As Double() = obs(i).Select(Function(x, k) x - r0(k)).ToArray()
        ' pred = r0 + Σ over f = 0, 1 of (r·v_f)·v_f, so the residual is projected onto the first
        ' two vectors that ValeursPropres fills into v.
        Dim pred As Double() = r0.Select(Function(x, k) x + Enumerable.Range(0, 2).Sum(Function(f) v(f)(k) * r.Select(Function(y, j) y * v(f)(j)).Sum())).ToArray()
        ref = Enumerable.Range(0, r0.Length \ 2).Select(Function(k) New Complex(r0(2 * k), r0(2 * k + 1))).ToArray()
        ' Entries 2k and 2k+1 become point k, so 10 coordinates give 5 complex points.
        Return Enumerable.Range(0, r0.Length \ 2).Select(Function(k) New Complex(pred(2 * k), pred(2 * k + 1))).ToArray()
    End Function

    ''' <summary>Exports through a model menu item, giving the file name in its save dialog; returns the reopened file.</summary>
    Private Shared Function Exporter(item As Func(Of ToolStripMenuItem), chemin As String) As Shapefile
        ' The name is queued before the click, because the save dialog is raised while the click
        ' is being handled.
        Ui.FileNames.Enqueue(chemin)
        Run(Sub() item().PerformClick())
        Return PipelineTests.Ouvrir(chemin)
    End Function

    <Fact>
    Public Sub Model_chart_shows_each_image_pair_and_the_least_squares_line()
        Dim proj As String = Projet(False)
        Assert.True(Run(Function() MyProject.Forms.TestEspaceTangent2.Visible))
        Dim ref As Double() = Nothing
        Dim obs As Double()() = PipelineTests.Coordonnees(proj, ref)
        ' The series are copied inside Run into plain values, with X as the real part and Y as the
        ' imaginary part.
        Dim series = Run(Function() MyProject.Forms.TestEspaceTangent2.Chart1.Series.Select(Function(s) New With {s.Name, s.ChartType, .Pts = s.Points.Select(Function(p) New Complex(p.XValue, p.YValues(0))).ToArray()}).ToArray())
        Assert.Equal({"Pente = 1", "Droite de régression", "'15'"}, series.Select(Function(s) s.Name).ToArray())
        'Un point par paire d'images ; en Y la distance des configurations ajustées projetées
        Dim pts As Complex() = series(2).Pts
        Assert.Equal(DataVisualization.Charting.SeriesChartType.Point, series(2).ChartType)
        ' 6 images give 6·5/2 = 15 pairs.
        Assert.Equal(6 * 5 / 2, pts.Length)
        Dim dist As New List(Of Double)
        For i As Integer = 0 To 5
            For k As Integer = i + 1 To 5
                ' Pairs are listed in the order (0,1), (0,2) … (0,5), (1,2) and so on, the order
                ' the chart's points are expected in. Each value is the Euclidean distance between
                ' two rows of obs.
                dist.Add(Math.Sqrt(obs(i).Select(Function(x, j) (x - obs(k)(j)) ^ 2).Sum()))
            Next
        Next
        For n As Integer = 0 To 14
            Assert.Equal(dist(n), pts(n).Imaginary, 9)
        Next
        'Droite de moindres carrés par l'origine des points, et droite de pente 1, jusqu'au plus grand X
        Dim pente As Double = pts.Sum(Function(p) p.Real * p.Imaginary) / pts.Sum(Function(p) p.Real ^ 2)
        Dim xmax As Double = pts.Max(Function(p) p.Real)
        ' The slope-1 line runs from the origin to (xmax, xmax).
        Assert.Equal({Complex.Zero, New Complex(xmax, xmax)}, series(0).Pts)
        Assert.Equal(Complex.Zero, series(1).Pts(0))
        Assert.Equal(xmax, series(1).Pts(1).Real)
        Assert.InRange(series(1).Pts(1).Imaginary - pente * xmax, -0.0000001, 0.0000001)
        ' The label ends with the slope rounded to 5 decimals.
        Assert.EndsWith("pente =" & CStr(Math.Round(pente, 5)), Run(Function() MyProject.Forms.TestEspaceTangent2.ToolStripLabel1.Text))
        Assert.Equal("Comparaison des distances entre images", Run(Function() MyProject.Forms.TestEspaceTangent2.Chart1.Titles(0).Text))
        Dim reg As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "Test ACP", "test_Reg.shp"))
        ' The second point of the line saved in test_Reg.shp must equal the end point of the
        ' chart's line.
        Assert.Equal(series(1).Pts(1).Imaginary, reg.Shape(0).Point(1).y, 12)
        reg.Close()
    End Sub

    <Fact>
    Public Sub The_PCA_map_shows_the_grid_and_illustration_of_the_model()
        Dim proj As String = Projet(False, False)
        Assert.Empty(TakeMessages())
        Dim g As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "Grilles", "Grille_ACP_G.shp"))
        ' Only the cell count of the base grid is kept; the PCA layer must hold this count for
        ' each model.
        Dim mailles As Integer = g.NumShapes
        g.Close()
        'Grille et illustration du modèle sur la carte ACP, avec leurs formes, et écrites dans leurs fichiers
        Dim couches = Run(Function() Enumerable.Range(0, Layers.Ax(2).NumLayers).Select(Function(i) Layers.Ax(2).LayerHandle(i)).Select(Function(h) Layers.Ax(2).LayerName(h) & " " & Layers.Ax(2).Shapefile(h).NumShapes).ToArray())
        'Chaque maille et l'illustration pour les quatre modèles extrêmes (ID_Modele 0 à 3)
        Assert.Contains("Grilles_ACP_ITP (0/" & 4 * mailles & ") " & 4 * mailles, couches)
        Assert.Contains("Illustrations_ACP (0/4) 4", couches)
        For Each f In {Path.Combine(proj, "Grilles", "Grilles_ACP_ITP.shp"), Path.Combine(proj, "Illustrations ACP", "Illustrations_ACP.shp")}
            Dim sf As Shapefile = PipelineTests.Ouvrir(f)
            Assert.True(sf.NumShapes > 0, f)
            sf.Close()
        Next
    End Sub

    <Fact>
    Public Sub Model_exports_its_grid_and_illustrations_as_shapefiles()
        Dim proj As String = Projet(False)
        Selectionner()
        Run(Sub() MyProject.Forms.Principal.ToolStripButton32.PerformClick())
        ' ToolStripButton32 steps on to the second image, and the window title ends with its
        ' number.
        Assert.EndsWith(": 2", Run(Function() MyProject.Forms.TestEspaceTangent2.Text))
        'Illustration du modèle dessinée comme l'illustration interpolée de la carte
        Dim styles As String() = Run(Function() {MapMorphy.Module2.shapillust2.DefaultDrawingOptions, Layers.Ax(1).Shapefile(Layers.Handle("contour_IL_ITP")).DefaultDrawingOptions}.Select(Function(d) d.FillVisible & " " & d.LineVisible & " " & d.LineColor).ToArray())
        Assert.Equal(styles(1), styles(0))
        Dim ref As Complex() = Nothing
        ' Index 1 is zero-based, so it is the second image, the one shown after stepping.
        Dim pred As Complex() = Predit(proj, 1, ref)
        'Grille exportée : celle du modèle affiché
        Dim g As Shapefile = Exporter(Function() MyProject.Forms.TestEspaceTangent2.ExporterLaGrilleToolStripMenuItem, Path.Combine(proj, "grille modèle.shp"))
        Assert.Equal(Run(Function() MapMorphy.Module2.sfgrillemodel.NumShapes), g.NumShapes)
        ' Shape 23, point 2 is checked as a sample, against the in-memory grid to 9 decimals.
        Assert.Equal(Run(Function() MapMorphy.Module2.sfgrillemodel.Shape(23).Point(2).x), g.Shape(23).Point(2).x, 9)
        Assert.Equal(Run(Function() MapMorphy.Module2.sfgrillemodel.Shape(23).Point(2).y), g.Shape(23).Point(2).y, 9)
        g.Close()
        'Illustration exportée : le contour suit la déformation de la référence vers le modèle de l'image 2
        Dim il As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "Illustrations", "contour_IL.shp"))
        ' Vertex 2 of the source contour is deformed below and compared with the exported one.
        Dim sommet As New Complex(il.Shape(0).Point(2).x, il.Shape(0).Point(2).y)
        il.Close()
        Dim ill As Shapefile = Exporter(Function() MyProject.Forms.TestEspaceTangent2.ExporterLesIllustrationsToolStripMenuItem, Path.Combine(proj, "contour modèle.shp"))
        Assert.Equal(1, ill.NumShapes)
        Dim attendu As Complex = PipelineTests.Deformer(ref, pred, sommet)
        Assert.Equal(attendu.Real, ill.Shape(0).Point(2).x, 6)
        Assert.Equal(attendu.Imaginary, ill.Shape(0).Point(2).y, 6)
        ill.Close()
        Assert.Empty(TakeMessages())
    End Sub

    <Fact>
    Public Sub Links_of_a_type_2_project_follow_the_model_of_each_image_stepped_to_and_are_exported()
        Dim proj As String = Projet(True)
        Assert.Empty(TakeMessages())
        Selectionner()
        Dim ref As Complex() = Nothing
        'Dernière image puis précédente : titre et liaison sur les points du modèle de l'image
        For Each pas In {(6, "ToolStripButton33"), (5, "ToolStripButton31")}
            ' The button is looked up by name through reflection, public or not, and clicked.
            Run(Sub() CType(GetType(MapMorphy.Principal).GetProperty(pas.Item2, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(MyProject.Forms.Principal), ToolStripButton).PerformClick())
            Assert.EndsWith(": " & pas.Item1, Run(Function() MyProject.Forms.TestEspaceTangent2.Text))
            ' Image numbers in the title are 1-based and Predit is 0-based, hence pas.Item1 - 1.
            Dim pred As Complex() = Predit(proj, pas.Item1 - 1, ref)
            ' The last ';' part of the serialized shape is split on '|' into x, y, x, y…; the
            ' first three points are read.
            Dim lien As String() = Run(Function() MapMorphy.Module2.shapillust2.Shape(0).SerializeToString()).Split(";"c).Last().Split("|"c)
            For k As Integer = 0 To 2
                Assert.Equal(pred(k).Real, Double.Parse(lien(2 * k)), 6)
                Assert.Equal(pred(k).Imaginary, Double.Parse(lien(2 * k + 1)), 6)
            Next
        Next
        Dim l As Shapefile = Exporter(Function() MyProject.Forms.TestEspaceTangent2.ExporterLesLiaisonsToolStripMenuItem, Path.Combine(proj, "liaisons modèle.shp"))
        Assert.Equal(ShpfileType.SHP_POLYLINE, l.ShapefileType)
        ' The exported link must serialize exactly like the one shown for the current image.
        Assert.Equal(Run(Function() MapMorphy.Module2.shapillust2.Shape(0).SerializeToString()), l.Shape(0).SerializeToString())
        l.Close()
        Assert.Empty(TakeMessages())
    End Sub

    <Fact>
    Public Sub Scree_chart_shows_the_variance_share_of_the_first_N_factors_chosen_in_ComboBox5()
        ' The six-landmark files are used, and the model window is not opened.
        Dim proj As String = Projet(False, False, "points6.shp", "reference6.shp")
        Assert.Empty(TakeMessages())
        Dim ref As Double() = Nothing
        Dim cov As Double(,) = PipelineTests.Covariance(PipelineTests.Coordonnees(proj, ref))
        ' The trace, the sum of the 12 variances, is the total that each share is divided by.
        Dim trace As Double = Enumerable.Range(0, 12).Sum(Function(i) cov(i, i))
        Dim vp As Double() = PipelineTests.ValeursPropres(cov)
        'Six points : 12 coordonnées, choix de 10 à 11 facteurs
        Assert.Equal({"10", "11"}, Run(Function() MyProject.Forms.ACP.ComboBox5.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray()))
        Dim serie As Double() = Run(Function()
                                        ' Index 1 is "11", so the chart shows 11 bars.
                                        MyProject.Forms.ACP.ComboBox5.SelectedIndex = 1
                                        Return MyProject.Forms.ACP.Chart1.Series(0).Points.Select(Function(p) p.YValues(0)).ToArray()
                                    End Function)
        Assert.Equal(11, serie.Length)
        For k As Integer = 0 To 10
            ' Each bar is an eigenvalue as a percentage of the trace: an eigenvalue of 3 out of a
            ' trace of 12 gives 25.
            Assert.Equal(vp(k) / trace * 100, serie(k), 4)
        Next
        Assert.Empty(TakeMessages())
    End Sub
End Class
