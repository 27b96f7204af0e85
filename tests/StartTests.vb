''' <summary>
''' Checks that the program opens on a visible Démarrage, at tab 0.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub The_program_opens_on_Démarrage_and_its_new_project_page()
        Assert.NotNull(StartForm())
        Assert.Equal("Démarrage True 0", FirstWindow)
    End Sub
End Class
