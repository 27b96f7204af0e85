Imports System.IO
Imports MapMorphy.My

Public Class ChargementTests
    <Fact>
    Public Sub A_type_2_project_is_loaded_onto_the_forms_map()
        Dim data As String = Project.Load(2)
        Dim proj As String = Path.Combine(data, "essai")
        Assert.True(Run(Function() MyProject.Forms.Principal.AxMap1.NumLayers) > 0)
        Assert.True(Run(Function() MyProject.Forms.Principal.AjustementToolStripMenuItem1.Enabled))
        Assert.True(Directory.Exists(Path.Combine(proj, "Images ajustées")))
    End Sub
End Class
