Imports System.IO
Imports System.Reflection
Imports MapMorphy.My

''' <summary>
''' Each test drives the Chargement form the way a user would: files are chosen for its buttons
''' through Project.Choose, and buttons are clicked inside Run. The outcome is then read from
''' Principal's map, from the files written into the project folder and from the messages returned
''' by TakeMessages.
''' </summary>
Public Class ChargementTests
    <Fact>
    Public Sub A_type_2_project_is_loaded_onto_the_forms_map()
        Dim data As String = Project.Load(2)
        ' The project built from the loaded data lives in the subfolder essai, which is where the
        ' adjusted images folder is expected.
        Dim proj As String = Path.Combine(data, "essai")
        ' Loading must leave at least one layer on Principal's map and must enable the Ajustement
        ' menu item, which later tests click.
        Assert.True(Run(Function() MyProject.Forms.Principal.AxMap1.NumLayers) > 0)
        Assert.True(Run(Function() MyProject.Forms.Principal.AjustementToolStripMenuItem1.Enabled))
        Assert.True(Directory.Exists(Path.Combine(proj, "Images ajustées")))
        'La dernière image a un point de moins : refusé par un message
        data = Project.Start(2)
        ' In the points.shp that Data.Write produces, shapes run image by image, so the last shape
        ' is landmark 5 of image 6. Deleting it leaves image 6 with four landmarks while images 1
        ' to 5 keep five.
        Dim sf As New MapWinGIS.Shapefile
        sf.Open(Path.Combine(data, "points.shp"))
        ' MapWinGIS deletes shapes only in editing mode, so StartEditingShapes must come before
        ' EditDeleteShape.
        sf.StartEditingShapes()
        sf.EditDeleteShape(sf.NumShapes - 1)
        sf.SaveAs(Path.Combine(data, "uneven.shp"))
        sf.Close()
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "uneven.shp"))
        ' Button3 is the OK of the form, as the third test's summary calls it. The refusal is seen
        ' only through the message text.
        Run(Sub() Project.Click(MyProject.Forms.Chargement.Button3))
        Assert.Contains("Les images n'ont pas toutes le même nombre de points.", TakeMessages())
    End Sub

    ''' <summary>
    ''' A type-2 consensus project with the links of image 1 and a scans folder (scan i is 10 + i
    ''' pixels wide), chosen through Mono's dialogs ('/' paths) on a machine without the local
    ''' MapMorphy 1.1 folder: the image points on map 1, the links adjusted, the scan identified.
    ''' </summary>
    <Fact>
    Public Sub Links_scans_and_image_points_of_a_consensus_project_reach_the_map_Ajustement_and_Identifier()
        ' On Mono, LocalApplicationData follows XDG_DATA_HOME. Pointing it at a new temporary
        ' folder for each language therefore gives a machine without the MapMorphy 1.1 folder, and
        ' the old value is put back after the loop.
        Dim xdg As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        ' Both languages run the same steps. Only the names expected below differ: Numérisations
        ' or Scans, Points_images or Image_points, Liaisons or Links.
        For Each ln As String In {"FR", "EN"}
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), "mapmorphy-" & Guid.NewGuid().ToString("N")))
            Dim data As String = Project.Start(2, ln)
            Dim scans As String = Directory.CreateDirectory(Path.Combine(data, "scans")).FullName
            ' Scan i is saved as i.png and is 10 + i pixels wide, from 11 for image 1 to 16 for
            ' image 6, so its width tells which image it belongs to.
            For i As Integer = 1 To MapMorphy.Tests.Data.Images
                Using b As New Drawing.Bitmap(10 + i, 10)
                    b.Save(Path.Combine(scans, i & ".png"))
                End Using
            Next
            Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "points.shp"))
            Project.Choose(Function() MyProject.Forms.Chargement.Button1, Path.Combine(data, "links.shp"))
            Run(Sub()
                    Dim c = MyProject.Forms.Chargement
                    ' The scans folder is placed in FolderBrowserDialog1 before Button8 is
                    ' clicked, and the first item of ComboBox3 is committed before OK.
                    c.FolderBrowserDialog1.SelectedPath = scans
                    Project.Click(c.Button8)
                    Project.Commit(c.ComboBox3, c.ComboBox3.Items(0))
                    Project.Click(c.Button3)
                    MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage
                End Sub)
            Dim proj As String = Path.Combine(data, "essai")
            Dim pathnum As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MapMorphy 1.1", "pathnum.txt")
            ' The recorded scans folder must be the project's own Numérisations or Scans folder,
            ' not the source folder. Backslashes are turned into '/' so that a path written either
            ' way matches Path.Combine on Mono.
            Assert.Equal(Path.Combine(proj, If(ln = "FR", "Numérisations", "Scans")), File.ReadAllText(pathnum).Replace("\", "/"))
            ' 30 is the number of points in points.shp: 6 images of 5 landmarks each.
            Assert.Equal(If(ln = "FR", "Points_images (0/30)", "Image_points (0/30)"), Run(Function() MyProject.Forms.Principal.AxMap1.get_LayerName(MyProject.Forms.Principal.AxMap1.get_LayerHandle(0))))
            Run(Sub()
                    MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                    Project.Click(MyProject.Forms.Ajustement.Button1)
                End Sub)
            Dim lia As MapWinGIS.Shapefile = PipelineTests.Ouvrir(Path.Combine(proj, If(ln = "FR", "Liaisons", "Links"), "links_LIA.shp"))
            ' links.shp holds a single polyline, for image 1 only, yet the adjusted links file
            ' must hold one shape per image, six in all.
            Assert.Equal(MapMorphy.Tests.Data.Images, lia.NumShapes)
            lia.Close()
            'Identifier, onglet des numérisations : la numérisation de l'image de la deuxième ligne
            Dim vu As Double() = Run(Function()
                                         Project.Pca()
                                         Dim p = MyProject.Forms.Principal
                                         PipelineTests.SelectionnerImages()
                                         p.ToolStripButton50.PerformClick()
                                         Dim f = MyProject.Forms.Identifier
                                         f.TabControl1.SelectedIndex = 2
                                         f.ListBox1.SelectedIndex = 1
                                         ' Tab index 2 is the scans tab and list index 1 is the
                                         ' second row. OnMouseDown is protected, so it is raised
                                         ' through reflection as a left click at (5, 20).
                                         GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ListBox1, {New MouseEventArgs(MouseButtons.Left, 1, 5, 20, 0)})
                                         Dim scan As MapWinGIS.Image = f.AxMap1.get_GetObject(f.AxMap1.get_LayerHandle(0))
                                         f.Close()
                                         ' Returns the right edge of the scan shown on the form's
                                         ' map, and column 1 of the selected shapefile at the
                                         ' target row, which is Code_img in points.shp.
                                         Return {scan.Extents.xMax, CDbl(MapMorphy.Module1.selshapefile.CellValue(1, MapMorphy.Module1.idcible))}
                                     End Function)
            ' If the scan is drawn from x = 0 at one unit per pixel, the scan of image code i ends
            ' at 10 + i; any other width means another image's scan was shown.
            Assert.Equal(10 + vu(1), vu(0))
            Assert.Empty(TakeMessages())
        Next
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", xdg)
    End Sub

    ''' <summary>Type 3, geographic data: "−" removes the entry chosen; the same file name from two folders is refused at OK.</summary>
    <Fact>
    Public Sub Minus_removes_the_chosen_geographic_layer_and_a_name_given_twice_is_refused()
        Dim data As String = Project.Start(3, "EN")
        ' A copy of zones.shp, with its .shx and .dbf, in a second folder gives two geographic
        ' files of the same name.
        Dim other As String = Directory.CreateDirectory(Path.Combine(data, "other")).FullName
        For Each ext As String In {".shp", ".shx", ".dbf"}
            File.Copy(Path.Combine(data, "zones" & ext), Path.Combine(other, "zones" & ext))
        Next
        For Each f As String In {Path.Combine(data, "zones.shp"), Path.Combine(data, "parcels.shp"), Path.Combine(other, "zones.shp")}
            Project.Choose(Function() MyProject.Forms.Chargement.Button2, f)
        Next
        Dim reste As String() = Run(Function()
                                        Dim c = MyProject.Forms.Chargement
                                        c.ListBox2.SelectedIndex = 1
                                        ' Index 1 is parcels.shp, the second entry added. OnClick
                                        ' is protected, so the list click is raised through
                                        ' reflection before Button4, the '−' button, removes the
                                        ' entry.
                                        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.ListBox2, {EventArgs.Empty})
                                        Project.Click(c.Button4)
                                        Return c.ListBox2.Items.Cast(Of String).ToArray()
                                    End Function)
        ' Only the text after the last backslash is compared. An entry with no backslash gets -1
        ' from LastIndexOf and is compared whole.
        Assert.Equal({"zones.shp", "zones.shp"}, reste.Select(Function(s) s.Substring(s.LastIndexOf("\") + 1)))
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "points.shp"))
        Project.Choose(Function() MyProject.Forms.Chargement.Button5, Path.Combine(data, "locations.shp"))
        ' Code_img is the field of locations.shp that holds each image's code.
        Run(Sub() Project.Commit(MyProject.Forms.Chargement.ComboBox2, "Code_img"))
        Replies.Enqueue(DialogResult.Yes)
        Run(Sub() Project.Click(MyProject.Forms.Chargement.Button3))
        ' With both zones.shp entries still in the list, OK must refuse them with this message.
        Assert.Contains("Duplicates in geographic file names!", TakeMessages())
    End Sub
End Class
