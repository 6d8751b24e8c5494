Imports synoBex

<Collection("UI")>
Public Class PlfsrfTests

    Private Shared ReadOnly Property Panel As Form_plfsrf
        Get
            Return Global.synoBex.My.MyProject.Forms.Form_plfsrf
        End Get
    End Property

    Private Shared Function OpenFile(write As Action(Of String)) As Form1
        Dim s As String = Path.Combine(App.TempDir(), "surface.plfsrf")
        write(s)
        Return App.Open(s)
    End Function

    <Fact>
    Public Sub MilledSurfaceOpensWithGridColoursRulersAndPanel()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteMilling)
        ' Quad (i, j) = (3, 2) starts at vertex 4 * (3 * 3 + 2) at grid point (3, 2).
        Dim v = f.plfsrf_VBOVertexData(4 * (3 * 3 + 2))
        Dim h As Integer = PlfsrfFiles.MillHeight(3, 2)
        Assert.Equal({30.0F, 20.0F}, {v.x, v.y})
        Assert.Equal(-PlfsrfFiles.DeformationFactor * h / 65536, v.z, 4)
        Assert.Equal(f.plfsrf_Colors_R(CInt(h * 255.0 / 65536)), v.col_r)
        ' Rulers: 70 mm along X and 30 mm along Y, shown while no animation runs.
        Assert.Equal(70, f.plfsrf_Planfraesen_ScaleX_mm)
        Assert.Equal(30, f.plfsrf_Planfraesen_ScaleY_mm)
        Assert.True(f.VP.Entities(4).Visible And f.VP.Entities(5).Visible)
        Assert.True(Panel.Visible And Panel.CB_ViereckSchnitt.Visible And Not Panel.CB_Switch.Visible)
    End Sub

    <Fact>
    Public Sub TurnedSurfaceOpensOnLastFrameAndCutViewsChangeTheSurface()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteTurning)
        Assert.Equal(Form1.eplfsrfVerfahren.Aussendrehen, f.plfsrf_Verfahren)
        Assert.True(f.plfsrf_bAnimationControl)
        Assert.Equal("2 / 2", Panel.LB_Frames.Text)
        ' After the last frame rows 1 to 3 are cut.
        Assert.Equal(CSng(PlfsrfFiles.Cut(1)), f.plfsrf_Z_DR(2 * PlfsrfFiles.TurnAngles + 5))
        ' Overview, then the half-cut view: 5 of 12 angle steps; back to the animation, which shows all.
        Panel.CB_Switch.PerformClick()
        Assert.False(f.plfsrf_bAnimationControl)
        Assert.Equal(3 * 12, f.plfsrf_iQuadsWithoutWalls)
        Panel.CB_Schnitt1.PerformClick()
        Assert.Equal(3 * 5, f.plfsrf_iQuadsWithoutWalls)
        Panel.CB_Switch.PerformClick()
        Assert.True(f.plfsrf_bAnimationControl And Not Panel.CB_Schnitt1.Visible)
        Assert.Equal(3 * 12, f.plfsrf_iQuadsWithoutWalls)
    End Sub

    <Fact>
    Public Sub FlattenButtonReopensTheTurnedSurfaceFlatAndBack()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteTurning)
        f.TSM_plfsrf_Overview.PerformClick()
        Panel.CB_Flatten.PerformClick()
        ' Shown as milling: X is the angle as arc length at radius 20, Y the axial position.
        Assert.True(f.plfsrf_bFlattenSurface)
        Assert.Equal(Form1.eplfsrfVerfahren.Planfraesen, f.plfsrf_Verfahren)
        Assert.Equal(PlfsrfFiles.TurnAngles, f.plfsrf_X_X.Length)
        Assert.Equal(PlfsrfFiles.TurnX.Length, f.plfsrf_Y_TH.Length)
        ' The angles are shifted by half their span (165°) before they become arc lengths.
        Assert.Equal((360 - 30 - 165) * 20 * 2 * Math.PI / 360, f.plfsrf_X_X(1), 3)
        Assert.Equal(CSng(PlfsrfFiles.Cut(1)), f.plfsrf_Z_DR(1 * PlfsrfFiles.TurnX.Length + 2))
        Assert.True(Panel.Visible And Panel.CB_Flatten.Visible)
        Panel.CB_Flatten.PerformClick()
        Assert.False(f.plfsrf_bFlattenSurface)
        Assert.Equal(Form1.eplfsrfVerfahren.Aussendrehen, f.plfsrf_Verfahren)
    End Sub

    <Fact>
    Public Sub DraggingARectangleInThePanelCropsTheMilledSurface()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteMilling)
        Assert.Equal(7 * 3, f.plfsrf_iQuadsWithoutWalls)
        ' The upper left quarter of the preview (y grows upwards): x 0..30 and y 20..30.
        Dim pb As PictureBox = Panel.PictureBox1
        PlfsrfFiles.Mouse(pb, "OnMouseDown", 0, 0)
        PlfsrfFiles.Mouse(pb, "OnMouseMove", pb.ClientSize.Width \ 2, pb.ClientSize.Height \ 2)
        PlfsrfFiles.Mouse(pb, "OnMouseUp", pb.ClientSize.Width \ 2, pb.ClientSize.Height \ 2)
        Assert.Equal(3 * 1, f.plfsrf_iQuadsWithoutWalls)
        Assert.Equal(20.0F, f.plfsrf_VBOVertexData(0).y)
        Panel.CB_Viereckvoll.PerformClick()
        Assert.Equal(7 * 3, f.plfsrf_iQuadsWithoutWalls)
        Panel.CB_ViereckSchnitt.PerformClick()
        Assert.Equal(3 * 1, f.plfsrf_iQuadsWithoutWalls)
    End Sub

    <Fact>
    Public Sub FacedSurfaceOpensWithRulersOnTheFace()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteFacing)
        Assert.Equal(3 * 12, f.plfsrf_iQuadsWithoutWalls)
        Assert.Equal(80.0, f.plfsrf_Aussendurchmesser)
        Assert.Equal(0.0F, f.plfsrf_VBOScale1(2))
        ' Each corner is shaded by its own height: quad 0's outer corners lie at grid points (1, 1) and (1, 0).
        Dim c = Function(i As Integer, j As Integer) f.plfsrf_Colors_R(CInt(PlfsrfFiles.FaceHeight(i, j) * 255.0 / 65536))
        Assert.Equal({c(1, 1), c(1, 0)}, {f.plfsrf_VBOVertexData(2).col_r, f.plfsrf_VBOVertexData(3).col_r})
        Panel.CB_Schnitt2.PerformClick()
        Assert.Equal(3 * 7, f.plfsrf_iQuadsWithoutWalls)
        ' So is a quad that frame 0 re-shades: row 1 is cut to Cut(0) + 1000 j.
        f = OpenFile(Sub(s) PlfsrfFiles.WriteFacing(s, True))
        f.VP.ToolBar.Buttons(4).PerformClick()
        Dim cut = Function(j As Integer) f.plfsrf_Colors_R(CInt((PlfsrfFiles.Cut(0) + 1000 * j) * 255.0 / 65536))
        Assert.Equal({cut(1), cut(0)}, {f.plfsrf_VBOVertexData(2).col_r, f.plfsrf_VBOVertexData(3).col_r})
    End Sub

    <Fact>
    Public Sub PlayingTheAnimationCutsFrameByFrameAndMovesToolAndForces()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteTurning)
        Dim n As Integer = PlfsrfFiles.TurnAngles
        f.VP.ToolBar.Buttons(4).PerformClick()
        Assert.Equal("0 / 2", Panel.LB_Frames.Text)
        Assert.Equal(CSng(PlfsrfFiles.Cut(0)), f.plfsrf_Z_DR(1 * n + 3))
        Assert.Equal(0.0F, f.plfsrf_Z_DR(2 * n + 3))
        f.VP.ToolBar.Buttons(5).PerformClick()
        f.renlania_TimerTick()
        f.renlania_TimerTick()
        Assert.Equal("1 / 2", Panel.LB_Frames.Text)
        Assert.Equal(Format(0.1F, "0.000") & " s / " & Format(0.2F, "0.000") & " s", Panel.LB_Time.Text)
        Assert.Equal(CSng(PlfsrfFiles.Cut(1)), f.plfsrf_Z_DR(2 * n + 3))
        ' Nominal tool outline (after the axis segment) and force base point at the frame's position x = 20.
        Assert.Equal(20.0F, f.plfsrf_VBOUndeformedLines(6 + 2))
        Assert.Equal(20.0F, f.plfsrf_VBOForces(2))
        ' Actual radius 20 - 0.002, its deviation scaled by the deformation factor 5.
        Assert.Equal(20 - 0.002 * 5, f.plfsrf_VBODeformedLines(1), 3)
        f.renlania_TimerTick()
        f.renlania_TimerTick()
        Assert.False(f.plfall_AnimationRunning)
        Assert.False(f.VP.ToolBar.Buttons(5).Pushed)
    End Sub

    <Fact>
    Public Sub EdgeForceMarkersFollowTheirOwnComponent()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteTurning)
        If Not f.plfsrf_CuttingForcesOnEdges Then f.TSM_plfsrf_CuttingForcesOnEdges.PerformClick()
        ' Frame 0: the first component is zero, the second and third are not.
        f.VP.ToolBar.Buttons(4).PerformClick()
        Assert.Equal(0, f.plfsrf_VBOForcePoints_Ende1 - f.plfsrf_VBOForcePoints_Start1)
        Assert.Equal(3, f.plfsrf_VBOForcePoints_Ende2 - f.plfsrf_VBOForcePoints_Start2)
        Assert.Equal(3, f.plfsrf_VBOForcePoints_Ende3 - f.plfsrf_VBOForcePoints_Start3)
    End Sub

    <Fact>
    Public Sub MillingToolMomentsAndEdgeForceMarkers()
        Dim f As Form1 = OpenFile(Sub(s) PlfsrfFiles.WriteMilling(s, True))
        If Not f.plfsrf_CuttingForcesOnEdges Then f.TSM_plfsrf_CuttingForcesOnEdges.PerformClick()
        If Not f.plfsrf_CuttingMomentsOnTool Then f.TSM_plfsrf_CuttingMomentsOnTool.PerformClick()
        ' Last frame: My = 2.6 drawn along Y from the tool point (y = -0.002); the Y line is the second block.
        Assert.Equal(-0.002 + 2.6, f.plfsrf_VBOForces(12 + 4), 4)
        f.VP.ToolBar.Buttons(4).PerformClick()
        Assert.Equal(3, f.plfsrf_VBOForcePoints_Ende1 - f.plfsrf_VBOForcePoints_Start1)
        Assert.Equal(6, f.plfsrf_VBOForcePoints_Ende2 - f.plfsrf_VBOForcePoints_Start2)
        Assert.Equal(6, f.plfsrf_VBOForcePoints_Ende3 - f.plfsrf_VBOForcePoints_Start3)
    End Sub

    <Fact>
    Public Sub SaveKeepsTheSurfaceAndWritesTheNewDeformationFactor()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteTurning)
        Dim sFile As String = f.plfall_sModelFile
        f.VP.ToolBar.Buttons(9).PerformClick()
        Assert.Equal(PlfsrfFiles.DeformationFactor + 1, f.plfsrf_iDeformationFactor)
        f.TSMSide_Save.PerformClick()
        f = App.Open(sFile)
        Assert.Equal(PlfsrfFiles.DeformationFactor + 1, f.plfsrf_iDeformationFactor)
        Assert.Equal(PlfsrfFiles.Frames, f.plfsrf_Frames.Length)
        Assert.Equal(CSng(PlfsrfFiles.Cut(2)), f.plfsrf_Z_DR(3 * PlfsrfFiles.TurnAngles))
    End Sub

    <Fact>
    Public Sub ForcesChartPlotsZoomsCopiesAndItsTimeCursorSetsTheFrame()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteTurning)
        f.TSM_plfsrf_Forces.PerformClick()
        Dim ff As FormForces = Global.synoBex.My.MyProject.Forms.FormForces
        Dim c = ff.ChartForces, a = c.ChartAreas(0)
        ' FC, FN, FP of every frame, scaled by 100 (matrix 4).
        Assert.Equal("FN", c.Series(1).Name)
        Assert.Equal(PlfsrfFiles.Frames, c.Series(1).Points.Count)
        For i = 0 To PlfsrfFiles.Frames - 1
            Assert.Equal(0.1 * i, c.Series(1).Points(i).XValue, 4)
            Assert.Equal(PlfsrfFiles.Forces(i)(1) * 100.0, c.Series(1).Points(i).YValues(0), 3)
        Next
        ff.Forces_Komponente1ToolStripMenuItem.PerformClick()
        Assert.False(c.Series(0).Enabled)
        ' Dragging the time cursor to 0.1 s shows frame 1 in the viewport.
        Dim x1 As Integer = CInt(a.AxisX.ValueToPixelPosition(0.1))
        PlfsrfFiles.Mouse(c, "OnMouseDown", x1, 100)
        PlfsrfFiles.Mouse(c, "OnMouseMove", x1, 100)
        PlfsrfFiles.Mouse(c, "OnMouseUp", x1, 100)
        Assert.Equal("1 / 2", ff.LB_Frame.Text)
        Assert.Equal(CSng(PlfsrfFiles.Cut(1)), f.plfsrf_Z_DR(2 * PlfsrfFiles.TurnAngles))
        Assert.Equal(0.0F, f.plfsrf_Z_DR(3 * PlfsrfFiles.TurnAngles))
        ' Zoom to the selection 0 .. 0.1 s: the frames 0 and 1 remain.
        ff.TSM_Forces_ZoomIn.PerformClick()
        PlfsrfFiles.Mouse(c, "OnMouseDown", CInt(a.AxisX.ValueToPixelPosition(0.0)) + 1, CInt(a.AxisY.ValueToPixelPosition(a.AxisY.Maximum)) + 1)
        Threading.Thread.Sleep(60)
        PlfsrfFiles.Mouse(c, "OnMouseMove", x1, CInt(a.AxisY.ValueToPixelPosition(0.0)))
        PlfsrfFiles.Mouse(c, "OnMouseUp", x1, 0)
        Assert.Equal(2, c.Series(2).Points.Count)
        ff.TSM_Forces_Standard.PerformClick()
        Assert.Equal(3, c.Series(2).Points.Count)
        ' What F copies after its question: time and the three forces of every frame.
        ff.Kraftwerte_Zwischenablage()
        Dim lines As String() = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(3, lines.Length)
        Assert.Equal(String.Join(vbTab, CDbl(0.1F), 200.0, 300.0, 400.0), lines(1))
        ' The axis limits widen outward to whole tick intervals: 30 .. 42 s gives 30 .. 45.
        ff.plfsrf_SetzeKraftDiagrammGrenzen(30, 42, -10, 10, False)
        Assert.Equal({30.0, 45.0}, {a.AxisX.Minimum, a.AxisX.Maximum})
    End Sub

    <Fact>
    Public Sub ClickingTwoEdgePointsMeasuresTheirDistance()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteMilling)
        ' Points 0 and 4 of the top edge: (0, 0) with height 0 and (70, 0) with height 28000, which
        ' is 28000 / 65536 of the z range from 10 down to -20 µm.
        Click(f, 0)
        Assert.StartsWith("X0 = " & Format(0.0, "0.000") & " mm   Y0 = " & Format(0.0, "0.000") & " mm   Z0 = " & Format(10.0, "0.000") & " µm", f.StatusText)
        Click(f, 4)
        Assert.StartsWith("dX = " & Format(70.0, "0.000") & " mm   dY = " & Format(0.0, "0.000") & " mm   dZ = " & Format(-28000 / 65536 * 30, "0.000") & " µm", f.StatusText)
    End Sub

    ''' <summary>Moves the mouse onto edge point i (as the viewport maps it) and clicks there.</summary>
    Private Shared Sub Click(f As Form1, i As Integer)
        Dim p = f.VP.WorldToScreen(f.plfsrf_Points(3 * i), f.plfsrf_Points(3 * i + 1), f.plfsrf_Points(3 * i + 2))
        Dim x As Integer = CInt(p.X), y As Integer = f.VP.Height - CInt(p.Y)
        Threading.Thread.Sleep(30)
        PlfsrfFiles.Mouse(f.VP, "OnMouseMove", x, y, MouseButtons.None)
        PlfsrfFiles.Mouse(f.VP, "OnMouseClick", x, y)
    End Sub

    <Fact>
    Public Sub DraggingARulerMovesIt()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteMilling)
        ' The handle of the X ruler lies at (-5, 0); the ruler moves along Y only.
        Dim p = f.VP.WorldToScreen(f.plfsrf_VBOScale1(0), f.plfsrf_VBOScale1(1), f.plfsrf_VBOScale1(2))
        Dim k As Double = f.VP.ClientSize.Height / f.VP.Camera.Distance
        Dim x As Integer = CInt(p.X), y0 As Integer = f.VP.Height - CInt(p.Y), y1 As Integer = y0 - CInt(10 * k)
        PlfsrfFiles.Mouse(f.VP, "OnMouseDown", x, y0)
        Threading.Thread.Sleep(30)
        PlfsrfFiles.Mouse(f.VP, "OnMouseMove", x, y1)
        PlfsrfFiles.Mouse(f.VP, "OnMouseUp", x, y1)
        Assert.Equal((y0 - y1) / k, f.plfsrf_Scale1Pos.Y, 6)
        Assert.Equal(CSng(f.plfsrf_Scale1Pos.Y), f.plfsrf_VBOScale1(1))
        Assert.Equal(-5.0, f.plfsrf_Scale1Pos.X)
    End Sub

    <Fact>
    Public Sub FrfMenuShowsTheSurfaceFrfs()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteTurning)
        Assert.True(f.TSM_plfsrf_FRFs.Available)
        f.TSM_plfsrf_FRFs.PerformClick()
        Dim c = Global.synoBex.My.MyProject.Forms.FormFRF.ChartFRF
        Assert.False(Panel.Visible)
        ' GXX at 10 and 20 Hz from the real parts 1 and 2 of the two FRF rows.
        Assert.Equal("GXX,REL", c.Series(0).Name)
        Assert.Equal(2, c.Series(0).Points.Count)
        Assert.Equal(20.0, c.Series(0).Points(1).XValue)
        Assert.Equal(2.0, c.Series(0).Points(1).YValues(0), 5)
    End Sub

    <Fact>
    Public Sub HalfResolutionKeepsEverySecondGridPoint()
        Dim s As String = Path.Combine(App.TempDir(), "surface.plfsrf")
        PlfsrfFiles.WriteMilling(s)
        Dim f As Form1 = App.Start()
        ' What the Open dialog's file type "1/2 resolution" sets before the file is read.
        f.plfsrf_istep = 2
        f.plfall_Oeffnen(s, True)
        Assert.Equal({0.0F, 20.0F, 40.0F, 60.0F}, f.plfsrf_X_X)
        Assert.Equal({0.0F, 20.0F}, f.plfsrf_Y_TH)
        Assert.Equal(CSng(PlfsrfFiles.MillHeight(6, 2)), f.plfsrf_Z_DR(3 * 2 + 1))
        Assert.Equal(3 * 1, f.plfsrf_iQuadsWithoutWalls)
    End Sub

End Class
