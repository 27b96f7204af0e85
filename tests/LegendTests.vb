Imports System.IO
Imports System.Numerics
Imports System.Reflection
Imports MapMorphy.My

''' <summary>A type-2 project with two illustrations (tracks, parcels), fitted; the legend driven by mouse.</summary>
Public Module Layers
    ''' <summary>Loads the project with tracks.shp and parcels.shp as illustrations (Windows paths), then runs Ajustement (total, with size).</summary>
    Public Function LoadStyled() As String
        Dim data As String = Project.Start(2)
        Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "points.shp"))
        ' The reference radio button is set before the reference file is chosen, the same order as
        ' the external-reference branch of Projet in ModelTests.
        Run(Sub() MyProject.Forms.Chargement.RadioButton1.Checked = True)
        Choose(Function() MyProject.Forms.Chargement.ButtonPOINTb, Path.Combine(data, "reference.shp"))
        Run(Sub()
                Dim c = MyProject.Forms.Chargement
                ' Code_pt is committed as the reference field; Commit is used rather than a plain
                ' assignment, as for every combo box value in these tests.
                Commit(c.ComboBox1b, "Code_pt")
                ' Path.Combine joins with "/" on a platform whose separator is "/", so each entry
                ' is rewritten with backslashes to keep the Windows form the summary asks for:
                ' ".../data/tracks.shp" becomes "...\data\tracks.shp".
                c.ListBox1.Items.AddRange({Path.Combine(data, "tracks.shp").Replace("/", "\"), Path.Combine(data, "parcels.shp").Replace("/", "\")})
                ' The fitting is run in the same Run block, straight after loading, so the legend
                ' checks below see the fitted layers such as Points_images_AJ and the *_IL
                ' illustrations.
                Click(c.Button3)
                MenuClick(MyProject.Forms.Principal.AjustementToolStripMenuItem1)
                ' As the summary says, these two controls pick the total fit with size before
                ' Button1 starts it.
                MyProject.Forms.Ajustement.RadioButton2.Checked = True
                MyProject.Forms.Ajustement.CheckBox1.Checked = True
                Click(MyProject.Forms.Ajustement.Button1)
            End Sub)
        ' The messages of loading are taken here so that a caller's later TakeMessages holds only
        ' its own; the deletion test relies on this when it expects exactly one message.
        TakeMessages()
        ' The project folder "essai" sits inside the data folder; the callers build their output
        ' paths from it, and the deletion test takes its parent to find the source files.
        Return Path.Combine(data, "essai")
    End Function

    ''' <summary>LoadStyled, then Grilles and the ACP (Images_EM on AxMap2).</summary>
    Public Function LoadPca() As String
        Dim proj As String = LoadStyled()
        ' The PCA is run only after LoadStyled has loaded and fitted the project, because it works
        ' on that project.
        Run(Sub() Project.Pca())
        TakeMessages()
        Return proj
    End Function

    ''' <summary>A type-3 project: images, external reference, locations and zones.shp (geography map, Legend3).</summary>
    Public Function Load3() As String
        Dim data As String = Project.Load(3)
        TakeMessages()
        Return Path.Combine(data, "essai")
    End Function

    Public Sub MenuClick(m As ToolStripItem)
        ' The protected ToolStripItem.OnClick is invoked by reflection, so the item's Click
        ' handlers run without its menu being shown on screen.
        GetType(ToolStripItem).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {EventArgs.Empty})
    End Sub

    ''' <summary>Map k (1 shapes, 2 ACP, 3 geography) and its legend.</summary>
    Public Function Ax(k As Integer) As AxMapWinGIS.AxMap
        ' k is 1-based: the array is indexed at k - 1, so k = 1 gives AxMap1 and any k outside 1
        ' to 3 throws IndexOutOfRangeException.
        Return {MyProject.Forms.Principal.AxMap1, MyProject.Forms.Principal.AxMap2, MyProject.Forms.Principal.AxMap3}(k - 1)
    End Function

    Public Function Lg(k As Integer) As LegendControl.Legend
        ' Same order as Ax, so Lg(k) is the legend of the map Ax(k).
        Return {MyProject.Forms.Contrôle.Legend1, MyProject.Forms.Contrôle.Legend2, MyProject.Forms.Contrôle.Legend3}(k - 1)
    End Function

    ''' <summary>Handle of the layer of map k whose name starts with the text.</summary>
    Public Function Handle(name As String, Optional k As Integer = 1) As Integer
        Dim a = Ax(k)
        ' Layers are scanned by position from 0 and the first prefix match wins. Names carry a
        ' count suffix such as " (0/4)", so the layer renamed "Parcelles _a_ (0/4)" is found from
        ' "Parcelles".
        For i As Integer = 0 To a.NumLayers - 1
            If a.LayerName(a.LayerHandle(i)).StartsWith(name) Then Return a.LayerHandle(i)
        Next
        ' -1 means no layer has the prefix; the deletion test uses it to check that the layer is
        ' gone.
        Return -1
    End Function

    ''' <summary>A mouse press and release on the layer's row of legend k (x = 5: its check box).</summary>
    Public Sub Press(name As String, button As MouseButtons, Optional x As Integer = 60, Optional k As Integer = 1)
        Dim lg = Layers.Lg(k)
        Reveal(lg)
        ' Position 0 is the bottom layer but is listed last, so the row is counted from the end:
        ' with 3 layers, a layer at position 0 is in row 2.
        Dim row = lg.Layers.Count - 1 - Ax(k).LayerPosition(Handle(name, k))
        ' Rows are taken as 20 pixels high and y is set 8 pixels into the row, so row 2 gives y =
        ' 48. The default x of 60 falls on the layer's name, and x = 5 falls on its check box.
        Dim e As New MouseEventArgs(button, 1, x, row * 20 + 8, 0)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lg, {e})
        ' The same arguments go to MouseDown and MouseUp, so the legend sees one press and release
        ' at a single point.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lg, {e})
    End Sub

    ''' <summary>Right-click on a layer of legend k, then the menu item.</summary>
    Public Sub Menu(name As String, item As Func(Of MapMorphy.Contrôle, ToolStripItem), Optional k As Integer = 1)
        ' The right press opens the layer's context menu; the tests check this through
        ' ContextMenuStrip3l, 3v and 3g.
        Press(name, MouseButtons.Right, k:=k)
        ' The item is taken from the Contrôle form only after the press, then clicked without its
        ' menu being opened on screen.
        MenuClick(item(MyProject.Forms.Contrôle))
    End Sub
End Module

Public Class LegendTests
    <Fact>
    Public Sub The_legend_lists_hides_zooms_renames_shows_the_table_and_removes()
        Dim proj = LoadStyled()
        Run(Sub()
                Dim c = MyProject.Forms.Contrôle, ax = MyProject.Forms.Principal.AxMap1
                Assert.True(c.Visible)
                ' The legend is expected to hold one entry for each layer on the forms map.
                Assert.Equal(ax.NumLayers, c.Legend1.Layers.Count)
                Assert.True(Handle("tracks_IL") >= 0 AndAlso Handle("Points_images_AJ") >= 0)
                ' x = 5 hits the check box, so each press toggles visibility and the second press
                ' restores it.
                Press("tracks_IL", MouseButtons.Left, 5)
                Assert.False(ax.LayerVisible(Handle("tracks_IL")))
                Press("tracks_IL", MouseButtons.Left, 5)
                Assert.True(ax.LayerVisible(Handle("tracks_IL")))

                ' The default x hits the layer's name; the right press makes this layer the active
                ' shapefile and opens its menu.
                Press("parcels_IL", MouseButtons.Right)
                Assert.True(c.ContextMenuStrip3l.Visible)
                Assert.EndsWith("parcels_IL.shp", MapMorphy.Module1.activshapefile.Filename)
                Assert.False(c.ExporterLesSourcesToolStripMenuItem1.Enabled)
                MenuClick(c.ZoomSurLaCoucheToolStripMenuItem)
                Dim ex = ax.Extents, le = ax.Shapefile(Handle("parcels_IL")).Extents
                ' The x-extents are compared as xMin + xMax, which is twice the centre. For
                ' example, a layer from 10 to 30 gives 40, so the view must be centred on 20
                ' within 0.005 and be narrower than 40 wide.
                Assert.True(Math.Abs((ex.xMin + ex.xMax) - (le.xMin + le.xMax)) < 0.01 AndAlso ex.xMax - ex.xMin < 2 * (le.xMax - le.xMin), ex.xMin & " " & ex.xMax)

                Menu("parcels_IL", Function(f) f.RenommerToolStripMenuItem)
                MyProject.Forms.Renommer.TextBox1.Text = "Parcelles (a)"
                Click(MyProject.Forms.Renommer.OK_Button)
                ' Parentheses in the new name become underscores, and the "(selected/total)" count
                ' is added: no parcel is selected out of 4.
                Assert.Equal("Parcelles _a_ (0/4)", ax.LayerName(Handle("Parcelles")))

                ' The handle and the layer count are read before deletion, because the handle no
                ' longer resolves afterwards.
                Dim h = Handle("tracks_IL"), n = ax.NumLayers
                Menu("tracks_IL", Function(f) f.menu_table)
                ' The table window is named "0" followed by the layer handle; Single fails if no
                ' such window is open, or more than one.
                Dim t = Application.OpenForms.OfType(Of MapMorphy.Table).Single(Function(x) x.Name = "0" & h)
                Assert.Equal(4, CType(t.DataGridView1.DataSource, DataTable).Rows.Count)
                ' The table entry stays disabled while that layer's table is open.
                Assert.False(c.menu_table.Enabled)
                ' The queued Yes answers the confirmation "Supprimer la couche ?" that the next
                ' step raises; the check after Run confirms it was the only message.
                Replies.Enqueue(DialogResult.Yes)
                Menu("tracks_IL", Function(f) f.SupprimerLaCoucheToolStripMenuItem)
                Assert.Equal(-1, Handle("tracks_IL"))
                Assert.Equal(n - 1, c.Legend1.Layers.Count)
                ' Removing the layer also closes its table, which enables the table entry again.
                Assert.True(t.IsDisposed AndAlso c.menu_table.Enabled)
            End Sub)
        Assert.Equal({"Supprimer la couche ?"}, TakeMessages())
        ' Removal takes the layer off the map but leaves tracks.shp in the data folder, the parent
        ' of the project folder.
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(proj), "tracks.shp")))
    End Sub

    <Fact>
    Public Sub Exporter_une_moyenne_writes_the_mean_of_each_fitted_landmark()
        Dim proj = LoadStyled()
        ' out has no extension; the export writes out & ".shp", which is opened below.
        Dim out = Path.Combine(proj, "moyenne")
        Run(Sub()
                Menu("Points_images_AJ", Function(f) f.ExporterUneMoyenneToolStripMenuItem)
                Dim m = MyProject.Forms.Exporter_une_moyenne
                ' Code_Point names the field used to group the fitted points into landmarks.
                Commit(m.ComboBox1, "Code_Point")
                m.SaveFileDialog1.FileName = out
                Click(m.Button1)
            End Sub)
        'Each image fitted onto the centred, unit-size reference by a similarity: w·(z − c)
        Dim r = Enumerable.Range(0, 5).Select(Function(k) New Complex(Data.RefX(k), Data.RefY(k))).ToArray()
        ' rc is the centroid of the reference, and rs is its centroid size, the square root of the
        ' summed squared distances to rc.
        Dim rc = r.Aggregate(Function(a, b) a + b) / 5
        Dim rs = Math.Sqrt(r.Sum(Function(z) (z - rc).Magnitude ^ 2))
        Dim mean(4) As Complex
        For i As Integer = 1 To Data.Images
            Dim z = Enumerable.Range(0, 5).Select(Function(k) New Complex(Data.ImagePoint(i, k)(0), Data.ImagePoint(i, k)(1))).ToArray()
            Dim c = z.Aggregate(Function(a, b) a + b) / 5
            ' w is the least-squares complex factor that rotates and scales the centred image onto
            ' the normalised reference. If an image equals the reference, the numerator is
            ' Σ|z−c|²/rs, so w = 1/rs and w·(z−c) is the normalised reference itself.
            Dim w = Enumerable.Range(0, 5).Select(Function(k) Complex.Conjugate(z(k) - c) * (r(k) - rc) / rs).Aggregate(Function(a, b) a + b) / z.Sum(Function(p) (p - c).Magnitude ^ 2)
            For k As Integer = 0 To 4
                ' Each fitted landmark adds 1/Images of itself, so mean ends as the average over
                ' all images.
                mean(k) += w * (z(k) - c) / Data.Images
            Next
        Next
        Dim sf As New MapWinGIS.Shapefile
        ' The file may fail to open; the collected messages are then shown in the failure message.
        Assert.True(sf.Open(out & ".shp"), String.Join(";", TakeMessages()))
        Assert.Equal(5, sf.NumShapes)
        For j As Integer = 0 To 4
            ' Field 0 holds the 1-based landmark code, so shapes are matched by code rather than
            ' by their order.
            Dim k = CInt(sf.CellValue(0, j)) - 1
            Assert.Equal(mean(k).Real, sf.Shape(j).Point(0).x, 9)
            Assert.Equal(mean(k).Imaginary, sf.Shape(j).Point(0).y, 9)
        Next
        sf.Close()
        'Points sélectionnés : ceux d'une image, choisis par expression dans la table ; la moyenne est celle de ses points ajustés
        Dim aj As New MapWinGIS.Shapefile
        aj.Open(Path.Combine(proj, "Images ajustées", "Points_images_AJ.shp"))
        ' Field 1 of the fitted points holds the image id, and shape 5 gives one image to select
        ' by.
        Dim image = aj.CellValue(1, 5)
        Run(Sub()
                Menu("Points_images_AJ", Function(f) f.menu_table)
                ' The newest table window is taken as the one just opened.
                Dim t = Application.OpenForms.OfType(Of MapMorphy.Table)().Last()
                MenuClick(t.Expression_selToolStripMenuItem)
                ' The id is compared as quoted text, so the expression selects only that image's
                ' fitted points.
                MyProject.Forms.RequêteSQL.requête.Text = "[ID_Image] = '" & CStr(image) & "'"
                Click(MyProject.Forms.RequêteSQL.Button16)
                ' The table is closed before the export dialog is reopened for the selection.
                t.Close()
                Menu("Points_images_AJ", Function(f) f.ExporterUneMoyenneToolStripMenuItem)
                Dim m = MyProject.Forms.Exporter_une_moyenne
                ' With points selected, the dialog is expected to come up with RadioButton2
                ' already on.
                Assert.True(m.RadioButton2.Checked)
                Commit(m.ComboBox1, "Code_Point")
                m.SaveFileDialog1.FileName = out & "_image"
                Click(m.Button1)
            End Sub)
        Assert.True(sf.Open(out & "_image.shp"), String.Join(";", TakeMessages()))
        Assert.Equal(5, sf.NumShapes)
        For j As Integer = 0 To 4
            Dim code = sf.CellValue(0, j)
            ' The expected value is a plain average of the fitted points of that image with the
            ' same code, and field 2 holds the code. No further fit is applied, because these
            ' points are already fitted.
            Dim pts = Enumerable.Range(0, aj.NumShapes).Where(Function(i) aj.CellValue(1, i).Equals(image) AndAlso CInt(aj.CellValue(2, i)) = CInt(code)).Select(Function(i) aj.Shape(i).Point(0)).ToList()
            Assert.Equal(pts.Average(Function(p) p.x), sf.Shape(j).Point(0).x, 9)
            Assert.Equal(pts.Average(Function(p) p.y), sf.Shape(j).Point(0).y, 9)
        Next
        sf.Close()
        aj.Close()
    End Sub

    <Fact>
    Public Sub The_PCA_legend_menu_exports_the_source_points_of_the_images()
        Dim proj = LoadPca()
        Dim out = Path.Combine(proj, "sources")
        Run(Sub()
                Dim c = MyProject.Forms.Contrôle
                ' k:=2 targets the PCA map and its legend, where Images_EM lives.
                Press("Images_EM", MouseButtons.Right, k:=2)
                Assert.True(c.ContextMenuStrip3v.Visible)
                Assert.EndsWith("Images_EM.shp", MapMorphy.Module1.activshapefile.Filename)
                MenuClick(c.ExporterLesSourcesToolStripMenuItem2)
                Dim f = MyProject.Forms.Exporter_les_entités_sources
                Assert.True(f.RadioButton2.Checked)
                f.SaveFileDialog1.FileName = out
                Click(f.Button2)
            End Sub)
        Dim sf As New MapWinGIS.Shapefile
        Assert.True(sf.Open(out & ".shp"), String.Join(";", TakeMessages()))
        ' 30 is the count of source points for all images, 5 landmarks each.
        Assert.Equal(30, sf.NumShapes)
        For i As Integer = 1 To Data.Images
            For k As Integer = 0 To 4
                Dim p = Data.ImagePoint(i, k)
                ' Every landmark of every image must match some exported point within 1e-6 on both
                ' axes; the order of the shapes is not checked.
                Assert.True(Enumerable.Range(0, 30).Any(Function(j) Math.Abs(sf.Shape(j).Point(0).x - p(0)) < 0.000001 AndAlso Math.Abs(sf.Shape(j).Point(0).y - p(1)) < 0.000001), i & " " & k)
            Next
        Next
        sf.Close()
    End Sub

    <Fact>
    Public Sub The_geography_legend_menu_opens_the_table_and_renames_the_group()
        Load3()
        Run(Sub()
                Dim c = MyProject.Forms.Contrôle
                Assert.True(c.Visible)
                Assert.True(Ax(3).NumLayers > 0)
                Assert.Equal(Ax(3).NumLayers, c.Legend3.Layers.Count)
                ' The full name of the layer at position 0 is used, so Handle's prefix search
                ' finds that layer.
                Dim name = Ax(3).LayerName(Ax(3).LayerHandle(0))
                Press(name, MouseButtons.Right, k:=3)
                Assert.True(c.ContextMenuStrip3g.Visible)
                MenuClick(c.TableToolStripMenuItem3)
                ' The active code is expected to be "2" followed by the handle of the chosen
                ' layer.
                Assert.Equal("2" & Ax(3).LayerHandle(0), MapMorphy.Module1.codeactiv)
                ' A table title followed by " (" must begin the layer name; the name continues
                ' with its count suffix.
                Assert.Contains(Application.OpenForms.OfType(Of MapMorphy.Table)(), Function(t) name.StartsWith(t.Text & " ("))
                MenuClick(c.RenommerLeGroupeToolStripMenuItem)
                Dim g = MyProject.Forms.RenommerGroupe
                g.TextBox1.Text = "Localisation"
                Click(g.OK_Button)
                ' The renamed group is the one at m_GroupHandle in Legend3.
                Assert.Equal("Localisation", c.Legend3.Groups(MapMorphy.Module1.m_GroupHandle).Text)
            End Sub)
    End Sub
End Class
