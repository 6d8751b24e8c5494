' Loads a binary surface file into the form's shared plfsrf_ and plfall_ state, then prepares the
' viewport, menus and descriptions for it. plfsrf_OpenFile checks the header string, then reads
' the stream strictly in file order: header doubles, twenty parameter matrices (which yield the
' cutting data and optional frequency-response curves), grid coordinates, the quantised height
' grid and, for animated files, tool geometry and per-frame records. plfsrf_istep decides whether
' every, every second or every fourth grid sample is kept, and bFlattenedSurface switches to a
' transposed layout that is unrolled into a flat surface. plfsrf_CheckCount compares each length
' prefix with the bytes still left before an array is sized from it. After the stream closes, the
' color scale and vertex buffers are built through plfsrf_CreateVBO, and the toolbars, views and
' menu visibility are set.
Imports System.IO
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry

Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime
Imports System.Management
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************


    Public Function plfsrf_OpenFile(ByVal sFile As String,
                                    ByVal bFlattenedSurface As Boolean) As Boolean

        ' A missing file returns True at once, before the viewport or any shared state is touched.
        ' The header-error path, the exception path and the successful end also return True; the
        ' only False return comes from a failed plfsrf_CreateVBO call.
        If Not File.Exists(sFile) Then Return True

        Dim bError As Boolean
        ' Kept so that the window title and plfall_FileName at the end use the path exactly as it
        ' was passed in.
        Dim sTempfile As String = sFile

        VP.AccurateTransparency = False

        ' The viewport is emptied and Reset_All runs before anything is read, so no earlier model
        ' stays loaded, whichever way this load ends.
        VP.Clear()

        Reset_All()

        ' Progress display is forced on, so every plfall_bShowProgress branch below runs; only the
        ' successful path at the end switches it off again.
        plfall_bShowProgress = True

        plfsrf_bFlattenSurface = bFlattenedSurface

        ' Marks a load in progress; it is cleared just before plfall_StandardView near the end.
        plfsrf_isloading = True

        ' Starts as None, so only a recognised header below assigns a process type.
        plfsrf_Verfahren = eplfsrfVerfahren.None

        '****************************************************************************************
        'Datei einlesen....
        '****************************************************************************************

        Dim sT As Single
        ' Holds each matrix value as it is read; despite its name it is a Double.
        Dim ftempstring As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim anzahl_values As Integer
        Dim anzahl_i As Int32
        Dim anzahl_j As Int32
        Dim anzahl_k As Int32
        Dim d1 As Double
        ' Receives the process named by the header before the flattened override replaces
        ' plfsrf_Verfahren.
        Dim eVerfahrenTemp As eplfsrfVerfahren

        Try

            'Datei wird im Binary-Stream geöffnet....
            Dim ffile As New BinaryReader(File.Open(sFile, FileMode.Open, FileAccess.Read))

            ' The reader is disposed when the block exits, including through the early Return on a
            ' bad header and through exceptions.
            Using (ffile)

                'Dateikennung auslesen...
                plfall_Dateikennung = Trim(ffile.ReadString)

                'Prüfung, ob eine plfsrf-Datei vorliegt...
                If (plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.1.1.0" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.1.1.1" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.1.1.2" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.2.0" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.2.1" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.2.2" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.3.0" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.3.1" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.3.2" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.1.0" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.1.1" Or
                   plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.1.2") Then


                    ' The accepted headers form four groups of three, and the group alone decides
                    ' plfsrf_Verfahren; the three variants inside a group differ only in their
                    ' last character.
                    If (plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.1.1.0" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.1.1.1" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.1.1.2") Then plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen

                    If (plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.2.0" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.2.1" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.2.2") Then plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen

                    If (plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.3.0" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.3.1" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.3.2") Then plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen

                    If (plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.1.0" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.1.1" Or
                        plfall_Dateikennung = "renlania GmbH plfsrf V2013.3.1.2.1.2") Then plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen

                    ' The header's last character carries the content flags: '0' means a static
                    ' surface, '1' adds animation frames, and '2' adds animation frames plus
                    ' per-frame force data. Example: a header ending in '2' sets both
                    ' plfsrf_isAnimation and plfsrf_isForces.
                    If (Strings.Right(plfall_Dateikennung, 1) = "1") Or
                        (Strings.Right(plfall_Dateikennung, 1) = "2") Then
                        plfsrf_isAnimation = True
                    Else
                        plfsrf_isAnimation = False
                    End If

                    plfsrf_isForces = False
                    If Strings.Right(plfall_Dateikennung, 1) = "2" Then
                        plfsrf_isForces = True
                    End If

                Else

                    ' Unrecognised header: the user is told in German or English and the method
                    ' returns True without reading further.
                    Dim messagetext As String

                    If plfall_iLanguage = eLanguage.Deutsch Then
                        messagetext = sFile & vbNewLine & "ist keine gültige *.plfsrf-Datei"
                    Else
                        messagetext = sFile & vbNewLine & "is not a valid *.plfsrf-file"
                    End If

                    MsgBox(messagetext, MsgBoxStyle.Exclamation, Me.synoBex)

                    bError = True

                    Return bError

                End If

                ' The process from the header is saved before the flattened override, because the
                ' radius choice and the Z inversion below still depend on whether the file was
                ' Innendrehen.
                eVerfahrenTemp = plfsrf_Verfahren

                ' A flattened view is always handled as a plain Planfraesen surface without
                ' animation or forces, so any frame data in the file is never read.
                If bFlattenedSurface Then
                    plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen
                    plfsrf_isAnimation = False
                    plfsrf_isForces = False
                End If


                ' Progress runs in fixed stages: 5 after the matrices, 10 after scaling, 15 after
                ' the coordinates, 15 to 50 while heights are read, 50 to 80 while frames are
                ' read, and 100 at the very end.
                If plfall_bShowProgress Then
                    plfall_Progressbar.Value = 0
                    plfall_Progressbar.Visible = True
                    VP.Invalidate()
                    Refresh()
                Else
                    plfall_Progressbar.Visible = False
                End If

                ' The number of header doubles also selects the layout: 2, 8 and 18 are known
                ' layouts, and any other count is skipped value by value so that the stream stays
                ' aligned.
                plfsrf_HeaderDoublesCount = ffile.ReadInt32

                Select Case plfsrf_HeaderDoublesCount
                    Case 2
                        ' Only the 2-value layout calls ButtonPressed_NextRes, and it does so
                        ' right after the color exponent is read.
                        For i = 1 To plfsrf_HeaderDoublesCount
                            Select Case i
                                Case 1
                                    plfsrf_iDeformationFactor = ffile.ReadDouble
                                Case 2
                                    plfsrf_ColorExponent = ffile.ReadDouble
                                    ButtonPressed_NextRes()
                            End Select
                        Next
                    Case 8
                        ' The 8-value layout adds the limits and intervals of the
                        ' frequency-response chart axes.
                        For i = 1 To plfsrf_HeaderDoublesCount
                            Select Case i
                                Case 1
                                    plfsrf_iDeformationFactor = ffile.ReadDouble
                                Case 2
                                    plfsrf_ColorExponent = ffile.ReadDouble
                                Case 3
                                    plfall_FRF_XAxis_min = ffile.ReadDouble
                                Case 4
                                    plfall_FRF_XAxis_max = ffile.ReadDouble
                                Case 5
                                    plfall_FRF_XAxis_Interval = ffile.ReadDouble
                                Case 6
                                    plfall_FRF_YAxis_min = ffile.ReadDouble
                                Case 7
                                    plfall_FRF_YAxis_max = ffile.ReadDouble
                                Case 8
                                    plfall_FRF_YAxis_Interval = ffile.ReadDouble
                            End Select
                        Next
                    Case 18
                        ' The 18-value layout extends the 8-value one with the stored standard
                        ' view: camera rotation X, Y, Z, W, the target point, the distance and two
                        ' zoom-out factors.
                        For i = 1 To plfsrf_HeaderDoublesCount
                            Select Case i
                                Case 1
                                    plfsrf_iDeformationFactor = ffile.ReadDouble
                                Case 2
                                    plfsrf_ColorExponent = ffile.ReadDouble
                                Case 3
                                    plfall_FRF_XAxis_min = ffile.ReadDouble
                                Case 4
                                    plfall_FRF_XAxis_max = ffile.ReadDouble
                                Case 5
                                    plfall_FRF_XAxis_Interval = ffile.ReadDouble
                                Case 6
                                    plfall_FRF_YAxis_min = ffile.ReadDouble
                                Case 7
                                    plfall_FRF_YAxis_max = ffile.ReadDouble
                                Case 8
                                    plfall_FRF_YAxis_Interval = ffile.ReadDouble

                                Case 9
                                    plfall_StandardView_CameraRotationX = ffile.ReadDouble
                                Case 10
                                    plfall_StandardView_CameraRotationY = ffile.ReadDouble
                                Case 11
                                    plfall_StandardView_CameraRotationZ = ffile.ReadDouble
                                Case 12
                                    plfall_StandardView_CameraRotationW = ffile.ReadDouble
                                Case 13
                                    plfall_StandardView_CameraTargetX = ffile.ReadDouble
                                Case 14
                                    plfall_StandardView_CameraTargetY = ffile.ReadDouble
                                Case 15
                                    plfall_StandardView_CameraTargetZ = ffile.ReadDouble
                                Case 16
                                    plfall_StandardView_CameraDistance = ffile.ReadDouble
                                Case 17
                                    plfall_StandardView_ZoomOut_Perspective = ffile.ReadDouble
                                Case 18
                                    plfall_StandardView_ZoomOut_Ortho = ffile.ReadDouble
                            End Select
                        Next
                    Case Else
                        ' Unknown layouts: each double is read into a Single only to move the
                        ' stream forward by 8 bytes.
                        For i = 1 To plfsrf_HeaderDoublesCount
                            sT = ffile.ReadDouble
                        Next
                End Select

                ' The axis values become the defaults. For layouts without axis data, the defaults
                ' take whatever values these fields held before, for example after Reset_All.
                plfall_FRF_XAxis_min_default = plfall_FRF_XAxis_min
                plfall_FRF_XAxis_max_default = plfall_FRF_XAxis_max
                plfall_FRF_XAxis_Interval_default = plfall_FRF_XAxis_Interval
                plfall_FRF_YAxis_min_default = plfall_FRF_YAxis_min
                plfall_FRF_YAxis_max_default = plfall_FRF_YAxis_max
                plfall_FRF_YAxis_Interval_default = plfall_FRF_YAxis_Interval

                ' A single byte gives the number of cutting-type strings, so there are 0 to 255 of
                ' them. The list is cleared first so that entries from an earlier file do not
                ' remain.
                anzahl_values = ffile.ReadByte
                plfsrf_Schneidentyp.Clear()

                For i = 1 To anzahl_values
                    plfsrf_Schneidentyp.Add(ffile.ReadString)
                Next

                plfsrf_Werkstuecktyp = ffile.ReadString

                ' All twenty matrices are flattened into one list in file order, each as its three
                ' dimensions followed by i*j*k values. A reader of plfsrf_Matrizen must therefore
                ' walk it block by block using the stored dimensions.
                plfsrf_Matrizen.Clear()
                Dim plfsrf_HT As New List(Of Double)()

                ' Zero marks "not found", so that defaults can be applied once the matrices are
                ' read.
                plfsrf_Kraftskalierung = 0
                plfsrf_Momentskalierung = 0

                ' Exactly twenty blocks are expected, and each starts with three Int16 dimensions.
                ' Example: dimensions 13, 50 and 1 mean that 650 doubles follow.
                For i_matrix = 1 To 20
                    i = ffile.ReadInt16
                    j = ffile.ReadInt16
                    k = ffile.ReadInt16

                    anzahl_values = i * j * k

                    plfsrf_Matrizen.Add(i)
                    plfsrf_Matrizen.Add(j)
                    plfsrf_Matrizen.Add(k)

                    ' The dimensions are appended before the values, so each block in
                    ' plfsrf_Matrizen reads as i, j, k, then i*j*k numbers.
                    For p_matrix = 1 To anzahl_values
                        ftempstring = ffile.ReadDouble
                        plfsrf_Matrizen.Add(ftempstring)

                        ' The first three values of block 3 are speed, depth of cut and feed,
                        ' which later appear in the file description.
                        If i_matrix = 3 Then
                            If p_matrix = 1 Then plfsrf_Drehzahl = ftempstring
                            If p_matrix = 2 Then plfsrf_Zustellung = ftempstring
                            If p_matrix = 3 Then plfsrf_Vorschub = ftempstring
                        End If

                        ' Values 8 and 9 of block 4 hold the force and moment scaling factors; if
                        ' they are absent or zero, defaults apply further down.
                        If i_matrix = 4 Then
                            If p_matrix = 8 Then plfsrf_Kraftskalierung = ftempstring
                            If p_matrix = 9 Then plfsrf_Momentskalierung = ftempstring
                        End If


                        ' Block 12 is collected as frequency-response data only when its first
                        ' dimension is 13, matching the 13 values per frequency row used below. i
                        ' still holds that dimension here because the inner loop counts with
                        ' p_matrix.
                        If (i_matrix = 12) And (i = 13) Then
                            plfsrf_HT.Add(ftempstring)
                        End If
                    Next
                Next

                If plfall_bShowProgress Then
                    plfall_Progressbar.Value = 5
                    VP.Invalidate()
                    Refresh()
                End If

                ' The frequency-response arrays are built only when a whole number of 13-value
                ' rows was collected; otherwise plfsrf_hasFRF is not set here.
                If (plfsrf_HT.Count > 0) And (plfsrf_HT.Count Mod 13) = 0 Then


                    plfsrf_hasFRF = True

                    ' Upper bound for the ReDims below: 650 collected values give 50 rows, so
                    ' WertCount is 49 and every array spans 0..49.
                    Dim WertCount As Integer = (plfsrf_HT.Count \ 13) - 1

                    plfall_arrFREQ_Name = "Frequenz"
                    plfall_arrGXXREL_Name = "GXX,REL"
                    plfall_arrGYYREL_Name = "GYY,REL"
                    plfall_arrGZZREL_Name = "GZZ,REL"



                    ReDim plfall_arrFREQ(WertCount)
                    ReDim plfall_arrGXXREL(WertCount)
                    ReDim plfall_arrGXXRELPhase(WertCount)
                    ReDim plfall_arrGYYREL(WertCount)
                    ReDim plfall_arrGYYRELPhase(WertCount)
                    ReDim plfall_arrGZZREL(WertCount)
                    ReDim plfall_arrGZZRELPhase(WertCount)

                    For w = 0 To WertCount

                        ' Column 0 of each 13-value row is the frequency; it is narrowed to Single
                        ' like all the curve values.
                        plfall_arrFREQ(w) = CSng(plfsrf_HT(w * 13 + 0))


                        ' Each direction combines two pairs of columns. For X, columns 1 and 4 are
                        ' summed into resX and columns 7 and 10 into resY, and the vector is
                        ' stored as its length and its Atan2 angle in radians. Example: resX 3 and
                        ' resY 4 give a length of 5 and an angle of about 0.927.
                        Dim resX As Double = plfsrf_HT(w * 13 + 1) + plfsrf_HT(w * 13 + 4)
                        Dim resY As Double = plfsrf_HT(w * 13 + 7) + plfsrf_HT(w * 13 + 10)
                        Dim resLaenge As Double = System.Math.Sqrt(resX * resX + resY * resY)
                        Dim resPhase As Double = Math.Atan2(resY, resX)

                        plfall_arrGXXREL(w) = CSng(resLaenge)
                        plfall_arrGXXRELPhase(w) = CSng(resPhase)


                        ' Y uses columns 2 and 5 for resX and columns 8 and 11 for resY, in the
                        ' same way.
                        resX = plfsrf_HT(w * 13 + 2) + plfsrf_HT(w * 13 + 5)
                        resY = plfsrf_HT(w * 13 + 8) + plfsrf_HT(w * 13 + 11)
                        resLaenge = System.Math.Sqrt(resX * resX + resY * resY)
                        resPhase = Math.Atan2(resY, resX)

                        plfall_arrGYYREL(w) = CSng(resLaenge)
                        plfall_arrGYYRELPhase(w) = CSng(resPhase)


                        ' Z uses columns 3 and 6 for resX and columns 9 and 12 for resY.
                        resX = plfsrf_HT(w * 13 + 3) + plfsrf_HT(w * 13 + 6)
                        resY = plfsrf_HT(w * 13 + 9) + plfsrf_HT(w * 13 + 12)
                        resLaenge = System.Math.Sqrt(resX * resX + resY * resY)
                        resPhase = Math.Atan2(resY, resX)

                        plfall_arrGZZREL(w) = CSng(resLaenge)
                        plfall_arrGZZRELPhase(w) = CSng(resPhase)

                    Next
                End If

                ' Defaults are applied when block 4 was missing or held zero: 100 for forces and
                ' 10 for moments.
                If plfsrf_Kraftskalierung = 0 Then plfsrf_Kraftskalierung = 100
                If plfsrf_Momentskalierung = 0 Then plfsrf_Momentskalierung = 10

                ' Each axis count is stored as an upper bound. With plfsrf_istep 2 or 4, only
                ' every second or fourth sample is kept. Example with a stored bound of 99 (100
                ' samples): step 2 gives 100\2-1 = 49, so 50 are kept; step 4 gives 100\4-1 = 24,
                ' so 25 are kept.
                If bFlattenedSurface = False Then

                    ' The normal layout reads the X count, then the Y count, then the Z count, and
                    ' plfsrf_ZSoll shares the X size. Each count is checked against the remaining
                    ' bytes before an array is sized from it: 4 per Single coordinate and 2 per
                    ' Int16 height.
                    If plfsrf_istep = 1 Then
                        anzahl_i = ffile.ReadInt32
                        plfsrf_CheckCount(ffile, anzahl_i + 1L, 4)
                        ReDim plfsrf_X_X(anzahl_i)
                        ReDim plfsrf_ZSoll(anzahl_i)

                        anzahl_j = ffile.ReadInt32
                        plfsrf_CheckCount(ffile, anzahl_j + 1L, 4)
                        ReDim plfsrf_Y_TH(anzahl_j)
                        anzahl_k = ffile.ReadInt32
                        plfsrf_CheckCount(ffile, anzahl_k + 1L, 2)

                        ReDim plfsrf_Z_DR(anzahl_k)
                        ReDim plfsrf_Z_used(anzahl_k)
                    End If

                    If plfsrf_istep = 2 Then
                        ' Same order as step 1, with each stored bound reduced to the kept-sample
                        ' bound before it is checked and used.
                        anzahl_i = (ffile.ReadInt32 + 1) \ 2 - 1
                        plfsrf_CheckCount(ffile, anzahl_i + 1L, 4)
                        ReDim plfsrf_X_X(anzahl_i)
                        ReDim plfsrf_ZSoll(anzahl_i)

                        anzahl_j = (ffile.ReadInt32 + 1) \ 2 - 1
                        plfsrf_CheckCount(ffile, anzahl_j + 1L, 4)
                        ReDim plfsrf_Y_TH(anzahl_j)
                        anzahl_k = (ffile.ReadInt32 + 1) \ 2 - 1
                        plfsrf_CheckCount(ffile, anzahl_k + 1L, 2)

                        ReDim plfsrf_Z_DR(anzahl_k)
                        ReDim plfsrf_Z_used(anzahl_k)
                    End If

                    If plfsrf_istep = 4 Then
                        anzahl_i = (ffile.ReadInt32 + 1) \ 4 - 1
                        plfsrf_CheckCount(ffile, anzahl_i + 1L, 4)
                        ReDim plfsrf_X_X(anzahl_i)
                        ReDim plfsrf_ZSoll(anzahl_i)

                        anzahl_j = (ffile.ReadInt32 + 1) \ 4 - 1
                        plfsrf_CheckCount(ffile, anzahl_j + 1L, 4)
                        ReDim plfsrf_Y_TH(anzahl_j)
                        anzahl_k = (ffile.ReadInt32 + 1) \ 4 - 1
                        plfsrf_CheckCount(ffile, anzahl_k + 1L, 2)

                        ReDim plfsrf_Z_DR(anzahl_k)
                        ReDim plfsrf_Z_used(anzahl_k)
                    End If
                Else

                    ' The flattened layout stores Y first, then X, and here plfsrf_ZSoll takes the
                    ' Y size instead of the X size.
                    If plfsrf_istep = 1 Then
                        anzahl_j = ffile.ReadInt32
                        plfsrf_CheckCount(ffile, anzahl_j + 1L, 4)
                        ReDim plfsrf_Y_TH(anzahl_j)
                        ReDim plfsrf_ZSoll(anzahl_j)

                        anzahl_i = ffile.ReadInt32
                        plfsrf_CheckCount(ffile, anzahl_i + 1L, 4)
                        ReDim plfsrf_X_X(anzahl_i)

                        anzahl_k = ffile.ReadInt32
                        plfsrf_CheckCount(ffile, anzahl_k + 1L, 2)

                        ReDim plfsrf_Z_DR(anzahl_k)
                        ReDim plfsrf_Z_used(anzahl_k)
                    End If

                    If plfsrf_istep = 2 Then
                        anzahl_j = (ffile.ReadInt32 + 1) \ 2 - 1
                        plfsrf_CheckCount(ffile, anzahl_j + 1L, 4)
                        ReDim plfsrf_Y_TH(anzahl_j)
                        ReDim plfsrf_ZSoll(anzahl_j)

                        anzahl_i = (ffile.ReadInt32 + 1) \ 2 - 1
                        plfsrf_CheckCount(ffile, anzahl_i + 1L, 4)
                        ReDim plfsrf_X_X(anzahl_i)

                        anzahl_k = (ffile.ReadInt32 + 1) \ 2 - 1
                        plfsrf_CheckCount(ffile, anzahl_k + 1L, 2)

                        ReDim plfsrf_Z_DR(anzahl_k)
                        ReDim plfsrf_Z_used(anzahl_k)
                    End If

                    If plfsrf_istep = 4 Then
                        anzahl_j = (ffile.ReadInt32 + 1) \ 4 - 1
                        plfsrf_CheckCount(ffile, anzahl_j + 1L, 4)
                        ReDim plfsrf_Y_TH(anzahl_j)
                        ReDim plfsrf_ZSoll(anzahl_j)

                        anzahl_i = (ffile.ReadInt32 + 1) \ 4 - 1
                        plfsrf_CheckCount(ffile, anzahl_i + 1L, 4)
                        ReDim plfsrf_X_X(anzahl_i)

                        anzahl_k = (ffile.ReadInt32 + 1) \ 4 - 1
                        plfsrf_CheckCount(ffile, anzahl_k + 1L, 2)

                        ReDim plfsrf_Z_DR(anzahl_k)
                        ReDim plfsrf_Z_used(anzahl_k)
                    End If

                End If


                ' The value is MinZ minus MaxZ, so it is negative whenever MinZ is below MaxZ.
                plfsrf_ZSkalierung_MinZ = ffile.ReadDouble
                plfsrf_ZSkalierung_MaxZ = ffile.ReadDouble
                plfsrf_ZSkalierung = plfsrf_ZSkalierung_MinZ - plfsrf_ZSkalierung_MaxZ
                ' The reciprocal of plfsrf_Speicherpotenz later becomes the exponent applied to
                ' every decoded height value.
                plfsrf_Speicherpotenz = ffile.ReadDouble

                ' The color exponent is clamped to 1..100 before it is written to the settings
                ' dialog. Example: a stored 250 becomes 100 and a stored 0.5 becomes 1.
                If plfsrf_ColorExponent < 1 Then plfsrf_ColorExponent = 1
                If plfsrf_ColorExponent > 100 Then plfsrf_ColorExponent = 100
                FormSettings.NumericUpDown_ColorExponent.Value = plfsrf_ColorExponent
                If plfsrf_ColorExponent < 1 Then plfsrf_ColorExponent = 1

                If plfall_bShowProgress Then
                    plfall_Progressbar.Value = 10
                    VP.Invalidate()
                    Refresh()
                End If

                If bFlattenedSurface = False Then
                    ' Coordinates follow in the same order as the counts: all X values, all Y
                    ' values, then one ZSoll value for each X position.
                    If plfsrf_istep = 1 Then

                        For i = 0 To UBound(plfsrf_X_X)
                            plfsrf_X_X(i) = ffile.ReadSingle()
                        Next

                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_Y_TH(j) = ffile.ReadSingle()
                        Next

                        ' Tracking starts at 0 and 1e10, and the comparisons below leave
                        ' plfsrf_MinimalerRadius holding the largest |ZSoll| and
                        ' plfsrf_MaximalerRadius the smallest. Example: ZSoll -40, 25, 60 leave 60
                        ' and 25.
                        plfsrf_MinimalerRadius = 0
                        plfsrf_MaximalerRadius = 1.0E+10

                        For k = 0 To UBound(plfsrf_X_X)
                            plfsrf_ZSoll(k) = ffile.ReadSingle()

                            If (System.Math.Abs(plfsrf_ZSoll(k)) > plfsrf_MinimalerRadius) Then
                                plfsrf_MinimalerRadius = System.Math.Abs(plfsrf_ZSoll(k))
                            End If

                            If (System.Math.Abs(plfsrf_ZSoll(k)) < plfsrf_MaximalerRadius) Then
                                plfsrf_MaximalerRadius = System.Math.Abs(plfsrf_ZSoll(k))
                            End If

                        Next

                    End If

                    ' With step 2, each stored coordinate is followed by one that is read into sT
                    ' and dropped, which keeps the stream aligned.
                    If plfsrf_istep = 2 Then
                        For i = 0 To UBound(plfsrf_X_X)
                            plfsrf_X_X(i) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_Y_TH(j) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        plfsrf_MinimalerRadius = 0
                        plfsrf_MaximalerRadius = 1.0E+10

                        For k = 0 To UBound(plfsrf_X_X)
                            plfsrf_ZSoll(k) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()

                            If (System.Math.Abs(plfsrf_ZSoll(k)) > plfsrf_MinimalerRadius) Then
                                plfsrf_MinimalerRadius = System.Math.Abs(plfsrf_ZSoll(k))
                            End If

                            If (System.Math.Abs(plfsrf_ZSoll(k)) < plfsrf_MaximalerRadius) Then
                                plfsrf_MaximalerRadius = System.Math.Abs(plfsrf_ZSoll(k))
                            End If

                        Next
                    End If

                    If plfsrf_istep = 4 Then
                        ' With step 4, each kept coordinate is followed by three dropped ones.
                        For i = 0 To UBound(plfsrf_X_X)
                            plfsrf_X_X(i) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_Y_TH(j) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        plfsrf_MinimalerRadius = 0
                        plfsrf_MaximalerRadius = 1.0E+10

                        For k = 0 To UBound(plfsrf_X_X)

                            plfsrf_ZSoll(k) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()

                            If (System.Math.Abs(plfsrf_ZSoll(k)) > plfsrf_MinimalerRadius) Then
                                plfsrf_MinimalerRadius = System.Math.Abs(plfsrf_ZSoll(k))
                            End If

                            If (System.Math.Abs(plfsrf_ZSoll(k)) < plfsrf_MaximalerRadius) Then
                                plfsrf_MaximalerRadius = System.Math.Abs(plfsrf_ZSoll(k))
                            End If
                        Next
                    End If

                Else

                    ' The flattened layout reads Y before X, and ZSoll is indexed over Y.
                    If plfsrf_istep = 1 Then

                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_Y_TH(j) = ffile.ReadSingle()
                        Next

                        For i = 0 To UBound(plfsrf_X_X)
                            plfsrf_X_X(i) = ffile.ReadSingle()
                        Next

                        plfsrf_MinimalerRadius = 0
                        plfsrf_MaximalerRadius = 1.0E+10

                        ' The same largest/smallest |ZSoll| tracking as in the normal layout, here
                        ' run over the Y samples.
                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_ZSoll(j) = ffile.ReadSingle()

                            If (System.Math.Abs(plfsrf_ZSoll(j)) > plfsrf_MinimalerRadius) Then
                                plfsrf_MinimalerRadius = System.Math.Abs(plfsrf_ZSoll(j))
                            End If

                            If (System.Math.Abs(plfsrf_ZSoll(j)) < plfsrf_MaximalerRadius) Then
                                plfsrf_MaximalerRadius = System.Math.Abs(plfsrf_ZSoll(j))
                            End If
                        Next
                    End If

                    If plfsrf_istep = 2 Then

                        ' As for step 1, each kept Y and X value is followed by one skipped value.
                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_Y_TH(j) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        For i = 0 To UBound(plfsrf_X_X)
                            plfsrf_X_X(i) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        plfsrf_MinimalerRadius = 0
                        plfsrf_MaximalerRadius = 1.0E+10

                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_ZSoll(j) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()

                            If (System.Math.Abs(plfsrf_ZSoll(j)) > plfsrf_MinimalerRadius) Then
                                plfsrf_MinimalerRadius = System.Math.Abs(plfsrf_ZSoll(j))
                            End If

                            If (System.Math.Abs(plfsrf_ZSoll(j)) < plfsrf_MaximalerRadius) Then
                                plfsrf_MaximalerRadius = System.Math.Abs(plfsrf_ZSoll(j))
                            End If
                        Next
                    End If

                    If plfsrf_istep = 4 Then
                        ' Each kept value is followed by three skipped values, in the same
                        ' Y-then-X order.
                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_Y_TH(j) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        For i = 0 To UBound(plfsrf_X_X)
                            plfsrf_X_X(i) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                        Next

                        plfsrf_MinimalerRadius = 0
                        plfsrf_MaximalerRadius = 1.0E+10

                        For j = 0 To UBound(plfsrf_Y_TH)
                            plfsrf_ZSoll(j) = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()
                            sT = ffile.ReadSingle()


                            If (System.Math.Abs(plfsrf_ZSoll(j)) > plfsrf_MinimalerRadius) Then
                                plfsrf_MinimalerRadius = System.Math.Abs(plfsrf_ZSoll(j))
                            End If

                            If (System.Math.Abs(plfsrf_ZSoll(j)) < plfsrf_MaximalerRadius) Then
                                plfsrf_MaximalerRadius = System.Math.Abs(plfsrf_ZSoll(j))
                            End If
                        Next
                    End If

                End If

                ' Unrolling for the flattened view. rMax is the smallest |ZSoll| from the tracking
                ' above, or the largest for a file that was Innendrehen.
                ' plfsrf_FlattenedRadiusFactor = rMax·2π/360 is the arc length per degree at that
                ' radius; rMax 50 gives about 0.8727.
                If bFlattenedSurface Then

                    Dim rMax As Double

                    rMax = plfsrf_MaximalerRadius

                    If eVerfahrenTemp = eplfsrfVerfahren.Innendrehen Then
                        rMax = plfsrf_MinimalerRadius
                    End If

                    plfsrf_FlattenedRadiusFactor = rMax * 2.0 * Math.PI / 360.0

                    'X-Koordinate linearisieren
                    Dim xMin As Double = Double.MaxValue
                    Dim xMax As Double = Double.MinValue

                    ' The X values are shifted so that the smallest maps to half the span.
                    ' Example: a range of 0.2..1.2 becomes 0.5..1.5.
                    For i = 0 To plfsrf_X_X.Length - 1

                        If xMin > plfsrf_X_X(i) Then
                            xMin = plfsrf_X_X(i)
                        End If

                        If xMax < plfsrf_X_X(i) Then
                            xMax = plfsrf_X_X(i)
                        End If

                    Next

                    For i = 0 To plfsrf_X_X.Length - 1
                        plfsrf_X_X(i) = plfsrf_X_X(i) - xMin + (xMax - xMin) / 2
                    Next

                    'Umrechnung auf Grad
                    For i = 0 To plfsrf_X_X.Length - 1
                        ' Each shifted value is taken as radians, converted to degrees, subtracted
                        ' from 360 and multiplied by the arc-length factor. Example: π/2 gives
                        ' 90°, 360-90 = 270, and 270 × 0.8727 ≈ 235.6.
                        plfsrf_X_X(i) = (360 - 180.0F * plfsrf_X_X(i) / Math.PI) * plfsrf_FlattenedRadiusFactor
                    Next
                End If


                ' For real turning parts, the sine and cosine of every Y_TH value (in radians, as
                ' Math.Sin expects) are computed once here, one pair per angle.
                If (bFlattenedSurface = False) AndAlso (plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or
                                                        plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Or
                                                        plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen) Then

                    ReDim plfsrf_SIN_TH(plfsrf_Y_TH.Length - 1)
                    ReDim plfsrf_COS_TH(plfsrf_Y_TH.Length - 1)

                    For j = 0 To plfsrf_SIN_TH.Length - 1
                        plfsrf_SIN_TH(j) = Math.Sin(plfsrf_Y_TH(j))
                        plfsrf_COS_TH(j) = Math.Cos(plfsrf_Y_TH(j))
                    Next

                End If


                If plfall_bShowProgress Then
                    plfall_Progressbar.Value = 15
                    VP.Invalidate()
                    Refresh()
                End If

                ' Sized from the two coordinate counts, with eight slots per X or Y sample.
                ReDim plfsrf_Walls_CopyArray(8 * (plfsrf_X_X.Length + plfsrf_Y_TH.Length))

                Dim plfsrf_pl As Int32 = 0
                Dim plfsrf_pZ As Double

                ' pZ = 1/Speicherpotenz is the exponent used in every height decoding below. A
                ' Speicherpotenz of 2 gives 0.5.
                plfsrf_pZ = 1.0# / plfsrf_Speicherpotenz

                '*********************************************************
                'Einlesen der Stützstellen im Falle der wirklichen Drehteile
                '*********************************************************

                If bFlattenedSurface = False Then

                    If plfsrf_istep = 1 Then
                        ' Step 1 reads every height in file order straight into plfsrf_Z_DR.
                        For k = 0 To UBound(plfsrf_Z_DR)
                            d1 = ffile.ReadInt16
                            ' Decoding: the Int16 is shifted into 0..65535, divided by 65535,
                            ' raised to pZ and scaled back to 0..65535. Example with pZ 0.5:
                            ' -16384 gives 16384/65535 ≈ 0.25, then 0.5, then about 32768.
                            d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ
                            plfsrf_Z_DR(k) = d1 * 65535

                            If plfall_bShowProgress Then
                                ' Progress refreshes every 100000 heights, over the range 15 to
                                ' 50.
                                If (k Mod 100000 = 0) Then
                                    plfall_Progressbar.Value = 15 + 35 * (k / UBound(plfsrf_Z_DR))
                                    VP.Invalidate()
                                    Refresh()
                                End If
                            End If

                        Next

                    End If

                    If plfsrf_istep = 2 Then

                        ' Step 2 reads the full stored grid and keeps only samples whose row and
                        ' column are both even. It packs them in sequence through plfsrf_pl, so
                        ' the kept grid is X-major with Y varying fastest.
                        For i = 0 To 2 * UBound(plfsrf_X_X) + 1

                            For j = 0 To 2 * UBound(plfsrf_Y_TH) + 1
                                d1 = ffile.ReadInt16

                                If (i Mod 2 = 0) And (j Mod 2 = 0) Then
                                    d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ
                                    plfsrf_Z_DR(plfsrf_pl) = d1 * 65535
                                    plfsrf_pl += 1
                                End If
                            Next

                            If plfall_bShowProgress Then
                                If (i Mod 50 = 0) Then
                                    plfall_Progressbar.Value = 15 + 35 * (i / (2 * UBound(plfsrf_X_X) + 1))
                                    VP.Invalidate()
                                    Refresh()
                                End If
                            End If

                        Next

                    End If

                    If plfsrf_istep = 4 Then

                        ' Step 4 reads the full grid and keeps samples whose row and column are
                        ' both multiples of 4, packed in the same X-major order.
                        For i = 0 To 4 * (UBound(plfsrf_X_X) + 1) - 1

                            For j = 0 To 4 * (UBound(plfsrf_Y_TH) + 1) - 1
                                d1 = ffile.ReadInt16

                                If (i Mod 4 = 0) And (j Mod 4 = 0) Then
                                    d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ
                                    plfsrf_Z_DR(plfsrf_pl) = d1 * 65535

                                    plfsrf_pl += 1
                                End If
                            Next

                            If plfall_bShowProgress Then
                                If (i Mod 50 = 0) Then
                                    plfall_Progressbar.Value = 15 + 35 * (i / (4 * UBound(plfsrf_X_X) + 1))
                                    VP.Invalidate()
                                    Refresh()
                                End If
                            End If

                        Next

                    End If

                Else

                    If plfsrf_istep = 1 Then

                        ' Flattened step 1: the file runs Y in the outer loop and X in the inner
                        ' one. Each value goes to j·(Y count)+i, which transposes it into the same
                        ' X-major layout the normal path uses. Example: with 10 Y samples, the
                        ' value at Y 3, X 5 lands at index 53.
                        For i = 0 To 1 * UBound(plfsrf_Y_TH)

                            For j = 0 To 1 * UBound(plfsrf_X_X)
                                d1 = ffile.ReadInt16
                                plfsrf_pl = j * (UBound(plfsrf_Y_TH) + 1) + i
                                d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ
                                ' An index at or beyond the end of plfsrf_Z_DR is not written.
                                If plfsrf_pl < plfsrf_Z_DR.Length Then plfsrf_Z_DR(plfsrf_pl) = d1 * 65535
                            Next

                            If plfall_bShowProgress Then
                                If (i Mod 50 = 0) Then
                                    plfall_Progressbar.Value = 15 + 35 * (i / UBound(plfsrf_Y_TH))
                                    VP.Invalidate()
                                    Refresh()
                                End If
                            End If

                        Next

                    End If

                    If plfsrf_istep = 2 Then


                        ' Steps 2 and 4 read the full grid, keep samples whose indices both divide
                        ' by the step, and store them at the divided indices in the same
                        ' transposed layout.
                        For i = 0 To 2 * (UBound(plfsrf_Y_TH) + 1) - 1

                            For j = 0 To 2 * (UBound(plfsrf_X_X) + 1) - 1
                                d1 = ffile.ReadInt16

                                If (i Mod 2 = 0) And (j Mod 2 = 0) Then
                                    plfsrf_pl = (j \ 2) * (UBound(plfsrf_Y_TH) + 1) + i \ 2
                                    d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ
                                    If plfsrf_pl < plfsrf_Z_DR.Length Then plfsrf_Z_DR(plfsrf_pl) = d1 * 65535
                                End If
                            Next

                            If plfall_bShowProgress Then
                                If (i Mod 50 = 0) Then
                                    plfall_Progressbar.Value = 15 + 35 * (i / (2 * (UBound(plfsrf_Y_TH) + 1) - 1))
                                    VP.Invalidate()
                                    Refresh()
                                End If
                            End If

                        Next

                    End If

                    If plfsrf_istep = 4 Then


                        For i = 0 To 4 * (UBound(plfsrf_Y_TH) + 1) - 1

                            For j = 0 To 4 * (UBound(plfsrf_X_X) + 1) - 1
                                d1 = ffile.ReadInt16

                                If (i Mod 4 = 0) And (j Mod 4 = 0) Then
                                    plfsrf_pl = (j \ 4) * (UBound(plfsrf_Y_TH) + 1) + i \ 4
                                    d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ
                                    If plfsrf_pl < plfsrf_Z_DR.Length Then plfsrf_Z_DR(plfsrf_pl) = d1 * 65535
                                End If
                            Next

                            If plfall_bShowProgress Then
                                If (i Mod 50 = 0) Then
                                    plfall_Progressbar.Value = 15 + 35 * (i / (4 * (UBound(plfsrf_Y_TH) + 1) - 1))
                                    VP.Invalidate()
                                    Refresh()
                                End If
                            End If

                        Next

                    End If

                    ' For a file that was Innendrehen, the flattened heights are mirrored within
                    ' 0..65535. Example: 10000 becomes 55535.
                    If eVerfahrenTemp = eplfsrfVerfahren.Innendrehen Then

                        For k = 0 To plfsrf_Z_DR.Length - 1
                            plfsrf_Z_DR(k) = 65535 - plfsrf_Z_DR(k)
                        Next

                    End If
                End If

                If plfall_bShowProgress Then
                    plfall_Progressbar.Value = 50
                    VP.Invalidate()
                    Refresh()
                End If

                '*********************************************************
                'Einlesen der Animationssequenzen
                '*********************************************************
                If plfsrf_isAnimation Then

                    'Einlesen der Anzahl der Frames....
                    plfsrf_AnzahlFrames = ffile.ReadInt32
                    ' The frame count is checked at 4 bytes per frame and then sizes
                    ' plfsrf_Frames. The loop below fills that array by reading until the stream
                    ' ends, so the file must hold no more frame records than this count.
                    plfsrf_CheckCount(ffile, plfsrf_AnzahlFrames, 4)
                    ReDim plfsrf_Frames(0 To plfsrf_AnzahlFrames - 1)

                    Dim plfsrf_counter_array As Int32 = 0

                    '***************************************
                    'Einlesen der Werkzeuggeometrie
                    '***************************************

                    Dim x_min As Double = 1000 * 100000
                    ' The bounds start at ±1e8, so the first tool point replaces them.
                    Dim x_max As Double = -1000 * 100000
                    Dim y_min As Double = 1000 * 100000
                    Dim y_max As Double = -1000 * 100000
                    Dim z_min As Double = 1000 * 100000
                    Dim z_max As Double = -1000 * 100000
                    Dim xwerk As Double
                    Dim ywerk As Double
                    Dim zwerk As Double
                    Dim deltax As Double
                    Dim deltaz As Double

                    'Anzahl der Schneiden
                    plfsrf_AnzahlSchneiden = ffile.ReadInt16
                    plfsrf_AnzahlSchneidenpunkte = ffile.ReadInt16

                    ' The tool geometry has edges × points-per-edge points of three Singles each,
                    ' all appended to plfsrf_Werkzeuggeometrie.
                    For i = 0 To plfsrf_AnzahlSchneiden * plfsrf_AnzahlSchneidenpunkte - 1

                        xwerk = ffile.ReadSingle
                        ywerk = ffile.ReadSingle
                        zwerk = ffile.ReadSingle

                        plfsrf_Werkzeuggeometrie.Add(New devDept.Geometry.Point3D(xwerk, ywerk, zwerk))

                        If xwerk > x_max Then x_max = xwerk
                        If xwerk < x_min Then x_min = xwerk
                        If ywerk > y_max Then y_max = ywerk
                        If ywerk < y_min Then y_min = ywerk
                        If zwerk > z_max Then z_max = zwerk
                        If zwerk < z_min Then z_min = zwerk
                    Next

                    ' deltaz is taken from the y range, so plfsrf_Tool_Diameter is the larger of
                    ' the x and y extents. Height uses z and width uses x. Example: x from -5 to 5
                    ' and y from -4 to 4 give a diameter of 10.
                    deltax = Math.Abs(x_min - x_max)
                    deltaz = Math.Abs(y_min - y_max)

                    If deltax >= deltaz Then
                        plfsrf_Tool_Diameter = deltax
                    Else
                        plfsrf_Tool_Diameter = deltaz
                    End If

                    plfsrf_Tool_Height = Math.Abs(z_min - z_max)
                    plfsrf_Tool_Width = Math.Abs(x_max - x_min)

                    '***************************************
                    'Einlesen der Frames...
                    '***************************************

                    Dim temppositionIndex As Int32
                    Dim temppositionStart As Int32 = 0

                    Dim tempListValue As New List(Of Int16)()

                    Dim anzahlTeile As Int32
                    Dim basis1 As Int32

                    Dim positionFirstFrame_alle As Int64
                    Dim filelength As Int64

                    Dim fpos As plfsrf_sFrame
                    Dim list_kr As List(Of Single)
                    Dim anzahl_schneiden As Int32

                    Dim list_i1 As Int32
                    Dim list_i2 As Int32
                    Dim list_x2 As Int32
                    Dim list_x3 As Int32
                    ' basis1 is the number of force Singles per frame when forces are present: 6
                    ' plus 12 per cutting edge, for example 30 for two edges.
                    basis1 = 6 + plfsrf_AnzahlSchneiden * 4 * 3

                    ' The start position and the stream length drive the 50 to 80 progress range.
                    positionFirstFrame_alle = ffile.BaseStream.Position
                    filelength = ffile.BaseStream.Length
                    ' Frames are read back to back until the stream ends, with no terminator
                    ' between records.
                    Do While ffile.BaseStream.Position < ffile.BaseStream.Length

                        temppositionIndex = 0

                        anzahlTeile = 0

                        ' Each frame record starts with 25 Singles: the time, the Soll 3×3 matrix,
                        ' the Ist 3×3 matrix, then the Soll and Ist translations.
                        fpos = New plfsrf_sFrame()
                        fpos.time = ffile.ReadSingle

                        fpos.d11_Soll = ffile.ReadSingle()
                        fpos.d12_Soll = ffile.ReadSingle()
                        fpos.d13_Soll = ffile.ReadSingle()

                        fpos.d21_Soll = ffile.ReadSingle()
                        fpos.d22_Soll = ffile.ReadSingle()
                        fpos.d23_Soll = ffile.ReadSingle()

                        fpos.d31_Soll = ffile.ReadSingle()
                        fpos.d32_Soll = ffile.ReadSingle()
                        fpos.d33_Soll = ffile.ReadSingle()


                        fpos.d11_Ist = ffile.ReadSingle()
                        fpos.d12_Ist = ffile.ReadSingle()
                        fpos.d13_Ist = ffile.ReadSingle()

                        fpos.d21_Ist = ffile.ReadSingle()
                        fpos.d22_Ist = ffile.ReadSingle()
                        fpos.d23_Ist = ffile.ReadSingle()

                        fpos.d31_Ist = ffile.ReadSingle()
                        fpos.d32_Ist = ffile.ReadSingle()
                        fpos.d33_Ist = ffile.ReadSingle()

                        fpos.tx_Soll = ffile.ReadSingle()
                        fpos.ty_Soll = ffile.ReadSingle()
                        fpos.tz_Soll = ffile.ReadSingle()

                        fpos.tx_Ist = ffile.ReadSingle()
                        fpos.ty_Ist = ffile.ReadSingle()
                        fpos.tz_Ist = ffile.ReadSingle()

                        If plfsrf_isForces Then
                            list_kr = New List(Of Single)()
                            ' The force block is read only for files flagged with forces;
                            ' otherwise fpos.Kraefte is left unset.
                            For k = 0 To basis1 - 1
                                list_kr.Add(ffile.ReadSingle())
                            Next
                            fpos.Kraefte = list_kr
                        End If

                        ' anzahl_schneiden is the number of Int16 words in the encoded point
                        ' stream of this frame, which follows immediately.
                        anzahl_schneiden = ffile.ReadInt32

                        'startindex im Pointset
                        fpos.startindex = temppositionStart

                        ' fpos.startindex is the position of the frame's first point in the shared
                        ' plfsrf_Frames_xindex, yindex and zvalue lists, so each frame refers to
                        ' the slice from startindex of length count.
                        tempListValue.Clear()
                        For k = 0 To anzahl_schneiden - 1
                            tempListValue.Add(ffile.ReadInt16)
                        Next


                        ' AlleTeile
                        If plfsrf_istep = 1 Then

                            ' Encoded stream: a non-negative second word starts a single point (x
                            ' index, y index, height). A negative second word starts a four-word
                            ' run header (x, -nx, y, -ny) followed by the run's heights. With nx >
                            ' 1 and ny = 1 the y index advances; with ny > 1 and nx = 1 the x
                            ' index advances. Example: 5, -3, 10, -1, a, b, c gives (5,10,a),
                            ' (5,11,b), (5,12,c).
                            Do While temppositionIndex < tempListValue.Count - 1 - 2

                                If tempListValue(temppositionIndex + 1) >= 0 Then
                                    'Dateneinlesevorgang...
                                    list_i1 = tempListValue(temppositionIndex + 0)
                                    list_x2 = tempListValue(temppositionIndex + 1)
                                    d1 = tempListValue(temppositionIndex + 2)
                                    d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                    plfsrf_Frames_xindex.Add(CType(list_i1, Int16))
                                    plfsrf_Frames_yindex.Add(CType(list_x2, Int16))
                                    plfsrf_Frames_zvalue.Add(d1 * 65535)

                                    anzahlTeile += 1
                                    temppositionStart += 1
                                    temppositionIndex += 3
                                End If

                                ' Both checks run in the same pass, so right after a single point
                                ' the next word group is examined as a possible run header. A
                                ' header for which neither run condition holds consumes only its
                                ' four words.
                                If tempListValue(temppositionIndex + 1) < 0 Then
                                    'Dateneinlesevorgang...
                                    list_i1 = tempListValue(temppositionIndex + 0)
                                    list_i2 = -1 * tempListValue(temppositionIndex + 1)

                                    list_x2 = tempListValue(temppositionIndex + 2)
                                    list_x3 = -1 * tempListValue(temppositionIndex + 3)

                                    temppositionIndex += 4

                                    If (list_i2 > 1) And (list_x3 = 1) Then
                                        For k = 1 To list_i2
                                            d1 = tempListValue(temppositionIndex)

                                            d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                            plfsrf_Frames_xindex.Add(CType(list_i1, Int16))
                                            plfsrf_Frames_yindex.Add(CType(list_x2, Int16))
                                            plfsrf_Frames_zvalue.Add(d1 * 65535)

                                            anzahlTeile += 1
                                            temppositionStart += 1
                                            temppositionIndex += 1
                                            list_x2 += 1
                                        Next
                                    End If

                                    ' Run along x: the count comes from the fourth word, and
                                    ' list_i1 advances once per height value.
                                    If (list_x3 > 1) And (list_i2 = 1) Then
                                        For k = 1 To list_x3
                                            d1 = tempListValue(temppositionIndex)

                                            d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                            plfsrf_Frames_xindex.Add(CType(list_i1, Int16))
                                            plfsrf_Frames_yindex.Add(CType(list_x2, Int16))
                                            plfsrf_Frames_zvalue.Add(d1 * 65535)

                                            anzahlTeile += 1
                                            temppositionStart += 1
                                            temppositionIndex += 1
                                            list_i1 += 1
                                        Next
                                    End If


                                End If

                            Loop

                        End If

                        ' JedeZweiteTeil
                        If plfsrf_istep = 2 Then

                            ' Step 2 uses the same decoding but keeps only points whose x and y
                            ' indices are both even, storing the halved indices. Dropped run
                            ' values still advance the position, so the stream stays aligned.
                            Do While temppositionIndex < tempListValue.Count - 1 - 2

                                If tempListValue(temppositionIndex + 1) >= 0 Then
                                    'Dateneinlesevorgang...
                                    list_i1 = tempListValue(temppositionIndex + 0)
                                    list_x2 = tempListValue(temppositionIndex + 1)

                                    If (list_i1 Mod 2 = 0) And (list_x2 Mod 2 = 0) Then
                                        d1 = tempListValue(temppositionIndex + 2)
                                        d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ


                                        plfsrf_Frames_xindex.Add(CType(list_i1 / 2, Int16))
                                        plfsrf_Frames_yindex.Add(CType(list_x2 / 2, Int16))
                                        plfsrf_Frames_zvalue.Add(d1 * 65535)

                                        anzahlTeile += 1
                                        temppositionStart += 1
                                    End If

                                    temppositionIndex += 3
                                End If

                                If tempListValue(temppositionIndex + 1) < 0 Then
                                    'Dateneinlesevorgang...
                                    list_i1 = tempListValue(temppositionIndex + 0)
                                    list_i2 = -1 * tempListValue(temppositionIndex + 1)

                                    list_x2 = tempListValue(temppositionIndex + 2)
                                    list_x3 = -1 * tempListValue(temppositionIndex + 3)

                                    temppositionIndex += 4

                                    If (list_i2 > 1) And (list_x3 = 1) Then
                                        For k = 1 To list_i2
                                            ' The evenness test is made for each value of the run,
                                            ' because the advancing index alternates between kept
                                            ' and dropped positions.
                                            If (list_i1 Mod 2 = 0) And (list_x2 Mod 2 = 0) Then
                                                d1 = tempListValue(temppositionIndex)

                                                d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                                plfsrf_Frames_xindex.Add(CType(list_i1 / 2, Int16))
                                                plfsrf_Frames_yindex.Add(CType(list_x2 / 2, Int16))
                                                plfsrf_Frames_zvalue.Add(d1 * 65535)

                                                anzahlTeile += 1
                                                temppositionStart += 1

                                            End If
                                            list_x2 += 1
                                            temppositionIndex += 1
                                        Next
                                    End If

                                    If (list_x3 > 1) And (list_i2 = 1) Then
                                        For k = 1 To list_x3
                                            If (list_i1 Mod 2 = 0) And (list_x2 Mod 2 = 0) Then

                                                d1 = tempListValue(temppositionIndex)

                                                d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                                plfsrf_Frames_xindex.Add(CType(list_i1 / 2, Int16))
                                                plfsrf_Frames_yindex.Add(CType(list_x2 / 2, Int16))
                                                plfsrf_Frames_zvalue.Add(d1 * 65535)

                                                anzahlTeile += 1
                                                temppositionStart += 1
                                            End If
                                            list_i1 += 1
                                            temppositionIndex += 1
                                        Next
                                    End If

                                End If

                            Loop

                        End If


                        ' JedeVierteTeil
                        If plfsrf_istep = 4 Then

                            ' Step 4 keeps only points whose indices are both multiples of 4 and
                            ' stores them divided by 4; every value still advances the position.
                            Do While temppositionIndex < tempListValue.Count - 1 - 2

                                If tempListValue(temppositionIndex + 1) >= 0 Then
                                    'Dateneinlesevorgang...
                                    list_i1 = tempListValue(temppositionIndex + 0)
                                    list_x2 = tempListValue(temppositionIndex + 1)

                                    If (list_i1 Mod 4 = 0) And (list_x2 Mod 4 = 0) Then
                                        d1 = tempListValue(temppositionIndex + 2)
                                        d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                        plfsrf_Frames_xindex.Add(CType(list_i1 / 4, Int16))
                                        plfsrf_Frames_yindex.Add(CType(list_x2 / 4, Int16))
                                        plfsrf_Frames_zvalue.Add(d1 * 65535)

                                        anzahlTeile += 1
                                        temppositionStart += 1

                                    End If

                                    temppositionIndex += 3
                                End If

                                If tempListValue(temppositionIndex + 1) < 0 Then
                                    'Dateneinlesevorgang...
                                    list_i1 = tempListValue(temppositionIndex + 0)
                                    list_i2 = -1 * tempListValue(temppositionIndex + 1)

                                    list_x2 = tempListValue(temppositionIndex + 2)
                                    list_x3 = -1 * tempListValue(temppositionIndex + 3)

                                    temppositionIndex += 4

                                    If (list_i2 > 1) And (list_x3 = 1) Then

                                        For k = 1 To list_i2
                                            If (list_i1 Mod 4 = 0) And (list_x2 Mod 4 = 0) Then

                                                d1 = tempListValue(temppositionIndex)

                                                d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                                plfsrf_Frames_xindex.Add(CType(list_i1 / 4, Int16))
                                                plfsrf_Frames_yindex.Add(CType(list_x2 / 4, Int16))
                                                plfsrf_Frames_zvalue.Add(d1 * 65535)

                                                anzahlTeile += 1
                                                temppositionStart += 1
                                            End If
                                            list_x2 += 1
                                            temppositionIndex += 1
                                        Next
                                    End If


                                    If (list_x3 > 1) And (list_i2 = 1) Then
                                        For k = 1 To list_x3
                                            If (list_i1 Mod 4 = 0) And (list_x2 Mod 4 = 0) Then

                                                d1 = tempListValue(temppositionIndex)

                                                d1 = ((d1 + 32768) / 65535) ^ plfsrf_pZ

                                                plfsrf_Frames_xindex.Add(CType(list_i1 / 4, Int16))
                                                plfsrf_Frames_yindex.Add(CType(list_x2 / 4, Int16))
                                                plfsrf_Frames_zvalue.Add(d1 * 65535)

                                                anzahlTeile += 1
                                                temppositionStart += 1
                                            End If

                                            list_i1 += 1
                                            temppositionIndex += 1
                                        Next
                                    End If

                                End If

                            Loop

                        End If

                        ' count is the number of points appended for this frame. It can be smaller
                        ' than the number the stream held when step 2 or 4 drops samples.
                        fpos.count = anzahlTeile

                        plfsrf_Frames(plfsrf_counter_array) = fpos
                        plfsrf_counter_array += 1

                        If plfall_bShowProgress Then
                            If (plfsrf_counter_array Mod 1000 = 0) Then
                                ' Progress from 50 to 80 follows the byte position within the
                                ' frame section and is refreshed every 1000 frames.
                                plfall_Progressbar.Value = 50 + 30 * ((ffile.BaseStream.Position - positionFirstFrame_alle) / (filelength - positionFirstFrame_alle))
                                VP.Invalidate()
                                Refresh()
                            End If
                        End If

                    Loop

                End If

                ffile.Close()
            End Using

        Catch Ex As Exception

            ' Any exception from the reading phase ends here, including the InvalidDataException
            ' from plfsrf_CheckCount and end-of-stream errors, and each one shows the same
            ' access-denied text.
            Dim messagetext As String = ""

            Select Case plfall_iLanguage
                Case eLanguage.Deutsch
                    messagetext = "Zugriff verweigert" & vbNewLine & vbNewLine & sFile
                Case Else
                    messagetext = "Access denied" & vbNewLine & vbNewLine & sFile
            End Select

            Windows.Forms.MessageBox.Show(Me, messagetext, Me.synoBex, MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' The progress bar is hidden but plfall_bShowProgress stays set, and the method
            ' returns True.
            StatusText = ""
            plfall_Progressbar.Visible = False
            bError = True
            Return bError

        End Try

        If plfall_bShowProgress Then
            plfall_Progressbar.Value = 80
            VP.Invalidate()
            Refresh()
        End If
        ' From here on, the stream is closed and all later steps work only on the loaded fields.
        plfall_bFileIsRead = True

        ' Unless bkundenversion is set, the save, settings and plfsrf import menus are shown and
        ' the other import is hidden.
        If Not bkundenversion Then
            TSMSide_Save.Visible = True
            TSMSide_SaveAs.Visible = True
            TSMSide_Settings.Visible = True
            TSM_ImportPLA.Visible = False
            TSM_Importplfsrf.Visible = True
        End If

        ' Animated files start on the last frame; static files use frame 0.
        If (plfsrf_isAnimation) Then
            plfsrf_bAnimationControl = True
            plfsrf_iFrameNumber = plfsrf_Frames.Length - 1
        Else
            plfsrf_bAnimationControl = False
            plfsrf_iFrameNumber = 0
        End If

        '*********************************************************
        'Berechnung der Farbskala
        '*********************************************************
        plfsrf_Farbskala(plfsrf_ColorExponent)

        If plfall_bShowProgress Then
            plfall_Progressbar.Value = 80
            VP.Invalidate()
            Refresh()
        End If


        ' A False result from plfsrf_CreateVBO discards everything loaded through Reset_All and
        ' makes the method return False.
        bError = plfsrf_CreateVBO(False)
        If bError = False Then
            Reset_All()
            Return False
        End If

        'Für Drehfilm....
        plfsrf_Drehen_VBOLength_notcut = plfsrf_VBOVertexData.Length


        ' The scales are initialised after the vertex data exists; rulers are hidden for animated
        ' files and shown for static ones.
        plfsrf_Init_Scales()

        If plfsrf_isAnimation Then
            plfsrf_Visibility_Rulers(False)
        Else
            plfsrf_Visibility_Rulers(True)
        End If

        plfsrf_bFramehochzaehlen = False

        ' Shadows are switched off and the first viewport is zoomed to fit before the display mode
        ' changes to plfsrf.
        CType(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
        VP.Viewports(0).ZoomFit()
        plfall_iDisplayMode = eDisplaymode.plfsrf
        plfall_Erzeugung_Toolbars(False)

        If plfsrf_isAnimation = False Then
            ' Static surfaces enable only the last two user buttons; animated files enable all
            ' seven.
            plfall_Activate_UserButtons(False, False, False, False, False, True, True)
        Else
            plfall_Activate_UserButtons(True, True, True, True, True, True, True)
        End If

        ' The plfsrf side form is shown owned by this form and brought to the front before the
        ' layout is recalculated.
        Form_plfsrf.Show(Me)
        Form_plfsrf.BringToFront()

        FormGroesse_geaendert()

        ' The title and plfall_FileName use the path as it was passed in, saved in sTempfile at
        ' the start.
        Me.Text = Me.synoBex & " - " & sTempfile
        plfall_FileName = sTempfile

        ' Save and Save As are disabled for a flattened view, whose coordinates were unrolled in
        ' memory above.
        If bFlattenedSurface Then
            TSMSide_Save.Enabled = False
            TSMSide_SaveAs.Enabled = False
        Else
            TSMSide_Save.Enabled = True
            TSMSide_SaveAs.Enabled = True
        End If

        ' The data-point figure is the X count times the Y count after step reduction, for example
        ' 50 × 40 = 2,000. The animation step count is the frame count minus one.
        plfall_Dateibeschreibung_Deutsch = "Datenpunkte: " & Format(plfsrf_X_X.Length * plfsrf_Y_TH.Length, "#,###,###") & vbNewLine
        If plfsrf_isAnimation Then plfall_Dateibeschreibung_Deutsch += "Anzahl der Animationsschritte: " & plfsrf_Frames.Length - 1 & vbNewLine

        plfall_Dateibeschreibung_Englisch = "Data points: " & Format(plfsrf_X_X.Length * plfsrf_Y_TH.Length, "#,###,###") & vbNewLine
        If plfsrf_isAnimation Then plfall_Dateibeschreibung_Englisch += "Number of Animation Steps: " & plfsrf_Frames.Length - 1 & vbNewLine

        ' Cutting data is listed only when speed, feed and depth of cut from block 3 are all
        ' non-zero. Feed is given in mm/min for Planfraesen and per revolution for the three
        ' turning processes.
        If (plfsrf_Drehzahl <> 0) And (plfsrf_Vorschub <> 0) And (plfsrf_Zustellung <> 0) Then
            plfall_Dateibeschreibung_Deutsch += "Drehzahl: " & plfsrf_Drehzahl & " U/min" & vbNewLine &
                                                "Zustellung: " & Math.Abs(plfsrf_Zustellung) & " mm" & vbNewLine &
                                                "Vorschub: " & plfsrf_Vorschub
            If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then plfall_Dateibeschreibung_Deutsch += " mm/min"
            If (plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen) Or (plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen) Or (plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen) Then plfall_Dateibeschreibung_Deutsch += " mm/U"

            plfall_Dateibeschreibung_Englisch += "Rotation Speed: " & plfsrf_Drehzahl & " rev/min" & vbNewLine &
                                                 "Depth of Cut: " & Math.Abs(plfsrf_Zustellung) & " mm" & vbNewLine &
                                                 "Feed: " & plfsrf_Vorschub
            If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then plfall_Dateibeschreibung_Englisch += " mm/min"
            If (plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen) Or (plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen) Or (plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen) Then plfall_Dateibeschreibung_Englisch += " mm/rev"
        End If

        plfall_Init_CMS()

        ' Every menu entry is first made visible and then hidden by flags. Without animation, the
        ' overview, forces and FRF entries and the first separator go. Without forces, the
        ' tool-position and cutting-force entries go. With forces but a turning process, the
        ' tool-level force and moment entries go.
        TSM_plfsrf_Overview.Visible = True
        TSM_plfsrf_Forces.Visible = True
        TSM_plfsrf_FRFs.Visible = True
        TSM_plfsrf_ToolStripSeparator1.Visible = True
        TSM_plfsrf_NominalToolPosition.Visible = True
        TSM_plfsrf_ActualToolPosition.Visible = True
        TSM_plfsrf_ToolStripSeparator2.Visible = True
        TSM_plfsrf_CuttingForcesOnTool.Visible = True
        TSM_plfsrf_CuttingForcesOnEdges.Visible = True
        TSM_plfsrf_CuttingMomentsOnTool.Visible = True
        TSM_plfsrf_ToolStripSeparator3.Visible = True

        TSM_plfsrf_Overview.Visible = True
        TSM_plfsrf_Forces.Visible = plfsrf_isForces
        TSM_plfsrf_FRFs.Visible = plfsrf_hasFRF

        ' The overview starts checked and the forces and FRF views start unchecked.
        TSM_plfsrf_OverviewChecked = True
        TSM_plfsrf_ForcesChecked = False
        TSM_plfsrf_FRFsChecked = False

        If plfsrf_isAnimation = False Then
            TSM_plfsrf_Overview.Visible = False
            TSM_plfsrf_Forces.Visible = False
            TSM_plfsrf_FRFs.Visible = False
            TSM_plfsrf_ToolStripSeparator1.Visible = False
        End If

        If plfsrf_isForces = False Then
            TSM_plfsrf_NominalToolPosition.Visible = False
            TSM_plfsrf_ActualToolPosition.Visible = False
            TSM_plfsrf_ToolStripSeparator2.Visible = False
            TSM_plfsrf_CuttingForcesOnTool.Visible = False
            TSM_plfsrf_CuttingForcesOnEdges.Visible = False
            TSM_plfsrf_CuttingMomentsOnTool.Visible = False
            TSM_plfsrf_ToolStripSeparator3.Visible = False
        End If

        If plfsrf_isForces AndAlso (Not plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen) Then
            TSM_plfsrf_CuttingForcesOnTool.Visible = False
            TSM_plfsrf_CuttingMomentsOnTool.Visible = False
        End If


        ' When frequency-response data exists, five FormFRF menu items and one separator are
        ' hidden.
        If plfsrf_hasFRF Then
            FormFRF.AlleTeileToolStripMenuItem.Visible = False
            FormFRF.PunktToolStripMenuItem.Visible = False
            FormFRF.EingeblendeteTeileToolStripMenuItem.Visible = False
            FormFRF.ToolStripSeparator2.Visible = False
            FormFRF.ModeShapesToolStripMenuItem.Visible = False
            FormFRF.DirectFrequencyAnalysisToolStripMenuItem.Visible = False
        End If


        VP.Focus()
        ' plfsrf_isloading is cleared before plfall_StandardView runs.
        plfsrf_isloading = False
        plfall_StandardView()

        If plfall_bShowProgress Then
            plfall_Progressbar.Value = 100
            VP.Invalidate()
            Refresh()
        End If

        ' Only on success does the progress display end here, and the bar is hidden.
        plfall_bShowProgress = False
        plfall_Progressbar.Visible = False

        Return True

    End Function

    ''' <summary>
    ''' Throws InvalidDataException when count is negative, or when count items of bytesPerItem
    ''' bytes would need more bytes than remain in the stream. Callers pass counts as Long (for
    ''' example anzahl_i + 1L), so adding one to a large Int32 bound does not overflow. Example:
    ''' 1000 Singles need 4000 bytes; with 3999 bytes left it throws, and the Catch in
    ''' plfsrf_OpenFile reports the failure.
    ''' </summary>
    Private Shared Sub plfsrf_CheckCount(ByVal reader As BinaryReader, ByVal count As Long, ByVal bytesPerItem As Long)
        If count < 0 OrElse count * bytesPerItem > reader.BaseStream.Length - reader.BaseStream.Position Then
            Throw New InvalidDataException()
        End If
    End Sub

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************

End Class
