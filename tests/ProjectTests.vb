Imports System.IO
Imports System.Reflection
Imports MapMorphy.My

Public Class ProjectTests
    Private Shared Function Layers(m As AxMapWinGIS.AxMap) As String
        Return String.Join(",", Enumerable.Range(0, m.NumLayers).Select(Function(i) m.get_LayerName(m.get_LayerHandle(i))))
    End Function

    Private Shared Function Views() As String
        Return Run(Function()
                       Dim p = MyProject.Forms.Principal
                       Return Layers(p.AxMap1) & "/" & Layers(p.AxMap2) & "/" & Layers(p.AxMap3)
                   End Function)
    End Function

    <Fact>
    Public Sub A_type_1_and_a_type_3_project_reach_Principal_with_their_layers()
        Dim data As String = Project.Start(1)
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, MapMorphy.Tests.Data.WriteOneImage(data))
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINTb, Path.Combine(data, "reference.shp"))
        Run(Sub() Project.Commit(MyProject.Forms.Chargement.ComboBox1b, "Code_pt"))
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonC, Path.Combine(data, "contour.shp"))
        Run(Sub() Project.Click(MyProject.Forms.Chargement.Button3))
        Assert.Equal("contour_IL (0/1),Points_de_référence (0/5)//", Views())
        Assert.True(Run(Function() MyProject.Forms.Principal.Visible AndAlso MyProject.Forms.Principal.SplitContainer1.Panel2Collapsed AndAlso MyProject.Forms.Principal.ACPToolStripMenuItem.IsDisposed))

        data = Project.Start(3, "EN")
        Assert.Equal({"Data loading", "Geographic data"}, Run(Function() {MyProject.Forms.Chargement.Text, MyProject.Forms.Chargement.TabControl1.TabPages(0).Text}))
        Project.Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "points.shp"))
        Project.Choose(Function() MyProject.Forms.Chargement.Button5, Path.Combine(data, "locations.shp"))
        Run(Sub() Project.Commit(MyProject.Forms.Chargement.ComboBox2, "Code_img"))
        Project.Choose(Function() MyProject.Forms.Chargement.Button2, Path.Combine(data, "zones.shp"))
        Replies.Enqueue(DialogResult.Yes)
        Run(Sub() Project.Click(MyProject.Forms.Chargement.Button3))
        Assert.Equal("//zones (0/1)", Views())
        Assert.True(File.Exists(Path.Combine(data, "essai", "Geographic data", "zones.shp")))
        Assert.Equal({"MapMorphy - essai", "File", "Save", "Exit", "Help", "About", "Mapping"}, Run(Function()
            Dim p = MyProject.Forms.Principal
            Return {p.Text, p.FichierToolStripMenuItem.Text, p.EnregistrerToolStripMenuItem.Text, p.QuitterToolStripMenuItem.Text, p.AideToolStripMenuItem.Text, p.AProposToolStripMenuItem.Text, p.CartographieToolStripMenuItem.Text}
        End Function))
        Assert.False(Run(Function() MyProject.Forms.Principal.SplitContainer1.Panel2Collapsed Or MyProject.Forms.Principal.SplitContainer2.Panel2Collapsed))
    End Sub

    <Fact>
    Public Sub Démarrage_refuses_an_empty_name_or_folder()
        Run(Sub() Project.Reset())
        TakeMessages()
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
End Class
