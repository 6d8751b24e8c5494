Imports System.Globalization
Imports System.Text
Imports System.Threading

''' <summary>
''' The pla/plfsim test structure: a plate of four triangles ("Platte"), a wall of two on its back
''' edge ("Wand"), a beam of two line elements (diameter 10) below its right front corner
''' ("Balken"); results: one static, two "Hz".
''' </summary>
Module PlfsimFiles

    ''' <summary>Vertices 1..10 (x y z); vertex 9 has a decimal z.</summary>
    ReadOnly Vertex As Double()() = {
        New Double() {0, 0, 0}, New Double() {100, 0, 0}, New Double() {200, 0, 0},
        New Double() {0, 100, 0}, New Double() {100, 100, 0}, New Double() {200, 100, 0},
        New Double() {0, 100, 100}, New Double() {100, 100, 100},
        New Double() {200, 0, -50.5}, New Double() {200, 0, -100}}

    Public ReadOnly ResultNames As String() = {"Eigengewicht", "50 Hz", "120 Hz"}

    ''' <summary>Displacement (dx, dy, dz) of vertex v (1..10) in result r (0..2).</summary>
    Function Displacement(r As Integer, v As Integer) As Double()
        Dim x As Double = Vertex(v - 1)(0), z As Double = Vertex(v - 1)(2)
        Select Case r
            Case 0 : Return {0, 0, -x / 200 - If(z < 0, 0.5, 0)}
            Case 1 : Return {0, x / 400 + If(z < 0, 0.25, 0), 0}
            Case Else : Return {If(z > 0, 2, 0), 0, 0}
        End Select
    End Function

    ''' <summary>Writes the .pla text model as the FE program does (dots as decimal point).</summary>
    Function WritePla(sDir As String, Optional sName As String = "modell.pla") As String
        Dim sb As New StringBuilder
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        sb.AppendLine("VERTEX")
        For v As Integer = 1 To Vertex.Length
            sb.AppendLine(v & " " & String.Join(" ", Vertex(v - 1).Select(Function(d) d.ToString(inv))))
        Next
        sb.AppendLine("GROUP").AppendLine("Platte").AppendLine("200 50 50")
        sb.AppendLine("TRI 1 2 5").AppendLine("TRI 1 5 4").AppendLine("TRI 2 3 6").AppendLine("TRI 2 6 5")
        sb.AppendLine("GROUP").AppendLine("Wand").AppendLine("50 200 50")
        sb.AppendLine("TRI 4 5 8").AppendLine("TRI 4 8 7")
        sb.AppendLine("GROUP").AppendLine("Balken").AppendLine("50 50 200")
        sb.AppendLine("LIN 3 9 10").AppendLine("LIN 9 10 10")
        For r As Integer = 0 To ResultNames.Length - 1
            sb.AppendLine("SOLUTION").AppendLine(If(r = 0, "STATIC", "DYNAMIC")).AppendLine(ResultNames(r))
            For v As Integer = 1 To Vertex.Length
                sb.AppendLine(v & " " & String.Join(" ", Displacement(r, v).Select(Function(d) d.ToString(inv))) & " " & Stress(r, v))
            Next
        Next
        Dim sFile As String = Path.Combine(sDir, sName)
        File.WriteAllText(sFile, sb.ToString)
        Return sFile
    End Function

    ''' <summary>The beam elements: start vertex, end vertex (1-based), as in the .pla.</summary>
    Public ReadOnly Beam As Integer()() = {New Integer() {3, 9}, New Integer() {9, 10}}
    Public Const BeamRadius As Double = 5

    ''' <summary>
    ''' The same structure as plfsim_SaveFile (Form1.plfsimSaveFile.vb) writes it: vertices 0..9 are the .pla's
    ''' 1..10, each beam a six-sided tube of 12 triangles with own corners (vertices 10..81).
    ''' Triangles 0..3 Platte, 4..5 Wand, 6..29 Balken; edges 0..5 Platte, 6..9 Wand.
    ''' </summary>
    Function WritePlfsim(sDir As String, Optional sName As String = "modell.plfsim", Optional bStress As Boolean = True, Optional bOneGroup As Boolean = False) As String
        Dim pts As New List(Of Double()), src As New List(Of Integer)
        For v As Integer = 1 To Vertex.Length : pts.Add(Vertex(v - 1)) : src.Add(v) : Next
        For Each b As Integer() In If(bOneGroup, {}, Beam)
            Dim p1 As Double() = Vertex(b(0) - 1), p2 As Double() = Vertex(b(1) - 1)
            Dim ring = Function(p As Double(), k As Integer) New Double() {p(0) + BeamRadius * Math.Cos(k * Math.PI / 3), p(1) + BeamRadius * Math.Sin(k * Math.PI / 3), p(2)}
            For k As Integer = 0 To 5
                ' (a_k, b_k, a_k+1), (a_k+1, b_k, b_k+1): a rings the start, b the end.
                pts.Add(ring(p1, k)) : pts.Add(ring(p2, k)) : pts.Add(ring(p1, k + 1))
                pts.Add(ring(p1, k + 1)) : pts.Add(ring(p2, k)) : pts.Add(ring(p2, k + 1))
                src.AddRange({b(0), b(1), b(0), b(0), b(1), b(1)})
            Next
        Next
        Dim tri As New List(Of Integer)({0, 1, 4, 0, 4, 3, 1, 2, 5, 1, 5, 4, 3, 4, 7, 3, 7, 6})
        For i As Integer = 10 To pts.Count - 1 : tri.Add(i) : Next
        Dim edges As Integer() = {0, 1, 1, 2, 2, 5, 5, 4, 4, 3, 3, 0, 3, 4, 4, 7, 7, 6, 6, 3}
        Dim n As Integer = pts.Count
        Using w As New BinaryWriter(File.Open(Path.Combine(sDir, sName), FileMode.Create), Encoding.UTF7)
            w.Write(If(bStress, "renlania GmbH plfsim V2013.1.1.0.1.0", "renlania GmbH plfsim V2013.1.1.0.0.0"))
            ' Counts are upper indices.
            For Each i As Integer In {3 * n - 1, tri.Count - 1, ResultNames.Length - 1, If(bOneGroup, 0, 2), ResultNames.Length * 3 * n - 1, edges.Length - 1}
                w.Write(i)
            Next
            w.Write(10.0#) : w.Write(0)                 ' amplification, orientation mode
            For Each d As Double In {0, 0, 0, 1, 100, 50, 0, 500} ' camera rotation x,y,z,w, target, distance
                w.Write(d)
            Next
            w.Write(0) : w.Write(0)                     ' zoom out perspective, ortho
            For r As Integer = 0 To ResultNames.Length - 1
                w.Write(ResultNames(r)) : w.Write(If(r = 0, -1, 0))
                w.Write(r * 3 * n) : w.Write((r + 1) * 3 * n - 3) : w.Write(MaxDisplacement(r))
            Next
            ' Name, beams, colour, first and last triangle offset, first and last edge offset.
            Dim grp As Object()() = {New Object() {"Platte", False, 200, 50, 50, 0, 9, 0, 10},
                                     New Object() {"Wand", False, 50, 200, 50, 12, 15, 12, 18},
                                     New Object() {"Balken", True, 50, 50, 200, 18, tri.Count - 3, 0, 0}}
            ' One group: "Platte" holds the plate and the wall.
            If bOneGroup Then grp = {New Object() {"Platte", False, 200, 50, 50, 0, 15, 0, 18}}
            For Each g As Object() In grp
                w.Write(CStr(g(0))) : w.Write(CStr(g(0))) : w.Write(True) : w.Write(CBool(g(1)))
                For i As Integer = 2 To 8 : w.Write(CInt(g(i))) : Next
            Next
            For Each p As Double() In pts : w.Write(CSng(p(0))) : w.Write(CSng(p(1))) : w.Write(CSng(p(2))) : Next
            ' Triangle and edge entries are float offsets: vertex index × 3.
            For Each i As Integer In tri : w.Write(3 * i) : Next
            For Each i As Integer In edges : w.Write(3 * i) : Next
            For r As Integer = 0 To ResultNames.Length - 1
                For Each v As Integer In src
                    For Each d As Double In Displacement(r, v)
                        ' Each result is scaled to its largest displacement, stored in 0..65535.
                        w.Write(CUShort(Math.Min(65535, d / MaxDisplacement(r) * 65535 / 2 + 32768)))
                    Next
                Next
            Next
            For i As Integer = 1 To 7                   ' FREQ, GXXREL … GZZRELPhase: none
                w.Write("") : w.Write(-1)
            Next
            w.Write(0)                                  ' result links
            For Each d As Double In {0, 200, 50, 0.0001, 1, 1} ' FRF axes
                w.Write(d)
            Next
            For r As Integer = 0 To If(bStress, ResultNames.Length - 1, -1)
                For Each v As Integer In src : w.Write(Stress(r, v)) : Next
            Next
        End Using
        Return Path.Combine(sDir, sName)
    End Function

    Function MaxDisplacement(r As Integer) As Double
        Return Enumerable.Range(1, Vertex.Length).Max(Function(v) Math.Sqrt(Displacement(r, v).Sum(Function(d) d * d)))
    End Function

    ''' <summary>Stress value (0..255) of vertex v (1..10) in result r.</summary>
    Function Stress(r As Integer, v As Integer) As Byte
        Return CByte(v * 20 + r * 5)
    End Function

    ''' <summary>Runs a with de-DE as the thread's culture, the culture the .pla reader is written for.</summary>
    Sub German(a As Action)
        Dim old As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            a()
        Finally
            Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    ''' <summary>Calls one of Form1's private event handlers (sender VP) the way its event does.</summary>
    Sub Raise(f As Form1, sHandler As String, e As EventArgs)
        f.GetType().GetMethod(sHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.VP, e})
    End Sub

End Module
