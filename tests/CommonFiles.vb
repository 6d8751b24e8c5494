Imports System.Text

''' <summary>
''' Writes a small *.plfsim file in the layout plfsim_OpenFile (src/Form1.plfsimOpenFile.vb) reads: a square plate
''' 100 x 100 of 4 vertices and 2 triangles in one part, its 4 outline edges, two results ("Mode 1",
''' "Mode 2") and FRF curves X/Y/Z over 11 frequencies 0..200 Hz with two result links:
''' "Mode 1" at 60 Hz in X and "Mode 2" at 140 Hz in Y.
''' </summary>
Public Module CommonFiles

    Public ReadOnly Freq As Single() = {0, 20, 40, 60, 80, 100, 120, 140, 160, 180, 200}

    ''' <summary>FRF value of direction d (0 = X, 1 = Y, 2 = Z) at sample i: a peak of 1 at 60 Hz (X), 2 at 140 Hz (Y).</summary>
    Public Function Frf(d As Integer, i As Integer) As Single
        If d = 0 AndAlso i = 3 Then Return 1.0F
        If d = 1 AndAlso i = 7 Then Return 2.0F
        Return 0.01F * (d + 1)
    End Function

    Public Function WritePlfsim(sDir As String) As String
        Dim sFile As String = Path.Combine(sDir, "plate.plfsim")
        Dim v As Single() = {0, 0, 0, 100, 0, 0, 100, 100, 0, 0, 100, 0}
        Dim t As Integer() = {0, 3, 6, 6, 9, 0}
        Dim ed As Integer() = {0, 3, 3, 6, 6, 9, 0, 9}
        Using w As New BinaryWriter(File.Open(sFile, FileMode.Create), Encoding.UTF7)
            w.Write("renlania GmbH plfsim V2013.1.1.0.0.0")
            w.Write(v.Length - 1) : w.Write(t.Length - 1) : w.Write(1) : w.Write(0)
            w.Write(2 * v.Length - 1) : w.Write(ed.Length - 1)
            w.Write(10.0R)                                   ' amplification
            w.Write(0)                                       ' orientation mode
            For Each d As Double In {0, 0, 0, 1, 50, 50, 0, 200} : w.Write(d) : Next
            w.Write(0) : w.Write(0)                          ' zoom out
            For r As Integer = 0 To 1
                w.Write("Mode " & (r + 1)) : w.Write(0) : w.Write(r * 12) : w.Write(r * 12 + 9) : w.Write(1.0R)
            Next
            w.Write("Platte") : w.Write("Plate") : w.Write(True) : w.Write(False)
            w.Write(0) : w.Write(128) : w.Write(255) : w.Write(0) : w.Write(3) : w.Write(0) : w.Write(6)
            For Each x As Single In v : w.Write(x) : Next
            For Each x As Integer In t : w.Write(x) : Next
            For Each x As Integer In ed : w.Write(x) : Next
            For i As Integer = 0 To 2 * v.Length - 1
                w.Write(CUShort(If(i Mod 3 = 2, 40000, 32768)))
            Next
            w.Write("Frequenz") : w.Write(Freq.Length - 1)
            For Each x As Single In Freq : w.Write(x) : Next
            For d As Integer = 0 To 2
                w.Write("G" & "XYZ"(d) & "REL") : w.Write(Freq.Length - 1)
                For i As Integer = 0 To Freq.Length - 1 : w.Write(Frf(d, i)) : Next
                w.Write("") : w.Write(-1)                    ' no phase
            Next
            w.Write(2)
            w.Write("Mode 1") : w.Write(60.0R) : w.Write(True) : w.Write(False) : w.Write(False)
            w.Write("Mode 2") : w.Write(140.0R) : w.Write(False) : w.Write(True) : w.Write(False)
            For Each d As Double In {0, 200, 20, 0.001, 10, 1} : w.Write(d) : Next
        End Using
        Return sFile
    End Function

    ''' <summary>
    ''' Answers the next file dialog as a user does: types sFile into its name box and presses
    ''' Open/Save. Any modal window still open after 5 s is closed, so no test can hang on one.
    ''' </summary>
    Public Sub AnswerFileDialog(sFile As String)
        Dim t As New Timer With {.Interval = 100}
        Dim n As Integer = 0
        AddHandler t.Tick,
            Sub()
                n += 1
                For Each f As Form In Application.OpenForms
                    If Not f.Modal Then Continue For
                    Dim cb As ComboBox = Find(Of ComboBox)(f, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    Dim bt As Button = Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save")
                    If cb IsNot Nothing AndAlso bt IsNot Nothing Then
                        t.Stop() : cb.Text = sFile : bt.PerformClick() : Return
                    End If
                    If n > 50 Then f.Close()
                Next
                If n > 50 Then t.Stop()
            End Sub
        t.Start()
    End Sub

    Private Function Find(Of T As Control)(c As Control, ok As Func(Of T, Boolean)) As T
        For Each x As Control In c.Controls
            If TypeOf x Is T AndAlso ok(DirectCast(x, T)) Then Return DirectCast(x, T)
            Dim y As T = Find(Of T)(x, ok)
            If y IsNot Nothing Then Return y
        Next
        Return Nothing
    End Function

End Module
