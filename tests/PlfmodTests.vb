Imports System.Reflection
Imports devDept.Geometry
Imports synoBex
Imports P = synoBex.Tests.PlfmodFiles

''' <summary>The plfmod jobs and the Groups/Results windows in plfmod mode.</summary>
<Collection("UI")>
Public Class PlfmodTests

    ''' <summary>Labels and point entities in their order: part A (file nodes 0, 2, 4, 5), part B (1, 3).</summary>
    Private ReadOnly PartOrder As Integer() = {0, 2, 4, 5, 1, 3}

    Private Shared ReadOnly Property Forms As Global.synoBex.My.MyProject.MyForms
        Get
            Return Global.synoBex.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>Frames per cycle (settings).</summary>
    Private Shared N As Integer

    ''' <summary>Opens as the side menu does, with faces in part colours (the settings' default).</summary>
    Private Shared Function Open(Optional bFRF As Boolean = True, Optional faces As Form1.eTransparentFaces = Form1.eTransparentFaces._0_No_Transparency) As Form1
        Dim f = App.Start()
        f.plfmod_iTransparentFaces = faces
        f.plfall_Oeffnen(P.Write(Path.Combine(App.TempDir(), "m.plfmod"), bFRF), True)
        N = f.plfall_iFrameNumberMAX + 1
        Return f
    End Function

    ''' <summary>Node m deformed as perFrame computes it: ampl · cos(phase + frame·2π/N + phase offset) · amplification · gain / 8.</summary>
    Private Shared Function Node(m As Integer, iFreq As Integer, iFrame As Integer, gain As Single, phase As Single) As Point3D
        Dim a As Single = CSng(P.Amplification * gain / 8)
        Dim d(2) As Double
        For k = 0 To 2
            d(k) = P.Ampl(m, k, iFreq) * Math.Cos(CSng(P.Phase(m, k, iFreq)) + iFrame * 2 * Math.PI / N + phase) * a
        Next
        Return New Point3D(P.NodeXYZ(m)(0) + d(0), P.NodeXYZ(m)(1) + d(1), P.NodeXYZ(m)(2) + d(2))
    End Function

    Private Shared Sub Near(expected As Point3D, actual As Point3D)
        Assert.True(expected.DistanceTo(actual) < 0.001, expected.ToString & " <> " & actual.ToString)
    End Sub

    ''' <summary>Raises a protected On... event method the way the control's own input does.</summary>
    Private Shared Sub Raise(c As Control, sMethod As String, e As EventArgs)
        c.GetType().GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub OpenShowsPartsLinesAndLabelsAtTheDeformedNodes()
        Dim f = Open()
        Assert.Equal(Form1.eDisplaymode.plfmod, f.plfall_iDisplayMode)
        Assert.Equal(2, Forms.Form_Groups.DG_Groups.Rows.Count)
        Assert.Equal({" Mode 1", " Mode 2"}, Forms.Form_Results.DG_Results.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
        Assert.True(Forms.Form_Results.Visible)
        ' 6 points, 5 undeformed and 5 deformed lines, the face mesh.
        Assert.Equal(17, f.VP.Entities.Count)
        Assert.Equal(6, f.VP.Labels.Count)
        For i = 0 To 5
            Near(Node(PartOrder(i), 1, 0, 2, 0), f.VP.Labels(i).AnchorPoint)
        Next
        ' The beam's line 5-6 runs between the deformed file nodes 1 and 3.
        Near(Node(1, 1, 0, 2, 0), f.VP.Entities(15).Vertices(0))
        Near(Node(3, 1, 0, 2, 0), f.VP.Entities(15).Vertices(1))
    End Sub

    <Fact>
    Public Sub AnimationFrameMovesNodesByAmplitudeTimesCosPhase()
        Dim f = Open()
        If Not f.plfmod_bShowVertices Then f.TSM_plfmod_MeasuringPoints.PerformClick()
        f.VP.ToolBar.Buttons(5).PerformClick()
        Assert.True(f.plfall_AnimationRunning)
        f.plfall_time1 = DateTime.Now.AddSeconds(-10)
        f.renlania_TimerTick()
        Assert.Equal(1, f.plfall_iFrameNumber)
        For i = 0 To 5
            Assert.True(f.VP.Entities(i).Visible)
            Near(Node(PartOrder(i), 1, 1, 2, 0), f.VP.Entities(i).Vertices(0))
        Next
    End Sub

    <Fact>
    Public Sub TogglesSwitchUndeformedLinesAndLabelTexts()
        Dim f = Open()
        Dim bUndeformed = f.plfmod_bShowUndeformedStructure
        f.TSM_plfmod_UndeformedStructure.PerformClick()
        Assert.Equal(Not bUndeformed, f.VP.Entities(6).Visible)
        If Not f.plfmod_bShowVertexLabels Then f.TSM_plfmod_MeasuringPointLabels.PerformClick()
        If f.plfmod_bShowVertexCoordinates Then f.TSM_plfmod_MeasuringPointCoordinates.PerformClick()
        Assert.True(f.VP.ShowLabels)
        Assert.Equal(" 2", f.VP.Labels(1).Text)
        f.TSM_plfmod_MeasuringPointCoordinates.PerformClick()
        Assert.Equal(" 2 (" & Format(100.0F, "0.0") & "/" & Format(0.0F, "0.0") & "/" & Format(0.0F, "0.0") & ")", f.VP.Labels(1).Text)
        If Not f.plfmod_bShowFaces Then f.TSM_plfmod_Faces.PerformClick()
        ' Transparent faces: one mesh per polygon of the plate (its two triangles), on the deformed nodes.
        f.plfmod_AccurateTransparency()
        Assert.Equal(19, f.VP.Entities.Count)
        Near(Node(4, 1, 0, 2, 0), f.VP.Entities(17).Vertices(4))
        ' Each face is drawn in its own semi-transparent part colour.
        Assert.Equal(devDept.Eyeshot.Entities.colorMethodType.byEntity, f.VP.Entities(17).ColorMethod)
        f.TSM_plfmod_Faces.PerformClick()
        Assert.False(f.plfmod_bShowFaces)
        Assert.Equal(17, f.VP.Entities.Count)
    End Sub

    <Fact>
    Public Sub ClickOnACoordinateLabelCopiesItsRow()
        Dim f = Open()
        If Not f.plfmod_bShowVertexCoordinates Then f.TSM_plfmod_MeasuringPointCoordinates.PerformClick()
        ' The stand-in picks no label: the index the mouse move would set.
        f.plfmod_iVertexLabelCoordinates = 5
        Raise(f.VP, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 300, 300, 0))
        Assert.Equal("B" & vbTab & "6" & vbTab & Format(0.0F, "0.00") & vbTab & Format(0.0F, "0.00") & vbTab & Format(200.0F, "0.00"), Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub UntickedPartHidesAndResultRowShowsThatMode()
        Dim f = Open()
        Dim g = Forms.Form_Groups.DG_Groups
        Dim r = g.GetCellDisplayRectangle(0, 1, False)
        Dim c As New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
        Raise(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, c.X, c.Y, 0))
        Raise(g, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, c.X, c.Y, 0))
        Raise(g, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, c.X, c.Y, 0))
        Assert.False(f.plfmod_Bauteile(1).bShow)
        Assert.False(f.VP.Entities(15).Visible)
        Assert.False(f.VP.Labels(4).Visible)
        Assert.True(f.VP.Entities(11).Visible)

        Raise(Forms.Form_Results.DG_Results, "OnCellClick", New DataGridViewCellEventArgs(0, 1))
        Assert.Equal(1, f.plfmod_iresult)
        ' Phase π/2 of mode 2 is a quarter of the cycle.
        Assert.Equal(N \ 4, f.plfall_iFrameNumber)
        Near(Node(2, 3, N \ 4, 1, CSng(Math.PI / 2)), f.VP.Labels(1).AnchorPoint)
    End Sub

    <Fact>
    Public Sub AmplificationDialogSetsGainAndPhaseOfTheMode()
        Dim f = Open()
        f.MENU_plfmod_Amplification.PerformClick()
        Dim d = Forms.Form_plfmod_Amplification
        Application.DoEvents()
        Assert.True(d.Visible)
        Assert.Equal(2D, d.NumericUpDown_Amplification.Value)
        ' Dialog frame 1 is the mode's phase 0, animation frame 0.
        Assert.Equal(1D, d.NumericUpDown_Frame.Value)
        Assert.Equal(0, f.plfall_iFrameNumber)
        d.NumericUpDown_Amplification.Value = 4
        Assert.Equal(4.0F, f.plfmod_Results(0).Individuelle_Verstaerkung)
        Near(Node(0, 1, 0, 4, 0), f.VP.Labels(0).AnchorPoint)
        d.NumericUpDown_Frame.Value = N \ 4 + 1
        Assert.Equal(CSng(Math.PI / 2), f.plfmod_Results(0).Individueller_Phasenwinkel, 5)
        Assert.Equal(N \ 4, f.plfall_iFrameNumber)
        Near(Node(0, 1, N \ 4, 4, CSng(Math.PI / 2)), f.VP.Labels(0).AnchorPoint)
        d.Close()
    End Sub

    ''' <summary>|mean of a·e^(iφ)| over the nodes, direction x, frequency index iFreq.</summary>
    Private Shared Function Mean(nodes As Integer(), iFreq As Integer) As Double
        Dim re = nodes.Sum(Function(m) CSng(P.Ampl(m, 0, iFreq) * Math.Cos(CSng(P.Phase(m, 0, iFreq))))) / nodes.Length
        Dim im = nodes.Sum(Function(m) CSng(P.Ampl(m, 0, iFreq) * Math.Sin(CSng(P.Phase(m, 0, iFreq))))) / nodes.Length
        Return Math.Sqrt(re * re + im * im)
    End Function

    <Fact>
    Public Sub FrfOfAllPartsVisiblePartsAndAPickedPoint()
        Dim f = Open()
        f.TSM_plfmod_ShowFRF.PerformClick()
        Dim frf = Forms.FormFRF
        Assert.True(frf.Visible)
        Assert.Equal(Mean({0, 1, 2, 3, 4, 5}, 2), frf.ChartFRF.Series(0).Points(2).YValues(0), 4)

        f.plfmod_Bauteile(1).bShow = False
        frf.EingeblendeteTeileToolStripMenuItem.PerformClick()
        Assert.Equal(Mean({0, 2, 4, 5}, 2), f.plfall_arrGXXREL(2), 4)

        frf.PunktToolStripMenuItem.PerformClick()
        Assert.True(f.plfmod_bVertexSelection)
        ' The pick the stand-in cannot make: point entity 1 is node 2 (file node 2).
        f.plfmod_SelectedVertexID = 1
        Raise(f.VP, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 300, 300, 0))
        Assert.Equal(2, f.plfmod_FRFatVertex)
        Assert.Equal("TXX,2", frf.ChartFRF.Series(0).Name)
        Assert.Equal(P.Ampl(2, 0, 3), f.plfall_arrGXXREL(3), 4)
    End Sub

    <Fact>
    Public Sub DirectFrequencyAnalysisUsesTheLargestGain()
        Dim f = Open()
        f.TSM_plfmod_ShowFRF.PerformClick()
        Dim frf = Forms.FormFRF
        f.ButtonPressed_NextRes()
        frf.DirectFrequencyAnalysisToolStripMenuItem.PerformClick()
        frf.plfmod_Frequenz_auswaehlen(15)
        Assert.Equal(2, f.plfmod_iFrequenz)
        ' Mode 2 is shown, but the gain is the largest one (mode 1: 2) and there is no phase offset.
        Near(Node(0, 2, 0, 2, 0), f.VP.Labels(0).AnchorPoint)
    End Sub

    <Fact>
    Public Sub FileWithoutFrfOpensUndeformedAndOffersNoFrf()
        ' Faces coloured by displacement (settings): zero displacement is the lowest colour.
        Dim f = Open(False, Form1.eTransparentFaces._1_Colors)
        Assert.Equal(f.plfall_texColors(0), f.VP.Entities(15).Color)
        Assert.Equal(2, f.plfmod_Bauteile.Length)
        Assert.False(Forms.Form_Results.Visible)
        Near(New Point3D(0, 0, 200), f.VP.Labels(5).AnchorPoint)
        f.TSM_plfmod_ShowFRF.PerformClick()
        Assert.False(Forms.FormFRF.Visible)
    End Sub

    <Fact>
    Public Sub PlftdaShowsMeasuringPointsOfNodesNotSortedByPart()
        Dim f = App.Open(P.WritePlftda(Path.Combine(App.TempDir(), "m.plftda")))
        Assert.Equal(Form1.eDisplaymode.plftda, f.plfall_iDisplayMode)
        ' Measuring points at nodes 2 and 6: label/point 1 of part A and 5 of part B.
        For i = 0 To 5
            Assert.Equal(i = 1 Or i = 5, f.VP.Labels(i).Visible)
            Assert.Equal(i = 1 Or i = 5, f.VP.Entities(i).Visible)
        Next
        Near(New Point3D(100, 0, 0), f.VP.Labels(1).AnchorPoint)
        Near(New Point3D(0, 0, 200), f.VP.Entities(5).Vertices(0))
        ' Transparent faces of plftda leave the face buffer cleared whatever plfmod's setting is.
        f.plfmod_iTransparentFaces = Form1.eTransparentFaces._1_Colors
        f.plftda_bShowFaces = True
        f.plfmod_AccurateTransparency()
        Assert.All(f.plfmod_VBOData, Sub(v) Assert.Equal(0.0F, v.x))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub SaveWritesTheFileItWasOpenedFrom(bFRF As Boolean)
        Dim sFile = P.Write(Path.Combine(App.TempDir(), "m.plfmod"), bFRF)
        Dim before = File.ReadAllBytes(sFile)
        Dim f = App.Open(sFile)
        f.TSMSide_Save.PerformClick()
        Assert.Equal(before, File.ReadAllBytes(sFile))
    End Sub

End Class
