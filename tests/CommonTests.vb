Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports synoBex

<Collection("UI")>
Public Class CommonTests

    ''' <summary>A key press as the control receives it (KeyDown, then KeyUp).</summary>
    Private Shared Sub Press(c As Control, k As Keys)
        For Each m As String In {"OnKeyDown", "OnKeyUp"}
            GetType(Control).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyEventArgs(k)})
        Next
    End Sub

    Private Shared Function OpenPlate() As Form1
        Return App.Open(CommonFiles.WritePlfsim(App.TempDir()))
    End Function

    ''' <summary>Side menu Open and Save As through their dialogs; the saved file opens again alike.</summary>
    <Fact>
    Public Sub OpenAndSaveAsThroughSideMenu()
        Dim sDir As String = App.TempDir()
        Dim sFile As String = CommonFiles.WritePlfsim(sDir)
        Dim f As Form1 = App.Start()
        CommonFiles.AnswerFileDialog(sFile)
        f.TSMSide_Open.PerformClick()
        Assert.Equal(Form1.eDisplaymode.plfsim, f.plfall_iDisplayMode)

        Dim sSaved As String = Path.Combine(sDir, "copy.plfsim")
        CommonFiles.AnswerFileDialog(sSaved)
        f.TSMSide_SaveAs.PerformClick()
        Assert.Equal(sSaved, f.plfall_sModelFile)
        f.plfall_Oeffnen(sSaved, False)
        Assert.Equal("Mode 2", f.pla_arrResults(1).Name)
        Assert.Equal(CommonFiles.Freq, f.plfall_arrFREQ.Select(Function(x) CSng(x)).ToArray())
        Assert.Equal(140.0, f.plfall_ResultLinks(2).Frequency)
    End Sub

    ''' <summary>A refused file (first line not VERTEX) leaves the no-file state of the start, so the side menu's Open works on.</summary>
    <Fact>
    Public Sub RefusedFileLeavesNoFileState()
        Dim sDir As String = App.TempDir()
        Dim sGood As String = CommonFiles.WritePlfsim(sDir)
        Dim f As Form1 = App.Open(sGood)
        Dim sBad As String = Path.Combine(sDir, "bad.pla")
        File.WriteAllText(sBad, "VERTEXX")
        f.plfall_Oeffnen(sBad, False)
        Assert.Equal(Form1.eDisplaymode.None, f.plfall_iDisplayMode)
        CommonFiles.AnswerFileDialog(sGood)
        f.TSMSide_Open.PerformClick()
        Assert.Equal(Form1.eDisplaymode.plfsim, f.plfall_iDisplayMode)
    End Sub

    ''' <summary>Opening the dialog changes nothing; a control takes effect at once; OK and closing the window persist.</summary>
    <Fact>
    Public Sub SettingsApplyAtOnceAndPersist()
        Dim f As Form1 = OpenPlate()
        f.plfall_iFrameNumber = 3
        Dim fs As FormSettings = Global.synoBex.My.MyProject.Forms.FormSettings
        fs.Show(f)
        Application.DoEvents()
        With Global.synoBex.My.MySettings.Default
            Try
                Assert.Equal(3, f.plfall_iFrameNumber)
                fs.ComboBox_ColorTheme.SelectedIndex = Form1.eColorTheme.White
                Assert.Equal(Form1.eColorTheme.White, f.plfall_ColorTheme)
                Assert.Equal(Color.White.ToArgb(), f.VP.Viewports(0).Background.TopColor.ToArgb())
                fs.CB_OK.PerformClick()
                .Reload()
                Assert.Equal(Form1.eColorTheme.White, CType(.plfall_ColorTheme, Form1.eColorTheme))
                f.plfall_ColorTheme = Form1.eColorTheme.Dark
                f.plfall_iDefaultNumberofFrames = 16
                f.Close()
                .Reload()
                Assert.Equal(16, .DefaultNumberofFrames)
            Finally
                .plfall_ColorTheme = 0
                .DefaultNumberofFrames = 48
                .Save()
            End Try
        End With
    End Sub

    ''' <summary>The plfmod colour scale list maps its entries as its handler reads them back, in English too.</summary>
    <Fact>
    Public Sub PlfmodColourScaleListMatchesHandler()
        Dim f As Form1 = App.Start()
        f.plfall_iLanguage = Form1.eLanguage.Englisch
        Dim fs As FormSettings = Global.synoBex.My.MyProject.Forms.FormSettings
        fs.Show(f)
        fs.ComboBox_plfmod_ColorScales.SelectedItem = "renlania (log)"
        Assert.Equal(Form1.eColorScale._3_renlania_log, f.plfmod_iColorScale)
        fs.Close()
        fs = Global.synoBex.My.MyProject.Forms.FormSettings
        fs.Show(f)
        Assert.Equal("renlania (log)", fs.ComboBox_plfmod_ColorScales.Text)
        fs.ComboBox_plfmod_ColorScales.SelectedIndex = 0
        fs.Close()
    End Sub

    ''' <summary>F9 switches menus, the settings dialog and chart captions to German and back.</summary>
    <Fact>
    Public Sub F9SwitchesLanguage()
        Dim f As Form1 = OpenPlate()
        f.plfall_iLanguage = Form1.eLanguage.Englisch
        f.Sprachumstellung()
        Press(f, Keys.F9)
        Assert.Equal("Ergebnisse", f.TSM_plfsim_ShowResults.Text)
        Assert.Equal("Frequenz [Hz]", Global.synoBex.My.MyProject.Forms.FormFRF.ChartFRF.ChartAreas(0).AxisX.Title)
        Assert.Equal("   Allgemein   ", Global.synoBex.My.MyProject.Forms.FormSettings.Tab_plfall.Text)
        Press(f, Keys.F9)
        Assert.Equal("Results", f.TSM_plfsim_ShowResults.Text)
    End Sub

    ''' <summary>A .plfview written from the plfsim menu and read back restores camera and amplification.</summary>
    <Fact>
    Public Sub SaveAndRestoreView()
        Dim f As Form1 = OpenPlate()
        Dim sView As String = Path.Combine(App.TempDir(), "v.plfview")
        f.VP.Camera.Rotation = New devDept.Geometry.Quaternion(0.5, 0.5, 0.5, 0.5)
        f.plfsim_sngAmplification = 7
        CommonFiles.AnswerFileDialog(sView)
        f.MENU_plfsim_SaveView.PerformClick()
        f.VP.Camera.Rotation = New devDept.Geometry.Quaternion(0, 0, 0, 1)
        f.plfsim_sngAmplification = 1
        CommonFiles.AnswerFileDialog(sView)
        f.MENU_plfsim_RestoreView.PerformClick()
        Assert.Equal(0.5, f.VP.Camera.Rotation.W)
        Assert.Equal(7.0F, f.plfsim_sngAmplification)
    End Sub

    ''' <summary>Standard-view dialog sets up axis and standard view; toolbar button 0 and middle double-click restore it.</summary>
    <Fact>
    Public Sub StandardViewDialog()
        Dim f As Form1 = OpenPlate()
        Dim d As Form_plfsim_SavePosition = Global.synoBex.My.MyProject.Forms.Form_plfsim_SavePosition
        f.MENU_plfsim_SetStandardView.PerformClick()
        d.RadioButton_YAxis.Checked = True
        Assert.Equal(1, f.plfall_OrientationMode)
        f.VP.Camera.Rotation = New devDept.Geometry.Quaternion(0, 0.6, 0, 0.8)
        d.CB_SetStandardView.PerformClick()
        Assert.Equal(0.6, f.plfall_StandardView_CameraRotationY)
        f.VP.Camera.Rotation = New devDept.Geometry.Quaternion(0, 0, 0, 1)
        f.VP.ToolBar.Buttons(0).PerformClick()
        Assert.Equal(0.8, f.VP.Camera.Rotation.W)
        f.VP.Camera.Rotation = New devDept.Geometry.Quaternion(0, 0, 0, 1)
        GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.VP, {New MouseEventArgs(MouseButtons.Middle, 2, 10, 10, 0)})
        Assert.Equal(0.6, f.VP.Camera.Rotation.Y)
        d.Close()
    End Sub

    ''' <summary>Play/pause, Timer1 frames, Space, next result, more frames and more deformation.</summary>
    <Fact>
    Public Sub AnimationControls()
        Dim f As Form1 = OpenPlate()
        f.VP.ToolBar.Buttons(5).PerformClick()
        Assert.True(f.plfall_AnimationRunning)
        f.plfall_time1 = DateTime.Now.AddSeconds(-10)
        f.renlania_TimerTick()
        Assert.Equal(1, f.plfall_iFrameNumber)
        Press(f.VP, Keys.Space)
        Assert.True(f.plfall_SpacePressed)
        f.VP.ToolBar.Buttons(6).PerformClick()
        Assert.Equal(1, f.plfsim_iresult)
        Dim iFrames As Integer = f.plfall_iDesiredFrames
        f.VP.ToolBar.Buttons(7).PerformClick()
        Assert.True(f.plfall_iDesiredFrames > iFrames)
        f.VP.ToolBar.Buttons(9).PerformClick()
        Assert.Equal(20.0F, f.plfsim_sngAmplification)
        f.VP.ToolBar.Buttons(5).PerformClick()
        Assert.False(f.plfall_AnimationRunning)
    End Sub

    ''' <summary>Presentation mode fills the screen with its end button; the button ends it.</summary>
    <Fact>
    Public Sub PresentationMode()
        Dim f As Form1 = OpenPlate()
        f.TSM_PresentationMode.PerformClick()
        Assert.True(f.SplitContainer1.Panel2Collapsed)
        Assert.Equal(Screen.PrimaryScreen.Bounds, f.Bounds)
        Assert.True(f.VP.ToolBar.Buttons(12).Visible)
        f.VP.ToolBar.Buttons(12).PerformClick()
        Assert.False(f.SplitContainer1.Panel2Collapsed)
        Assert.False(f.VP.ToolBar.Buttons(12).Visible)
        Assert.Equal(FormBorderStyle.Sizable, f.FormBorderStyle)
    End Sub

    ''' <summary>F10 theme, PgUp focal length, F12 swing, Esc leaves the measuring mode.</summary>
    <Fact>
    Public Sub Keys_()
        Dim f As Form1 = OpenPlate()
        f.plfall_ColorTheme = Form1.eColorTheme.Dark
        Press(f, Keys.F10)
        Assert.Equal(Form1.eColorTheme.Light, f.plfall_ColorTheme)
        Dim dFocal As Double = f.VP.Camera.FocalLength
        Press(f, Keys.PageUp)
        Assert.Equal(dFocal / 1.02, f.VP.Camera.FocalLength, 6)
        f.plfall_iRotationTime = 5
        Press(f, Keys.F12)
        Assert.True(f.Timer_Rotate.Enabled)
        ' Half of a 5 s swing at 20 ms per tick is 125 steps, made even: 124; the list holds both halves.
        Dim lAngles = DirectCast(GetType(Form1).GetField("view_lRotationAngles", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), List(Of Double))
        Assert.Equal(248, lAngles.Count)
        Press(f, Keys.F12)
        Assert.False(f.Timer_Rotate.Enabled)
        f.MENU_plfsim_MeasureDistance.PerformClick()
        Assert.Equal(Form1.eActionMode.MeasureDistance, f.plfsim_ActionMode)
        Press(f.VP, Keys.Escape)
        Assert.Equal(Form1.eActionMode.None, f.plfsim_ActionMode)
        Assert.True(f.MenuStrip2.Enabled)
    End Sub

    ''' <summary>Info window, licence text, OpenGL details to the clipboard, GPU hint.</summary>
    <Fact>
    Public Sub InfoDialogs()
        Dim f As Form1 = OpenPlate()
        Dim fi As Form_Info = Global.synoBex.My.MyProject.Forms.Form_Info
        fi.Show(f)
        Assert.Contains(f.VP.RendererName, fi.Label_graphics.Text)
        Assert.Contains("Vertices: 4", fi.Label_file.Text)
        Assert.Contains("License Agreement", Global.synoBex.My.MyProject.Forms.Form_EULA.TB_EULA.Text)
        fi.Close()
        Dim fg As FormOpenGL = Global.synoBex.My.MyProject.Forms.FormOpenGL
        fg.Show(f)
        fg.CB_Clipboard.PerformClick()
        Assert.Equal(fg.TB_Info.Text, Clipboard.GetText())
        fg.Close()
        f.plfall_DiscreteGraphics = "NVIDIA Quadro"
        Dim fd As FormDiscreteGPU = Global.synoBex.My.MyProject.Forms.FormDiscreteGPU
        fd.Show(f)
        Assert.Contains("NVIDIA", fd.Label4.Text)
        fd.Close()
    End Sub

    ''' <summary>The screenshot area switches to white with its frame; the window copies a bitmap of the chosen size.</summary>
    <Fact>
    Public Sub ScreenshotAreaAndBitmap()
        Dim f As Form1 = OpenPlate()
        Dim iTheme As Form1.eColorTheme = f.plfall_ColorTheme
        f.MENU_plfsim_Screenshotbereichfestlegen.PerformClick()
        Dim s As Form_Screenshot = Global.synoBex.My.MyProject.Forms.Form_Screenshot
        Try
            Assert.True(s.Visible)
            Assert.True(f.view_bShowScreenshotArea)
            Assert.Equal(Form1.eColorTheme.White, f.plfall_ColorTheme)
            ' The frames of the video: the area inside the 100-pixel borders, widened to whole 16 pixels.
            Assert.Equal(New Size(((f.VP.Width - 200) \ 16 + 1) * 16, ((f.VP.Height - 200) \ 16 + 1) * 16), s.CaptureScreen(1).Size)
            s.NumericUpDown_Breite.Value = 800
            s.NumericUpDown_Hoehe.Value = 700
            Clipboard.SetText("-")
            s.TabControl1.SelectedIndex = 1
            s.CB_HochBitmap.PerformClick()
            Assert.True(Clipboard.ContainsImage())      ' Mono cannot read its own image back (GetImage), other programs can
        Finally
            s.Close()
        End Try
        Assert.False(f.view_bShowScreenshotArea)
        Assert.Equal(iTheme, f.plfall_ColorTheme)
    End Sub

    ''' <summary>FRF chart curves and markers; a click on a marker selects its result; limits dialog rounds and applies.</summary>
    <Fact>
    Public Sub FrfChart()
        Dim f As Form1 = OpenPlate()
        f.TSM_plfsim_ShowFRF.PerformClick()
        Dim c As FormFRF = Global.synoBex.My.MyProject.Forms.FormFRF
        Application.DoEvents()
        Assert.Equal(11, c.ChartFRF.Series(0).Points.Count)
        Assert.Equal(140.0, c.ChartFRF.Series(4).Points(0).XValue)
        Assert.Equal(3, c.iSeries_locked)            ' result 0 = "Mode 1", its X marker
        Dim a = c.ChartFRF.ChartAreas(0)
        Dim pt As New Point(CInt(a.AxisX.ValueToPixelPosition(140)), CInt(a.AxisY.ValueToPixelPosition(Math.Log10(2))))
        c.StartZeit = DateTime.MinValue
        For Each m As String In {"OnMouseMove", "OnMouseDown"}
            GetType(Control).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.ChartFRF, {New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0)})
        Next
        Assert.Equal(1, f.plfsim_iresult)
        Dim l As plfall_FormDiagramLimits = Global.synoBex.My.MyProject.Forms.plfall_FormDiagramLimits
        l.Show(c)
        l.TB_fmin.Text = "30" : l.TB_fmax.Text = "170" : l.TB_flexmin.Text = "0.0047"
        l.CB_Apply.PerformClick()
        Assert.Equal(0.005, f.plfall_FRF_YAxis_min, 9)
        Assert.Equal(170.0, a.AxisX.Maximum)
        l.CB_Default.PerformClick()
        Assert.Equal(200.0, a.AxisX.Maximum)
        l.Close()
    End Sub

    ''' <summary>FRF import of tab-separated comma-decimal text fills the chart; linking with auto detect puts a marker on the peak.</summary>
    <Fact>
    Public Sub FrfImportAndLinking()
        Dim ci As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim f As Form1 = OpenPlate()
            Dim sDir As String = App.TempDir()
            File.WriteAllText(Path.Combine(sDir, "a.txt"), "f" & vbTab & "X" & vbTab & "Y" & vbLf & "0" & vbTab & "0,02" & vbTab & "0,5" & vbLf &
                              "50" & vbTab & "1,5" & vbTab & "0,5" & vbLf & "100" & vbTab & "0,2" & vbTab & "0,5" & vbLf)
            Dim d As FormImportFRFplfsim = Global.synoBex.My.MyProject.Forms.FormImportFRFplfsim
            d.Show(f)
            d.TB_GXYZ.Text = Path.Combine(sDir, "a.txt")
            ' The phase file has one row more than the amplitude file; that row is left out.
            File.WriteAllText(Path.Combine(sDir, "p.txt"), "0" & vbTab & "10" & vbLf & "50" & vbTab & "20" & vbLf & "100" & vbTab & "30" & vbLf & "150" & vbTab & "40" & vbLf)
            d.TB_Phase.Text = Path.Combine(sDir, "p.txt")
            d.TextBox_GXXREL.Text = "GXX,REL"
            d.ComboBox_Postfix.SelectedItem = "WZG"
            d.CB_ImportFRF.PerformClick()
            Assert.Equal("GXX,WZG", f.plfall_arrGXXREL_Name)
            Assert.Equal(1.5, f.plfall_arrGXXREL(1), 5)
            Assert.Equal({10.0, 20.0, 30.0}, f.plfall_arrGXXRELPhase)
            Dim c As FormFRF = Global.synoBex.My.MyProject.Forms.FormFRF
            Assert.Equal(3, c.ChartFRF.Series(0).Points.Count)
            Assert.Equal(10.0, f.plfall_FRF_YAxis_max)
            Dim k As Form_FRFLinking_plfsim = Global.synoBex.My.MyProject.Forms.Form_FRFLinking_plfsim
            Assert.True(k.Visible)
            k.DGLINK.Rows(0).Cells(0).Value = "40 Hz"
            k.DGLINK.Rows(0).Cells(2).Value = "X"
            k.CB_AutoDetect.PerformClick()
            Assert.Equal(50.0, f.plfall_ResultLinks(1).Frequency)
            Assert.Equal(1, c.ChartFRF.Series(3).Points.Count)
            k.Close()
            d = Global.synoBex.My.MyProject.Forms.FormImportFRFplfsim
            d.Show(f)
            d.CheckBox_G2.Checked = False           ' drop the Y channel
            d.CB_OK.PerformClick()
            Assert.Equal("", f.plfall_arrGYYREL_Name)
            Assert.Equal("GXX,WZG", f.plfall_arrGXXREL_Name)
        Finally
            Thread.CurrentThread.CurrentCulture = ci
        End Try
    End Sub

End Class
