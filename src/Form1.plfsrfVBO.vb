' Builds the display data for the selected machining method by dispatching to one of three
' builders, then redraws the viewport and reports whether further moves remain.
Imports devDept.Geometry

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variablendeklaration"

#End Region

#Region "Prozeduren zu Punkten (Strecken, Frames)"

#Region "Planfräsen"

    Public Function plfsrf_CreateVBO(ByVal bOnlyZCoordinates As Boolean) As Boolean

        Me.Cursor = Cursors.WaitCursor

        If plfsrf_isAnimation Then

            ' During animation, the frame index is clamped into 0 to Length-1 of plfsrf_Frames
            ' before any builder reads it.
            If plfsrf_iFrameNumber < 0 Then plfsrf_iFrameNumber = 0
            If plfsrf_iFrameNumber > plfsrf_Frames.Length - 1 Then plfsrf_iFrameNumber = plfsrf_Frames.Length - 1

        End If

        ' Stays False when plfsrf_Verfahren matches none of the handled methods.
        Dim bfurtherMoves As Boolean

        ' Outer and inner turning share one builder.
        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or
            plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then

            bfurtherMoves = plfsrf_CreateVBO_Runddrehen()

        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then

            bfurtherMoves = plfsrf_CreateVBO_Planfraesen(bOnlyZCoordinates)

        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then

            bfurtherMoves = plfsrf_CreateVBO_Plandrehen()

        End If

        ' Repaints the viewport with the newly built data.
        VP.Invalidate()
        Me.Cursor = Cursors.Default
        Return bfurtherMoves

    End Function

#End Region

#End Region

End Class
