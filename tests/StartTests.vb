Public Class StartTests
    <Fact>
    Public Sub The_start_window_opens_on_a_new_project()
        Dim f As Form = StartForm()
        Assert.NotNull(f)
        Assert.True(Run(Function() f.Visible))
        Assert.Equal(0, Run(Function() CType(f, MapMorphy.Démarrage).TabControl1.SelectedIndex))
    End Sub
End Class
