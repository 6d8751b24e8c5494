' Stand-in for the chart control (System.Windows.Forms.DataVisualization.Charting): Mono has only a
' non-working stub of it, so this library keeps the chart state itself and hands the drawing on to
' ZedGraph. This file: the chart area with its two axes. An axis keeps what the program sets; the
' automatic scale (Minimum/Maximum/Interval left at NaN) is computed by the chart at each paint and
' at RecalculateAxesScale, and the pixel conversions use ZedGraph's transforms of the drawn plot.
Imports ZG = ZedGraph

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class ChartArea

        Friend Owner As Chart

        Private _name As String = ""
        Private _borderDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Private ReadOnly _axisX As Axis
        Private ReadOnly _axisY As Axis
        Private ReadOnly _innerPlotPosition As ElementPosition

        Public Sub New()
            _axisX = New Axis(Me, True)
            _axisY = New Axis(Me, False)
            _innerPlotPosition = New ElementPosition(Me)
        End Sub

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.StateChanged()
        End Sub

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property AxisX As Axis
            Get
                Return _axisX
            End Get
        End Property

        Public ReadOnly Property AxisY As Axis
            Get
                Return _axisY
            End Get
        End Property

        ''' <summary>Solid draws a frame round the plot.</summary>
        Public Property BorderDashStyle As ChartDashStyle
            Get
                Return _borderDashStyle
            End Get
            Set(value As ChartDashStyle)
                _borderDashStyle = value
                Changed()
            End Set
        End Property

        ''' <summary>Where the plot (inside the axes) lies, in percent of the chart area.</summary>
        Public ReadOnly Property InnerPlotPosition As ElementPosition
            Get
                Return _innerPlotPosition
            End Get
        End Property

        ''' <summary>Computes the automatic axis limits and intervals from the current data now, so
        ''' Minimum/Maximum/Interval and the pixel conversions answer for it at once.</summary>
        Public Sub RecalculateAxesScale()
            If Owner Is Nothing Then Return
            Owner.BuildPane(Nothing)
            Owner.Invalidate()
        End Sub

    End Class

    ''' <summary>The position of the plot inside its chart area, in percent (computed at layout).</summary>
    Public Class ElementPosition

        Private ReadOnly _area As ChartArea

        Friend Sub New(area As ChartArea)
            _area = area
        End Sub

        Public ReadOnly Property Height As Single
            Get
                If _area.Owner Is Nothing Then Return 0.0F
                Dim pane = _area.Owner.LaidOutPane()
                If pane.Rect.Height <= 0 Then Return 0.0F
                Return pane.Chart.Rect.Height / pane.Rect.Height * 100.0F
            End Get
        End Property

    End Class

    Public Class Axis

        Private ReadOnly _area As ChartArea
        Private ReadOnly _isX As Boolean

        ' Values as set by the program (NaN = automatic) and as computed at the last layout.
        Private _minimum As Double = Double.NaN
        Private _maximum As Double = Double.NaN
        Private _interval As Double = Double.NaN
        Private _actualMinimum As Double = Double.NaN
        Private _actualMaximum As Double = Double.NaN
        Private _actualInterval As Double = Double.NaN

        Private _title As String = ""
        Private _titleFont As Font = New Font("Microsoft Sans Serif", 8.0F)
        Private _titleAlignment As StringAlignment = StringAlignment.Center
        Private _isLogarithmic As Boolean
        Private _isStartedFromZero As Boolean = True
        Private _enabled As AxisEnabled = AxisEnabled.Auto
        Private ReadOnly _labelStyle As LabelStyle
        Private ReadOnly _majorTickMark As TickMark
        Private ReadOnly _majorGrid As Grid
        Private ReadOnly _minorGrid As Grid

        Friend Sub New(area As ChartArea, isX As Boolean)
            _area = area
            _isX = isX
            _labelStyle = New LabelStyle(area)
            _majorTickMark = New TickMark(area)
            _majorGrid = New Grid(area, True)
            _minorGrid = New Grid(area, False)
        End Sub

        Private Sub Changed()
            _area.Changed()
        End Sub

        ''' <summary>Lower limit; NaN = automatic. Read back it gives the limit in effect at the last
        ''' paint or RecalculateAxesScale.</summary>
        Public Property Minimum As Double
            Get
                If Not Double.IsNaN(_minimum) Then Return _minimum
                Return _actualMinimum
            End Get
            Set(value As Double)
                _minimum = value
                _actualMinimum = value
                Changed()
            End Set
        End Property

        ''' <summary>Upper limit; NaN = automatic (see Minimum).</summary>
        Public Property Maximum As Double
            Get
                If Not Double.IsNaN(_maximum) Then Return _maximum
                Return _actualMaximum
            End Get
            Set(value As Double)
                _maximum = value
                _actualMaximum = value
                Changed()
            End Set
        End Property

        ''' <summary>Label and grid step; NaN or 0 (or less) = automatic. On a logarithmic axis it
        ''' counts decades.</summary>
        Public Property Interval As Double
            Get
                If _interval > 0 Then Return _interval
                Return _actualInterval
            End Get
            Set(value As Double)
                _interval = value
                _actualInterval = value
                Changed()
            End Set
        End Property

        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                _title = value
                Changed()
            End Set
        End Property

        Public Property TitleFont As Font
            Get
                Return _titleFont
            End Get
            Set(value As Font)
                _titleFont = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept as state: ZedGraph centres the axis title.</summary>
        Public Property TitleAlignment As StringAlignment
            Get
                Return _titleAlignment
            End Get
            Set(value As StringAlignment)
                _titleAlignment = value
                Changed()
            End Set
        End Property

        Public Property IsLogarithmic As Boolean
            Get
                Return _isLogarithmic
            End Get
            Set(value As Boolean)
                _isLogarithmic = value
                Changed()
            End Set
        End Property

        ''' <summary>An automatic limit is widened to include zero.</summary>
        Public Property IsStartedFromZero As Boolean
            Get
                Return _isStartedFromZero
            End Get
            Set(value As Boolean)
                _isStartedFromZero = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept as state: the axis is always drawn.</summary>
        Public Property Enabled As AxisEnabled
            Get
                Return _enabled
            End Get
            Set(value As AxisEnabled)
                _enabled = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept as state: the automatic scale here never adds a margin.</summary>
        Public Property IsMarginVisible As Boolean = True

        ''' <summary>Kept as state: the label font is used as set.</summary>
        Public Property IsLabelAutoFit As Boolean = True

        ''' <summary>Kept as state: the Y title is drawn rotated, the X title horizontal.</summary>
        Public Property TextOrientation As TextOrientation = TextOrientation.Auto

        Public ReadOnly Property LabelStyle As LabelStyle
            Get
                Return _labelStyle
            End Get
        End Property

        Public ReadOnly Property MajorTickMark As TickMark
            Get
                Return _majorTickMark
            End Get
        End Property

        Public ReadOnly Property MajorGrid As Grid
            Get
                Return _majorGrid
            End Get
        End Property

        Public ReadOnly Property MinorGrid As Grid
            Get
                Return _minorGrid
            End Get
        End Property

        ''' <summary>Rounds the automatic limits to whole intervals. The automatic scale of the
        ''' stand-in is always rounded so, hence there is nothing more to switch on here.</summary>
        Public Sub RoundAxisValues()
        End Sub

        ''' <summary>Axis value at a pixel position of the chart (client coordinates). On a
        ''' logarithmic axis the answer is the exponent (log10 of the value), as in the original.</summary>
        Public Function PixelPositionToValue(position As Double) As Double
            Dim v = ZedAxis(_area.Owner.LaidOutPane()).Scale.ReverseTransform(CSng(position))
            If _isLogarithmic Then Return Math.Log10(v)
            Return v
        End Function

        ''' <summary>Pixel position (client coordinates) of an axis value. On a logarithmic axis the
        ''' value is the exponent, the counterpart of PixelPositionToValue.</summary>
        Public Function ValueToPixelPosition(axisValue As Double) As Double
            If _isLogarithmic Then axisValue = Math.Pow(10.0, axisValue)
            Return ZedAxis(_area.Owner.LaidOutPane()).Scale.Transform(axisValue)
        End Function

        Friend Function ZedAxis(pane As ZG.GraphPane) As ZG.Axis
            If _isX Then Return pane.XAxis
            Return pane.YAxis
        End Function

        ''' <summary>Sets the limits and the interval in effect from the data range: what the program
        ''' set stays, the automatic parts are rounded outward to a 1-2-5 step (decades on a
        ''' logarithmic axis).</summary>
        Friend Sub ComputeScale(dataMin As Double, dataMax As Double)
            Dim autoMin = Double.IsNaN(_minimum)
            Dim autoMax = Double.IsNaN(_maximum)
            Dim lo = If(autoMin, dataMin, _minimum)
            Dim hi = If(autoMax, dataMax, _maximum)

            If _isLogarithmic Then
                If Double.IsInfinity(lo) OrElse lo <= 0 Then lo = If(hi > 0 AndAlso Not Double.IsInfinity(hi), hi / 10.0, 1.0)
                If Double.IsInfinity(hi) OrElse hi <= 0 Then hi = lo * 10.0
                If autoMin Then lo = Math.Pow(10.0, Math.Floor(Math.Log10(lo)))
                If autoMax Then hi = Math.Pow(10.0, Math.Ceiling(Math.Log10(hi)))
                If hi <= lo Then
                    If autoMax Then hi = lo * 10.0 Else lo = hi / 10.0
                End If
                _actualMinimum = lo
                _actualMaximum = hi
                _actualInterval = If(_interval > 0, _interval, 1.0)
                Return
            End If

            If Double.IsInfinity(lo) Then lo = If(Double.IsInfinity(hi), 0.0, hi - 1.0)
            If Double.IsInfinity(hi) Then hi = lo + 1.0
            If _isStartedFromZero Then
                If autoMin AndAlso lo > 0 Then lo = 0.0
                If autoMax AndAlso hi < 0 Then hi = 0.0
            End If
            If hi <= lo Then
                If autoMax Then hi = lo + 1.0 Else lo = hi - 1.0
            End If
            Dim stepSize = If(_interval > 0, _interval, NiceStep((hi - lo) / 5.0))
            If autoMin Then lo = Math.Floor(lo / stepSize + 0.000000001) * stepSize
            If autoMax Then hi = Math.Ceiling(hi / stepSize - 0.000000001) * stepSize
            _actualMinimum = lo
            _actualMaximum = hi
            _actualInterval = stepSize
        End Sub

        Private Shared Function NiceStep(raw As Double) As Double
            If Not (raw > 0) OrElse Double.IsInfinity(raw) Then Return 1.0
            Dim p = Math.Pow(10.0, Math.Floor(Math.Log10(raw)))
            Dim f = raw / p
            If f <= 1.0 Then Return p
            If f <= 2.0 Then Return 2.0 * p
            If f <= 5.0 Then Return 5.0 * p
            Return 10.0 * p
        End Function

        ''' <summary>Hands the axis state and the computed scale on to the ZedGraph axis.</summary>
        Friend Sub ApplyTo(z As ZG.Axis, g As Graphics)
            z.IsVisible = True
            z.Type = If(_isLogarithmic, ZG.AxisType.Log, ZG.AxisType.Linear)
            Dim s = z.Scale
            s.MinAuto = False
            s.MaxAuto = False
            s.MajorStepAuto = False
            s.Min = _actualMinimum
            s.Max = _actualMaximum
            s.MajorStep = _actualInterval
            s.MinorStepAuto = True
            s.MagAuto = False
            s.Mag = 0
            s.FormatAuto = False
            s.Format = "G"
            s.IsUseTenPower = False
            Chart.SetFont(s.FontSpec, _labelStyle.Font, Color.Black, g)

            z.Title.Text = _title
            z.Title.IsVisible = _title <> ""
            z.Title.IsOmitMag = True
            Chart.SetFont(z.Title.FontSpec, _titleFont, Color.Black, g)

            z.Color = Color.Black
            z.MajorTic.IsOutside = _majorTickMark.Enabled
            z.MajorTic.IsInside = False
            z.MajorTic.IsOpposite = False
            z.MinorTic.IsOutside = False
            z.MinorTic.IsInside = False
            z.MinorTic.IsOpposite = False

            z.MajorGrid.IsVisible = _majorGrid.Enabled
            z.MajorGrid.Color = Color.Black
            z.MajorGrid.DashOff = 0
            z.MajorGrid.IsZeroLine = False
            z.MinorGrid.IsVisible = _minorGrid.Enabled
            z.MinorGrid.Color = Color.Black
            z.MinorGrid.DashOff = 0
        End Sub

    End Class

    Public Class LabelStyle

        Private ReadOnly _area As ChartArea
        Private _font As Font = New Font("Microsoft Sans Serif", 8.0F)

        Friend Sub New(area As ChartArea)
            _area = area
        End Sub

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                _area.Changed()
            End Set
        End Property

    End Class

    Public Class TickMark

        Private ReadOnly _area As ChartArea
        Private _enabled As Boolean = True

        Friend Sub New(area As ChartArea)
            _area = area
        End Sub

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                _area.Changed()
            End Set
        End Property

    End Class

    ''' <summary>Grid lines of an axis. They are drawn at the axis' label steps (major) or by
    ''' ZedGraph's minor steps (2 to 9 within a decade on a logarithmic axis).</summary>
    Public Class Grid

        Private ReadOnly _area As ChartArea
        Private _enabled As Boolean

        Friend Sub New(area As ChartArea, enabled As Boolean)
            _area = area
            _enabled = enabled
        End Sub

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                _area.Changed()
            End Set
        End Property

        ''' <summary>Kept as state (the program sets it equal to the axis interval).</summary>
        Public Property Interval As Double = Double.NaN

        ''' <summary>Kept as state.</summary>
        Public Property IntervalType As DateTimeIntervalType = DateTimeIntervalType.Auto

    End Class

End Namespace
