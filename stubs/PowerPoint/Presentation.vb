' Stand-in for PowerPoint automation (no COM on this machine): the presentation with its slides and
' page size, kept in memory.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.PowerPoint

    ' A new presentation holds one empty slide, shown in its window.
    Public Class Presentation
        Friend ReadOnly Window As New DocumentWindow()

        Public ReadOnly Property Slides As Slides
        Public ReadOnly Property PageSetup As New PageSetup()

        Friend Sub New()
            Slides = New Slides(Me)
            Window.oSlide = Slides.AddSlide()
        End Sub
    End Class

    ' Size of a 16:9 slide in points.
    Public Class PageSetup
        Friend ReadOnly SlideWidth As Single = 960

        Public ReadOnly Property SlideHeight As Single = 540
    End Class

    Public Class Slides
        Private ReadOnly oPresentation As Presentation
        Private ReadOnly lSlides As New List(Of Slide)

        Friend Sub New(presentation As Presentation)
            oPresentation = presentation
        End Sub

        Friend Function AddSlide() As Slide
            Dim oSlide As New Slide(oPresentation)
            lSlides.Add(oSlide)
            Return oSlide
        End Function

        Friend Function IndexOf(slide As Slide) As Integer
            Return lSlides.IndexOf(slide) + 1
        End Function

        ' 1-based, as in PowerPoint.
        Default Public ReadOnly Property Item(Index As Object) As Slide
            Get
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > lSlides.Count Then
                    Throw New COMException("Slides.Item: " & i & " is not in the valid range 1 to " & lSlides.Count & ".")
                End If
                Return lSlides(i - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return lSlides.Count
            End Get
        End Property
    End Class

    Public Class Slide
        Friend ReadOnly oPresentation As Presentation

        Public ReadOnly Property Shapes As Shapes

        Friend Sub New(presentation As Presentation)
            oPresentation = presentation
            Shapes = New Shapes(Me)
        End Sub

        Public ReadOnly Property SlideIndex As Integer
            Get
                Return oPresentation.Slides.IndexOf(Me)
            End Get
        End Property

        ' The window shows this slide and the selection holds it.
        Public Sub [Select]()
            With oPresentation.Window
                .oSlide = Me
                .Selection.lShapes.Clear()
                .Selection.eType = PpSelectionType.ppSelectionSlides
            End With
        End Sub
    End Class

End Namespace
