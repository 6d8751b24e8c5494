Imports synoBex

''' <summary>
''' The time-domain jobs: open a *.plftda (points, vibration chart, groups, displacement animation,
''' picking the charted point) and save it again. The chart is reached late bound, so this project
''' needs no reference to the chart library.
''' </summary>
<Collection("UI")>
Public Class PlftdaTests

    Private Shared Function Vibration() As FormVibration
        Return Global.synoBex.My.MyProject.Forms.FormVibration
    End Function

    Private Shared Function Groups() As Form_Groups
        Return Global.synoBex.My.MyProject.Forms.Form_Groups
    End Function

    ''' <summary>The chart series named like "X (2)" as (time, value) pairs.</summary>
    Private Shared Function Curve(sName As String) As List(Of Double())
        Dim lst As New List(Of Double())
        Dim ch As Object = Vibration().ChartVibration
        For k As Integer = 0 To 2
            If ch.Series(k).Name = sName Then
                Dim pts As Object = ch.Series(k).Points
                For i As Integer = 0 To pts.Count - 1
                    Dim y As Double() = pts(i).YValues
                    lst.Add(New Double() {pts(i).XValue, y(0)})
                Next
            End If
        Next
        Return lst
    End Function

    Private Shared Function OpenFile(bGroups As Boolean) As Form1
        Dim s As String = Path.Combine(App.TempDir(), "m.plftda")
        PlftdaFiles.Write(s, bGroups)
        Return App.Open(s)
    End Function

    <Fact>
    Public Sub OpenShowsPointsGroupsAndChartOfThePlotPoint()
        Dim f As Form1 = OpenFile(True)
        Assert.Equal(Form1.eDisplaymode.plftda, f.plfall_iDisplayMode)
        Assert.Equal(PlftdaFiles.Points, f.plftda_Result.arrMesspunkte.ToArray)
        ' Lines 1-2 and 6-2 join the points 0-1 and 1-2.
        Assert.Equal({0, 1, 1, 2}, f.plftda_Result.arrMesspunktverbindungen.ToArray)
        Assert.True(Groups().Visible)
        Assert.Equal(2, Groups().DG_Groups.Rows.Count)
        Assert.True(Vibration().Visible)
        ' Point 2 is the second measuring point; every step is plotted, in µm.
        For d As Integer = 0 To 2
            Dim c = Curve("XYZ".Substring(d, 1) & " (2)")
            Assert.Equal(PlftdaFiles.Steps, c.Count)
            For t As Integer = 0 To PlftdaFiles.Steps - 1
                Assert.Equal(PlftdaFiles.Time(t), c(t)(0), 6)
                Assert.Equal(PlftdaFiles.Displacement(1, d, t), c(t)(1), 4)
            Next
        Next
        ' 4 ms of data: time axis 0 to 5 ms in 1 ms steps.
        Dim ax As Object = Vibration().ChartVibration.ChartAreas(0).AxisX
        Assert.Equal(0.005, ax.Maximum, 6)
        Assert.Equal(0.001, ax.Interval, 6)
        ' A plot point that never moves still gets a Y axis around 0.
        Dim s As String = Path.Combine(App.TempDir(), "still.plftda")
        PlftdaFiles.Write(s, True, True)
        App.Open(s)
        Dim ay As Object = Vibration().ChartVibration.ChartAreas(0).AxisY
        Assert.True(ay.Minimum < 0 AndAlso ay.Maximum > 0 AndAlso ay.Interval > 0)
    End Sub

    <Fact>
    Public Sub FrameMovesTheGroupByItsRecordedDisplacement()
        Dim f As Form1 = OpenFile(True)
        f.plftda_iFrameNumber = 3
        f.plfmod_ShowResults_perFrame()
        ' Node 6 (COL) moves by start shift + value of step 3, both in mm / 10; BED stays.
        Dim p = f.plfmod_Knoten_Point3D(5)
        Assert.Equal(1000 + (0.5 + PlftdaFiles.Shift(0, 3)) / 10, p.X, 3)
        Assert.Equal(0, p.Y, 3)
        Assert.Equal(500 + (-0.25 + PlftdaFiles.Shift(2, 3)) / 10, p.Z, 3)
        Assert.Equal(1000, f.plfmod_Knoten_Point3D(1).X, 3)
        Assert.Equal("0.003 s / 0.004 s", Vibration().LB_VibrationTime.Text)
    End Sub

    <Fact>
    Public Sub PickedPointIsCharted()
        Dim f As Form1 = OpenFile(True)
        Vibration().TSM_Vibration_Messpunkt.PerformClick()
        Assert.True(f.plftda_bVertexSelection)
        ' The pick would find the point entity of node 6: COL's second point.
        f.plftda_SelectedVertexID = f.plfmod_Bauteile(1).Entities_Punkte_Start + 1
        Vibration().plftda_VertexPick_End()
        Assert.Equal(6, f.plftda_Result.iMesspunktPlot)
        Dim c = Curve("Z (6)")
        Assert.Equal(PlftdaFiles.Steps, c.Count)
        Assert.Equal(PlftdaFiles.Displacement(2, 2, 0), c(0)(1), 4)
    End Sub

    <Fact>
    Public Sub UntickedGroupHidesItsLinesPointAndTrace()
        Dim f As Form1 = OpenFile(True)
        Dim g As DataGridView = Groups().DG_Groups
        g.CurrentCell = g.Rows(1).Cells(0)
        g.BeginEdit(False)
        CType(g.CurrentCell, DataGridViewCheckBoxCell).EditingCellFormattedValue = False
        ' What a click on the tick box raises (Mono toggles it without marking the cell dirty).
        GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(0, 1)})
        Assert.False(f.plfmod_Bauteile(1).bShow)
        Dim b = f.plfmod_Bauteile(1)
        For i As Integer = b.Entities_Linien_Start To b.Entities_Linien_Ende
            Assert.False(f.VP.Entities(i).Visible)
        Next
        Assert.False(f.VP.Entities(b.Entities_Punkte_Start + 1).Visible)
        ' The newest trace segment of point 6 (third point) is transparent, that of point 1 not.
        Assert.Equal(0, f.plftda_LineColors(2 * 4 + 3))
        Assert.Equal(255, f.plftda_LineColors(0 * 4 + 3))
    End Sub

    <Fact>
    Public Sub SaveWritesTheFileAsRead()
        ' Also after a file with groups: the one without must not take over its group values.
        For Each bGroups As Boolean In {True, False}
            Dim s As String = Path.Combine(App.TempDir(), "m.plftda")
            PlftdaFiles.Write(s, bGroups)
            Dim original As Byte() = File.ReadAllBytes(s)
            Dim f As Form1 = If(bGroups, App.Open(s), Global.synoBex.My.MyProject.Forms.Form1)
            If Not bGroups Then f.plfall_Oeffnen(s, True)
            f.TSMSide_Save.PerformClick()
            Assert.Equal(original, File.ReadAllBytes(s))
        Next
    End Sub

End Class
