Imports System.IO
Imports System.Text

''' <summary>
''' Writes a small *.plftmp file in the layout plftemp_OpenFile (src/Form1.plftmpOpenFile.vb) reads: a binary STL
''' box 100 x 50 x 20, three sensors of which the third is not used, two channels (one per used
''' sensor) and 21 time points 15 s apart (0 to 300 s).
''' </summary>
Public Module PlftmpFile

    Public Const Header As String = "synoBex plftmp V2025.1.1.0.0.0"
    Public ReadOnly StartTime As New DateTime(2024, 3, 1, 8, 0, 0)
    Public Const NumberOfTimePoints As Integer = 21
    Public Const TimeStepSeconds As Double = 15.0
    Public Const EndTimeSeconds As Double = 300.0
    Public Const NumberOfChannels As Integer = 2

    ''' <summary>Sensor positions on the top face of the box; sensor 3 has bUse = False.</summary>
    Public ReadOnly SensorX As Double() = {10.0, 90.0, 50.0}
    Public ReadOnly SensorY As Double() = {10.0, 40.0, 25.0}
    Public ReadOnly SensorZ As Double() = {20.0, 20.0, 0.0}
    Public ReadOnly SensorUse As Boolean() = {True, True, False}

    ''' <summary>
    ''' Reading of channel iChannel (1 or 2) at time point iTime (0 to 20): channel 1 rises from 20 to
    ''' 40 °C, channel 2 falls from 60 to 30 °C. So the whole file spans 20 to 60 °C.
    ''' </summary>
    Public Function Temperature(iChannel As Integer, iTime As Integer) As Single
        If iChannel = 1 Then
            Return CSng(20.0 + iTime)
        Else
            Return CSng(60.0 - 1.5 * iTime)
        End If
    End Function

    ''' <summary>The 12 triangles of the box as a binary STL file (84 + 12 * 50 bytes).</summary>
    Public Function BoxStl() As Byte()
        Dim p As Single()() = {
            New Single() {0, 0, 0}, New Single() {100, 0, 0}, New Single() {100, 50, 0}, New Single() {0, 50, 0},
            New Single() {0, 0, 20}, New Single() {100, 0, 20}, New Single() {100, 50, 20}, New Single() {0, 50, 20}}
        ' Two triangles per face, counter-clockwise seen from outside.
        Dim faces As Integer()() = {
            New Integer() {0, 2, 1}, New Integer() {0, 3, 2},
            New Integer() {4, 5, 6}, New Integer() {4, 6, 7},
            New Integer() {0, 1, 5}, New Integer() {0, 5, 4},
            New Integer() {1, 2, 6}, New Integer() {1, 6, 5},
            New Integer() {2, 3, 7}, New Integer() {2, 7, 6},
            New Integer() {3, 0, 4}, New Integer() {3, 4, 7}}
        Using ms As New MemoryStream
            Using bw As New BinaryWriter(ms)
                bw.Write(New Byte(79) {})
                bw.Write(CUInt(faces.Length))
                For Each f As Integer() In faces
                    ' Normal left zero; readers compute it from the vertices.
                    bw.Write(0.0F) : bw.Write(0.0F) : bw.Write(0.0F)
                    For Each v As Integer In f
                        bw.Write(p(v)(0)) : bw.Write(p(v)(1)) : bw.Write(p(v)(2))
                    Next
                    bw.Write(CUShort(0))
                Next
            End Using
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>Writes the test file to sPath (overwriting it).</summary>
    Public Sub Write(sPath As String)
        Dim stl As Byte() = BoxStl()
        Using bw As New BinaryWriter(File.Open(sPath, FileMode.Create), Encoding.UTF7)
            bw.Write(Header)
            bw.Write(StartTime.Ticks)
            bw.Write(stl.Length)                 ' STL byte count
            bw.Write(SensorX.Length)             ' sensor count
            bw.Write(NumberOfChannels)           ' channel count
            bw.Write(NumberOfTimePoints)         ' time point count
            bw.Write(stl)
            For i As Integer = 0 To SensorX.Length - 1
                bw.Write(SensorUse(i))           ' bUse
                bw.Write(i + 1)                  ' iNumber
                bw.Write("PT100-" & (i + 1).ToString)   ' sUID
                bw.Write(1)                      ' iSensorType: PTC_3Wire
                bw.Write(SensorX(i))
                bw.Write(SensorY(i))
                bw.Write(SensorZ(i))
            Next
            For t As Integer = 0 To NumberOfTimePoints - 1
                bw.Write(t * TimeStepSeconds)
            Next
            For k As Integer = 1 To NumberOfChannels
                For t As Integer = 0 To NumberOfTimePoints - 1
                    bw.Write(Temperature(k, t))
                Next
            Next
        End Using
    End Sub

End Module
