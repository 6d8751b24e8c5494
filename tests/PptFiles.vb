''' <summary>
''' Writes a small .plfsim in the layout plfsim_OpenFile (Form1.plfsimOpenFile.vb) reads: one part, a square of
''' two triangles with its four edges, and one result per name, each lifting the square's first
''' corner. Names ending in "Hz" are vibration modes, which the PowerPoint export titles.
''' </summary>
Module PptFiles

    Sub WritePlfsim(sFile As String, ParamArray sResults() As String)
        Dim sngVertices() As Single = {0, 0, 0, 100, 0, 0, 100, 100, 0, 0, 100, 0}
        ' Triangle and edge entries are float offsets: vertex index × 3.
        Dim iTriangles() As Integer = {0, 3, 6, 0, 6, 9}
        Dim iEdges() As Integer = {0, 3, 3, 6, 6, 9, 9, 0}
        Dim iValues As Integer = sngVertices.Length
        Using w As New BinaryWriter(File.Open(sFile, FileMode.Create), System.Text.Encoding.UTF7)
            w.Write("renlania GmbH plfsim V2013.1.1.0.0.0")
            ' Counts are upper indices.
            w.Write(sngVertices.Length - 1)
            w.Write(iTriangles.Length - 1)
            w.Write(sResults.Length - 1)
            w.Write(0)
            w.Write(sResults.Length * iValues - 1)
            w.Write(iEdges.Length - 1)
            w.Write(1.0#)                               ' amplification
            w.Write(0)                                  ' orientation mode
            For Each d As Double In {0, 0, 0, 1, 50, 50, 0, 300} ' camera rotation x,y,z,w, target, distance
                w.Write(d)
            Next
            w.Write(0) : w.Write(0)                     ' zoom out perspective, ortho
            For i As Integer = 0 To sResults.Length - 1
                w.Write(sResults(i))
                w.Write(0)
                w.Write(i * iValues)
                w.Write((i + 1) * iValues - 3)
                w.Write(10.0#)
            Next
            w.Write("Teil") : w.Write("Part")
            w.Write(True) : w.Write(False)
            For Each i As Integer In {0, 128, 255, 0, 3, 0, 6}  ' colour, triangles, edges
                w.Write(i)
            Next
            For Each s As Single In sngVertices : w.Write(s) : Next
            For Each i As Integer In iTriangles : w.Write(i) : Next
            For Each i As Integer In iEdges : w.Write(i) : Next
            For r As Integer = 0 To sResults.Length - 1
                For i As Integer = 0 To iValues - 1
                    ' 32768 is no displacement; the first corner moves up in z.
                    w.Write(CUShort(If(i = 2, 65535, 32768)))
                Next
            Next
            For i As Integer = 1 To 7                   ' FREQ, GXXREL … GZZRELPhase: none
                w.Write("") : w.Write(-1)
            Next
            w.Write(0)                                  ' result links
            For Each d As Double In {0, 100, 10, 0, 1, 0.1} ' FRF axes
                w.Write(d)
            Next
        End Using
    End Sub

End Module
