' Stand-in for the chart control (System.Windows.Forms.DataVisualization.Charting): Mono has only a
' non-working stub of it, so this library keeps the chart state itself and hands the drawing on to
' ZedGraph. This file: the enums the program names (with the values of the original library) and the
' event argument of AxisViewChanged.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point = 0
        FastLine = 6
    End Enum

    Public Enum MarkerStyle
        None = 0
        Circle = 2
    End Enum

    ' NotSet (no line) is the default of a chart area's border.
    Public Enum ChartDashStyle
        NotSet = 0
        Solid = 5
    End Enum

    Public Enum AxisEnabled
        Auto = 0
        [True] = 1
    End Enum

    Public Enum TextOrientation
        Auto = 0
        Horizontal = 1
        Rotated270 = 3
    End Enum

    Public Enum DateTimeIntervalType
        Auto = 0
        Number = 1
    End Enum

    Public Enum ChartValueType
        Auto = 0
        [Double] = 1
        [Single] = 2
    End Enum

    Public Enum Docking
        Top = 0
        Bottom = 2
    End Enum

    Public Enum LegendStyle
        Column = 0
        Row = 1
    End Enum

    Public Enum ChartColorPalette
        None = 0
    End Enum

    ' Raised by the original when the user scrolls or zooms an axis view; the stand-in has no such
    ' interaction, so Chart.AxisViewChanged is never raised.
    Public Class ViewEventArgs
        Inherits EventArgs
    End Class

End Namespace
