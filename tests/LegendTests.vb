Imports System.IO
Imports System.Reflection
Imports MapMorphy.My

''' <summary>A type-2 project with two illustrations (tracks, parcels), fitted; the legend driven by mouse.</summary>
Public Module Layers
    ''' <summary>Loads the project with tracks.shp and parcels.shp as illustrations (Windows paths), then runs Ajustement.</summary>
    Public Function LoadStyled() As String
        Dim data As String = Project.Start(2)
        Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "points.shp"))
        Run(Sub() MyProject.Forms.Chargement.RadioButton1.Checked = True)
        Choose(Function() MyProject.Forms.Chargement.ButtonPOINTb, Path.Combine(data, "reference.shp"))
        Run(Sub()
                Dim c = MyProject.Forms.Chargement
                Commit(c.ComboBox1b, "Code_pt")
                c.ListBox1.Items.AddRange({Path.Combine(data, "tracks.shp").Replace("/", "\"), Path.Combine(data, "parcels.shp").Replace("/", "\")})
                Click(c.Button3)
                MenuClick(MyProject.Forms.Principal.AjustementToolStripMenuItem1)
                Click(MyProject.Forms.Ajustement.Button1)
                MyProject.Forms.Contrôle.Show()
            End Sub)
        TakeMessages()
        Return Path.Combine(data, "essai")
    End Function

    Public Sub MenuClick(m As ToolStripItem)
        GetType(ToolStripItem).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {EventArgs.Empty})
    End Sub

    ''' <summary>Handle of the layer of AxMap1 whose name starts with the text.</summary>
    Public Function Handle(name As String) As Integer
        Dim ax = MyProject.Forms.Principal.AxMap1
        For i As Integer = 0 To ax.NumLayers - 1
            If ax.LayerName(ax.LayerHandle(i)).StartsWith(name) Then Return ax.LayerHandle(i)
        Next
        Return -1
    End Function

    ''' <summary>A mouse press and release on the layer's row of Legend1 (x = 5: its check box).</summary>
    Public Sub Press(name As String, button As MouseButtons, Optional x As Integer = 60)
        Dim lg = MyProject.Forms.Contrôle.Legend1
        Reveal(lg)
        Dim row = lg.Layers.Count - 1 - MyProject.Forms.Principal.AxMap1.LayerPosition(Handle(name))
        Dim e As New MouseEventArgs(button, 1, x, row * 20 + 8, 0)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lg, {e})
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lg, {e})
    End Sub

    ''' <summary>Right-click on a layer of Legend1, then the menu item.</summary>
    Public Sub Menu(name As String, item As Func(Of MapMorphy.Contrôle, ToolStripItem))
        Press(name, MouseButtons.Right)
        MenuClick(item(MyProject.Forms.Contrôle))
    End Sub
End Module

Public Class LegendTests
    <Fact>
    Public Sub The_legend_lists_hides_zooms_and_renames()
        Dim proj = LoadStyled()
        Run(Sub()
                Dim c = MyProject.Forms.Contrôle, ax = MyProject.Forms.Principal.AxMap1
                Assert.Equal(ax.NumLayers, c.Legend1.Layers.Count)
                Assert.True(Handle("tracks_IL") >= 0 AndAlso Handle("Points_images_AJ") >= 0)
                Press("tracks_IL", MouseButtons.Left, 5)
                Assert.False(ax.LayerVisible(Handle("tracks_IL")))
                Press("tracks_IL", MouseButtons.Left, 5)
                Assert.True(ax.LayerVisible(Handle("tracks_IL")))

                Press("parcels_IL", MouseButtons.Right)
                Assert.True(c.ContextMenuStrip3l.Visible)
                Assert.EndsWith("parcels_IL.shp", MapMorphy.Module1.activshapefile.Filename)
                Assert.False(c.ExporterLesSourcesToolStripMenuItem1.Enabled)
                MenuClick(c.ZoomSurLaCoucheToolStripMenuItem)
                Dim ex = ax.Extents, le = ax.Shapefile(Handle("parcels_IL")).Extents
                Assert.True(Math.Abs((ex.xMin + ex.xMax) - (le.xMin + le.xMax)) < 0.01 AndAlso ex.xMax - ex.xMin < 2 * (le.xMax - le.xMin), ex.xMin & " " & ex.xMax)

                Menu("parcels_IL", Function(f) f.RenommerToolStripMenuItem)
                MyProject.Forms.Renommer.TextBox1.Text = "Parcelles (a)"
                Click(MyProject.Forms.Renommer.OK_Button)
                Assert.Equal("Parcelles _a_ (0/4)", ax.LayerName(Handle("Parcelles")))

            End Sub)
    End Sub

    <Fact>
    Public Sub Exporter_une_moyenne_writes_the_mean_of_each_landmark()
        Dim proj = LoadStyled()
        Dim out = Path.Combine(proj, "moyenne")
        Run(Sub()
                Menu("Points_images_AJ", Function(f) f.ExporterUneMoyenneToolStripMenuItem)
                Dim m = MyProject.Forms.Exporter_une_moyenne
                Commit(m.ComboBox1, "Code_Point")
                m.SaveFileDialog1.FileName = out
                Click(m.Button1)
            End Sub)
        Dim aj As New MapWinGIS.Shapefile, sf As New MapWinGIS.Shapefile
        Assert.True(aj.Open(Path.Combine(proj, "Images ajustées", "Points_images_AJ.shp")))
        Assert.True(sf.Open(out & ".shp"), String.Join(";", TakeMessages()))
        Assert.True(5 = sf.NumShapes, sf.NumShapes & " " & String.Join(",", Enumerable.Range(0, aj.NumFields).Select(Function(f) aj.Field(f).Name)) & " | " & String.Join(";", Enumerable.Range(0, sf.NumShapes).Select(Function(i) sf.CellValue(0, i) & "@" & sf.Shape(i).Point(0).x)))
        Dim fc = Enumerable.Range(0, aj.NumFields).First(Function(f) aj.Field(f).Name = "Code_Point")
        For k As Integer = 0 To 4
            Dim code = k + 1
            Dim pts = Enumerable.Range(0, aj.NumShapes).Where(Function(i) CInt(aj.CellValue(fc, i)) = code).Select(Function(i) aj.Shape(i).Point(0)).ToList()
            Dim mx = pts.Average(Function(p) p.x), my = pts.Average(Function(p) p.y)
            Assert.True(Enumerable.Range(0, 5).Any(Function(i) Math.Abs(sf.Shape(i).Point(0).x - mx) < 0.000001 AndAlso Math.Abs(sf.Shape(i).Point(0).y - my) < 0.000001), "landmark " & code)
        Next
    End Sub
End Class
