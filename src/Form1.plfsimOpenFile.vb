' Loads a binary plfsim file into the form's shared model arrays and then rebuilds the 3D view and
' the user interface for it. plfsim_OpenFile checks the header string, which selects one of four
' layouts: plain, self-weight, self-weight with rotation, or with stress values. It then reads the
' array sizes, the view settings, the result and group tables, the optional self-weight load
' cases, the bulk geometry and result data, and the frequency curves, in the exact order the file
' stores them. After that it builds the render data and fills the grids, menus and status text.
' plfsim_CheckArrayLength guards each size read from the file, so a truncated file ends in the
' error path instead of in a huge allocation.
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.Runtime.InteropServices

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics
Imports devDept.Serialization
Imports System.IO
Imports System.Management
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' plfsim Datei öffnen

    Protected Friend Function plfsim_OpenFile(sFile As String, iNormalenausrichtung As eNormalsCorrection) As Boolean

        ' In autosave mode the caller's normal correction is ignored and complete correction is
        ' always used.
        If pla_bAutoSaveMode Then

            iNormalenausrichtung = eNormalsCorrection.Complete

        End If

        Dim Vertices_Number As Integer
        Dim strFileName, strFilePath, sHeader As String
        Dim sDummy As String = ""
        Dim sFile_PlfSim As String
        Dim dDummy As Double
        Dim bDummy As Boolean
        Dim biDummy As Byte
        Dim iTemp As Integer
        Dim i As Integer
        Dim sName As String
        Dim iDummy As UShort
        Dim iMax_ColA As Byte
        Dim SelfWeight_Vektor As Integer
        Dim iVektorMovePart As Integer
        ' Start time for the load duration shown in the status text at the end.
        Dim SystemStartTime As Date = DateTime.Now


        ' Resets the progress bar and repaints before the blocking read, so the user sees the bar
        ' at zero first.
        plfall_Progressbar.Value = 0

        VP.Invalidate()
        Me.Refresh()

        VP.AccurateTransparency = False

        strFileName = sFile
        strFilePath = ""
        sFile_PlfSim = ""
        ' A missing file returns False with the status cleared and no message shown.
        If File.Exists(sFile) = False Then
            StatusText = ""
            Return False
        End If


        ' Every length-prefixed string in the file (header, names) is decoded with this encoding,
        ' so the writer must use the same one for the names to read back unchanged.
        Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF7

        Try
            Using reader As New BinaryReader(File.Open(sFile, FileMode.Open, System.IO.FileAccess.Read), encoding)


                sHeader = reader.ReadString
                ' Only these four exact header strings are accepted. Each one fixes which optional
                ' sections follow, so a wrong flag would shift every later read.
                If sHeader = "renlania GmbH plfsim V2013.1.1.0.0.0" Or sHeader = "renlania GmbH plfsim V2013.1.1.1.0.0" Or sHeader = "renlania GmbH plfsim V2013.1.1.2.0.0" Or sHeader = "renlania GmbH plfsim V2013.1.1.0.1.0" Then
                    ' Clears all three flags first; the matching branch below then sets only the
                    ' ones its format version uses.
                    plfsim_isSelfWeight = False
                    plfsim_bhasStressValues = False
                    plfsim_bSelfWeightWithRotation = False

                    If sHeader = "renlania GmbH plfsim V2013.1.1.0.0.0" Then
                        plfsim_isSelfWeight = False
                        plfsim_bhasStressValues = False
                    End If

                    If sHeader = "renlania GmbH plfsim V2013.1.1.1.0.0" Then
                        plfsim_isSelfWeight = True
                        plfsim_bhasStressValues = False
                        plfsim_bSelfWeightWithRotation = False
                    End If

                    If sHeader = "renlania GmbH plfsim V2013.1.1.2.0.0" Then
                        plfsim_isSelfWeight = True
                        plfsim_bhasStressValues = False
                        plfsim_bSelfWeightWithRotation = True
                    End If

                    If sHeader = "renlania GmbH plfsim V2013.1.1.0.1.0" Then
                        plfsim_isSelfWeight = False
                        plfsim_bhasStressValues = True
                        plfsim_bSelfWeightWithRotation = False
                    End If

                Else
                    If plfall_iLanguage = eLanguage.Deutsch Then
                        sDummy = sFile & vbCrLf & "ist keine gültige *.plfsim-Datei"
                    Else
                        sDummy = sFile & vbCrLf & "is not a valid *.plfsim-file"
                    End If

                    ' Returns the Boolean default False. The current model is still intact here,
                    ' because nothing has been cleared yet, and leaving the Using block disposes
                    ' the reader.
                    MsgBox(sDummy, vbExclamation, Me.synoBex)
                    Exit Function

                End If

                ' The old model is discarded only after the header is accepted; from here on a
                ' later failure leaves the arrays partly replaced.
                VP.Entities.Clear()
                Reset_All()
                Call plfall_Init_Farbskala(plfsim_iColorScale, plfsim_bContourPlot, plfsim_FarbskalaR, plfsim_FarbskalaG, plfsim_FarbskalaB)

                plfall_Progressbar.Value = 5

                VP.Invalidate()
                Me.Refresh()


                'Vertices
                Vertices_Number = reader.ReadInt32

                ' The file stores upper indices, not counts, so ReDim below creates
                ' Vertices_Number + 1 floats; this cap rejects oversized meshes before any
                ' allocation.
                If Vertices_Number >= 10000000 Then
                    sDummy = ""
                    If plfall_iLanguage = eLanguage.Deutsch Then
                        sDummy = "Anzahl der Knoten zu groß"
                    Else
                        sDummy = "Too many vertices"
                    End If
                    MsgBox(sDummy, vbExclamation, Me.synoBex)
                    reader.Close()
                    Reset_All()
                    Exit Function
                End If


                ' pla_arrCurrentRES gets the same upper bound as the vertex array, one entry per
                ' coordinate.
                ReDim pla_arrVertices(Vertices_Number)
                ReDim pla_arrCurrentRES(UBound(pla_arrVertices))

                ' Triangles
                Vertices_Number = reader.ReadInt32
                ' Each size is followed by a check against the remaining stream length. The byte
                ' figure is the smallest encoded size of one record: 4 for an Int32, 2 for a
                ' UInt16, 21 for a result record (string prefix 1 + three Int32 + one Double), and
                ' 32 for a group record (two string prefixes + two Booleans + seven Int32).
                plfsim_CheckArrayLength(reader, Vertices_Number, 4)
                ReDim pla_arrTriangles(Vertices_Number)

                ' Results
                Vertices_Number = reader.ReadInt32
                plfsim_CheckArrayLength(reader, Vertices_Number, 21)
                ReDim pla_arrResults(Vertices_Number)

                ' Groups
                Vertices_Number = reader.ReadInt32
                plfsim_CheckArrayLength(reader, Vertices_Number, 32)
                ReDim pla_arrGroups(Vertices_Number)

                ' Results_Data
                Vertices_Number = reader.ReadInt32
                plfsim_CheckArrayLength(reader, Vertices_Number, 2)
                ReDim pla_arrResultData(Vertices_Number)

                ' One stress byte per three result values. For example, a ResultData upper index
                ' of 8 gives 9 values, so (8 + 1) \ 3 - 1 = 2, which is three stress entries. The
                ' bytes themselves come last in the file.
                If plfsim_bhasStressValues Then
                    ReDim pla_arrStressData((Vertices_Number + 1) \ 3 - 1)
                End If

                ' Edges
                Vertices_Number = reader.ReadInt32
                plfsim_CheckArrayLength(reader, Vertices_Number, 4)
                ReDim pla_arrEdges(Vertices_Number)

                ' The view block follows: amplification, then the orientation mode, a
                ' quaternion-like rotation, a target point, the distance and two zoom-out values,
                ' read field by field in file order.
                plfsim_sngAmplification = reader.ReadDouble()        'Amplifikation

                'Ausrichtung der Standard-Zahnrad-Ansichten
                plfall_OrientationMode = reader.ReadInt32()      'Mode
                plfall_StandardView_CameraRotationX = reader.ReadDouble()        'CameraRotationX
                plfall_StandardView_CameraRotationY = reader.ReadDouble()        'CameraRotationY
                plfall_StandardView_CameraRotationZ = reader.ReadDouble()        'CameraRotationZ
                plfall_StandardView_CameraRotationW = reader.ReadDouble()        'CameraRotationW
                plfall_StandardView_CameraTargetX = reader.ReadDouble()        'CameraTargetX
                plfall_StandardView_CameraTargetY = reader.ReadDouble()        'CameraTargetY
                plfall_StandardView_CameraTargetZ = reader.ReadDouble()        'CameraTargetZ
                plfall_StandardView_CameraDistance = reader.ReadDouble()        'CameraDistance
                plfall_StandardView_ZoomOut_Perspective = reader.ReadInt32()     'ZoomOut_Perspective
                plfall_StandardView_ZoomOut_Ortho = reader.ReadInt32()     'ZoomOut_Ortho

                ' With bkundenversion set, the stored zoom-out values are read, so the stream
                ' stays aligned, and then discarded.
                If bkundenversion = True Then
                    plfall_StandardView_ZoomOut_Perspective = 0
                    plfall_StandardView_ZoomOut_Ortho = 0
                End If

                'results
                For i = 0 To UBound(pla_arrResults)
                    sName = reader.ReadString
                    pla_arrResults(i).Name = sName
                    ' The flag is stored as an Int32; any nonzero value converts to True.
                    bDummy = reader.ReadInt32
                    pla_arrResults(i).isStatic = bDummy
                    iTemp = reader.ReadInt32
                    pla_arrResults(i).ResultStart = iTemp
                    iTemp = reader.ReadInt32
                    pla_arrResults(i).ResultEnde = iTemp
                    dDummy = reader.ReadDouble
                    pla_arrResults(i).MaxDeformation = dDummy
                    ' Freshly loaded results are never marked for deletion.
                    pla_arrResults(i).bShallBeDeleted = False
                Next


                ' Group records hold German and English names, visibility and beam flags, an RGB
                ' colour and triangle and edge index ranges.
                For i = 0 To UBound(pla_arrGroups)

                    pla_arrGroups(i).Name_Deutsch = reader.ReadString()
                    pla_arrGroups(i).Name_Englisch = reader.ReadString()


                    ' The stored visibility must still be read to advance the stream, but it is
                    ' overwritten with True at the end of the loop.
                    pla_arrGroups(i).bShow = reader.ReadBoolean
                    pla_arrGroups(i).isBeams = reader.ReadBoolean

                    pla_arrGroups(i).ColorR = reader.ReadInt32
                    pla_arrGroups(i).ColorG = reader.ReadInt32
                    pla_arrGroups(i).ColorB = reader.ReadInt32
                    pla_arrGroups(i).TriangleStart = reader.ReadInt32
                    pla_arrGroups(i).TriangleEnde = reader.ReadInt32
                    pla_arrGroups(i).EdgeStart = reader.ReadInt32
                    pla_arrGroups(i).EdgeEnde = reader.ReadInt32

                    ' For beam groups the stored edge range is discarded and set to 0..0.
                    If pla_arrGroups(i).isBeams Then
                        pla_arrGroups(i).EdgeStart = 0
                        pla_arrGroups(i).EdgeEnde = 0
                    End If
                    pla_arrGroups(i).bShow = True


                Next

                ' The self-weight section is present only in the two self-weight header versions;
                ' it holds a load-case count and the load cases, then a count and one Boolean per
                ' movable part.
                If plfsim_isSelfWeight Then

                    Dim bIstMitRotation As Boolean = False
                    Dim LoadCase_Struc As struc_SelfWeightLoadCase

                    Vertices_Number = reader.ReadInt32
                    plfsim_SelfWeightLoadCase.Clear()
                    For SelfWeight_Vektor = 0 To Vertices_Number - 1
                        LoadCase_Struc = New struc_SelfWeightLoadCase
                        LoadCase_Struc.Name = reader.ReadString()
                        LoadCase_Struc.iframe = reader.ReadInt32
                        LoadCase_Struc.DX = reader.ReadDouble
                        LoadCase_Struc.DY = reader.ReadDouble
                        LoadCase_Struc.DZ = reader.ReadDouble
                        ' The seven rotation fields exist in the file only for the rotation
                        ' version; otherwise they are zero-filled so later code can treat every
                        ' load case alike.
                        If plfsim_bSelfWeightWithRotation Then
                            LoadCase_Struc.X0 = reader.ReadDouble
                            LoadCase_Struc.Y0 = reader.ReadDouble
                            LoadCase_Struc.Z0 = reader.ReadDouble
                            LoadCase_Struc.X1 = reader.ReadDouble
                            LoadCase_Struc.Y1 = reader.ReadDouble
                            LoadCase_Struc.Z1 = reader.ReadDouble
                            LoadCase_Struc.Da = reader.ReadDouble
                            ' Remembers whether any load case actually carries a nonzero rotation
                            ' angle.
                            If LoadCase_Struc.Da <> 0 Then
                                bIstMitRotation = True
                            End If
                        Else
                            LoadCase_Struc.X0 = 0
                            LoadCase_Struc.Y0 = 0
                            LoadCase_Struc.Z0 = 0
                            LoadCase_Struc.X1 = 0
                            LoadCase_Struc.Y1 = 0
                            LoadCase_Struc.Z1 = 0
                            LoadCase_Struc.Da = 0
                        End If
                        plfsim_SelfWeightLoadCase.Add(LoadCase_Struc)

                    Next

                    'Information, welche Teile bewegt werden 
                    Vertices_Number = reader.ReadInt32
                    plfsim_SelfWeightMoveParts.Clear()
                    For iVektorMovePart = 0 To Vertices_Number - 1
                        plfsim_SelfWeightMoveParts.Add(reader.ReadBoolean)
                    Next

                    ' If the file is the rotation version but every Da is zero, the case is
                    ' downgraded to plain self-weight.
                    If plfsim_bSelfWeightWithRotation Then
                        If bIstMitRotation = False Then

                            plfsim_bSelfWeightWithRotation = False

                        End If
                    End If


                End If

                'Vertices
                For i = 0 To UBound(pla_arrVertices)
                    ' Vertex coordinates are stored as Single and widened to Double, three values
                    ' per vertex.
                    dDummy = reader.ReadSingle
                    pla_arrVertices(i) = dDummy
                Next


                'Triangles
                For i = 0 To UBound(pla_arrTriangles)
                    ' Triangles hold three vertex indices each and edges hold two, as the count
                    ' formulas in the status text assume.
                    iTemp = reader.ReadInt32
                    pla_arrTriangles(i) = iTemp
                Next

                'Edges
                For i = 0 To UBound(pla_arrEdges)
                    iTemp = reader.ReadInt32
                    pla_arrEdges(i) = iTemp
                Next


                'ResultData
                For i = 0 To UBound(pla_arrResultData)
                    ' Result values are 16-bit codes mapped linearly to about -1..+1. For example,
                    ' 0 gives (0 - 32768) / 65535 * 2 ≈ -1.00002, 32768 gives 0, and 65535 gives
                    ' 32767 / 65535 * 2 ≈ 0.99998.
                    iDummy = reader.ReadUInt16

                    dDummy = ((Convert.ToDouble(iDummy) - 32768.0) / 65535.0 * 2.0)
                    pla_arrResultData(i) = dDummy
                Next

                'Frequency-Result-Name
                sDummy = reader.ReadString
                plfall_arrFREQ_Name = sDummy
                'Frequency-Result
                iTemp = reader.ReadInt32
                ' A missing frequency axis hides the FRF menu item for bkundenversion builds; the
                ' visibility is decided again further down.
                If iTemp <= -1 Then
                    If bkundenversion = True Then
                        TSM_plfsim_ShowFRF.Visible = False
                    End If
                Else
                    plfsim_CheckArrayLength(reader, iTemp, 4)
                    ReDim plfall_arrFREQ(iTemp)
                    For i = 0 To iTemp
                        plfall_arrFREQ(i) = reader.ReadSingle
                    Next
                    TSM_plfsim_ShowFRF.Visible = True
                End If

                'GXXREL-Result-Name
                sDummy = reader.ReadString
                plfall_arrGXXREL_Name = sDummy
                'GXXREL-Result
                iTemp = reader.ReadInt32
                If iTemp <= -1 Then
                Else
                    plfsim_CheckArrayLength(reader, iTemp, 4)
                    ReDim plfall_arrGXXREL(iTemp)
                    For i = 0 To iTemp
                        plfall_arrGXXREL(i) = reader.ReadSingle
                    Next
                End If

                'GXXRELPhase-Result-Name
                sDummy = reader.ReadString
                plfall_arrGXXRELPhase_Name = sDummy
                'GXXRELPhase-Result
                iTemp = reader.ReadInt32
                If iTemp <= -1 Then
                Else
                    plfsim_CheckArrayLength(reader, iTemp, 4)
                    ReDim plfall_arrGXXRELPhase(iTemp)
                    For i = 0 To iTemp
                        plfall_arrGXXRELPhase(i) = reader.ReadSingle
                    Next
                End If


                'GYYREL-Result-Name
                sDummy = reader.ReadString
                plfall_arrGYYREL_Name = sDummy
                'GYYREL-Result
                iTemp = reader.ReadInt32
                If iTemp <= -1 Then
                Else
                    plfsim_CheckArrayLength(reader, iTemp, 4)
                    ReDim plfall_arrGYYREL(iTemp)
                    For i = 0 To iTemp
                        plfall_arrGYYREL(i) = reader.ReadSingle
                    Next
                End If


                'GYYRELPhase-Result-Name
                sDummy = reader.ReadString
                plfall_arrGYYRELPhase_Name = sDummy
                'GYYRELPhase-Result
                iTemp = reader.ReadInt32
                If iTemp <= -1 Then
                Else
                    plfsim_CheckArrayLength(reader, iTemp, 4)
                    ReDim plfall_arrGYYRELPhase(iTemp)
                    For i = 0 To iTemp
                        plfall_arrGYYRELPhase(i) = reader.ReadSingle
                    Next
                End If


                'GZZREL-Result-Name
                sDummy = reader.ReadString
                plfall_arrGZZREL_Name = sDummy
                'GZZREL-Result
                iTemp = reader.ReadInt32
                If iTemp <= -1 Then
                Else
                    plfsim_CheckArrayLength(reader, iTemp, 4)
                    ReDim plfall_arrGZZREL(iTemp)
                    For i = 0 To iTemp
                        plfall_arrGZZREL(i) = reader.ReadSingle
                    Next
                End If


                'GZZRELPhase-Result-Name
                sDummy = reader.ReadString
                plfall_arrGZZRELPhase_Name = sDummy
                'GZZRELPhase-Result
                iTemp = reader.ReadInt32
                If iTemp <= -1 Then
                Else
                    plfsim_CheckArrayLength(reader, iTemp, 4)
                    ReDim plfall_arrGZZRELPhase(iTemp)
                    For i = 0 To iTemp
                        plfall_arrGZZRELPhase(i) = reader.ReadSingle
                    Next
                End If


                'Result-Links
                iTemp = reader.ReadInt32

                ' The file stores the number of links, so iTemp - 1 is passed as the upper index.
                ' The minimum record size of 12 is a string prefix of 1, a Double of 8 and three
                ' Booleans.
                plfsim_CheckArrayLength(reader, iTemp - 1, 12)
                ReDim plfall_ResultLinks(iTemp)
                ' Slot 0 is a blank placeholder; the file's links fill slots 1..iTemp.
                plfall_ResultLinks(0).ResultName = ""
                plfall_ResultLinks(0).Frequency = 0
                plfall_ResultLinks(0).bx = False
                plfall_ResultLinks(0).by = False
                plfall_ResultLinks(0).bz = False

                For i = 1 To iTemp
                    sDummy = reader.ReadString
                    plfall_ResultLinks(i).ResultName = sDummy
                    dDummy = reader.ReadDouble
                    plfall_ResultLinks(i).Frequency = dDummy
                    bDummy = reader.ReadBoolean
                    plfall_ResultLinks(i).bx = bDummy
                    bDummy = reader.ReadBoolean
                    plfall_ResultLinks(i).by = bDummy
                    bDummy = reader.ReadBoolean
                    plfall_ResultLinks(i).bz = bDummy

                Next


                'FRF-X-Achse

                plfall_FRF_XAxis_min = reader.ReadDouble
                plfall_FRF_XAxis_max = reader.ReadDouble
                plfall_FRF_XAxis_Interval = reader.ReadDouble

                'FRF-Y-Achse
                plfall_FRF_YAxis_min = reader.ReadDouble
                plfall_FRF_YAxis_max = reader.ReadDouble
                plfall_FRF_YAxis_Interval = reader.ReadDouble


                ' Keeps copies of the file's axis limits so the FRF axes can later go back to
                ' them.
                plfall_FRF_XAxis_min_default = plfall_FRF_XAxis_min
                plfall_FRF_XAxis_max_default = plfall_FRF_XAxis_max
                plfall_FRF_XAxis_Interval_default = plfall_FRF_XAxis_Interval
                plfall_FRF_YAxis_min_default = plfall_FRF_YAxis_min
                plfall_FRF_YAxis_max_default = plfall_FRF_YAxis_max
                plfall_FRF_YAxis_Interval_default = plfall_FRF_YAxis_Interval

                iMax_ColA = 0

                ' Stress bytes are the last section and are read only for the stress version,
                ' filling the array sized earlier from ResultData.
                If plfsim_bhasStressValues = True Then
                    'StressValues
                    For i = 0 To UBound(pla_arrStressData)
                        biDummy = reader.ReadByte

                        pla_arrStressData(i) = biDummy
                        If biDummy > iMax_ColA Then
                            iMax_ColA = biDummy
                        End If

                    Next
                End If

                reader.Close()

            End Using


        Catch ex As Exception
            ' Every exception lands here, including the EndOfStreamException from
            ' plfsim_CheckArrayLength for a truncated file, and is reported with the same
            ' access-denied text before returning False.
            Dim sLan As String = ""

            Select Case plfall_iLanguage
                Case eLanguage.Deutsch
                    sLan = "Zugriff verweigert" & vbCrLf & vbCrLf & sFile
                Case Else
                    sLan = "Access denied" & vbCrLf & vbCrLf & sFile
            End Select

            MessageBox.Show(Me, sLan, Me.synoBex, MessageBoxButtons.OK, MessageBoxIcon.Error)
            StatusText = ""
            Return False

        End Try


        ' Progressbar.
        plfall_Progressbar.Value = 10
        VP.Invalidate()
        Me.Refresh()

        ' Builds the render data from the freshly filled arrays, honouring the decimation flag and
        ' the normal correction chosen above.
        plfsim_Init_VBO_Data(plfsim_OpenWithMeshDecimation, iNormalenausrichtung)


        plfall_Progressbar.Value = 100
        VP.Invalidate()
        Me.Refresh()


        VP.Rendered.ShowEdges = False

        If plfall_bShadows = True Then
            ' The shadow mode is set on the shaded display settings, so VP.Rendered must be of
            ' that type here.
            CType(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.Realistic
        Else
            CType(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
        End If

        plfall_iDisplayMode = eDisplaymode.plfsim


        ' The display mode is set before the toolbars are built and the grids filled.
        Call plfall_Erzeugung_Toolbars(False)
        Call plfall_Activate_UserButtons(True, True, True, True, True, True, True)


        Call plfsim_Fill_DataGrids()


        'pla_arrResults. Combobox sowie Result-Tabelle auf erstes Result setzen

        With Form_Results.DG_Results
            .ClearSelection()
            ' Selects the first result row; this relies on plfsim_Fill_DataGrids having created at
            ' least one row.
            .Rows(0).Selected = True
        End With

        With Form_Groups.DG_Groups
            .ClearSelection()
        End With


        ' The default shown result is index 0. In self-weight mode the loop below takes the last
        ' load case whose iframe is 0, because it does not stop at the first match; for iframes
        ' [0, 1, 0] it picks index 2.
        plfsim_iresult = 0

        If plfsim_isSelfWeight Then
            For SelfWeight_Vektor = 0 To plfsim_SelfWeightLoadCase.Count - 1

                If plfsim_SelfWeightLoadCase(SelfWeight_Vektor).iframe = 0 Then

                    plfsim_iresult = SelfWeight_Vektor
                    plfsim_SelfWeight_dX = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).DX
                    plfsim_SelfWeight_dY = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).DY
                    plfsim_SelfWeight_dZ = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).DZ
                    plfsim_SelfWeight_X0 = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).X0
                    plfsim_SelfWeight_Y0 = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).Y0
                    plfsim_SelfWeight_Z0 = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).Z0
                    plfsim_SelfWeight_X1 = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).X1
                    plfsim_SelfWeight_Y1 = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).Y1
                    plfsim_SelfWeight_Z1 = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).Z1
                    plfsim_SelfWeight_DA = plfsim_SelfWeightLoadCase(SelfWeight_Vektor).DA

                End If

            Next

            ' Likewise takes the last load case with iframe 1 as the second result; for [0, 1, 0]
            ' that is index 1. If none has iframe 1, plfsim_iresult2 keeps its previous value.
            For SelfWeight_Vektor = 0 To plfsim_SelfWeightLoadCase.Count - 1

                If plfsim_SelfWeightLoadCase(SelfWeight_Vektor).iframe = 1 Then
                    plfsim_iresult2 = SelfWeight_Vektor
                End If

            Next

            ' The undeformed self-weight structure and its deformation colours are set up before
            ' the result is shown.
            Call plfsim_Set_Undeformed_Structure_SelfWeight()

            Call plfsim_SetDeformColors_SelfWeight()


        End If


        Call plfsim_Mesh_Show_Result(plfsim_iresult, 8, False, False)

        ' The standard view is applied twice, first with False and then with True.
        Set_Standard_View(False)
        Set_Standard_View(True)

        plfall_Progressbar.Value = 100
        VP.Invalidate()
        Me.Refresh()


        plfall_bFileIsRead = True


        ' With bkundenversion set, import and both save items are hidden; settings stay visible in
        ' both cases.
        If bkundenversion = False Then
            TSMSide_Settings.Visible = True
            TSM_ImportPLA.Visible = True
            TSMSide_Save.Visible = True
            TSMSide_SaveAs.Visible = True
        Else
            TSMSide_Settings.Visible = True
            TSM_ImportPLA.Visible = False
            TSMSide_SaveAs.Visible = False
            TSMSide_Save.Visible = False
        End If


        ' A mesh opened with decimation cannot be saved from this state; both save items are
        ' disabled.
        If plfsim_OpenWithMeshDecimation = True Then

            TSMSide_Save.Enabled = False
            TSMSide_SaveAs.Enabled = False

        Else

            TSMSide_Save.Enabled = True
            TSMSide_SaveAs.Enabled = True

        End If

        ' Both branches start with displacement colours checked and stress display off. The stress
        ' item is enabled only when the file carries stress values.
        If plfsim_bhasStressValues = False Then

            TSM_plfsim_FiniteElementColorsOff.Enabled = True
            TSM_plfsim_FiniteElementColorsOffChecked = False
            TSM_plfsim_FiniteElementColorsDisplacement.Enabled = True
            TSM_plfsim_FiniteElementColorsDisplacementChecked = True
            TSM_plfsim_FiniteElementColorsStress.Enabled = False
            TSM_plfsim_FiniteElementColorsStressChecked = False
            plfsim_bShowStress = False

        End If

        If plfsim_bhasStressValues = True Then

            TSM_plfsim_FiniteElementColorsOff.Enabled = True
            TSM_plfsim_FiniteElementColorsOffChecked = False
            TSM_plfsim_FiniteElementColorsDisplacement.Enabled = True
            TSM_plfsim_FiniteElementColorsDisplacementChecked = True
            TSM_plfsim_FiniteElementColorsStress.Enabled = True
            TSM_plfsim_FiniteElementColorsStressChecked = False
            plfsim_bShowStress = False

        End If

        ' These FRF menu entries are always hidden after a plfsim file loads.
        FormFRF.ToolStripSeparator1.Visible = False
        FormFRF.AlleTeileToolStripMenuItem.Visible = False
        FormFRF.PunktToolStripMenuItem.Visible = False
        FormFRF.EingeblendeteTeileToolStripMenuItem.Visible = False
        FormFRF.ToolStripSeparator2.Visible = False
        FormFRF.ModeShapesToolStripMenuItem.Visible = False
        FormFRF.DirectFrequencyAnalysisToolStripMenuItem.Visible = False


        ' The results and FRF items are first made visible and then hidden again by the two checks
        ' below.
        TSM_plfsim_ShowResults.Visible = True
        TSM_plfsim_ShowFRF.Visible = True


        ' Self-weight files have no result table or FRF view, so both items are hidden and an open
        ' results window is closed.
        If plfsim_isSelfWeight Then
            TSM_plfsim_ShowResults.Visible = False
            TSM_plfsim_ShowFRF.Visible = False
            If Form_Results.Visible Then
                Form_Results.Close()
            End If
        End If

        ' An empty frequency name means no FRF curve was loaded, so the FRF item is hidden and its
        ' window closed.
        If plfall_arrFREQ_Name = "" Then
            TSM_plfsim_ShowFRF.Visible = False
            If FormFRF.Visible Then
                FormFRF.Close()
            End If
        End If


        Call plfall_Init_CMS()

        Dim SystemEndTime As TimeSpan = DateTime.Now - SystemStartTime
        ' Elapsed seconds with one decimal; for example, 2345 ms becomes 2.3, with the decimal
        ' separator taken from the current culture.
        Dim SystemTime As String = Format(SystemEndTime.TotalMilliseconds / 1000, "0.0")
        If plfsim_OpenWithMeshDecimation = False Then

            If plfall_iLanguage = eLanguage.Deutsch Then
                ' Counts come from the array sizes. For example, a vertex upper index of 29 holds
                ' 30 floats and gives 10 vertices, and an edge upper index of 9 gives 5 edges. The
                ' / operator yields a Double, so a size that is not a multiple would show a
                ' fraction.
                sFile_PlfSim = strFileName & " geöffnet  (" & _
                                            CStr((UBound(pla_arrVertices) + 1) / 3) & " Knoten, " & _
                                            CStr((UBound(pla_arrTriangles) + 1) / 3) & " Dreiecke, " & _
                                            CStr((UBound(pla_arrEdges) + 1) / 2) & " Linien) in " & _
                                            SystemTime & " s"
            Else
                sFile_PlfSim = strFileName & " opened  (" & _
                                            CStr((UBound(pla_arrVertices) + 1) / 3) & " vertices, " & _
                                            CStr((UBound(pla_arrTriangles) + 1) / 3) & " triangles, " & _
                                            CStr((UBound(pla_arrEdges) + 1) / 2) & " edges) in " & _
                                            SystemTime & " s"
            End If

            plfall_Dateibeschreibung_Deutsch = "Knoten: " & CStr((UBound(pla_arrVertices) + 1) / 3) & vbCrLf & "Dreiecke: " & CStr((UBound(pla_arrTriangles) + 1) / 3) & vbCrLf & "Linien: " & (1 + UBound(pla_arrEdges)) / 2

            plfall_Dateibeschreibung_Englisch = "Vertices: " & CStr((UBound(pla_arrVertices) + 1) / 3) & vbCrLf & "Triangles: " & CStr((UBound(pla_arrTriangles) + 1) / 3) & vbCrLf & "Lines: " & (1 + UBound(pla_arrEdges)) / 2

        Else

            ' With decimation the vertex and triangle counts and their reduction percentages come
            ' from the plfsim_Decimated values; the edge count is still taken from pla_arrEdges.
            If plfall_iLanguage = eLanguage.Deutsch Then
                sFile_PlfSim = strFileName & " geöffnet  (" & _
                                            CStr(plfsim_DecimatedNodeNumber) & " Knoten (-" & Format(plfsim_DecimatedNodesPercentage, "0") & "%), " & _
                                            CStr(plfsim_DecimatedTriangleNumber) & " Dreiecke (-" & Format(plfsim_DecimatedTrianglesPercentage, "0") & "%), " & _
                                            (1 + UBound(pla_arrEdges)) / 2 & " Linien) in " & _
                                            SystemTime & " s"
            Else
                sFile_PlfSim = strFileName & " opended  (" & _
                                            CStr(plfsim_DecimatedNodeNumber) & " vertices (-" & Format(plfsim_DecimatedNodesPercentage, "0") & "%), " & _
                                            CStr(plfsim_DecimatedTriangleNumber) & " triangles (-" & Format(plfsim_DecimatedTrianglesPercentage, "0") & "%), " & _
                                            (1 + UBound(pla_arrEdges)) / 2 & " edges) in " & _
                                            SystemTime & " s"
            End If

            plfall_Dateibeschreibung_Deutsch = "Knoten: " & CStr(plfsim_DecimatedNodeNumber) & vbCrLf & "Dreiecke: " & CStr(plfsim_DecimatedTriangleNumber) & vbCrLf & "Linien: " & (1 + UBound(pla_arrEdges)) / 2

            plfall_Dateibeschreibung_Englisch = "Vertices: " & CStr(plfsim_DecimatedNodeNumber) & vbCrLf & "Triangles: " & CStr(plfsim_DecimatedTriangleNumber) & vbCrLf & "Lines: " & (1 + UBound(pla_arrEdges)) / 2


        End If
        ' The load summary becomes the status text, and the file name goes into the window title.
        StatusText = sFile_PlfSim

        Me.Text = Me.synoBex & " - " & strFileName


        ' Decimation applies to this one load only; the next open starts without it unless it is
        ' set again.
        plfsim_OpenWithMeshDecimation = False

        plfall_Progressbar.Visible = False
        VP.Invalidate()
        Me.Refresh()

        ' The results window is opened only for files that are not self-weight; the groups window
        ' is opened for every file.
        If Form_Results.Visible = False Then
            If plfsim_isSelfWeight = False Then

                Form_Results.Show(Me)
                Form_Results.TopLevel = True
            End If

        End If

        If Form_Groups.Visible = False Then
            Form_Groups.Show(Me)
            Form_Groups.TopLevel = True

        End If

        Return True

    End Function

    ''' <summary>
    ''' Throws EndOfStreamException when iUpperIndex + 1 items of at least iBytesPerItem bytes each
    ''' cannot fit in the unread rest of the stream. For example, with upper index 99, 4 bytes per
    ''' item and 300 bytes left, 100 &gt; 300 \ 4 = 75, so it throws. CLng keeps iUpperIndex + 1
    ''' from overflowing when the file holds Int32.MaxValue. A negative index such as -1 passes
    ''' because 0 items always fit.
    ''' </summary>
    Private Shared Sub plfsim_CheckArrayLength(reader As BinaryReader, iUpperIndex As Integer, iBytesPerItem As Integer)
        If CLng(iUpperIndex) + 1 > (reader.BaseStream.Length - reader.BaseStream.Position) \ iBytesPerItem Then
            Throw New EndOfStreamException()
        End If
    End Sub


End Class
