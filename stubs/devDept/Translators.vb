' Stand-in for the file readers (devDept.Eyeshot.Translators) of the commercial 3-D control library
' the program draws with: ReadSTL reads a binary or ASCII STL stream into one Mesh for real.
Imports System.IO
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Namespace devDept.Eyeshot.Translators

    Public Class ReadSTL
        Private ReadOnly Source As Stream
        Public Entities As Entity() = New Entity() {}

        Public Sub New(stream As Stream)
            Source = stream
        End Sub

        ''' <summary>Reads the stream: binary when its size is 84 + 50 per the stated triangle count, ASCII otherwise.</summary>
        Friend Sub DoWork()
            Dim data() As Byte
            Using ms As New MemoryStream
                Source.CopyTo(ms)
                data = ms.ToArray
            End Using
            Dim pts As New List(Of Point3D)
            If data.Length >= 84 AndAlso data.Length = 84 + 50L * BitConverter.ToUInt32(data, 80) Then
                For t As Integer = 0 To CInt(BitConverter.ToUInt32(data, 80)) - 1
                    For v As Integer = 0 To 2
                        Dim o As Integer = 84 + 50 * t + 12 + 12 * v
                        pts.Add(New Point3D(BitConverter.ToSingle(data, o), BitConverter.ToSingle(data, o + 4), BitConverter.ToSingle(data, o + 8)))
                    Next
                Next
            Else
                For Each line As String In Text.Encoding.ASCII.GetString(data).Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    Dim w() As String = line.Trim.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    If w.Length = 4 AndAlso w(0) = "vertex" Then
                        Dim c = Globalization.CultureInfo.InvariantCulture
                        pts.Add(New Point3D(Double.Parse(w(1), c), Double.Parse(w(2), c), Double.Parse(w(3), c)))
                    End If
                Next
            End If
            If pts.Count < 3 Then Exit Sub
            Dim tris As New List(Of IndexTriangle)
            For i As Integer = 0 To pts.Count \ 3 - 1
                tris.Add(New IndexTriangle(3 * i, 3 * i + 1, 3 * i + 2))
            Next
            Dim m As New Mesh(pts.ToArray, tris)
            m.UpdateBoundingBox(Nothing)
            Entities = New Entity() {m}
        End Sub

        Public Sub AddToScene(vp As ViewportLayout, layerName As String, color As Color)
            For Each e As Entity In Entities
                vp.Entities.Add(e, layerName, color)
            Next
        End Sub
    End Class

End Namespace
