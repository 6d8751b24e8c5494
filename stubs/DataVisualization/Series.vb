' Stand-in for the chart control (System.Windows.Forms.DataVisualization.Charting): Mono has only a
' non-working stub of it, so this library keeps the chart state itself and hands the drawing on to
' ZedGraph. This file: a series with its points. Every change asks the owning chart to repaint.
Imports System.Collections.Generic

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Series

        Friend Owner As Chart

        Private _name As String = ""
        Private _chartArea As String = ""
        Private _legend As String = ""
        Private _chartType As SeriesChartType = SeriesChartType.Point
        Private _color As Color = Color.Empty
        Private _borderColor As Color = Color.Empty
        Private _borderWidth As Integer = 1
        Private _enabled As Boolean = True
        Private _isVisibleInLegend As Boolean = True
        Private _markerStyle As MarkerStyle = MarkerStyle.None
        Private _markerSize As Integer = 5
        Private _markerColor As Color = Color.Empty
        Private _markerBorderColor As Color = Color.Empty
        Private _labelBackColor As Color = Color.Empty
        Private _font As Font = New Font("Microsoft Sans Serif", 8.0F)
        Private ReadOnly _points As DataPointCollection
        Private ReadOnly _emptyPointStyle As New DataPointCustomProperties()

        Public Sub New()
            _points = New DataPointCollection(Me)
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

        ''' <summary>Name of the chart area the series is drawn in.</summary>
        Public Property ChartArea As String
            Get
                Return _chartArea
            End Get
            Set(value As String)
                _chartArea = value
                Changed()
            End Set
        End Property

        ''' <summary>Name of the legend that lists the series.</summary>
        Public Property Legend As String
            Get
                Return _legend
            End Get
            Set(value As String)
                _legend = value
                Changed()
            End Set
        End Property

        Public Property ChartType As SeriesChartType
            Get
                Return _chartType
            End Get
            Set(value As SeriesChartType)
                _chartType = value
                Changed()
            End Set
        End Property

        ''' <summary>Line colour (FastLine) or marker colour (Point); alpha is honoured.</summary>
        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept as state: a FastLine series is drawn with Color and BorderWidth only.</summary>
        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Line width in pixels.</summary>
        Public Property BorderWidth As Integer
            Get
                Return _borderWidth
            End Get
            Set(value As Integer)
                _borderWidth = value
                Changed()
            End Set
        End Property

        ''' <summary>A disabled series is neither drawn, listed nor counted for the automatic scale.</summary>
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Changed()
            End Set
        End Property

        Public Property IsVisibleInLegend As Boolean
            Get
                Return _isVisibleInLegend
            End Get
            Set(value As Boolean)
                _isVisibleInLegend = value
                Changed()
            End Set
        End Property

        Public Property MarkerStyle As MarkerStyle
            Get
                Return _markerStyle
            End Get
            Set(value As MarkerStyle)
                _markerStyle = value
                Changed()
            End Set
        End Property

        ''' <summary>Marker diameter in pixels.</summary>
        Public Property MarkerSize As Integer
            Get
                Return _markerSize
            End Get
            Set(value As Integer)
                _markerSize = value
                Changed()
            End Set
        End Property

        ''' <summary>Marker fill; Empty means the series colour.</summary>
        Public Property MarkerColor As Color
            Get
                Return _markerColor
            End Get
            Set(value As Color)
                _markerColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Marker outline; Empty means the marker fill.</summary>
        Public Property MarkerBorderColor As Color
            Get
                Return _markerBorderColor
            End Get
            Set(value As Color)
                _markerBorderColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Background of the point labels.</summary>
        Public Property LabelBackColor As Color
            Get
                Return _labelBackColor
            End Get
            Set(value As Color)
                _labelBackColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Font of the point labels.</summary>
        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept as state; values are stored as Double.</summary>
        Public Property XValueType As ChartValueType

        ''' <summary>Kept as state; values are stored as Double.</summary>
        Public Property YValueType As ChartValueType

        ''' <summary>Kept as state: the stand-in has no empty points.</summary>
        Public ReadOnly Property EmptyPointStyle As DataPointCustomProperties
            Get
                Return _emptyPointStyle
            End Get
        End Property

        Public ReadOnly Property Points As DataPointCollection
            Get
                Return _points
            End Get
        End Property

    End Class

    ''' <summary>The style of a series' empty points (kept as state).</summary>
    Public Class DataPointCustomProperties
        Public Property IsVisibleInLegend As Boolean = True
    End Class

    ''' <summary>One X value with its Y values. Marker settings not set on the point come from its series.</summary>
    Public Class DataPoint

        Friend Owner As Series

        Private _xValue As Double
        Private _yValues As Double()
        Private _markerStyle As MarkerStyle?
        Private _markerSize As Integer?
        Private _markerColor As Color?
        Private _markerBorderColor As Color?
        Private _markerBorderWidth As Integer = 1
        Private _label As String = ""
        Private _labelForeColor As Color = Color.Black

        Public Sub New(xValue As Double, yValue As Double)
            _xValue = xValue
            _yValues = New Double() {yValue}
        End Sub

        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub

        Public Property XValue As Double
            Get
                Return _xValue
            End Get
            Set(value As Double)
                _xValue = value
                Changed()
            End Set
        End Property

        ''' <summary>The point's Y values (one here). The array is the point's own: writing an
        ''' element changes the point, and the next paint shows it.</summary>
        Public Property YValues As Double()
            Get
                Return _yValues
            End Get
            Set(value As Double())
                _yValues = value
                Changed()
            End Set
        End Property

        Public Property MarkerStyle As MarkerStyle
            Get
                If _markerStyle.HasValue Then Return _markerStyle.Value
                If Owner IsNot Nothing Then Return Owner.MarkerStyle
                Return MarkerStyle.None
            End Get
            Set(value As MarkerStyle)
                _markerStyle = value
                Changed()
            End Set
        End Property

        Public Property MarkerSize As Integer
            Get
                If _markerSize.HasValue Then Return _markerSize.Value
                If Owner IsNot Nothing Then Return Owner.MarkerSize
                Return 5
            End Get
            Set(value As Integer)
                _markerSize = value
                Changed()
            End Set
        End Property

        Public Property MarkerColor As Color
            Get
                If _markerColor.HasValue Then Return _markerColor.Value
                If Owner IsNot Nothing Then Return Owner.MarkerColor
                Return Color.Empty
            End Get
            Set(value As Color)
                _markerColor = value
                Changed()
            End Set
        End Property

        Public Property MarkerBorderColor As Color
            Get
                If _markerBorderColor.HasValue Then Return _markerBorderColor.Value
                If Owner IsNot Nothing Then Return Owner.MarkerBorderColor
                Return Color.Empty
            End Get
            Set(value As Color)
                _markerBorderColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Width of the marker outline in pixels.</summary>
        Public Property MarkerBorderWidth As Integer
            Get
                Return _markerBorderWidth
            End Get
            Set(value As Integer)
                _markerBorderWidth = value
                Changed()
            End Set
        End Property

        ''' <summary>Text drawn above the marker (Point series).</summary>
        Public Property Label As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = value
                Changed()
            End Set
        End Property

        Public Property LabelForeColor As Color
            Get
                Return _labelForeColor
            End Get
            Set(value As Color)
                _labelForeColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept as state: the stand-in shows no tool tips.</summary>
        Public Property LabelToolTip As String = ""

        ''' <summary>True when the point's marker differs from its series' marker (Point series draw
        ''' such points on their own).</summary>
        Friend ReadOnly Property HasOwnMarker As Boolean
            Get
                Return _markerStyle.HasValue OrElse _markerSize.HasValue OrElse _markerColor.HasValue OrElse
                    _markerBorderColor.HasValue OrElse _markerBorderWidth <> 1
            End Get
        End Property

    End Class

    Public Class DataPointCollection

        Private ReadOnly _series As Series
        Private ReadOnly _list As New List(Of DataPoint)

        Friend Sub New(series As Series)
            _series = series
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As DataPoint
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Sub Add(point As DataPoint)
            point.Owner = _series
            _list.Add(point)
            _series.Changed()
        End Sub

        ''' <summary>Appends a point and returns its index.</summary>
        Public Function AddXY(xValue As Double, yValue As Double) As Integer
            Add(New DataPoint(xValue, yValue))
            Return _list.Count - 1
        End Function

        Public Sub Clear()
            For Each p In _list
                p.Owner = Nothing
            Next
            _list.Clear()
            _series.Changed()
        End Sub

    End Class

End Namespace
