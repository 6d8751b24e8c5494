' Stand-in for PowerPoint automation (no COM on this machine): the Office enums the program names,
' with the values of the Office type library.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
    End Enum

    Public Enum MsoScaleFrom
        msoScaleFromTopLeft = 0
    End Enum

    Public Enum MsoZOrderCmd
        msoSendToBack = 1
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

    Public Enum MsoVerticalAnchor
        msoAnchorMiddle = 3
    End Enum

End Namespace
