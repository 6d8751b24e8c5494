' Stand-in for the label part (devDept.Eyeshot.Labels) of the commercial 3-D control library the
' program draws with: labels are data (anchor, text, colour, flags).
Imports devDept.Geometry

Namespace devDept.Eyeshot.Labels

    Public MustInherit Class Label
        Public AnchorPoint As Point3D
        Public Text As String
        Public Color As Color
        Public Visible As Boolean = True
        Friend Selected As Boolean
        Public Selectable As Boolean = True
    End Class

    Public Class TextOnly
        Inherits Label

        Public Sub New(x As Double, y As Double, z As Double, text As String, font As Font, color As Color, alignment As ContentAlignment)
            AnchorPoint = New Point3D(x, y, z)
            Me.Text = text
            Me.Color = color
        End Sub
    End Class

    Public Class OutlinedText
        Inherits TextOnly

        Public Sub New(x As Double, y As Double, z As Double, text As String, font As Font, color As Color, outlineColor As Color, alignment As ContentAlignment)
            MyBase.New(x, y, z, text, font, color, alignment)
        End Sub
    End Class

End Namespace
