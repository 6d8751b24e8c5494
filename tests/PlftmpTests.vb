Imports System.Reflection
Imports synoBex

''' <summary>
''' The temperature jobs on the file PlftmpFile writes: two used sensors (channel 1 rises
''' 20 to 40 °C, channel 2 falls 60 to 30 °C over 0 to 300 s in 15 s steps) and a third unused one.
''' </summary>
<Collection("UI")>
Public Class PlftmpTests

    ''' <summary>Starts synoBex and drops the test file on the viewport.</summary>
    Private Shared Function DropFile() As Form1
        Dim sFile As String = Path.Combine(App.TempDir(), "part.plftmp")
        PlftmpFile.Write(sFile)
        Dim f As Form1 = App.Start()
        Dim data As New DataObject(DataFormats.FileDrop, New String() {sFile})
        Raise(f.VP, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Raises a control's event the way WinForms does, through its protected On... method.</summary>
    Private Shared Sub Raise(c As Control, sMethod As String, e As EventArgs)
        c.GetType().GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(c, New Object() {e})
    End Sub

    Private Shared Function Temps() As Form_Temperatures
        Return Global.synoBex.My.MyProject.Forms.Form_Temperatures
    End Function

    ''' <summary>The temperature label of used sensor n (0-based) and its number label.</summary>
    Private Shared Function LabelText(f As Form1, n As Integer) As String
        Return CType(f.VP.Labels(2 * n), devDept.Eyeshot.Labels.OutlinedText).Text & " " & CType(f.VP.Labels(2 * n + 1), devDept.Eyeshot.Labels.OutlinedText).Text
    End Function

    Private Shared Function Deg(d As Double) As String
        Return Format(d, "0.0") & "°C"
    End Function

    <Fact>
    Public Sub DroppedFileShowsPartAndSensorsColouredAtStart()
        Dim f As Form1 = DropFile()
        Assert.Equal(Form1.eDisplaymode.plftmp, f.plfall_iDisplayMode)
        ' Part model first, then one sphere per used sensor.
        Assert.Equal(3, f.VP.Entities.Count)
        Assert.Equal("Geometry", f.VP.Entities(0).LayerName)
        Assert.Equal(100.0, f.VP.Entities(0).BoxMax.X, 3)
        Assert.Equal("Temperatures", f.VP.Entities(2).LayerName)
        Assert.Equal(90.0, (f.VP.Entities(2).BoxMin.X + f.VP.Entities(2).BoxMax.X) / 2, 3)
        ' At 0 s channel 1 is the lowest reading (blue end), channel 2 the highest (red end).
        Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb, f.VP.Entities(1).Color.ToArgb)
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb, f.VP.Entities(2).Color.ToArgb)
        Assert.Equal(4, f.VP.Labels.Count)
        Assert.Equal(Deg(20) & " 01", LabelText(f, 0))
        Assert.Equal(Deg(60) & " 02", LabelText(f, 1))
        Assert.True(Temps().Visible)
        Assert.Same(f.CMS_plftmp, f.VP.ContextMenuStrip)
    End Sub

    <Fact>
    Public Sub ChartCursorSetsTimeAndRecoloursSensors()
        Dim f As Form1 = DropFile()
        Dim chart = Temps().ChartTemp
        ' Channel 1 over time (the code leaves out the last sample of the range).
        Dim pts = chart.Series(0).Points
        Assert.Equal(PlftmpFile.NumberOfTimePoints - 2, pts.Count)
        For i As Integer = 0 To pts.Count - 1
            Assert.Equal(i * PlftmpFile.TimeStepSeconds, pts(i).XValue, 6)
            Assert.Equal(CDbl(PlftmpFile.Temperature(1, i)), pts(i).YValues(0), 4)
        Next
        ' Drag the cursor to 157.5 s: between the samples at 150 s and 165 s.
        Dim x As Integer = CInt(chart.ChartAreas(0).AxisX.ValueToPixelPosition(157.5))
        Raise(chart, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, 100, 0))
        Temps().plftemp_Startzeit = DateTime.Now.AddSeconds(-1)
        Raise(chart, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, x, 100, 0))
        Raise(chart, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x, 100, 0))
        Assert.InRange(f.plftemp_dAddSeconds, 150.1, 164.9)
        Assert.Equal(f.plftemp_dAddSeconds, chart.Series(3).Points(0).XValue, 6)
        Assert.Equal(PlftmpFile.StartTime.AddSeconds(f.plftemp_dAddSeconds).ToString("T"), Temps().LB_Time.Text)
        ' The readings at 150 s: 30 °C and 45 °C, i.e. 1/4 and 5/8 of the 20..60 span.
        Assert.Equal(Deg(30) & " 01", LabelText(f, 0))
        Assert.Equal(Deg(45) & " 02", LabelText(f, 1))
        Assert.Equal(Color.FromArgb(f.plftemp_TempColorsR(64), f.plftemp_TempColorsG(64), f.plftemp_TempColorsB(64)).ToArgb, f.VP.Entities(1).Color.ToArgb)
        Assert.Equal(Color.FromArgb(f.plftemp_TempColorsR(159), f.plftemp_TempColorsG(159), f.plftemp_TempColorsB(159)).ToArgb, f.VP.Entities(2).Color.ToArgb)
    End Sub

    <Fact>
    Public Sub PickedSensorLabelShowsItsChannel()
        Dim f As Form1 = DropFile()
        Temps().TSM_Temperature_Messpunkt.PerformClick()
        Assert.True(f.plftemp_bVertexSelection)
        Assert.True(f.VP.Labels(2).Selectable)
        ' The 3-D stand-in picks nothing; a click on sensor 2's temperature label gives label 2.
        f.plftemp_SelectedLabel = 2
        Temps().plftemp_VertexPick_End()
        Assert.Equal(2, f.plftemp_iSensorNumber)
        Assert.False(f.plftemp_bVertexSelection)
        Assert.False(f.VP.Labels(2).Selectable)
        Assert.Equal(CDbl(PlftmpFile.Temperature(2, 0)), Temps().ChartTemp.Series(0).Points(0).YValues(0), 4)
        Assert.Contains("02", Temps().ChartTemp.ChartAreas(0).AxisY.Title)
        f.plftemp_iSensorNumber = 1
    End Sub

    <Fact>
    Public Sub ContextMenuTransparencyAndEdgesChangePart()
        Dim f As Form1 = DropFile()
        Dim sphere As Integer = f.VP.Entities(1).Color.ToArgb
        f.TSM_plftemp_Transparency_60.PerformClick()
        Assert.Equal(70, f.VP.Entities(0).Color.A)
        f.TSM_plftemp_Transparency_100.PerformClick()
        Assert.Equal(0, f.VP.Entities(0).Color.A)
        Assert.Equal(sphere, f.VP.Entities(1).Color.ToArgb)
        f.TSM_plftemp_Transparency_0.PerformClick()
        Assert.Equal(Color.FromArgb(255, 240, 240, 240).ToArgb, f.VP.Entities(0).Color.ToArgb)
        Dim bEdges As Boolean = f.VP.Rendered.ShowEdges
        f.TSM_plftemp_ShowEdges.PerformClick()
        Assert.Equal(Not bEdges, f.VP.Rendered.ShowEdges)
        f.TSM_plftemp_ShowEdges.PerformClick()
        Assert.Equal(bEdges, f.VP.Rendered.ShowEdges)
    End Sub

    <Fact>
    Public Sub NextPreviousAndPlayStepTheTime()
        Dim f As Form1 = DropFile()
        Dim bar = Temps().ChartTemp.Series(3).Points
        f.VP.ToolBar.Buttons(6).PerformClick()
        Assert.Equal(PlftmpFile.EndTimeSeconds, f.plftemp_dAddSeconds)
        Assert.Equal(PlftmpFile.EndTimeSeconds, bar(0).XValue, 6)
        f.VP.ToolBar.Buttons(4).PerformClick()
        Assert.Equal(0.0, f.plftemp_dAddSeconds)
        Assert.Equal(0.0, bar(0).XValue, 6)
        Assert.Equal(Deg(20) & " 01", LabelText(f, 0))
        ' Play: each frame advances by the measurement over the default frame count, and stops at the end.
        f.VP.ToolBar.Buttons(5).PerformClick()
        Dim dStep As Double = PlftmpFile.EndTimeSeconds / f.plfall_iDefaultNumberofFrames
        For i As Integer = 1 To f.plfall_iDefaultNumberofFrames + 1
            f.plfall_time1 = DateTime.Now.AddSeconds(-1)
            f.renlania_TimerTick()
            If i = 1 Then Assert.Equal(dStep, f.plftemp_dAddSeconds, 6)
        Next
        Assert.Equal(PlftmpFile.EndTimeSeconds, f.plftemp_dAddSeconds)
        Assert.False(f.plfall_AnimationRunning)
        Assert.False(f.VP.ToolBar.Buttons(5).Pushed)
        f.Timer1.Stop()
    End Sub

End Class
