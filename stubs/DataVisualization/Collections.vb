' Stand-in for the chart control (System.Windows.Forms.DataVisualization.Charting): Mono has only a
' non-working stub of it, so this library keeps the chart state itself and hands the drawing on to
' ZedGraph. This file: the chart's lists of chart areas, series and legends.
Imports System.Collections.Generic

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class ChartAreaCollection

        Private ReadOnly _chart As Chart
        Private ReadOnly _list As New List(Of ChartArea)

        Friend Sub New(chart As Chart)
            _chart = chart
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As ChartArea
            Get
                Return _list(index)
            End Get
        End Property

        Friend ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Sub Add(area As ChartArea)
            area.Owner = _chart
            _list.Add(area)
            _chart.StateChanged()
        End Sub

    End Class

    Public Class SeriesCollection

        Private ReadOnly _chart As Chart
        Private ReadOnly _list As New List(Of Series)

        Friend Sub New(chart As Chart)
            _chart = chart
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Series
            Get
                Return _list(index)
            End Get
        End Property

        Friend ReadOnly Property All As List(Of Series)
            Get
                Return _list
            End Get
        End Property

        Public Sub Add(series As Series)
            series.Owner = _chart
            _list.Add(series)
            _chart.StateChanged()
        End Sub

        ''' <summary>Holds back the repaints that changes of the series would cause.</summary>
        Public Sub SuspendUpdates()
            _chart.SuspendCount += 1
        End Sub

        ''' <summary>Ends one SuspendUpdates; the last one repaints the chart.</summary>
        Public Sub ResumeUpdates()
            If _chart.SuspendCount > 0 Then _chart.SuspendCount -= 1
            _chart.StateChanged()
        End Sub

    End Class

    Public Class LegendCollection

        Private ReadOnly _chart As Chart
        Private ReadOnly _list As New List(Of Legend)

        Friend Sub New(chart As Chart)
            _chart = chart
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Legend
            Get
                Return _list(index)
            End Get
        End Property

        Friend ReadOnly Property All As List(Of Legend)
            Get
                Return _list
            End Get
        End Property

        Public Sub Add(legend As Legend)
            legend.Owner = _chart
            _list.Add(legend)
            _chart.StateChanged()
        End Sub

    End Class

End Namespace
