' Stand-in for the graphics part (devDept.Graphics) of the commercial 3-D control library the
' program draws with: settings and enums kept as state; the render context does no drawing.
Namespace devDept.Graphics

    Public Enum projectionType
        Perspective
        Orthographic
    End Enum

    Public Enum shadowType
        None
        Realistic
        GroundPlaneLocal
        ShadowMap
    End Enum

    Public Enum realisticShadowQualityType
        Low
        BestQuality
    End Enum

    Public Enum antialiasingSamplesNumberType
        x2
    End Enum

    Public Enum colorThemeType
        Auto
        Light
    End Enum

    Public Enum backgroundStyleType
        LinearGradient
    End Enum

    Public Enum textureFilteringFunctionType
        Nearest
        Linear
    End Enum

    Public Enum shaderType
        ShadePhong
    End Enum

    Public Class BackgroundSettings
        Public TopColor As Color
        Public BottomColor As Color
        Public ColorTheme As colorThemeType

        ''' <summary>
        ''' Only the two gradient colours and the theme are kept; the style, the single colour, the
        ''' image and both Double arguments are dropped, though the library's BackgroundSettings
        ''' also exposes its style, colour and image.
        ''' </summary>
        Public Sub New(style As backgroundStyleType, color As Color, bottomColor As Color, topColor As Color, a As Double, image As Image, theme As colorThemeType, b As Double)
            Me.TopColor = topColor
            Me.BottomColor = bottomColor
            ColorTheme = theme
        End Sub
    End Class

    Public Class TextureBase
        Public Enum textureUnitType
            Primary
        End Enum

        Friend ReadOnly Colors As Color()

        Public Sub New(colors As Color())
            Me.Colors = colors
        End Sub
    End Class

    ''' <summary>The render context: texture creation keeps the colours; drawing calls do nothing.</summary>
    Public Class RenderContextBase
        Public Function CreateTexture1D(colors As Color(), minFilter As textureFilteringFunctionType, magFilter As textureFilteringFunctionType, repeat As Boolean, Optional mipmap As Boolean = False) As TextureBase
            Return New TextureBase(colors)
        End Function

        Public Sub SetLineSize(size As Single, a As Boolean, b As Boolean)
        End Sub

        Public Sub EnableThickLines()
        End Sub

        Public Sub LockShaders(locked As Boolean)
        End Sub

        Public Sub SetTexture(texture As TextureBase, Optional unit As TextureBase.textureUnitType = TextureBase.textureUnitType.Primary)
        End Sub

        Public Sub SetMaterial(ambient As Color, diffuse As Color, specular As Color, emission As Color, shininess As Single, twoSided As Boolean)
        End Sub

        Public Sub SetShader(shader As shaderType, params As Object, a As Boolean)
        End Sub
    End Class

End Namespace
