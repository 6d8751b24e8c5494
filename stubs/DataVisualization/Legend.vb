' Stand-in for the chart control (System.Windows.Forms.DataVisualization.Charting): Mono has only a
' non-working stub of it, so this library keeps the chart state itself and hands the drawing on to
' ZedGraph. This file: the legend, drawn by ZedGraph inside the plot at the docked side.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Legend

        Friend Owner As Chart

        Private _name As String = ""
        Private _docking As Docking = Docking.Top
        Private _alignment As StringAlignment = StringAlignment.Near
        Private _legendStyle As LegendStyle = LegendStyle.Column
        Private _font As Font = New Font("Microsoft Sans Serif", 8.0F)

        Private Sub Changed()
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

        ''' <summary>Side of the plot the legend sits at.</summary>
        Public Property Docking As Docking
            Get
                Return _docking
            End Get
            Set(value As Docking)
                _docking = value
                Changed()
            End Set
        End Property

        ''' <summary>Place along the docked side: Near = left, Center, Far = right.</summary>
        Public Property Alignment As StringAlignment
            Get
                Return _alignment
            End Get
            Set(value As StringAlignment)
                _alignment = value
                Changed()
            End Set
        End Property

        ''' <summary>Row lists the entries side by side, Column one below the other.</summary>
        Public Property LegendStyle As LegendStyle
            Get
                Return _legendStyle
            End Get
            Set(value As LegendStyle)
                _legendStyle = value
                Changed()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept as state: the legend is always drawn inside the plot of the chart area.</summary>
        Public Property DockedToChartArea As String = ""

        ''' <summary>Kept as state: the font is used as set.</summary>
        Public Property IsTextAutoFit As Boolean = True

    End Class

End Namespace
