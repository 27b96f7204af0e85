Imports System.IO
Imports MapMorphy.My
Imports MapWinGIS

''' <summary>
''' A type-3 project: Ajustement, Grilles and ACP, the geographic image layer images_EG, then
''' Cartographie (Grille_géo): the grid of averaged scores, its classes, colours and statistics.
''' </summary>
Public Class GeoTests
    ''' <summary>Images, external reference, locations (Code_img) and a geographic layer loaded, then Ajustement, Grilles and ACP.</summary>
    Private Shared Function Acp3() As String
        ' Project.Load(3) returns the data folder; the project itself is built in its subfolder
        ' essai.
        Dim data As String = Project.Load(3)
        Run(Sub() MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage)
        ' Exactly one message is expected after loading; its text is not checked.
        Assert.Single(TakeMessages())
        Run(Sub()
                MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                ' Ajustement and then ACP run in one Run call, in that order, so every test built
                ' on this finds the ACP results written.
                Click(MyProject.Forms.Ajustement.Button1)
                Project.Pca()
            End Sub)
        Return Path.Combine(data, "essai")
    End Function

    ''' <summary>Cartographie → Grille_géo, a grid of the given number of cells built (Button2).</summary>
    Private Shared Function Grille(mailles As String) As String
        Dim proj As String = Acp3()
        Run(Sub()
                MyProject.Forms.Principal.CartographieToolStripMenuItem.PerformClick()
                ' The number typed into TextBox2 divides the widened extent of the locations: 5
                ' gives cells 8 wide and 20 gives cells 2 wide, as the tests' own notes work out.
                ' Button2 then builds the grids.
                MyProject.Forms.Grille_géo.TextBox2.Text = mailles
                Click(MyProject.Forms.Grille_géo.Button2)
            End Sub)
        Return proj
    End Function

    Private Shared Function Champ(sf As Shapefile, nom As String) As Integer
        ' Single throws if the field name is missing or appears twice, so each lookup also checks
        ' that the name is unique.
        Return Enumerable.Range(0, sf.NumFields).Single(Function(f) sf.Field(f).Name = nom)
    End Function

    <Fact>
    Public Sub ACP_of_a_type_3_project_places_each_image_at_its_location_in_images_EG()
        Dim proj As String = Acp3()
        Assert.Empty(TakeMessages())
        Assert.True(MapMorphy.Module1.quittb)
        Dim em As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "ACP", "Images_EM.shp"))
        Dim eg As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "Localisation", "images_EG.shp"))
        Assert.Equal(6, eg.NumShapes)
        ' images_EG must carry the same fields as Images_EM, in the same order, with F5 among
        ' them.
        Assert.Equal(Enumerable.Range(0, em.NumFields).Select(Function(f) em.Field(f).Name), Enumerable.Range(0, eg.NumFields).Select(Function(f) eg.Field(f).Name))
        Assert.Contains("F5", Enumerable.Range(0, eg.NumFields).Select(Function(f) eg.Field(f).Name))
        For i As Integer = 0 To 5
            ' Column 1 holds the image code, and each point must stand where Data.Write places
            ' that code: code 4 at (110, 210).
            Dim code As Integer = CInt(eg.CellValue(1, i))
            Assert.Equal(100 + 10 * (code Mod 3), eg.Shape(i).Point(0).x)
            Assert.Equal(200 + 10 * (code \ 3), eg.Shape(i).Point(0).y)
            ' Every attribute matches Images_EM row by row, so the rows of both layers come in the
            ' same order.
            For f As Integer = 0 To em.NumFields - 1
                Assert.Equal(em.CellValue(f, i), eg.CellValue(f, i))
            Next
        Next
        ' Each code from 1 to 6 appears once, so no image is missed or repeated.
        Assert.Equal(New HashSet(Of Integer)({1, 2, 3, 4, 5, 6}), New HashSet(Of Integer)(Enumerable.Range(0, 6).Select(Function(i) CInt(eg.CellValue(1, i)))))
        em.Close()
        eg.Close()
        ' The selected layer of map 3 must be images_EG, and selshapefile2 must hold its six
        ' shapes.
        Assert.Equal("images_EG (0/6)", Run(Function() MyProject.Forms.Principal.AxMap3.get_LayerName(MapMorphy.Module1.sellayb)))
        Assert.Equal(6, Run(Function() MapMorphy.Module1.selshapefile2.NumShapes))
        Dim ax = Run(Function() MyProject.Forms.Principal.AxMap1)
        ' Map 1 must also show the layer of the five reference landmarks.
        Assert.Contains("Points_de_référence (0/5)", Run(Function() Enumerable.Range(0, ax.NumLayers).Select(Function(i) ax.get_LayerName(ax.get_LayerHandle(i))).ToArray()))
    End Sub

    <Fact>
    Public Sub Grille_géo_averages_the_scores_of_the_images_in_each_cell()
        Dim proj As String = Grille("5")
        Assert.Empty(TakeMessages())
        Dim eg As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "Localisation", "images_EG.shp"))
        Dim g As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "Grilles", "Grillegeo_G.shp"))
        Assert.Equal({"ID", "Fact1", "Fact2", "Fact3", "Fact4", "Fact5", "Fact6"}, Enumerable.Range(0, g.NumFields).Select(Function(f) g.Field(f).Name).ToArray())
        'Étendue des localisations (100–120, 200–220) élargie de 10 : mailles de 40 / 5 = 8, 40 / 8 + 0,5 arrondi à 6 par côté
        Assert.Equal(36, g.NumShapes)
        Dim sources As String() = {"F1", "F2", "F3", "F4", "F5", "ID_image"}
        Dim attendu As New List(Of Double())
        For c As Integer = 0 To g.NumShapes - 1
            Dim e As Extents = g.Shape(c).Extents
            ' Every cell is 8 wide, to six decimals.
            Assert.Equal(8, e.xMax - e.xMin, 6)
            ' A location counts for a cell only when it lies strictly inside it. If the 8-wide
            ' cells start at 90 and 190, their borders fall at 98, 106, 114, 122 and 198, 206,
            ' 214, 222, and none of these is a location coordinate, so no location is dropped.
            Dim dedans = Enumerable.Range(0, eg.NumShapes).Where(Function(i) eg.Shape(i).Point(0).x > e.xMin AndAlso eg.Shape(i).Point(0).x < e.xMax AndAlso eg.Shape(i).Point(0).y > e.yMin AndAlso eg.Shape(i).Point(0).y < e.yMax).ToList()
            ' ID equals the cell's index.
            Assert.Equal(CDbl(c), CDbl(g.CellValue(0, c)))
            For f As Integer = 1 To 6
                Dim k As Integer = Champ(eg, sources(f - 1))
                ' Fact1 to Fact6 are the averages of F1 to F5 and ID_image over the locations
                ' inside the cell; a cell with no location holds 0. Values are compared to nine
                ' decimals.
                Assert.Equal(If(dedans.Count = 0, 0, dedans.Average(Function(i) CDbl(eg.CellValue(k, i)))), CDbl(g.CellValue(f, c)), 9)
            Next
            If dedans.Count > 0 Then attendu.Add(Enumerable.Range(1, 6).Select(Function(f) CDbl(g.CellValue(f, c))).ToArray())
        Next
        ' Any two locations differ by at least 10 on x or on y, more than a cell's 8. No two
        ' therefore share a cell, and exactly six cells are filled.
        Assert.Equal(6, attendu.Count)
        'Grillegeo2 : les seules mailles renseignées, renumérotées
        Dim g2 As Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, "Grilles", "Grillegeo2_G.shp"))
        Assert.Equal(6, g2.NumShapes)
        For c As Integer = 0 To 5
            Assert.Equal(CDbl(c), CDbl(g2.CellValue(0, c)))
            ' Grillegeo2 keeps the filled cells of Grillegeo in their order, with IDs renumbered 0
            ' to 5.
            Assert.Equal(attendu(c), Enumerable.Range(1, 6).Select(Function(f) CDbl(g2.CellValue(f, c))).ToArray())
        Next
        eg.Close()
        g.Close()
        g2.Close()
        ' Once the grid is built, the classification group is enabled and Fact1 is chosen.
        Assert.True(Run(Function() MyProject.Forms.Grille_géo.GroupBox2.Enabled AndAlso CStr(MyProject.Forms.Grille_géo.ComboBox2.SelectedItem) = "Fact1"))
    End Sub
    ''' <summary>The rows of Grille_géo's class table: colour, name, expression, count.</summary>
    Private Shared Function Classes() As (couleur As Drawing.Color, nom As String, expr As String, n As Integer)()
        ' The back colour of cell 0 is the class colour; cells 1 to 3 give the name, the
        ' expression and the count.
        Return Run(Function() MyProject.Forms.Grille_géo.DataGridView2.Rows.Cast(Of DataGridViewRow).Select(Function(r) (r.Cells(0).Style.BackColor, CStr(r.Cells(1).Value), CStr(r.Cells(2).Value), CInt(r.Cells(3).Value))).ToArray())
    End Function

    ''' <summary>Classifies a field (Fact1) of Grillegeo2 in 3 classes with the method at index m of ComboBox3 (Générer).</summary>
    Private Shared Sub Classer(m As Integer, Optional champ As String = "Fact1")
        Run(Sub()
                Dim g = MyProject.Forms.Grille_géo
                g.ComboBox2.SelectedItem = champ
                ' As the tests use ComboBox3's indices: 0 quantiles, 1 equal intervals, 2 to 5
                ' standard deviations, 6 Jenks, 7 arithmetic progression, 8 manual.
                g.ComboBox3.SelectedIndex = m
                g.ComboBox4.SelectedItem = "3"
                Click(g.Button5)
            End Sub)
    End Sub

    <Fact>
    Public Sub Grille_géo_classifies_the_scores_with_each_method()
        Dim proj As String = Grille("5")
        ' Column 1 is Fact1, read for each of the six cells of Grillegeo2.
        Dim v As Double() = Run(Function() Enumerable.Range(0, MapMorphy.Module2.shpgrillegeo2.NumShapes).Select(Function(i) CDbl(MapMorphy.Module2.shpgrillegeo2.CellValue(1, i))).ToArray())
        Dim s As Double() = v.OrderBy(Function(x) x).ToArray()
        Dim mn As Double = s(0), mx As Double = s(5)
        Dim moy As Double = v.Sum() / 6
        ' This is the population standard deviation: the sum is divided by 6, not 5.
        Dim et As Double = Math.Sqrt(v.Sum(Function(x) (x - moy) ^ 2) / 6)
        ' Counts the values per class as [b0, b1), [b1, b2) and, for the last class, [b2, b3], so
        ' that the maximum is counted. With b = {0, 1, 2, 3}, a value of 3 falls in the third
        ' class.
        Dim compter = Function(b As Double()) Enumerable.Range(0, 3).Select(Function(k) v.Count(Function(x) x >= b(k) AndAlso If(k = 2, x <= b(3), x < b(k + 1)))).ToArray()
        ' The last class uses '<='. ToString("R") follows the current culture, so the form's
        ' expressions must write numbers the same way to match.
        Dim expressions = Function(b As Object()) Enumerable.Range(0, 3).Select(Function(k) "[Fact1]>=" & CDbl(b(k)).ToString("R") & " AND [Fact1]<" & If(k = 2, "=", "") & CDbl(b(k + 1)).ToString("R")).ToArray()
        'Quantiles, égale amplitude, Jenks : trois classes qui couvrent toutes les mailles
        Classer(0)
        ' Six values in three quantile classes give two values each.
        Assert.Equal({2, 2, 2}, Classes().Select(Function(c) c.n).ToArray())
        Classer(1)
        Assert.Equal(compter({mn, mn + (mx - mn) / 3, mn + 2 * (mx - mn) / 3, mx}), Classes().Select(Function(c) c.n).ToArray())
        Classer(6)
        ' Jenks is checked only for giving three classes that together hold all six cells.
        Assert.Equal(3, Classes().Length)
        Assert.Equal(6, Classes().Sum(Function(c) c.n))
        'Écarts types autour de la moyenne ou de 0 (demi-largeur 1/2 ou 1/4 d'écart type), bornes hors valeurs ramenées
        For Each cas In {(2, moy, 0.5), (3, moy, 0.25), (4, 0.0, 0.5), (5, 0.0, 0.25)}
            Classer(cas.Item1)
            ' The lower inner bound is the centre minus the half-width, rounded to 7 decimals and
            ' raised to the minimum when below it; an upper bound above the maximum becomes
            ' maximum + 1. For example, with centre 0, et 0.02, half-width 0.5 and maximum 0.008,
            ' the bounds are −0.01 and 1.008, and the last class stays empty.
            Dim b1 As Double = Math.Max(Math.Round(cas.Item2 - cas.Item3 * et, 7), mn)
            Dim b2 As Double = Math.Round(cas.Item2 + cas.Item3 * et, 7)
            If b2 > mx Then b2 = mx + 1
            Dim c = Classes()
            Assert.Equal(expressions({mn, b1, b2, mx}), c.Select(Function(x) x.expr).ToArray())
            Assert.Equal(compter({mn, b1, b2, mx}), c.Select(Function(x) x.n).ToArray())
            Assert.Equal(6, c.Sum(Function(x) x.n))
        Next
        'Progression arithmétique : largeurs 1, 2, 3 fois l'étendue / 6
        Classer(7)
        ' Widths are t, 2t and 3t with t = range / 6. For a range from 0 to 6, the bounds are 0,
        ' 1, 3 and 6.
        Dim t As Double = (mx - mn) / 6
        Dim p As Double() = {mn, mn + t, mn + t + 2 * t, mx}
        Assert.Equal(expressions({p(0), p(1), p(2), p(3)}), Classes().Select(Function(x) x.expr).ToArray())
        Assert.Equal(compter(p), Classes().Select(Function(x) x.n).ToArray())
        'Manuelle : trois classes à saisir
        Classer(8)
        ' Manual classes get a placeholder expression asking for the two bounds, and they count no
        ' cell.
        Assert.Equal({" [Saisir les deux bornes séparées par un ';']", " [Saisir les deux bornes séparées par un ';']", " [Saisir les deux bornes séparées par un ';']"}, Classes().Select(Function(x) x.expr).ToArray())
        Assert.Equal(0, Classes().Sum(Function(c) c.n))
        Assert.Empty(TakeMessages())
    End Sub
    <Fact>
    Public Sub Grille_géo_with_locations_on_cell_borders_gives_each_touching_cell_their_scores_and_natural_breaks_its_3_classes()
        Grille("20")
        'Mailles de 2 : chaque localisation est au coin de quatre mailles, qui la contiennent toutes
        Dim v As Double() = Run(Function() Enumerable.Range(0, MapMorphy.Module2.shpgrillegeo2.NumShapes).Select(Function(i) CDbl(MapMorphy.Module2.shpgrillegeo2.CellValue(3, i))).ToArray())
        ' Each of the six locations touches four cells and no cell is shared, since the locations
        ' are 10 apart and the cells 2 wide; that makes 24 filled cells.
        Assert.Equal(24, v.Length)
        ' Every filled cell holds a number, not NaN.
        Assert.DoesNotContain(v, Function(x) Double.IsNaN(x))
        'Jenks en 3 classes sur Fact3 (la plus haute valeur seule dans la dernière) : trois classes qui couvrent toutes les mailles
        Classer(6, "Fact3")
        Dim c = Classes()
        Assert.Equal(3, c.Length)
        ' The class counts must add up to all 24 cells.
        Assert.Equal(v.Length, c.Sum(Function(x) x.n))
        Assert.Empty(TakeMessages())
    End Sub
    <Fact>
    Public Sub Grille_géo_colours_the_classes_with_the_chosen_ramp_and_gives_their_statistics()
        Grille("5")
        'Dégradé 9 (vert, jaune, rouge) choisi avec Button4, puis classes d'égale amplitude
        Run(Sub()
                ' Button4 opens couleurs_classées, index 8 is the ninth ramp, and that form's
                ' Button1 confirms it.
                Click(MyProject.Forms.Grille_géo.Button4)
                MyProject.Forms.couleurs_classées.ListBox1.SelectedIndex = 8
                Click(MyProject.Forms.couleurs_classées.Button1)
            End Sub)
        Classer(1)
        Dim c = Classes()
        Assert.Equal({"0,140,0", "255,255,0", "220,0,0"}, c.Select(Function(x) x.couleur.R & "," & x.couleur.G & "," & x.couleur.B).ToArray())
        Dim fill As UInteger() = Run(Function() Enumerable.Range(0, 3).Select(Function(i) MapMorphy.Module2.shpgrillegeo2.Categories(i).DrawingOptions.FillColor).ToArray())
        ' The categories' fill colours must equal the table colours as Win32 colours (0x00BBGGRR):
        ' 220,0,0 gives 220, 0,140,0 gives 35840 and 255,255,0 gives 65535.
        Assert.Equal(c.Select(Function(x) CUInt(Drawing.ColorTranslator.ToWin32(x.couleur))).ToArray(), fill)
        'Statistiques (Button1) : effectif, extrêmes, moyenne, médiane, variance, variances inter et intra-classes
        Dim v As Double() = Run(Function() Enumerable.Range(0, 6).Select(Function(i) CDbl(MapMorphy.Module2.shpgrillegeo2.CellValue(1, i))).ToArray())
        ' ShapeCategory gives each cell's class index, from 0 to 2, which is used to group the
        ' values.
        Dim classe As Integer() = Run(Function() Enumerable.Range(0, 6).Select(Function(i) MapMorphy.Module2.shpgrillegeo2.ShapeCategory(i)).ToArray())
        Dim texte As String = Run(Function()
                                      Click(MyProject.Forms.Grille_géo.Button1)
                                      Return MyProject.Forms.Statdiscret.RichTextBox1.Text
                                  End Function)
        ' Each report line reads 'label : value'. The value is parsed in the current culture, so
        ' the report must write it that way.
        Dim lu As Dictionary(Of String, Double) = texte.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).ToDictionary(Function(l) l.Split(":"c)(0).Trim(), Function(l) Double.Parse(l.Split(":"c)(1).Trim()))
        Dim s As Double() = v.OrderBy(Function(x) x).ToArray()
        Dim moy As Double = v.Average()
        Dim groupes = Enumerable.Range(0, 3).Select(Function(k) Enumerable.Range(0, 6).Where(Function(i) classe(i) = k).Select(Function(i) v(i)).ToArray()).ToArray()
        Assert.Equal(6, lu("Effectif"))
        Assert.Equal(s(0), lu("Minimum"), 12)
        Assert.Equal(s(5), lu("Maximum"), 12)
        Assert.Equal(moy, lu("Moyenne"), 1.0E-6)
        ' The median of six values is the mean of the third and fourth in sorted order.
        Assert.Equal((s(2) + s(3)) / 2, lu("Médiane"), 1.0E-6)
        Assert.Equal(v.Sum(Function(x) (x - moy) ^ 2) / 6, lu("Variance"), 1.0E-6)
        Assert.Equal(Math.Sqrt(v.Sum(Function(x) (x - moy) ^ 2) / 6), lu("Ecart type"), 1.0E-6)
        ' The between-class variance divides by classes − 1 = 2, and the within-class variance by
        ' cells − classes = 6 − 3 = 3.
        Assert.Equal(groupes.Sum(Function(g) g.Length * (g.Average() - moy) ^ 2) / 2, lu("Variance intergroupe"), 1.0E-6)
        Assert.Equal(groupes.Sum(Function(g) g.Sum(Function(x) (x - g.Average()) ^ 2)) / 3, lu("Variance intragroupe"), 1.0E-6)
        Assert.Empty(TakeMessages())
    End Sub
    <Fact>
    Public Sub Grille_géo_puts_a_minimum_and_a_maximum_written_with_17_digits_in_the_first_and_last_classes()
        Grille("5")
        'Fact2 de deux mailles porté à des valeurs que System.Data lirait à 15 chiffres hors de leur classe
        Dim g As Shapefile = Run(Function() MapMorphy.Module2.shpgrillegeo2)
        Dim v As Double() = Run(Function() Enumerable.Range(0, 6).Select(Function(i) CDbl(g.CellValue(2, i))).ToArray())
        ' Finds the cells holding the smallest and the largest Fact2, taking the first occurrence
        ' of each.
        Dim mn As Integer = Array.IndexOf(v, v.Min()), mx As Integer = Array.IndexOf(v, v.Max())
        Run(Sub()
                g.EditCellValue(2, mn, -0.043701198680402564)
                g.EditCellValue(2, mx, 0.080821704948703624)
            End Sub)
        'Quantiles, égale amplitude, Jenks
        For Each m In {0, 1, 6}
            Classer(m, "Fact2")
            Assert.Equal(6, Classes().Sum(Function(c) c.n))
            ' The minimum must fall in class 0 and the maximum in class 2. This holds only if the
            ' bounds are compared as Double: the Table stub's ToDataExpression writes decimals
            ' with an exponent, which System.Data reads as Double.
            Assert.Equal({0, 2}, Run(Function() {g.ShapeCategory(mn), g.ShapeCategory(mx)}))
        Next
        Assert.Empty(TakeMessages())
    End Sub
End Class
