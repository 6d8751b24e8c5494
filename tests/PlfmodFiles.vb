Imports System.IO
Imports System.Text

''' <summary>
''' Writes small *.plfmod files in the layout of Write_plfmod / plfmod_OpenFile (src/Form1.plfmodOpenFile.vb).
''' Two parts: "A" is a square plate (nodes 1-4, four lines, two triangles), "B" a beam (nodes 5, 6,
''' one line, no triangles). The nodes are stored mixed (1, 5, 2, 6, 3, 4), not sorted by part.
''' Two results (10 Hz, 20 Hz) and four frequencies 5/10/15/20 Hz.
''' </summary>
Public Module PlfmodFiles

    Public Const Header As String = "renlania GmbH plfmod V2013.2.1.0.0.0"
    Public Const Amplification As Double = 8.0
    Public ReadOnly NodeNumber As Integer() = {1, 5, 2, 6, 3, 4}
    Public ReadOnly NodePart As String() = {"A", "B", "A", "B", "A", "A"}
    Public ReadOnly NodeXYZ As Single()() = {
        New Single() {0, 0, 0}, New Single() {0, 0, 100}, New Single() {100, 0, 0},
        New Single() {0, 0, 200}, New Single() {100, 100, 0}, New Single() {0, 100, 0}}
    Public ReadOnly Frequency As Single() = {5, 10, 15, 20}
    Public ReadOnly ResultName As String() = {"Mode 1", "Mode 2"}
    Public ReadOnly ResultFreqIndex As Integer() = {1, 3}
    Public ReadOnly ResultGain As Single() = {2.0F, 1.0F}
    Public ReadOnly ResultPhase As Single() = {0.0F, CSng(Math.PI / 2)}

    ''' <summary>Amplitude of node index m (file order), direction k (0..2), frequency f.</summary>
    Public Function Ampl(m As Integer, k As Integer, f As Integer) As Single
        Return CSng(0.5 * (m + 1) + 0.25 * k + 0.1 * f)
    End Function

    ''' <summary>Phase byte as stored (0..255 = 0..2π).</summary>
    Public Function PhaseByte(m As Integer, k As Integer, f As Integer) As Byte
        Return CByte((m * 40 + k * 20 + f * 10) Mod 256)
    End Function

    ''' <summary>Phase in radians as the reader turns the byte into.</summary>
    Public Function Phase(m As Integer, k As Integer, f As Integer) As Double
        Return PhaseByte(m, k, f) / 255.0 * 2 * Math.PI
    End Function

    Public Function Write(sFile As String, Optional bFRF As Boolean = True) As String
        Dim nF As Integer = Frequency.Length
        Using bw As New BinaryWriter(File.Open(sFile, FileMode.Create), Encoding.UTF7)
            bw.Write(Header)
            For Each s In {"Hersteller", "Typ X", "4711", "2024-03-01"}
                bw.Write(s)
            Next
            bw.Write(False)
            bw.Write(0) : bw.Write(0) : bw.Write(0)
            bw.Write(Amplification)
            bw.Write(CByte(0))
            For i = 1 To 8 : bw.Write(0.0#) : Next          ' camera: all zero = trimetric
            bw.Write(0) : bw.Write(0)
            For Each d In {0.0#, 25.0#, 5.0#, 0.001#, 1000.0#, 10.0#}   ' FRF axes
                bw.Write(d)
            Next
            ' upper bounds: parts, nodes, mapping (node numbers 0..6), lines, triangles, results, FRF
            For Each u In {1, 5, 6, 4, 1, 1, nF - 1, 6 * 3 * nF - 1, 6 * 3 * nF - 1}
                bw.Write(u)
            Next
            bw.Write("A") : bw.Write("Platte") : bw.Write("Plate")
            bw.Write(CByte(200)) : bw.Write(CByte(0)) : bw.Write(CByte(0)) : bw.Write(True)
            bw.Write("B") : bw.Write("Balken") : bw.Write("Beam")
            bw.Write(CByte(0)) : bw.Write(CByte(0)) : bw.Write(CByte(200)) : bw.Write(True)
            For m = 0 To 5
                bw.Write(NodeNumber(m)) : bw.Write(NodePart(m))
                bw.Write(NodeXYZ(m)(0)) : bw.Write(NodeXYZ(m)(1)) : bw.Write(NodeXYZ(m)(2))
            Next
            bw.Write(-1)
            For n = 1 To 6
                bw.Write(Array.IndexOf(NodeNumber, n))
            Next
            For Each l In {({"A", 1, 2}), ({"A", 2, 3}), ({"A", 3, 4}), ({"A", 4, 1}), ({"B", 5, 6})}
                bw.Write(CStr(l(0))) : bw.Write(CInt(l(1))) : bw.Write(CInt(l(2)))
            Next
            For Each t In {({1, 2, 3, 1}), ({1, 3, 4, 2})}
                bw.Write("A")
                For Each v In t : bw.Write(v) : Next
            Next
            For r = 0 To 1
                bw.Write(ResultName(r)) : bw.Write(Frequency(ResultFreqIndex(r))) : bw.Write(ResultFreqIndex(r))
                bw.Write(ResultGain(r)) : bw.Write(ResultPhase(r))
                bw.Write(r = 0) : bw.Write(r = 1) : bw.Write(False)
            Next
            If bFRF Then
                For Each f In Frequency : bw.Write(f) : Next
                For m = 0 To 5 : For k = 0 To 2 : For f = 0 To nF - 1
                            bw.Write(Ampl(m, k, f))
                        Next : Next : Next
                For m = 0 To 5 : For k = 0 To 2 : For f = 0 To nF - 1
                            bw.Write(PhaseByte(m, k, f))
                        Next : Next : Next
            End If
        End Using
        Return sFile
    End Function

    ''' <summary>
    ''' The same two parts, nodes, lines and triangles as a *.plftda file (layout of plftda_OpenFile,
    ''' src/Form1.plftdaOpenFile.vb): measuring points at nodes 2 (part A) and 6 (part B), two time steps, no
    ''' displacement group, all recorded displacements zero.
    ''' </summary>
    Public Function WritePlftda(sFile As String) As String
        Using bw As New BinaryWriter(File.Open(sFile, FileMode.Create), Encoding.UTF7)
            bw.Write("renlania GmbH plftda V2013.4.1.0.0.0")
            For Each s In {"Hersteller", "Typ X", "4711", "2024-03-01"}
                bw.Write(s)
            Next
            bw.Write(False) : bw.Write(0) : bw.Write(0) : bw.Write(0)
            bw.Write(Amplification) : bw.Write(CByte(0))
            For i = 1 To 8 : bw.Write(0.0#) : Next
            For Each u In {0, 0, 1, 5, 6, 4, 1}
                bw.Write(u)
            Next
            bw.Write("A") : bw.Write("Platte") : bw.Write("Plate")
            bw.Write(CByte(200)) : bw.Write(CByte(0)) : bw.Write(CByte(0)) : bw.Write(True)
            bw.Write("B") : bw.Write("Balken") : bw.Write("Beam")
            bw.Write(CByte(0)) : bw.Write(CByte(0)) : bw.Write(CByte(200)) : bw.Write(True)
            For m = 0 To 5
                bw.Write(NodeNumber(m)) : bw.Write(NodePart(m))
                bw.Write(NodeXYZ(m)(0) / 10) : bw.Write(NodeXYZ(m)(1) / 10) : bw.Write(NodeXYZ(m)(2) / 10)
            Next
            bw.Write(0)
            For n = 1 To 6
                bw.Write(Array.IndexOf(NodeNumber, n))
            Next
            For Each l In {({"A", 1, 2}), ({"A", 2, 3}), ({"A", 3, 4}), ({"A", 4, 1}), ({"B", 5, 6})}
                bw.Write(CStr(l(0))) : bw.Write(CInt(l(1))) : bw.Write(CInt(l(2)))
            Next
            For Each t In {({1, 2, 3, 0}), ({1, 3, 4, 0})}
                bw.Write("A")
                For Each v In t : bw.Write(v) : Next
            Next
            bw.Write(2) : bw.Write(2) : bw.Write(2) : bw.Write(6) : bw.Write(2)
            For i = 1 To 6 : bw.Write(0.01#) : Next
            bw.Write(CByte(0))
            bw.Write(0.0F) : bw.Write(0.001F)
            For i = 1 To 2 * 3 * 2 : bw.Write(CUShort(32768)) : Next
        End Using
        Return sFile
    End Function

End Module
