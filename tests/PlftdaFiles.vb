Imports System.IO
Imports System.Text

''' <summary>
''' Writes small *.plftda files in the layout plftda_OpenFile (src/Form1.plftdaOpenFile.vb) reads: two parts
''' (BED with nodes 1-4 and a two-triangle face, COL with nodes 5-7 and one triangle), eight lines,
''' three measuring points (nodes 1, 2, 6; the chart shows node 2), five time steps 1 ms apart and,
''' when asked, one displacement group that moves COL in X and Z.
''' </summary>
Public Module PlftdaFiles

    Public Const Header As String = "renlania GmbH plftda V2013.4.1.0.0.0"
    Public Const Steps As Integer = 5
    Public Const Amplification As Double = 4.0
    Public ReadOnly Parts As String() = {"BED", "COL"}
    Public ReadOnly NodeNo As Integer() = {1, 2, 3, 4, 5, 6, 7}
    Public ReadOnly NodePart As Integer() = {0, 0, 0, 0, 1, 1, 1}
    ''' <summary>Node coordinates as the program holds them (the file stores a tenth).</summary>
    Public ReadOnly NodeXYZ As Single()() = {
        New Single() {0, 0, 0}, New Single() {1000, 0, 0}, New Single() {1000, 500, 0}, New Single() {0, 500, 0},
        New Single() {0, 0, 500}, New Single() {1000, 0, 500}, New Single() {500, 500, 500}}
    ''' <summary>Lines as (part, start node, end node); 1-2 and 2-6 join measuring points.</summary>
    Public ReadOnly Lines As Integer()() = {
        New Integer() {0, 1, 2}, New Integer() {0, 2, 3}, New Integer() {0, 3, 4}, New Integer() {0, 4, 1},
        New Integer() {1, 5, 6}, New Integer() {1, 6, 7}, New Integer() {1, 7, 5}, New Integer() {1, 6, 2}}
    ''' <summary>Triangles as (part, V1, V2, V3, polygon).</summary>
    Public ReadOnly Triangles As Integer()() = {
        New Integer() {0, 1, 2, 3, 0}, New Integer() {0, 1, 3, 4, 0}, New Integer() {1, 5, 6, 7, 1}}
    Public ReadOnly Points As Integer() = {1, 2, 6}
    Public Const PlotPoint As Integer = 2
    ''' <summary>µm per count of the recorded displacements.</summary>
    Public Const Scale As Double = 0.01
    ''' <summary>Start displacement of the group (X, Y, Z, mm).</summary>
    Public ReadOnly StartShift As Single() = {0.5F, 0.0F, -0.25F}

    Public Function Time(t As Integer) As Single
        Return CSng(t * 0.001)
    End Function

    ''' <summary>Recorded count offset (from 32768) of point m, direction d (0..2), step t.</summary>
    Public Function Count(m As Integer, d As Integer, t As Integer) As Integer
        Return (m + 1) * (d + 1) * (t - 2) * 10
    End Function

    ''' <summary>Displacement of point m, direction d, step t in µm: Count * Scale.</summary>
    Public Function Displacement(m As Integer, d As Integer, t As Integer) As Double
        Return Count(m, d, t) * Scale
    End Function

    ''' <summary>Group displacement of COL at step t in X (d = 0) and Z (d = 2), mm.</summary>
    Public Function Shift(d As Integer, t As Integer) As Single
        If d = 0 Then Return CSng(10 * t)
        Return CSng(-20 * t)
    End Function

    ''' <summary>Writes the test file to sPath; bGroups adds the displacement group, bStillPlotPoint keeps the plot point still.</summary>
    Public Sub Write(sPath As String, bGroups As Boolean, Optional bStillPlotPoint As Boolean = False)
        Using bw As New BinaryWriter(File.Open(sPath, FileMode.Create), Encoding.UTF7)
            bw.Write(Header)
            bw.Write("Hersteller") : bw.Write("Typ 1") : bw.Write("42") : bw.Write("01.03.2024")
            bw.Write(False) : bw.Write(0) : bw.Write(0) : bw.Write(0)
            bw.Write(Amplification)
            bw.Write(CByte(0))                   ' up axis Z
            bw.Write(0.0) : bw.Write(0.0) : bw.Write(0.0) : bw.Write(1.0)
            bw.Write(500.0) : bw.Write(250.0) : bw.Write(250.0) : bw.Write(3000.0)
            bw.Write(0) : bw.Write(0)
            bw.Write(Parts.Length - 1) : bw.Write(NodeNo.Length - 1) : bw.Write(NodeNo.Length)
            bw.Write(Lines.Length - 1) : bw.Write(Triangles.Length - 1)
            For i As Integer = 0 To Parts.Length - 1
                bw.Write(Parts(i)) : bw.Write(Parts(i) & " de") : bw.Write(Parts(i) & " en")
                bw.Write(CByte(200 * (1 - i))) : bw.Write(CByte(0)) : bw.Write(CByte(200 * i))
                bw.Write(True)
            Next
            For i As Integer = 0 To NodeNo.Length - 1
                bw.Write(NodeNo(i)) : bw.Write(Parts(NodePart(i)))
                bw.Write(NodeXYZ(i)(0) / 10) : bw.Write(NodeXYZ(i)(1) / 10) : bw.Write(NodeXYZ(i)(2) / 10)
            Next
            ' Mapping node number -> index in the node list (number 0 is unused).
            bw.Write(0)
            For i As Integer = 0 To NodeNo.Length - 1
                bw.Write(i)
            Next
            For Each l As Integer() In Lines
                bw.Write(Parts(l(0))) : bw.Write(l(1)) : bw.Write(l(2))
            Next
            For Each t As Integer() In Triangles
                bw.Write(Parts(t(0))) : bw.Write(t(1)) : bw.Write(t(2)) : bw.Write(t(3)) : bw.Write(t(4))
            Next
            bw.Write(Steps) : bw.Write(Points.Length)
            For Each p As Integer In Points
                bw.Write(p)
            Next
            bw.Write(PlotPoint)
            For i As Integer = 0 To 3 * Points.Length - 1
                bw.Write(If(bStillPlotPoint AndAlso Points(i \ 3) = PlotPoint, 0.0, Scale))
            Next
            If bGroups Then
                bw.Write(CByte(1))
                bw.Write(CByte(1)) : bw.Write(CByte(1)) : bw.Write(CByte(0)) : bw.Write(CByte(1))
                bw.Write(CByte(1))               ' part COL
                For Each s As Single In StartShift
                    bw.Write(s)
                Next
            Else
                bw.Write(CByte(0))
            End If
            For t As Integer = 0 To Steps - 1
                bw.Write(Time(t))
            Next
            If bGroups Then
                For Each d As Integer In {0, 2}
                    For t As Integer = 0 To Steps - 1
                        bw.Write(Shift(d, t))
                    Next
                Next
            End If
            For m As Integer = 0 To Points.Length - 1
                For d As Integer = 0 To 2
                    For t As Integer = 0 To Steps - 1
                        bw.Write(CUShort(32768 + Count(m, d, t)))
                    Next
                Next
            Next
        End Using
    End Sub

End Module
