' Stand-in for PowerPoint automation (no COM on this machine): the shapes of a slide (pasted pictures,
' text boxes) and their formats, kept as plain state.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    ' The shapes of one slide, back to front; 1-based, as in PowerPoint.
    Public Class Shapes
        Private ReadOnly oSlide As Slide
        Private ReadOnly lShapes As New List(Of Shape)

        Friend Sub New(slide As Slide)
            oSlide = slide
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Shape
            Get
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > lShapes.Count Then
                    Throw New COMException("Shapes.Item: " & i & " is not in the valid range 1 to " & lShapes.Count & ".")
                End If
                Return lShapes(i - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return lShapes.Count
            End Get
        End Property

        ' Pastes the clipboard image as a picture on top, centred on the slide, with the image's
        ' pixel size as its size, and selects it when the window shows this slide. The program
        ' pastes a bitmap, not linked, not as an icon.
        Public Function PasteSpecial(Optional DataType As PpPasteDataType = 0, Optional DisplayAsIcon As MsoTriState = MsoTriState.msoFalse,
                                     Optional IconFileName As String = "", Optional IconIndex As Integer = 0, Optional IconLabel As String = "",
                                     Optional Link As MsoTriState = MsoTriState.msoFalse) As ShapeRange
            ' DataType, DisplayAsIcon, the icon arguments and Link are ignored here, so whatever
            ' picture the clipboard holds is pasted as a plain picture. PowerPoint pastes in the
            ' asked format and can link the data or show it as an icon.
            Dim oSize As Size
            Dim oSource As Image = MonoClipboardImage()
            If oSource IsNot Nothing Then
                oSize = oSource.Size
            Else
                Using oImage As Image = Clipboard.GetImage()
                    If oImage Is Nothing Then Throw New COMException("Shapes.PasteSpecial: the clipboard holds no picture.")
                    oSize = oImage.Size
                End Using
            End If
            Dim sngWidth As Single = oSize.Width
            Dim sngHeight As Single = oSize.Height

            Dim oPageSetup As PageSetup = oSlide.oPresentation.PageSetup
            Dim oShape As New Shape(Me, (oPageSetup.SlideWidth - sngWidth) / 2, (oPageSetup.SlideHeight - sngHeight) / 2, sngWidth, sngHeight)
            lShapes.Add(oShape)
            Dim oWindow As DocumentWindow = oSlide.oPresentation.Window
            If oWindow.oSlide Is oSlide Then
                oWindow.Selection.lShapes.Clear()
                oWindow.Selection.lShapes.Add(oShape)
                oWindow.Selection.eType = PpSelectionType.ppSelectionShapes
            End If
            Return New ShapeRange(New List(Of Shape) From {oShape})
        End Function

        ''' <summary>
        ''' Orientation is ignored here, while PowerPoint uses it for the text direction.
        ''' </summary>
        Public Function AddTextbox(Orientation As MsoTextOrientation, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Dim oShape As New Shape(Me, Left, Top, Width, Height)
            lShapes.Add(oShape)
            Return oShape
        End Function

        ' Mono's X11 clipboard keeps the image given to Clipboard.SetImage as its source (not a copy)
        ' but serves no picture format to its own process: Clipboard.GetImage and
        ' GetDataObject().GetData(DataFormats.Bitmap) answer Nothing there. So the picture is read
        ' from that source. Nothing elsewhere (Windows, or no picture on Mono's clipboard).
        Private Shared Function MonoClipboardImage() As Image
            Dim tX11 As Type = GetType(Clipboard).Assembly.GetType("System.Windows.Forms.XplatUIX11")
            If tX11 Is Nothing Then Return Nothing
            Dim oData As Object = tX11.GetField("Clipboard", BindingFlags.NonPublic Or BindingFlags.Static)?.GetValue(Nothing)
            If oData Is Nothing Then Return Nothing
            Return TryCast(oData.GetType().GetField("image_source", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(oData), Image)
        End Function

        Friend Sub SendToBack(shape As Shape)
            lShapes.Remove(shape)
            lShapes.Insert(0, shape)
        End Sub
    End Class

    Public Class ShapeRange
        Private ReadOnly lShapes As List(Of Shape)

        Friend Sub New(shapes As List(Of Shape))
            lShapes = New List(Of Shape)(shapes)
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Shape
            Get
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > lShapes.Count Then
                    Throw New COMException("ShapeRange.Item: " & i & " is not in the valid range 1 to " & lShapes.Count & ".")
                End If
                Return lShapes(i - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return lShapes.Count
            End Get
        End Property
    End Class

    ' Position and size in points.
    Public Class Shape
        Private ReadOnly oShapes As Shapes
        Private ReadOnly sngOriginalWidth As Single
        Private ReadOnly sngOriginalHeight As Single

        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public ReadOnly Property PictureFormat As New PictureFormat()
        Public ReadOnly Property TextFrame As New TextFrame()
        Public ReadOnly Property Line As New LineFormat()

        Friend Sub New(shapes As Shapes, sngLeft As Single, sngTop As Single, sngWidth As Single, sngHeight As Single)
            oShapes = shapes
            Left = sngLeft
            Top = sngTop
            Width = sngWidth
            Height = sngHeight
            sngOriginalWidth = sngWidth
            sngOriginalHeight = sngHeight
        End Sub

        ' Scales the height by Factor, relative to the size the shape was made with or to its current
        ' size; the top-left corner stays.
        Public Sub ScaleHeight(Factor As Single, RelativeToOriginalSize As MsoTriState, Optional fScale As MsoScaleFrom = MsoScaleFrom.msoScaleFromTopLeft)
            ' fScale is ignored here, so the top-left corner stays whatever value is passed.
            If RelativeToOriginalSize = MsoTriState.msoFalse Then
                Height = Height * Factor
            Else
                Height = sngOriginalHeight * Factor
            End If
        End Sub

        Public Sub ScaleWidth(Factor As Single, RelativeToOriginalSize As MsoTriState, Optional fScale As MsoScaleFrom = MsoScaleFrom.msoScaleFromTopLeft)
            If RelativeToOriginalSize = MsoTriState.msoFalse Then
                Width = Width * Factor
            Else
                Width = sngOriginalWidth * Factor
            End If
        End Sub

        ''' <summary>
        ''' Only msoSendToBack has an effect; any other command leaves the order as it is.
        ''' PowerPoint also brings a shape to the front and moves it forward or backward one step.
        ''' </summary>
        Public Sub ZOrder(ZOrderCmd As MsoZOrderCmd)
            If ZOrderCmd = MsoZOrderCmd.msoSendToBack Then oShapes.SendToBack(Me)
        End Sub

        Public Sub IncrementTop(Increment As Single)
            Top += Increment
        End Sub
    End Class

    Public Class PictureFormat
        ''' <summary>
        ''' The crop values are only stored here and change neither the shape's size nor the
        ''' picture. Setting them in PowerPoint crops the picture.
        ''' </summary>
        Public Property CropTop As Single
        Public Property CropBottom As Single
        Public Property CropLeft As Single
        Public Property CropRight As Single
    End Class

    Public Class LineFormat
        Public Property Visible As MsoTriState
    End Class

    Public Class TextFrame
        Public Property AutoSize As PpAutoSize
        Public Property VerticalAnchor As MsoVerticalAnchor
        Public Property MarginBottom As Single
        Public Property MarginTop As Single
        Public Property MarginRight As Single
        Public Property MarginLeft As Single
        Public ReadOnly Property TextRange As New TextRange()
    End Class

    Public Class TextRange
        Public Property Text As String = ""
        Public ReadOnly Property Font As New Font()
        Public ReadOnly Property ParagraphFormat As New ParagraphFormat()
    End Class

    Public Class Font
        Public Property Name As String
        Public Property Size As Single
        Public Property Bold As MsoTriState
        Public ReadOnly Property Color As New ColorFormat()
    End Class

    Public Class ColorFormat
        Public Property RGB As Integer
    End Class

    Public Class ParagraphFormat
        Public Property Alignment As PpParagraphAlignment
    End Class

End Namespace
