Imports synoBex

<Collection("UI")>
Public Class StartTests

    <Fact>
    Public Sub StartShowsPlaceholderSceneAndToolbar()
        Dim f As Form1 = App.Start()
        ' The placeholder scene: a box mesh and the ring region around it.
        Assert.Equal(2, f.VP.Entities.Count)
        Assert.IsAssignableFrom(Of devDept.Eyeshot.Entities.Mesh)(f.VP.Entities(1))
        Assert.Equal(13, f.VP.ToolBar.Buttons.Count)
        Assert.Equal("synoBex", f.Text)
    End Sub

End Class
