Imports System.IO
Imports System.Reflection
Imports MapMorphy.My

''' <summary>
''' Drives whole projects through the program's windows as a user would: creating them from
''' Démarrage and Chargement, refusing an incomplete start, saving and reopening, quitting, and the
''' menus that ask to save first. Every test builds its project through the Project module, whose
''' Reset puts the forms and module fields back to their launch state, so no test depends on what an
''' earlier one left. Form work goes through Run, and results come back as strings or arrays that
''' are compared whole. Views joins the layer names of the three maps, and Suite gathers every
''' report and shape written, so a reopened project must match an uninterrupted run exactly.
''' </summary>
Public Class ProjectTests
    ''' <summary>
    ''' Names are listed in drawing-index order: get_LayerHandle turns each position from 0 to
    ''' NumLayers − 1 into a handle, and the name is read by that handle. An empty map gives an
    ''' empty string.
    ''' </summary>
    Private Shared Function Layers(m As AxMapWinGIS.AxMap) As String
        Return String.Join(",", Enumerable.Range(0, m.NumLayers).Select(Function(i) m.get_LayerName(m.get_LayerHandle(i))))
    End Function

    ''' <summary>
    ''' Reads the three maps of Principal inside Run and joins them with "/", so "A,B//" means map 1
    ''' holds A and B and maps 2 and 3 hold nothing.
    ''' </summary>
    Private Shared Function Views() As String
        Return Run(Function()
                       Dim p = MyProject.Forms.Principal
                       Return Layers(p.AxMap1) & "/" & Layers(p.AxMap2) & "/" & Layers(p.AxMap3)
                   End Function)
    End Function

    ''' <summary>A type-3 project: image points, their locations (code field Code_img) and a geographic layer on Chargement's first tab, then OK.</summary>
    Private Shared Function Localized(ln As String, Optional onChargement As Action = Nothing) As String
        Dim data As String = Project.Start(3, ln)
        ' The hook runs after Start has shown Chargement and before any layer is chosen, which is
        ' where the English test reads the form's title and first tab.
        If onChargement IsNot Nothing Then onChargement()
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "points.shp"))
        Project.Choose(Function() MyProject.Forms.Chargement.Button5, Path.Combine(data, "locations.shp"))
        Run(Sub() Project.Commit(MyProject.Forms.Chargement.ComboBox2, "Code_img"))
        Project.Choose(Function() MyProject.Forms.Chargement.Button2, Path.Combine(data, "zones.shp"))
        ' The reply is queued before the OK click that raises the question, so it is already
        ' waiting when the question comes.
        Replies.Enqueue(DialogResult.Yes)
        Run(Sub() Project.Click(MyProject.Forms.Chargement.Button3))
        Return data
    End Function

    <Fact>
    Public Sub A_type_1_and_a_type_3_project_reach_Principal_with_their_layers()
        ' Type 1 with a single-image points file, a reference joined on Code_pt and a contour,
        ' then OK.
        Dim data As String = Project.Start(1)
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, MapMorphy.Tests.Data.WriteOneImage(data))
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINTb, Path.Combine(data, "reference.shp"))
        Run(Sub() Project.Commit(MyProject.Forms.Chargement.ComboBox1b, "Code_pt"))
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonC, Path.Combine(data, "contour.shp"))
        Run(Sub() Project.Click(MyProject.Forms.Chargement.Button3))
        ' Type 1 puts all three layers on the first map and leaves the other two empty. The
        ' bracketed figures are part of the layer names as Principal shows them.
        Assert.Equal("Points_images (0/5),contour_IL (0/1),Points_de_référence (0/5)//", Views())
        ' For type 1 the second panel stays collapsed and the ACP menu item is disposed, so the
        ' PCA is not offered.
        Assert.True(Run(Function() MyProject.Forms.Principal.Visible AndAlso MyProject.Forms.Principal.SplitContainer1.Panel2Collapsed AndAlso MyProject.Forms.Principal.ACPToolStripMenuItem.IsDisposed))

        ' The English run checks Chargement's translated title and first tab while that form is
        ' open, then completes a type-3 load.
        data = Localized("EN", Sub() Assert.Equal({"Data loading", "Geographic data"}, Run(Function() {MyProject.Forms.Chargement.Text, MyProject.Forms.Chargement.TabControl1.TabPages(0).Text})))
        ' Type 3 splits the layers: image points on map 1, nothing on map 2, and the geographic
        ' zones on map 3.
        Assert.Equal("Image_points (0/30)//zones (0/1)", Views())
        ' Loading copies zones.shp into the project folder essai, under the translated "Geographic
        ' data" folder.
        Assert.True(File.Exists(Path.Combine(data, "essai", "Geographic data", "zones.shp")))
        Assert.Equal({"MapMorphy - essai", "File", "Save", "Exit", "Help", "About", "Mapping"}, Run(Function()
            Dim p = MyProject.Forms.Principal
            Return {p.Text, p.FichierToolStripMenuItem.Text, p.EnregistrerToolStripMenuItem.Text, p.QuitterToolStripMenuItem.Text, p.AideToolStripMenuItem.Text, p.AProposToolStripMenuItem.Text, p.CartographieToolStripMenuItem.Text}
        End Function))
        ' Both split panels must be open for a type-3 project, unlike the type-1 project above.
        Assert.False(Run(Function() MyProject.Forms.Principal.SplitContainer1.Panel2Collapsed Or MyProject.Forms.Principal.SplitContainer2.Panel2Collapsed))
    End Sub

    <Fact>
    Public Sub Démarrage_refuses_an_empty_name_or_folder()
        ' Reset alone leaves Démarrage hidden, so each pass shows it. TakeMessages is called first
        ' so that each assertion sees only the message from its own click.
        Run(Sub() Project.Reset())
        TakeMessages()
        ' There are two cases: an empty name with a folder, and a name with a blank folder. Each
        ' must give the same single message and keep Démarrage open.
        For Each nf As String() In {New String() {"", "/tmp"}, New String() {"essai", " "}}
            Run(Sub()
                    Dim d = MyProject.Forms.Démarrage
                    d.Show()
                    d.ComboBox1.SelectedItem = "FR"
                    d.TextBox1.Text = nf(0)
                    d.TextBox2.Text = nf(1)
                    Project.Click(d.Button2)
                End Sub)
            Assert.Equal({"Indiquez le nom et le dossier du projet."}, TakeMessages())
            Assert.True(Run(Function() MyProject.Forms.Démarrage.Visible))
        Next
    End Sub

    ''' <summary>A relaunch of the program, then Démarrage → "Ouvrir un projet" on the given file.</summary>
    Private Shared Sub Ouvrir(f As String)
        ' Reset stands in for a relaunch. Tab 1 is the open-project page, and FileName is preset
        ' so that the dialog's choice behind Button3 is the given file before Button4 is clicked.
        Project.Reset()
        Dim d = MyProject.Forms.Démarrage
        d.Show()
        d.TabControl1.SelectedIndex = 1
        d.OpenFileDialog1.FileName = f
        Project.Click(d.Button3)
        Project.Click(d.Button4)
    End Sub

    <Fact>
    Public Sub A_saved_project_opens_again_from_Démarrage_with_its_layers_and_step()
        ' Load returns the data folder. The project itself lives in its essai subfolder, named
        ' after the project name Start types.
        Dim proj As String = Path.Combine(Project.Load(2), "essai")
        Dim saved As String = Views()
        Run(Sub() MyProject.Forms.Principal.EnregistrerToolStripMenuItem.PerformClick())
        Dim file As String = Path.Combine(proj, "essai.mmp")
        Assert.True(IO.File.Exists(file))
        ' A second .mmp file holding plain text is opened first. It must be refused with one
        ' message, and the real file is opened after it.
        Dim other As String = Path.Combine(proj, "notes.mmp")
        IO.File.WriteAllText(other, "notes")
        TakeMessages()
        For Each f As String In {other, file}
            Run(Sub() Ouvrir(f))
        Next
        ' Only the fake file produces a message; opening the real project is silent.
        Assert.Equal({"Ce fichier n'est pas un projet."}, TakeMessages())
        Assert.Equal(saved, Views())
        ' After reopening, the adjustment step is enabled, interpolation is not yet, and Démarrage
        ' is hidden again.
        Assert.Equal({True, False, False}, Run(Function() {MyProject.Forms.Principal.AjustementToolStripMenuItem1.Enabled, MyProject.Forms.Principal.InterpolationToolStripMenuItem1.Enabled, MyProject.Forms.Démarrage.Visible}))
        Assert.Equal(2, Run(Function() MyProject.Forms.Contrôle.Legend1.Layers.Count))
    End Sub

    ''' <summary>
    ''' Loads a project, runs Ajustement and Grilles, the ACP, then the model of image 2, the tangent-space test and (type 3) a map grid;
    ''' before step <paramref name="rouvert"/> (none when −1) the project is saved and opened again through Démarrage. Returns the reports and layers written.
    ''' </summary>
    Private Shared Function Suite(type As Integer, ln As String, rouvert As Integer) As String()
        Dim proj As String = Path.Combine(Project.Load(type, ln), "essai")
        ' The steps are indexed 0 to 2 so that rouvert can name one. With 0 the save and reopen
        ' come before Ajustement and Grilles, with 1 before the ACP, and with 2 before the image-2
        ' model and tests. The value −1 never matches and gives the uninterrupted run.
        Dim étapes As Action() = {
            Sub()
                MyProject.Forms.Principal.AjustementToolStripMenuItem1.PerformClick()
                Project.Click(MyProject.Forms.Ajustement.Button1)
                Project.Click(MyProject.Forms.Grilles.Button1)
            End Sub,
            AddressOf Project.Acp,
            Sub()
                Dim p = MyProject.Forms.Principal
                p.ToolStripButton55.PerformClick()
                PipelineTests.SelectionnerImages()
                p.ToolStripButton30.PerformClick()
                p.ToolStripButton32.PerformClick()
                Project.Click(MyProject.Forms.TestEspaceTangent2.Button1)
                ' The map grid is only built for type 3, the type that carries a geographic layer.
                If type <> 3 Then Return
                p.CartographieToolStripMenuItem.PerformClick()
                MyProject.Forms.Grille_géo.TextBox2.Text = "5"
                Project.Click(MyProject.Forms.Grille_géo.Button2)
            End Sub}
        For e As Integer = 0 To 2
            If e = rouvert Then
                ' The save and reopen happen in one Run, just before the step they interrupt, so
                ' that step works on the reopened state.
                Run(Sub()
                        MyProject.Forms.Principal.EnregistrerToolStripMenuItem.PerformClick()
                        Ouvrir(Path.Combine(proj, "essai.mmp"))
                    End Sub)
            End If
            Run(étapes(e))
        Next
        ' The result starts with shape 23 of the model grid and the texts of the two tangent-space
        ' test windows, then adds every .txt and .shp file under the project folder.
        Dim r As New List(Of String)(Run(Function() {MapMorphy.Module2.sfgrillemodel.Shape(23).SerializeToString(), MyProject.Forms.TestEspaceTangent2.Text, MyProject.Forms.Test_espacetangent.Label4.Text}))
        ' Sorting by path fixes the order, so two runs list their files the same way.
        For Each f As String In Directory.GetFiles(proj, "*.*", SearchOption.AllDirectories).Where(Function(n) n.EndsWith(".txt") Or n.EndsWith(".shp")).OrderBy(Function(n) n)
            ' Paths keep only the part after proj, so where the project folder lies does not enter
            ' the comparison.
            r.Add(f.Substring(proj.Length))
            ' Lines beginning with Date and lines naming the project path are dropped, so the
            ' comparison covers only results.
            If f.EndsWith(".txt") Then r.AddRange(File.ReadAllLines(f).Where(Function(l) Not l.StartsWith("Date") And Not l.Contains(proj)))
            If f.EndsWith(".shp") Then
                Dim sf As MapWinGIS.Shapefile = PipelineTests.Ouvrir(f)
                r.AddRange(Enumerable.Range(0, sf.NumShapes).Select(Function(i) sf.Shape(i).SerializeToString()))
                sf.Close()
            End If
        Next
        Return r.ToArray()
    End Function

    <Fact>
    Public Sub A_project_saved_after_loading_Grilles_or_the_PCA_and_opened_again_goes_on_with_the_same_results()
        ' Type 2 in French and type 3 in English. For each, the uninterrupted run is the reference
        ' that all three reopening points must reproduce exactly.
        For Each t As (Integer, String) In {(2, "FR"), (3, "EN")}
            Dim direct As String() = Suite(t.Item1, t.Item2, -1)
            For rouvert As Integer = 0 To 2
                Assert.Equal(direct, Suite(t.Item1, t.Item2, rouvert))
            Next
        Next
    End Sub

    <Fact>
    Public Sub Quitter_closes_with_a_notice_before_the_PCA_and_asks_through_Form_Quitter_after_it()
        Project.Load(2)
        TakeMessages()
        ' Closing Principal ends the program; Démarrage is made the main form so the test run goes on.
        Run(Sub() MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage)
        Run(Sub() MyProject.Forms.Principal.QuitterToolStripMenuItem.PerformClick())
        ' Before the PCA, Quitter only warns and then closes Principal.
        Assert.Equal({"Traitements des données incomplet. Le logiciel va quitter."}, TakeMessages())
        Assert.False(Run(Function() Application.OpenForms.OfType(Of MapMorphy.Principal).Any(Function(p) p.Visible)))

        Project.Load(2)
        ' What the end of the PCA sets (ACP.Compute.vb:2770); the PCA itself is tested with ACP.
        MapMorphy.Module1.quittb = True
        Run(Sub() MyProject.Forms.Principal.QuitterToolStripMenuItem.PerformClick())
        ' With quittb set, Quitter shows Form_Quitter and leaves Principal open behind it.
        Assert.True(Run(Function() MyProject.Forms.Form_Quitter.Visible AndAlso MyProject.Forms.Principal.Visible))
        Run(Sub() Project.Click(MyProject.Forms.Form_Quitter.Button3))
        ' Button3 dismisses the question and keeps Principal.
        Assert.True(Run(Function() Not MyProject.Forms.Form_Quitter.Visible AndAlso MyProject.Forms.Principal.Visible))
        Run(Sub() MyProject.Forms.Principal.QuitterToolStripMenuItem.PerformClick())
        ' MainForm is set again before Button2, because that button closes Principal, as at the
        ' first Quitter above.
        Run(Sub() MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage)
        Run(Sub() Project.Click(MyProject.Forms.Form_Quitter.Button2))
        Assert.True(MapMorphy.Module1.quitta)
        Assert.False(Run(Function() Application.OpenForms.OfType(Of MapMorphy.Principal).Any(Function(p) p.Visible)))
        MapMorphy.Module1.quittb = False
        MapMorphy.Module1.quitta = False
    End Sub

    <Fact>
    Public Sub Aide_À_propos_and_Nouveau_or_Ouvrir_asking_to_save_first()
        Project.Load(2)
        Run(Sub() MyProject.Forms.Principal.AProposToolStripMenuItem.PerformClick())
        ' The About box shows the program name and version on two lines.
        Assert.Equal("MapMorphy" & vbCrLf & "Version 1.0.0.0", Run(Function() MyProject.Forms.A_propos.Label1.Text))
        For Each type As Integer In {2, 3}
            ' Type 2 reuses the project loaded above; type 3 loads a new one.
            If type = 3 Then Project.Load(3)
            TakeMessages()
            For Each m As Func(Of ToolStripMenuItem) In {Function() MyProject.Forms.Principal.NouveauToolStripMenuItem, Function() MyProject.Forms.Principal.OuvrirToolStripMenuItem}
                ' Cancel is queued for the save question, so neither Nouveau nor Ouvrir goes any
                ' further and Principal stays visible.
                Replies.Enqueue(DialogResult.Cancel)
                Run(Sub() m().PerformClick())
                Assert.Equal({"Voulez-vous enregistrer ?"}, TakeMessages())
                Assert.True(Run(Function() MyProject.Forms.Principal.Visible))
            Next
        Next
    End Sub


End Class
