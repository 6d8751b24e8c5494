Imports System.IO

''' <summary>
''' Writes small *.plfsrf files in the layout plfsrf_OpenFile (src/Form1.plfsrfOpenFile.vb) reads: identifier,
''' 18 header doubles, edge types, workpiece type, 20 matrices, grid sizes, z range, axes, nominal
''' radii, Int16 heights (x-major) and, for animations, the tool and the frames. With a storage
''' exponent of 1 a stored height h is read as h + 32768.
''' </summary>
Public Module PlfsrfFiles

    Public Const DeformationFactor As Double = 5
    Public Const MinZ As Double = -20, MaxZ As Double = 10
    Public Const Drehzahl As Double = 3000, Zustellung As Double = -0.5, Vorschub As Double = 0.2

    ''' <summary>Face milling: X 0..70 (8 values), Y 0..30 (4 values), height at (i, j) = 1000 * (4i + j).
    ''' The counts are multiples of 4, so the file also opens at 1/2 and 1/4 resolution.</summary>
    Public ReadOnly MillX As Single() = {0, 10, 20, 30, 40, 50, 60, 70}
    Public ReadOnly MillY As Single() = {0, 10, 20, 30}

    Public Function MillHeight(i As Integer, j As Integer) As Integer
        Return 1000 * (i * MillY.Length + j)
    End Function

    ''' <summary>Outer turning: X 0..30 (4 axial positions), 12 angles 30° apart, radius 20.</summary>
    Public ReadOnly TurnX As Single() = {0, 10, 20, 30}
    Public Const TurnAngles As Integer = 12
    Public Const TurnRadius As Single = 20
    Public Const Frames As Integer = 3

    ''' <summary>Height that frame f cuts into row f + 1 (at x = 10 (f + 1)).</summary>
    Public Function Cut(f As Integer) As Integer
        Return 10000 * (f + 1)
    End Function

    ''' <summary>
    ''' Forces of frame f: tool force (1 + f, 2 + f, 3 + f) and moment (0.5, 0.6, 0.7) + f, then the
    ''' edge point (0, 20, 0) and the end points of its three force components (0.1 f, 0, 0),
    ''' (0, 2, 0) and (0, 0, 3). In frame 0 the first component is zero.
    ''' </summary>
    Public Function Forces(f As Integer) As Single()
        Return New Single() {1 + f, 2 + f, 3 + f, 0.5F + f, 0.6F + f, 0.7F + f,
                             0, TurnRadius, 0, 0.1F * f, TurnRadius, 0, 0, TurnRadius + 2, 0, 0, TurnRadius, 3}
    End Function

    ''' <summary>Facing: radii 10..40 (4 values), 12 angles, height at (i, j) = 1000 * (12i + j).</summary>
    Public ReadOnly FaceR As Single() = {10, 20, 30, 40}

    Public Function FaceHeight(i As Integer, j As Integer) As Integer
        Return 1000 * (i * TurnAngles + j)
    End Function

    Public Function Angles() As Single()
        Dim a(TurnAngles - 1) As Single
        For j = 0 To TurnAngles - 1
            a(j) = CSng(j * 2 * Math.PI / TurnAngles)
        Next
        Return a
    End Function

    ''' <summary>Static face milling; with bForces the same grid animated with forces (frames as in WriteTurning).</summary>
    Public Sub WriteMilling(sFile As String, Optional bForces As Boolean = False)
        Using bw As New BinaryWriter(File.Create(sFile))
            WriteSurface(bw, "renlania GmbH plfsrf V2013.3.1.1.1." & If(bForces, "2", "0"), MillX, MillY, New Single(MillX.Length - 1) {}, AddressOf MillHeight, Nothing)
            If bForces Then WriteFrames(bw, MillY.Length)
        End Using
    End Sub

    Public Sub WriteFacing(sFile As String, Optional bForces As Boolean = False)
        Using bw As New BinaryWriter(File.Create(sFile))
            WriteSurface(bw, "renlania GmbH plfsrf V2013.3.1.2.1." & If(bForces, "2", "0"), FaceR, Angles(), New Single(FaceR.Length - 1) {}, AddressOf FaceHeight, Nothing)
            If bForces Then WriteFrames(bw, TurnAngles, 1000)
        End Using
    End Sub

    ''' <summary>
    ''' Outer turning with forces and two FRF rows (10 Hz: GXX 1, GYY 0.5, GZZ 0.2; 20 Hz twice that). The stored grid is
    ''' the state after the last frame: rows 1 to 3 cut.
    ''' </summary>
    Public Sub WriteTurning(sFile As String)
        Using bw As New BinaryWriter(File.Create(sFile))
            Dim zSoll(TurnX.Length - 1) As Single
            For i = 0 To zSoll.Length - 1
                zSoll(i) = TurnRadius
            Next
            WriteSurface(bw, "renlania GmbH plfsrf V2013.3.1.2.2.2", TurnX, Angles(), zSoll, Function(i, j) If(i >= 1, Cut(i - 1), 0),
                         {10.0, 1, 0.5, 0.2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 20.0, 2, 1, 0.4, 0, 0, 0, 0, 0, 0, 0, 0, 0})
            WriteFrames(bw, TurnAngles)
        End Using
    End Sub

    ''' <summary>
    ''' Three frames 0.1 s apart. The tool has one edge of three points. In frame f the nominal tool
    ''' sits at x = 10 (f + 1), the actual one 0.002 lower in y, and the frame cuts row f + 1 with
    ''' one run of nY heights (x, -1, y, -nY advances the first index), rising by iSlope from one angle to the next.
    ''' </summary>
    Private Sub WriteFrames(bw As BinaryWriter, nY As Integer, Optional iSlope As Integer = 0)
        bw.Write(Frames)
        bw.Write(CShort(1))
        bw.Write(CShort(3))
        For Each p In {New Single() {0, TurnRadius, 0}, New Single() {2, TurnRadius + 2, 0}, New Single() {-2, TurnRadius + 2, 0}}
            bw.Write(p(0)) : bw.Write(p(1)) : bw.Write(p(2))
        Next
        For f = 0 To Frames - 1
            bw.Write(CSng(0.1 * f))
            For m = 0 To 1
                bw.Write(1.0F) : bw.Write(0.0F) : bw.Write(0.0F)
                bw.Write(0.0F) : bw.Write(1.0F) : bw.Write(0.0F)
                bw.Write(0.0F) : bw.Write(0.0F) : bw.Write(1.0F)
            Next
            bw.Write(10.0F * (f + 1)) : bw.Write(0.0F) : bw.Write(0.0F)
            bw.Write(10.0F * (f + 1)) : bw.Write(-0.002F) : bw.Write(0.0F)
            For Each v In Forces(f)
                bw.Write(v)
            Next
            bw.Write(4 + nY)
            bw.Write(CShort(0)) : bw.Write(CShort(-1)) : bw.Write(CShort(f + 1)) : bw.Write(CShort(-nY))
            For j = 0 To nY - 1
                bw.Write(CShort(Cut(f) + iSlope * j - 32768))
            Next
        Next
    End Sub

    ''' <summary>Everything up to the end of the height grid; frf holds FRF rows of 13 values (frequency and 12 parts) for matrix 12.</summary>
    Private Sub WriteSurface(bw As BinaryWriter, sKennung As String, x As Single(), y As Single(), zSoll As Single(),
                             height As Func(Of Integer, Integer, Integer), frf As Double())
        bw.Write(sKennung)
        bw.Write(18)
        For Each d In {DeformationFactor, 1.0, 0.0, 50.0, 10.0, 0.1, 10.0, 1.0}
            bw.Write(d)
        Next
        For n = 1 To 10
            bw.Write(0.0)
        Next
        bw.Write(CByte(1)) : bw.Write("Schneide")
        bw.Write("Werkstueck")
        For m = 1 To 20
            Dim v As Double() = {}
            Dim dims As Short() = {0, 0, 0}
            If m = 3 Then v = {Drehzahl, Zustellung, Vorschub} : dims = {1, 1, 3}
            If m = 4 Then v = {0, 0, 0, 0, 0, 0, 0, 100, 10} : dims = {1, 1, 9}
            If m = 12 AndAlso frf IsNot Nothing Then v = frf : dims = {13, CShort(frf.Length \ 13), 1}
            For Each d In dims
                bw.Write(d)
            Next
            For Each d In v
                bw.Write(d)
            Next
        Next
        bw.Write(x.Length - 1) : bw.Write(y.Length - 1) : bw.Write(x.Length * y.Length - 1)
        bw.Write(MinZ) : bw.Write(MaxZ) : bw.Write(1.0)
        For Each a In {x, y, zSoll}
            For Each s In a
                bw.Write(s)
            Next
        Next
        For i = 0 To x.Length - 1
            For j = 0 To y.Length - 1
                bw.Write(CShort(height(i, j) - 32768))
            Next
        Next
    End Sub

    ''' <summary>Raises a mouse event of a control (left button unless given), as the user's mouse does.</summary>
    Public Sub Mouse(c As Control, sEvent As String, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left)
        c.GetType().GetMethod(sEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

End Module
