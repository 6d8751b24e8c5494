' Stand-in for PowerPoint automation (no COM on this machine): the PowerPoint enums the program names,
' with the values of the PowerPoint type library.
Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpPasteDataType
        ppPasteBitmap = 1
    End Enum

    Public Enum PpAutoSize
        ppAutoSizeNone = 0
    End Enum

    Public Enum PpParagraphAlignment
        ppAlignLeft = 1
    End Enum

    Public Enum PpWindowState
        ppWindowMaximized = 3
    End Enum

    ' ppSelectionSlides is what Slide.Select leaves in the window's selection, ppSelectionShapes
    ' what a paste into the shown slide leaves.
    Public Enum PpSelectionType
        ppSelectionNone = 0
        ppSelectionSlides = 1
        ppSelectionShapes = 2
    End Enum

End Namespace
