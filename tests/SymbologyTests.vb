Imports System.Drawing
Imports System.Reflection
Imports MapMorphy.My

''' <summary>Symbology of the layers of Legend1: SymSURFACE (lines, polygons), SymbologiePOINT, Symboles, Contours.</summary>
Public Class SymbologyTests
    ''' <summary>A click on a cell (OnCellClick) or the end of its edit (OnCellValidated), as the grid raises them.</summary>
    Private Shared Sub Cell(g As DataGridView, ev As String, col As Integer, row As Integer, Optional value As Object = Nothing)
        ' The value is written first so the handler finds the edited text in the cell, as after a
        ' real edit. The handler is found by name together with its DataGridViewCellEventArgs
        ' parameter, so the same helper serves both OnCellClick and OnCellValidated.
        If value IsNot Nothing Then g.Rows(row).Cells(col).Value = value
        GetType(DataGridView).GetMethod(ev, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(DataGridViewCellEventArgs)}, Nothing).Invoke(g, {New DataGridViewCellEventArgs(col, row)})
    End Sub

    ''' <summary>The user enters a tab page (Enter), as a click on its tab does.</summary>
    Private Shared Sub Enter(p As TabPage)
        CType(p.Parent, TabControl).SelectedTab = p
        ' OnEnter is invoked after the selection so the page's Enter handler runs whether or not
        ' selecting the tab raised it.
        GetType(Control).GetMethod("OnEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p, {EventArgs.Empty})
    End Sub

    ''' <summary>The colour the user picks in the next colour dialog shown (its OK button pressed).</summary>
    Private Shared Sub Colour(dlg As ColorDialog, c As Color)
        ' The dialog's private form is read now, and a background thread then polls it every 100
        ' ms, up to 100 times, about 10 s. Once the form is visible, the thread posts through
        ' BeginInvoke a call that sets the colour and runs the OK handler, so ShowDialog on the
        ' program's thread returns with that colour. Colour must therefore be called before the
        ' click that opens the dialog.
        Dim f As Form = CType(GetType(CommonDialog).GetField("form", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Form)
        Dim t As New Threading.Thread(Sub()
                                          For n As Integer = 1 To 100
                                              If f.Visible Then
                                                  f.BeginInvoke(Sub()
                                                                    dlg.Color = c
                                                                    GetType(ColorDialog).GetMethod("OnClickOkButton", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {dlg, EventArgs.Empty})
                                                                End Sub)
                                                  Exit Sub
                                              End If
                                              Threading.Thread.Sleep(100)
                                          Next
                                      End Sub)
        ' As a background thread, the poller does not keep the test process alive while it waits.
        t.IsBackground = True
        t.Start()
    End Sub

    Private Shared Function Layer(name As String) As MapWinGIS.Shapefile
        ' Layers are looked up on the first map through the handle found for their name.
        Return MyProject.Forms.Principal.AxMap1.Shapefile(Handle(name))
    End Function

    Private Shared Function Win32(c As Color) As UInteger
        ' MapWinGIS stores colours as Win32 values, with red in the low byte. So (200, 30, 40)
        ' becomes 40·65536 + 30·256 + 200 = 2629320, the form in which the drawing options are
        ' compared.
        Return CUInt(ColorTranslator.ToWin32(c))
    End Function

    <Fact>
    Public Sub SymSURFACE_restyles_a_polygon_layer_by_colour_classes_and_outline()
        LoadStyled()
        Run(Sub()
                Menu("parcels_IL", Function(c) c.SymbologieToolStripMenuItem)
                Dim s = MyProject.Forms.SymSURFACE, sf = Layer("parcels_IL"), dlg = MyProject.Forms.Principal.ColorDialog1
                Assert.True(s.Visible)
                ' While SymSURFACE is open, Contrôle is disabled; Button8 enables it again at the
                ' end.
                Assert.False(MyProject.Forms.Contrôle.Enabled)
                Assert.Equal({"ID", "Surf"}, s.ComboBox1.Items.Cast(Of String)().ToArray())
                'Couleur unique, remplissage masqué puis affiché
                Colour(dlg, Color.FromArgb(200, 30, 40))
                ' Colour is set up before Button4 opens the dialog, and the single fill colour
                ' must then equal the picked colour.
                Click(s.Button4)
                Assert.Equal(Win32(dlg.Color), sf.DefaultDrawingOptions.FillColor)
                ' Unchecking CheckBox2 hides the fill at once, without another button.
                s.CheckBox2.Checked = False
                Assert.False(sf.DefaultDrawingOptions.FillVisible)
                s.CheckBox2.Checked = True
                'Dégradé 4 (blanc → bleu), quantiles en 2 classes sur Surf (10, 20, 30, 40)
                Click(s.Button1)
                MyProject.Forms.couleurs_classées.ListBox1.SelectedIndex = 3
                Click(MyProject.Forms.couleurs_classées.Button1)
                s.ComboBox1.SelectedItem = "Surf"
                s.ComboBox2.SelectedIndex = 0
                s.ComboBox3.SelectedItem = "2"
                Click(s.Button3)
                ' Two quantile classes over 10, 20, 30, 40 put the first two shapes in class 0 and
                ' the last two in class 1.
                Assert.Equal(2, sf.Categories.Count)
                Assert.Equal({0, 0, 1, 1}, Enumerable.Range(0, 4).Select(Function(i) sf.ShapeCategory(i)).ToArray())
                ' The two classes take the ends of the ramp: white and (0, 0, 160).
                Assert.Equal({Win32(Color.White), Win32(Color.FromArgb(0, 0, 160))}, {sf.Categories(0).DrawingOptions.FillColor, sf.Categories(1).DrawingOptions.FillColor})
                ' Column 3 of the grid counts the shapes in each class: 2 and 2.
                Assert.Equal({2, 2}, {CInt(s.DataGridView1.Rows(0).Cells(3).Value), CInt(s.DataGridView1.Rows(1).Cells(3).Value)})
                'Couleur d'une classe (colonne 0)
                Colour(dlg, Color.FromArgb(0, 128, 0))
                ' A click in column 0 of row 1 opens the colour dialog for class 1 alone.
                Cell(s.DataGridView1, "OnCellClick", 0, 1)
                Assert.Equal(Win32(dlg.Color), sf.Categories(1).DrawingOptions.FillColor)
                'Statistiques
                Click(s.Button2)
                Assert.Contains("Effectif : 4", MyProject.Forms.Statdiscret.RichTextBox1.Text)
                ' The mean of 10, 20, 30, 40 is 100 / 4 = 25.
                Assert.Contains("Moyenne : 25", MyProject.Forms.Statdiscret.RichTextBox1.Text)
                'Bornes manuelles saisies dans la grille, puis libellé renommé
                s.ComboBox2.SelectedIndex = 8
                Click(s.Button3)
                ' Each bound cell takes "low high". The last class uses <= so 40 stays in, and the
                ' others use <, so 15 falls in class 1. The values 10 | 20, 30, 40 then give
                ' counts 1 and 3.
                Cell(s.DataGridView1, "OnCellValidated", 2, 0, "10 15")
                Cell(s.DataGridView1, "OnCellValidated", 2, 1, "15 40")
                Assert.Equal({"[Surf]>=10 AND [Surf]<15", "[Surf]>=15 AND [Surf]<=40"}, {sf.Categories(0).Expression, sf.Categories(1).Expression})
                Assert.Equal({0, 1, 1, 1}, Enumerable.Range(0, 4).Select(Function(i) sf.ShapeCategory(i)).ToArray())
                Assert.Equal({1, 3}, {CInt(s.DataGridView1.Rows(0).Cells(3).Value), CInt(s.DataGridView1.Rows(1).Cells(3).Value)})
                ' Column 1 holds the label, and validating it renames the category.
                Cell(s.DataGridView1, "OnCellValidated", 1, 0, "Petites")
                Assert.Equal("Petites", sf.Categories(0).Name)
                'Contour : couleur, largeur, style tirets, puis masqué
                Reveal(s.Button6)
                Colour(dlg, Color.FromArgb(10, 20, 200))
                s.TextBox1.Text = "4"
                ' Style item 4 gives dsDash here; on the line layer below, item 1 gives dsDot.
                s.ListView1.Items(4).Selected = True
                Click(s.Button6)
                ' The outline is applied to the default options and to both categories, so neither
                ' class keeps its old outline.
                For Each d In {sf.DefaultDrawingOptions, sf.Categories(0).DrawingOptions, sf.Categories(1).DrawingOptions}
                    Assert.Equal(Win32(dlg.Color), d.LineColor)
                    Assert.Equal(4.0F, d.LineWidth)
                    Assert.Equal(MapWinGIS.tkDashStyle.dsDash, d.LineStipple)
                Next
                s.CheckBox3.Checked = False
                ' Unchecking CheckBox3 hides the outline on the default options and on the
                ' categories at once.
                Assert.False(sf.DefaultDrawingOptions.LineVisible OrElse sf.Categories(1).DrawingOptions.LineVisible)
                Click(s.Button8)
                Assert.False(s.Visible)
                Assert.True(MyProject.Forms.Contrôle.Enabled)
            End Sub)
        ' No message box may appear anywhere in the test; the joined message list must be empty.
        Assert.Equal("", String.Join("|", TakeMessages()))
    End Sub

    <Fact>
    Public Sub SymSURFACE_classifies_the_grid_of_a_French_project()
        LoadStyled()
        Run(Sub()
                ' Grilles runs first so that the grid layer exists before its symbology is opened.
                Click(MyProject.Forms.Grilles.Button1)
                Menu("Grille_G (", Function(c) c.SymbologieToolStripMenuItem)
                Dim s = MyProject.Forms.SymSURFACE, sf = Layer("Grille_G (")
                'Quantiles en 3 classes sur l'ID des mailles
                s.ComboBox1.SelectedItem = "ID"
                s.ComboBox2.SelectedIndex = 0
                s.ComboBox3.SelectedItem = "3"
                Click(s.Button3)
                Assert.Equal(3, sf.Categories.Count)
                ' However many cells the grid has, the three class counts must add up to its
                ' number of shapes, so no cell falls outside a class.
                Assert.Equal(sf.NumShapes, Enumerable.Range(0, 3).Sum(Function(k) CInt(s.DataGridView1.Rows(k).Cells(3).Value)))
                Click(s.Button5)
            End Sub)
        Assert.Equal("", String.Join("|", TakeMessages()))
    End Sub

    <Fact>
    Public Sub SymSURFACE_restyles_a_line_layer()
        LoadStyled()
        Run(Sub()
                Menu("tracks_IL", Function(c) c.SymbologieToolStripMenuItem)
                Dim s = MyProject.Forms.SymSURFACE, sf = Layer("tracks_IL"), dlg = MyProject.Forms.Principal.ColorDialog1
                Assert.True(s.Visible)
                'Contour : largeur au curseur, style pointillé, couleur
                Reveal(s.TrackBar1)
                s.TrackBar1.Value = 6
                ' Setting Value raises ValueChanged but not Scroll, so OnScroll is called to run
                ' the handler that copies the width into TextBox1.
                GetType(TrackBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(s.TrackBar1, {EventArgs.Empty})
                Assert.Equal("6", s.TextBox1.Text)
                s.ListView1.Items(1).Selected = True
                Colour(dlg, Color.FromArgb(0, 90, 30))
                Click(s.Button6)
                Assert.Equal(6.0F, sf.DefaultDrawingOptions.LineWidth)
                Assert.Equal(MapWinGIS.tkDashStyle.dsDot, sf.DefaultDrawingOptions.LineStipple)
                Assert.Equal(Win32(Color.FromArgb(0, 90, 30)), sf.DefaultDrawingOptions.LineColor)
                'Quantiles en 2 classes sur Code (1, 2, 3, 4)
                s.ComboBox1.SelectedItem = "Code"
                s.ComboBox2.SelectedIndex = 0
                s.ComboBox3.SelectedItem = "2"
                Click(s.Button3)
                ' Two quantile classes over codes 1, 2, 3, 4 put 1 and 2 in class 0 and 3 and 4 in
                ' class 1.
                Assert.Equal({0, 0, 1, 1}, Enumerable.Range(0, 4).Select(Function(i) sf.ShapeCategory(i)).ToArray())
                Click(s.Button5)
                Assert.False(s.Visible)
            End Sub)
        Assert.Equal("", String.Join("|", TakeMessages()))
    End Sub

    <Fact>
    Public Sub SymbologiePOINT_restyles_a_point_layer_in_each_tab()
        LoadStyled()
        Run(Sub()
                Menu("Points_images_AJ", Function(c) c.SymbologieToolStripMenuItem)
                Dim p = MyProject.Forms.SymbologiePOINT, sf = Layer("Points_images_AJ")
                Assert.True(p.Visible)
                'Symbole unique : taille, épaisseur, sans remplissage
                p.TextBox1.Text = "12"
                p.TextBox2.Text = "3"
                p.CheckBox1.Checked = False
                Click(p.Button9)
                ' Button9 applies size 12 and line width 3 and turns the fill off.
                Assert.Equal({12.0F, 3.0F}, {sf.DefaultDrawingOptions.PointSize, sf.DefaultDrawingOptions.LineWidth})
                Assert.False(sf.DefaultDrawingOptions.FillVisible)
                'Épaisseur tapée avec un point, taille illisible : la taille reste, le reste s'applique
                p.TextBox2.Text = "2.5"
                ' Raising Validated applies the width by itself, and 2.5 typed with a dot must
                ' come out as 2.5.
                Raise(p.TextBox2, "Validated", EventArgs.Empty)
                Assert.Equal(2.5F, sf.DefaultDrawingOptions.LineWidth)
                p.TextBox1.Text = "abc"
                p.CheckBox1.Checked = True
                Click(p.Button9)
                Assert.Equal({12.0F, 2.5F}, {sf.DefaultDrawingOptions.PointSize, sf.DefaultDrawingOptions.LineWidth})
                Assert.True(sf.DefaultDrawingOptions.FillVisible)
                ' The size is restored to 12 before the other tabs are used.
                p.TextBox1.Text = "12"
                'Classes graduées : égale amplitude en 3 classes sur ID (0 à 29)
                Enter(p.TabPage3)
                Assert.Equal({"ID", "MWShapeID"}, p.ComboBox2.Items.Cast(Of String)().ToArray())
                p.ComboBox2.SelectedItem = "ID"
                p.ComboBox3.SelectedIndex = 6
                p.ComboBox4.SelectedItem = "3"
                Click(p.Button6)
                Assert.Equal(3, sf.Categories.Count)
                ' IDs 0 to 29 in three equal-width classes give ranges 0–9, 10–19 and 20–29, so
                ' each class holds 10 shapes. Shape i's class is its ID \ 10; for example, ID 17
                ' falls in class 1.
                Assert.Equal({10, 10, 10}, Enumerable.Range(0, 3).Select(Function(r) CInt(p.DataGridView2.Rows(r).Cells(5).Value)).ToArray())
                Assert.Equal(Enumerable.Range(0, 30).Select(Function(i) CInt(sf.CellValue(0, i)) \ 10).ToArray(), Enumerable.Range(0, 30).Select(Function(i) sf.ShapeCategory(i)).ToArray())
                'Catégories par valeur : Code_Point (5 valeurs)
                Enter(p.TabPage2)
                p.ComboBox1.SelectedItem = "Code_Point"
                Click(p.Button4)
                Assert.Equal(5, sf.Categories.Count)
                Assert.Equal(5, p.DataGridView1.Rows.Count)
                ' Five Code_Point values give five categories, each with its own fill colour and
                ' each holding 6 of the 30 points.
                Assert.Equal(5, Enumerable.Range(0, 5).Select(Function(k) sf.Categories(k).DrawingOptions.FillColor).Distinct().Count())
                Assert.Equal(Enumerable.Repeat(6, 5).ToArray(), Enumerable.Range(0, 5).Select(Function(r) CInt(p.DataGridView1.Rows(r).Cells(5).Value)).ToArray())
                'Symboles proportionnels à ID, taille maximum 20
                Enter(p.TabPage4)
                p.ComboBox5.SelectedItem = "ID"
                p.TextBox5.Text = "20"
                Click(p.Button10)
                Dim ids = Enumerable.Range(0, 30).Select(Function(i) CInt(sf.CellValue(0, i))).ToArray()
                Assert.Equal(30, sf.Categories.Count)
                ' Point size grows with the square root of the value. The largest ID gets the
                ' maximum of 20, and ID max\4 gets 20·√((max\4)/max); with max 29, 29\4 = 7, so
                ' 20·√(7/29) ≈ 9.83.
                Assert.Equal(20.0, sf.Categories(sf.ShapeCategory(Array.IndexOf(ids, ids.Max()))).DrawingOptions.PointSize, 3)
                Assert.Equal(20 * Math.Sqrt((ids.Max() \ 4) / ids.Max()), sf.Categories(sf.ShapeCategory(Array.IndexOf(ids, ids.Max() \ 4))).DrawingOptions.PointSize, 3)
                Click(p.Button17)
                Assert.False(p.Visible)
                ' Closing with Button17 re-enables both Contrôle's tabs and Principal.
                Assert.True(MyProject.Forms.Contrôle.TabControl1.Enabled AndAlso MyProject.Forms.Principal.Enabled)
            End Sub)
        Assert.Equal("", String.Join("|", TakeMessages()))
    End Sub

    <Fact>
    Public Sub Symboles_restyles_one_category_and_Contours_the_outlines()
        LoadStyled()
        Run(Sub()
                Menu("Points_images_AJ", Function(c) c.SymbologieToolStripMenuItem)
                Dim p = MyProject.Forms.SymbologiePOINT, sf = Layer("Points_images_AJ"), dlg = MyProject.Forms.Principal.ColorDialog1
                Enter(p.TabPage2)
                p.ComboBox1.SelectedItem = "Code_Point"
                Click(p.Button4)
                'Symboles de la catégorie 2 : triangle, taille 20, couleur
                Cell(p.DataGridView1, "OnCellClick", 1, 2)
                Dim s = MyProject.Forms.Symboles
                Assert.True(s.Visible)
                ' Item 3 is made both focused and selected, as a user's click leaves it.
                s.ListView1.Items(3).Focused = True
                s.ListView1.Items(3).Selected = True
                Colour(dlg, Color.FromArgb(250, 100, 0))
                ' Colour is set up first because Button2 opens the colour dialog.
                Click(s.Button2)
                s.NumericUpDown1.Value = 20
                Click(s.Button1)
                Assert.False(s.Visible)
                Dim d = sf.Categories(2).DrawingOptions
                ' Only category 2 changes: its size becomes 20, while category 1 keeps 8.
                Assert.Equal({20.0F, 8.0F}, {d.PointSize, sf.Categories(1).DrawingOptions.PointSize})
                Assert.Equal(MapWinGIS.tkPointShapeType.ptShapeRegular, d.PointShape)
                Assert.Equal({3, 90}, {d.PointSidesCount, CInt(d.PointRotation)})
                Assert.Equal(Win32(dlg.Color), d.FillColor)
                ' The colour cell of row 2 shows the new fill, compared as ARGB.
                Assert.Equal(dlg.Color.ToArgb(), p.DataGridView1.Rows(2).Cells(2).Style.BackColor.ToArgb())
                'Rouvert sur la catégorie 2 : le triangle est choisi dans la liste et reste celui de la catégorie
                Cell(p.DataGridView1, "OnCellClick", 1, 2)
                s = MyProject.Forms.Symboles
                ' On reopening, the list preselects item 3 from the category's current shape and
                ' leaves the shape unchanged until OK.
                Assert.Equal({3}, s.ListView1.SelectedIndices.Cast(Of Integer))
                Assert.Equal({3, 90}, {d.PointSidesCount, CInt(d.PointRotation)})
                Click(s.Button1)
                'Contours : épaisseur 4 pour la couche et ses catégories
                Click(p.Button8)
                MyProject.Forms.Contours.NumericUpDown1.Value = 4
                Click(MyProject.Forms.Contours.Button1)
                ' Contours applies width 4 to the layer's default options and to all five
                ' categories.
                Assert.True(sf.DefaultDrawingOptions.LineWidth = 4 AndAlso Enumerable.Range(0, 5).All(Function(k) sf.Categories(k).DrawingOptions.LineWidth = 4))
                Click(p.Button15)
            End Sub)
        ' No message box may appear during the whole test.
        Assert.Equal("", String.Join("|", TakeMessages()))
    End Sub
End Class
