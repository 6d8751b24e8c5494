Imports synoBex
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' The PowerPoint export of the Screenshot window and F11, into the stand-in's presentation. The
''' stand-in holds one presentation for the whole run, so each test looks at the shapes it adds.
''' </summary>
<Collection("UI")>
Public Class PptTests

    Private Shared Function Slide() As PowerPoint.Slide
        Return New PowerPoint.Application().ActivePresentation.Slides(1)
    End Function

    ''' <summary>Opens a two-mode .plfsim and the Screenshot window as its menu does.</summary>
    Private Shared Function OpenScreenshotWindow(ByRef s As Form_Screenshot) As Form1
        Dim sFile As String = Path.Combine(App.TempDir(), "ppt.plfsim")
        PptFiles.WritePlfsim(sFile, "Mode 1 12.5 Hz", "Mode 2 40 Hz")
        Dim f As Form1 = App.Open(sFile)
        f.MENU_plfsim_Screenshotbereichfestlegen.PerformClick()
        Application.DoEvents()
        s = Global.synoBex.My.MyProject.Forms.Form_Screenshot
        Return f
    End Function

    ' The picture is the screenshot area, widened to whole multiples of 16 pixels, at full size.
    <Fact>
    Public Sub PptPastesViewportImageWithTitleAndStoredTargetArea()
        Dim s As Form_Screenshot = Nothing
        Dim f As Form1 = OpenScreenshotWindow(s)
        Dim iWidth As Integer = 16 * ((f.VP.Width - f.view_iScreenshot_BorderLeft - f.view_iScreenshot_BorderRight + 16) \ 16)
        Dim iHeight As Integer = 16 * ((f.VP.Height - f.view_iScreenshot_BorderTop - f.view_iScreenshot_BorderBottom + 16) \ 16)
        Dim oShapes As PowerPoint.Shapes = Slide().Shapes
        Dim n As Integer = oShapes.Count

        s.CB_PPT.PerformClick()
        ' The picture goes behind the slide's shapes; the mode's title is added on top.
        Assert.Equal(n + 2, oShapes.Count)
        Dim oPicture As PowerPoint.Shape = oShapes(1)
        Assert.Equal({iWidth, iHeight}, {oPicture.Width, oPicture.Height})
        Assert.Equal("Schwingungsform bei Mode 1 12.5 Hz", oShapes(n + 2).TextFrame.TextRange.Text)

        ' The user crops and places the pasted (selected) picture in PowerPoint; the target area
        ' takes them for view 1, and the next picture gets them.
        oPicture.PictureFormat.CropLeft = 12
        oPicture.Left = 30 : oPicture.Top = 40 : oPicture.Width = 300 : oPicture.Height = 200
        s.CB_PPTZielbereich.PerformClick()
        s.CB_PPT.PerformClick()
        Dim oNext As PowerPoint.Shape = oShapes(1)
        Assert.NotSame(oPicture, oNext)
        Assert.Equal({12.0F, 30.0F, 40.0F, 300.0F, 200.0F}, {oNext.PictureFormat.CropLeft, oNext.Left, oNext.Top, oNext.Width, oNext.Height})
        s.Close()
    End Sub

    ' F11 renders the coordinate-system icon at twice its size, crops it to its content with a
    ' one-pixel margin and pastes it at half size into the bottom-left corner. The dark theme's
    ' capture is content throughout.
    <Fact>
    Public Sub F11PastesCoordinateSystemIconBottomLeft()
        Dim sFile As String = Path.Combine(App.TempDir(), "ppt.plfsim")
        PptFiles.WritePlfsim(sFile, "Statik")
        Dim f As Form1 = App.Open(sFile)
        f.plfall_ColorTheme = Form1.eColorTheme.Dark
        f.plfall_SetBackgroundAndStyle(True)
        Dim iSize As Integer = f.VP.CoordinateSystemIcon.Size
        f.VP.CoordinateSystemIcon.Size = 40
        Dim r As Rectangle = f.VP.CoordinateSystemIcon.GetBounds(f.VP.Viewports(0))
        Dim sz As Size = f.VP.RenderToBitmap(New Rectangle(0, r.Y, r.Right, f.VP.Height - r.Y), 2, False, True).Size
        f.VP.CoordinateSystemIcon.Size = iSize
        Dim oShapes As PowerPoint.Shapes = Slide().Shapes
        Dim n As Integer = oShapes.Count

        f.plfall_InsertCoordinateSystemToPPT()
        Assert.Equal(n + 1, oShapes.Count)
        Dim oIcon As PowerPoint.Shape = oShapes(n + 1)
        Assert.Equal({(sz.Width + 1) / 2.0F, (sz.Height + 1) / 2.0F, 0, 540 - (sz.Height + 1) / 2.0F}, {oIcon.Width, oIcon.Height, oIcon.Left, oIcon.Top})
        Assert.Equal(iSize, f.VP.CoordinateSystemIcon.Size)
    End Sub

    ' "Zuschnitt >>> PPT" crops the capture to its content with a one-pixel margin and pastes it
    ' scaled into the bottom-left corner. The 3-D stand-in draws no scene: a grey background
    ' stands for it, so the whole capture is content.
    <Fact>
    Public Sub CropPptPastesCroppedCaptureScaledBottomLeft()
        Dim s As Form_Screenshot = Nothing
        OpenScreenshotWindow(s).VP.Viewports(0).Background.TopColor = Color.DimGray
        Dim sz As Size = s.CaptureScreen().Size
        s.NumericUpDown_Scale.Value = 50
        Dim oShapes As PowerPoint.Shapes = Slide().Shapes
        Dim n As Integer = oShapes.Count

        s.CB_CropPPT.PerformClick()
        Assert.Equal(n + 1, oShapes.Count)
        Dim oPicture As PowerPoint.Shape = oShapes(n + 1)
        Assert.Equal({(sz.Width + 1) / 2.0F, (sz.Height + 1) / 2.0F, 0, 540 - (sz.Height + 1) / 2.0F}, {oPicture.Width, oPicture.Height, oPicture.Left, oPicture.Top})
        s.Close()
    End Sub

End Class
