' Stand-in for PowerPoint automation (no COM on this machine): the running host program with its one
' presentation, its document window and the (empty) list of slide show windows.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    ' CreateObject("Powerpoint.Application") finds this class by its ProgId. Like the running
    ' PowerPoint, every instance reaches the same host: one open presentation shown in one window.
    <ProgId("Powerpoint.Application")>
    Public Class Application
        Private Shared ReadOnly oPresentation As New Presentation()
        Private Shared ReadOnly oSlideShowWindows As New SlideShowWindows()
        Private Shared eVisible As MsoTriState = MsoTriState.msoFalse
        Private Shared eWindowState As PpWindowState

        Public Property Visible As MsoTriState
            Get
                Return eVisible
            End Get
            Set(value As MsoTriState)
                eVisible = value
            End Set
        End Property

        Public Property WindowState As PpWindowState
            Get
                Return eWindowState
            End Get
            Set(value As PpWindowState)
                eWindowState = value
            End Set
        End Property

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                Return oPresentation
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As DocumentWindow
            Get
                Return oPresentation.Window
            End Get
        End Property

        Public ReadOnly Property SlideShowWindows As SlideShowWindows
            Get
                Return oSlideShowWindows
            End Get
        End Property

        ' Brings the host to the front; the stand-in has no window on screen.
        Public Sub Activate()
        End Sub
    End Class

    ' The window that shows one slide of the presentation and holds the selection.
    Public Class DocumentWindow
        Friend oSlide As Slide

        Public ReadOnly Property Selection As New Selection(Me)
    End Class

    Public Class Selection
        Private ReadOnly oWindow As DocumentWindow
        Friend eType As PpSelectionType = PpSelectionType.ppSelectionNone
        ' The shapes a paste into the shown slide leaves selected.
        Friend ReadOnly lShapes As New List(Of Shape)

        Friend Sub New(window As DocumentWindow)
            oWindow = window
        End Sub

        Public ReadOnly Property Type As PpSelectionType
            Get
                Return eType
            End Get
        End Property

        ' The slide shown in the window.
        Public ReadOnly Property SlideRange As SlideRange
            Get
                Return New SlideRange(oWindow.oSlide)
            End Get
        End Property

        Public ReadOnly Property ShapeRange As ShapeRange
            Get
                Return New ShapeRange(lShapes)
            End Get
        End Property
    End Class

    Public Class SlideRange
        Private ReadOnly oSlide As Slide

        Friend Sub New(slide As Slide)
            oSlide = slide
        End Sub

        Public ReadOnly Property SlideNumber As Integer
            Get
                Return oSlide.SlideIndex
            End Get
        End Property
    End Class

    ' The running slide shows. No member the program calls starts one, so SlideShowWindows(1) fails
    ' as it does in PowerPoint when no show runs.
    Public Class SlideShowWindows
        Default Public ReadOnly Property Item(Index As Integer) As SlideShowWindow
            Get
                Throw New COMException("SlideShowWindows.Item: no slide show is running.")
            End Get
        End Property
    End Class

    Public Class SlideShowWindow
        Public ReadOnly Property View As SlideShowView
    End Class

    Public Class SlideShowView
        Public ReadOnly Property Slide As Slide

        Public Sub [Next]()
        End Sub
    End Class

End Namespace
