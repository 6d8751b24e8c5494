Imports System.Collections.ObjectModel
Imports System.Reflection
Imports synoBex

''' <summary>
''' Tests what the application shows at start. The first checks the placeholder scene, toolbar and
''' title of a plain start. The second fakes a one-file command line so that start opens a
''' temperature file, then restores an empty one.
''' </summary>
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

    <Fact>
    Public Sub OneFileOnTheCommandLineOpensAtStart()
        Dim sFile As String = Path.Combine(App.TempDir(), "start.plftmp")
        PlftmpFile.Write(sFile)
        Dim oApp = Global.synoBex.My.MyProject.Application
        ' The framework keeps the parsed arguments in this non-public property. Setting it stands
        ' in for launching with the file as the only argument.
        Dim pArgs As PropertyInfo = GetType(Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic)
        pArgs.SetValue(oApp, New ReadOnlyCollection(Of String)({sFile}))
        Try
            Dim f As Form1 = App.Start()
            Assert.Equal(Form1.eDisplaymode.plftmp, f.plfall_iDisplayMode)
            Assert.Contains(f.VP.Entities, Function(e) e.LayerName = "Temperatures")
        Finally
            ' Restored in Finally, so later starts in the same run get no file, even after a
            ' failed assertion.
            pArgs.SetValue(oApp, New ReadOnlyCollection(Of String)(New String() {}))
        End Try
    End Sub

End Class
