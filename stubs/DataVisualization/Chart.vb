' Stand-in for the chart control (System.Windows.Forms.DataVisualization.Charting): Mono has only a
' non-working stub of it, so this library keeps the chart state itself and hands the drawing on to
' ZedGraph. This file: the control. It is a plain WinForms Control (mouse, key and paint events reach
' the forms as usual) that keeps chart areas, series and legends; at each paint and at
' RecalculateAxesScale it computes the scale and rebuilds a ZedGraph GraphPane (curves, axes,
' legend, point labels) from that state, and the pane draws the chart. Only the first chart area and
' the first legend are drawn (the program has one of each per chart).
Imports System.ComponentModel
Imports System.Collections.Generic
Imports ZG = ZedGraph

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _chartAreas As ChartAreaCollection
        Private ReadOnly _series As SeriesCollection
        Private ReadOnly _legends As LegendCollection
        Private ReadOnly _pane As New ZG.GraphPane()
        Private _laidOutSize As Size = Size.Empty
        Private _initializing As Boolean
        Private _borderlineColor As Color = Color.White
        Private _borderlineDashStyle As ChartDashStyle = ChartDashStyle.NotSet

        ''' <summary>Open SeriesCollection.SuspendUpdates calls; while above 0 changes do not repaint.</summary>
        Friend SuspendCount As Integer

        ''' <summary>Raised by the original when the user scrolls or zooms an axis view. The stand-in
        ''' offers no such interaction, so it is never raised.</summary>
        Public Event AxisViewChanged As EventHandler(Of ViewEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
            _chartAreas = New ChartAreaCollection(Me)
            _series = New SeriesCollection(Me)
            _legends = New LegendCollection(Me)
            _pane.Title.IsVisible = False
            _pane.IsFontsScaled = False
            _pane.IsPenWidthScaled = False
            _pane.Margin.Left = 6
            _pane.Margin.Right = 10
            _pane.Margin.Top = 8
            _pane.Margin.Bottom = 6
        End Sub

        Public ReadOnly Property ChartAreas As ChartAreaCollection
            Get
                Return _chartAreas
            End Get
        End Property

        Public ReadOnly Property Series As SeriesCollection
            Get
                Return _series
            End Get
        End Property

        Public ReadOnly Property Legends As LegendCollection
            Get
                Return _legends
            End Get
        End Property

        ''' <summary>Colour of the frame round the whole chart.</summary>
        Public Property BorderlineColor As Color
            Get
                Return _borderlineColor
            End Get
            Set(value As Color)
                _borderlineColor = value
                StateChanged()
            End Set
        End Property

        ''' <summary>Solid draws the frame round the whole chart.</summary>
        Public Property BorderlineDashStyle As ChartDashStyle
            Get
                Return _borderlineDashStyle
            End Get
            Set(value As ChartDashStyle)
                _borderlineDashStyle = value
                StateChanged()
            End Set
        End Property

        ''' <summary>Kept as state: with None the colours of PaletteCustomColors are handed out.</summary>
        Public Property Palette As ChartColorPalette = ChartColorPalette.None

        ''' <summary>Colours for series that have no Color of their own, in series order.</summary>
        Public Property PaletteCustomColors As Color() = New Color() {}

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Invalidate()
        End Sub

        ''' <summary>Called by every part of the chart state when it changes: repaint.</summary>
        Friend Sub StateChanged()
            If _initializing OrElse SuspendCount > 0 Then Return
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            BuildPane(e.Graphics)
            _pane.Draw(e.Graphics)
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>A click in the chart gives it the keyboard focus, so the form's key handlers see the keys.</summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>The pane as last laid out; laid out anew first if the chart has changed size since
        ''' (or was never laid out).</summary>
        Friend Function LaidOutPane() As ZG.GraphPane
            If _laidOutSize <> ClientSize Then BuildPane(Nothing)
            Return _pane
        End Function

        ''' <summary>Computes the scale of the first chart area from the data and rebuilds the
        ''' ZedGraph pane from the chart state, then lets ZedGraph place the plot for the current
        ''' size. g measures the text; Nothing = a bitmap's graphics.</summary>
        Friend Sub BuildPane(g As Graphics)
            If g Is Nothing Then
                Using bmp As New Bitmap(1, 1)
                    Using mg = Graphics.FromImage(bmp)
                        BuildPane(mg)
                    End Using
                End Using
                Return
            End If

            _laidOutSize = ClientSize
            _pane.Rect = New RectangleF(0, 0, Math.Max(ClientSize.Width, 1), Math.Max(ClientSize.Height, 1))
            _pane.CurveList.Clear()
            _pane.GraphObjList.Clear()
            _pane.Fill = New ZG.Fill(BackColor)
            _pane.Border.IsVisible = _borderlineDashStyle <> ChartDashStyle.NotSet
            _pane.Border.Color = _borderlineColor
            _pane.Legend.IsVisible = False
            If _chartAreas.Count = 0 Then
                _pane.XAxis.IsVisible = False
                _pane.YAxis.IsVisible = False
                _pane.Chart.Border.IsVisible = False
                _pane.AxisChange(g)
                Return
            End If

            Dim area = _chartAreas(0)
            Dim shown As New List(Of Series)
            For Each s In _series.All
                If s.Enabled AndAlso (s.ChartArea = area.Name OrElse s.ChartArea = "") Then shown.Add(s)
            Next

            ' Data range of the shown series; a logarithmic axis counts only positive values.
            Dim xMin = Double.PositiveInfinity, xMax = Double.NegativeInfinity
            Dim yMin = Double.PositiveInfinity, yMax = Double.NegativeInfinity
            For Each s In shown
                For i = 0 To s.Points.Count - 1
                    Dim p = s.Points(i)
                    Dim x = p.XValue
                    Dim y = p.YValues(0)
                    If Not Double.IsNaN(x) AndAlso Not (area.AxisX.IsLogarithmic AndAlso x <= 0) Then
                        xMin = Math.Min(xMin, x)
                        xMax = Math.Max(xMax, x)
                    End If
                    If Not Double.IsNaN(y) AndAlso Not (area.AxisY.IsLogarithmic AndAlso y <= 0) Then
                        yMin = Math.Min(yMin, y)
                        yMax = Math.Max(yMax, y)
                    End If
                Next
            Next
            area.AxisX.ComputeScale(xMin, xMax)
            area.AxisY.ComputeScale(yMin, yMax)
            area.AxisX.ApplyTo(_pane.XAxis, g)
            area.AxisY.ApplyTo(_pane.YAxis, g)
            _pane.Chart.Fill = New ZG.Fill()
            _pane.Chart.Border.IsVisible = area.BorderDashStyle <> ChartDashStyle.NotSet
            _pane.Chart.Border.Color = Color.Black

            Dim legend As Legend = If(_legends.All.Count > 0, _legends(0), Nothing)
            For i = 0 To shown.Count - 1
                AddCurves(shown(i), _series.All.IndexOf(shown(i)), legend)
            Next
            If legend IsNot Nothing Then ApplyLegend(legend, g)

            _pane.AxisChange(g)
            _pane.XAxis.Scale.SetupScaleData(_pane, _pane.XAxis)
            _pane.YAxis.Scale.SetupScaleData(_pane, _pane.YAxis)

            For Each s In shown
                If s.ChartType = SeriesChartType.Point Then AddPointLabels(s, g)
            Next
        End Sub

        Private Function SeriesColor(s As Series, index As Integer) As Color
            If Not s.Color.IsEmpty Then Return s.Color
            If PaletteCustomColors IsNot Nothing AndAlso PaletteCustomColors.Length > 0 Then
                Return PaletteCustomColors(index Mod PaletteCustomColors.Length)
            End If
            Return Color.Black
        End Function

        ''' <summary>FastLine: one line curve. Point: one symbol curve for the points that follow the
        ''' series' marker, and one for each point with a marker of its own.</summary>
        Private Sub AddCurves(s As Series, index As Integer, legend As Legend)
            Dim color = SeriesColor(s, index)
            Dim inLegend = s.IsVisibleInLegend AndAlso legend IsNot Nothing AndAlso (s.Legend = "" OrElse s.Legend = legend.Name)

            If s.ChartType = SeriesChartType.FastLine Then
                Dim list As New ZG.PointPairList()
                For i = 0 To s.Points.Count - 1
                    list.Add(s.Points(i).XValue, s.Points(i).YValues(0))
                Next
                Dim curve As New ZG.LineItem(s.Name, list, color, ZG.SymbolType.None)
                curve.Line.Width = s.BorderWidth
                curve.Label.IsVisible = inLegend
                _pane.CurveList.Add(curve)
                Return
            End If

            Dim common As New ZG.PointPairList()
            Dim own As New List(Of DataPoint)
            For i = 0 To s.Points.Count - 1
                Dim p = s.Points(i)
                If p.HasOwnMarker Then own.Add(p) Else common.Add(p.XValue, p.YValues(0))
            Next
            Dim seriesCurve As New ZG.LineItem(s.Name, common, color, ZG.SymbolType.None)
            seriesCurve.Line.IsVisible = False
            seriesCurve.Symbol = MakeSymbol(s.MarkerStyle, s.MarkerSize, s.MarkerColor, s.MarkerBorderColor, 1, color)
            seriesCurve.Label.IsVisible = inLegend
            _pane.CurveList.Add(seriesCurve)
            For Each p In own
                Dim one As New ZG.PointPairList()
                one.Add(p.XValue, p.YValues(0))
                Dim curve As New ZG.LineItem("", one, color, ZG.SymbolType.None)
                curve.Line.IsVisible = False
                curve.Symbol = MakeSymbol(p.MarkerStyle, p.MarkerSize, p.MarkerColor, p.MarkerBorderColor, p.MarkerBorderWidth, color)
                curve.Label.IsVisible = False
                _pane.CurveList.Add(curve)
            Next
        End Sub

        ''' <summary>Marker fill Empty = series colour, outline Empty = fill; a transparent fill leaves
        ''' the circle hollow.</summary>
        Private Shared Function MakeSymbol(style As MarkerStyle, size As Integer, fill As Color, border As Color,
                                           borderWidth As Integer, seriesColor As Color) As ZG.Symbol
            If fill.IsEmpty Then fill = seriesColor
            If border.IsEmpty Then border = fill
            Dim sym As New ZG.Symbol(If(style = MarkerStyle.Circle, ZG.SymbolType.Circle, ZG.SymbolType.None), border)
            sym.IsVisible = style <> MarkerStyle.None
            sym.Size = size
            sym.Border.Width = borderWidth
            sym.Fill = If(fill.A = 0, New ZG.Fill(), New ZG.Fill(fill))
            Return sym
        End Function

        ''' <summary>The legend floats inside the plot at its docked side and alignment.</summary>
        Private Sub ApplyLegend(legend As Legend, g As Graphics)
            Dim l = _pane.Legend
            l.IsVisible = True
            l.Position = ZG.LegendPos.Float
            Dim x As Double = 0.0
            Dim alignH = ZG.AlignH.Left
            If legend.Alignment = StringAlignment.Center Then
                x = 0.5
                alignH = ZG.AlignH.Center
            ElseIf legend.Alignment = StringAlignment.Far Then
                x = 1.0
                alignH = ZG.AlignH.Right
            End If
            If legend.Docking = Docking.Bottom Then
                l.Location = New ZG.Location(x, 1.0, ZG.CoordType.ChartFraction, alignH, ZG.AlignV.Bottom)
            Else
                l.Location = New ZG.Location(x, 0.0, ZG.CoordType.ChartFraction, alignH, ZG.AlignV.Top)
            End If
            l.IsHStack = legend.LegendStyle = LegendStyle.Row
            l.Border.IsVisible = False
            l.Fill = New ZG.Fill()
            SetFont(l.FontSpec, legend.Font, Color.Black, g)
        End Sub

        ''' <summary>Point labels: text centred above the marker, in the label colours of the point and
        ''' the series; points outside the plot get none.</summary>
        Private Sub AddPointLabels(s As Series, g As Graphics)
            Dim rect = _pane.Chart.Rect
            For i = 0 To s.Points.Count - 1
                Dim p = s.Points(i)
                If String.IsNullOrEmpty(p.Label) Then Continue For
                Dim pt = _pane.GeneralTransform(p.XValue, p.YValues(0), ZG.CoordType.AxisXYScale)
                If Not rect.Contains(pt) Then Continue For
                Dim top = pt.Y - p.MarkerSize / 2.0F - 2.0F
                Dim text As New ZG.TextObj(p.Label, pt.X / _pane.Rect.Width, top / _pane.Rect.Height,
                                           ZG.CoordType.PaneFraction, ZG.AlignH.Center, ZG.AlignV.Bottom)
                SetFont(text.FontSpec, s.Font, p.LabelForeColor, g)
                If Not s.LabelBackColor.IsEmpty Then text.FontSpec.Fill = New ZG.Fill(s.LabelBackColor)
                text.IsClippedToChartRect = False
                text.ZOrder = ZG.ZOrder.A_InFront
                _pane.GraphObjList.Add(text)
            Next
        End Sub

        ''' <summary>Hands a WinForms font on to a ZedGraph font (ZedGraph sizes are in pixels here,
        ''' since font scaling is off).</summary>
        Friend Shared Sub SetFont(fs As ZG.FontSpec, f As Font, color As Color, g As Graphics)
            fs.Family = f.FontFamily.Name
            fs.Size = f.SizeInPoints * g.DpiY / 72.0F
            fs.IsBold = f.Bold
            fs.IsItalic = f.Italic
            fs.IsUnderline = f.Underline
            fs.FontColor = color
            fs.Border.IsVisible = False
            fs.Fill = New ZG.Fill()
        End Sub

    End Class

End Namespace
