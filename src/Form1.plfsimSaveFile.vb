' Reads and writes one binary layout. In order, it holds a version string, a header of array
' bounds and view settings, result records and groups. Then come optional self-weight data,
' vertices, triangles and edges, quantized result data, frequency-response sections and optional
' stress values. plfsim_SaveFile writes all of it from the shared pla_, plfall_ and plfsim_ state
' and leaves out results flagged for deletion. plfsim_Import_Geometry follows the same layout up
' to the edges, and plfsim_Import_View stops after the header. All three use the same UTF-7
' encoding, which the length-prefixed strings depend on.
Imports System.IO
Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces groups, triangles and edges from a saved file, and replaces vertex coordinates only
    ''' when bOverwriteNodes is True. Result records and self-weight data are read past, and nothing
    ''' after the edges is read. Arrays change only when the version string is accepted and the
    ''' stored vertex bound equals UBound(pla_arrVertices), so the import never changes the node
    ''' count.
    ''' </summary>
    Public Sub plfsim_Import_Geometry(ByVal sFile As String, ByVal bOverwriteNodes As Boolean)

        Dim descriptionVersion As String


        Dim dummyB As Boolean
        Dim dummyD As Double
        Dim dummyI, idummy As Integer
        Dim dummyS As Single
        Dim sFILE_short As String = sFile
        Dim s As String
        Dim sMSG As String = ""

        ' A missing file returns silently, without a message.
        If File.Exists(sFile) = False Then Exit Sub

        ' Must match the encoding plfsim_SaveFile writes with, since ReadString decodes the
        ' length-prefixed bytes with it; any other encoding would garble names and version
        ' strings.
        Dim encoding As Encoding = Encoding.UTF7
        Using reader As BinaryReader = New BinaryReader(File.Open(sFile, FileMode.Open, FileAccess.Read), encoding)

            'Dateiversion und Geometrieversion prüfen
            descriptionVersion = reader.ReadString()

            ' Only these four header strings are accepted; any other text stops the import with a
            ' message before anything is changed, and Exit Sub inside Using still disposes the
            ' reader.
            If descriptionVersion <> "renlania GmbH plfsim V2013.1.1.0.0.0" And
               descriptionVersion <> "renlania GmbH plfsim V2013.1.1.1.0.0" And
               descriptionVersion <> "renlania GmbH plfsim V2013.1.1.2.0.0" And
               descriptionVersion <> "renlania GmbH plfsim V2013.1.1.0.1.0" Then

                If plfall_iLanguage = eLanguage.Deutsch Then
                    s = sFile & vbCrLf & "ist keine gültige *.plfsim-Datei"
                Else
                    s = sFile & vbCrLf & "is not a valid *.plfsim-file"
                End If
                MsgBox(s, vbExclamation + vbOKOnly + vbDefaultButton1, synoBex)
                Exit Sub
            End If

            Dim freqCount As Integer
            Dim GlobalRELCount As Integer
            Dim bhasGravity As Boolean = False
            Dim bIsDynamic As Boolean = False
            Dim bHasTranslation As Boolean = False

            ' The version picks the optional sections: V2013.1.1.1.0.0 and V2013.1.1.2.0.0 carry
            ' self-weight data, and only V2013.1.1.2.0.0 adds seven translation values per load
            ' case. The stress values of V2013.1.1.0.1.0 lie after the edges, which this method
            ' never reaches.
            If descriptionVersion = "renlania GmbH plfsim V2013.1.1.0.0.0" Then bhasGravity = False : bIsDynamic = False
            If descriptionVersion = "renlania GmbH plfsim V2013.1.1.1.0.0" Then bhasGravity = True : bIsDynamic = False : bHasTranslation = False
            If descriptionVersion = "renlania GmbH plfsim V2013.1.1.2.0.0" Then bhasGravity = True : bIsDynamic = False : bHasTranslation = True
            If descriptionVersion = "renlania GmbH plfsim V2013.1.1.0.1.0" Then bhasGravity = False : bIsDynamic = True : bHasTranslation = False

            'HEADER lesen
            idummy = reader.ReadInt32

            ' The first header value is the vertex bound (UBound, not the length), so 300 stored
            ' coordinates give 299; any other bound shows the mismatch message and leaves all
            ' arrays as they were.
            If idummy = pla_arrVertices.Length - 1 Then

                ' The bound is unchanged here, so this keeps the array; triangles and edges take
                ' the file's bounds, and groups are emptied because that ReDim has no Preserve.
                ReDim Preserve pla_arrVertices(idummy)
                idummy = reader.ReadInt32
                ReDim Preserve pla_arrTriangles(idummy)
                idummy = reader.ReadInt32
                ' Number of result records minus one, since plfsim_SaveFile writes
                ' UBound(pla_arrResults) less the deleted count: 5 results with 2 deleted give 2,
                ' and the loop below reads 3 records.
                freqCount = idummy
                idummy = reader.ReadInt32
                ReDim pla_arrGroups(idummy)
                ' Bound of the stored result data, which this method never reads.
                idummy = reader.ReadInt32 'dummy
                idummy = reader.ReadInt32
                ReDim pla_arrEdges(idummy)
                ' View settings take effect as they are read, before the rest of the file has been
                ' read.
                plfsim_sngAmplification = reader.ReadDouble()
                plfall_OrientationMode = reader.ReadInt32()
                plfall_StandardView_CameraRotationX = reader.ReadDouble()
                plfall_StandardView_CameraRotationY = reader.ReadDouble()
                plfall_StandardView_CameraRotationZ = reader.ReadDouble()
                plfall_StandardView_CameraRotationW = reader.ReadDouble()
                plfall_StandardView_CameraTargetX = reader.ReadDouble()
                plfall_StandardView_CameraTargetY = reader.ReadDouble()
                plfall_StandardView_CameraTargetZ = reader.ReadDouble()
                plfall_StandardView_CameraDistance = reader.ReadDouble()
                plfall_StandardView_ZoomOut_Perspective = reader.ReadInt32()
                plfall_StandardView_ZoomOut_Ortho = reader.ReadInt32()
                ' Each record is name, static flag, start, end and maximum deformation, read only
                ' to move the stream past them; descriptionVersion is reused as scratch.
                For i = 0 To freqCount
                    descriptionVersion = reader.ReadString()
                    idummy = reader.ReadInt32
                    idummy = reader.ReadInt32
                    idummy = reader.ReadInt32
                    dummyD = CSng(reader.ReadDouble())
                Next
                ' Field order must stay identical to the group loop in plfsim_SaveFile.
                For i As Integer = 0 To UBound(pla_arrGroups)
                    pla_arrGroups(i).Name_Deutsch = reader.ReadString()
                    pla_arrGroups(i).Name_Englisch = reader.ReadString()
                    pla_arrGroups(i).bShow = reader.ReadBoolean()
                    pla_arrGroups(i).isBeams = reader.ReadBoolean()
                    pla_arrGroups(i).ColorR = reader.ReadInt32
                    pla_arrGroups(i).ColorG = reader.ReadInt32
                    pla_arrGroups(i).ColorB = reader.ReadInt32
                    pla_arrGroups(i).TriangleStart = reader.ReadInt32
                    pla_arrGroups(i).TriangleEnde = reader.ReadInt32
                    pla_arrGroups(i).EdgeStart = reader.ReadInt32()
                    pla_arrGroups(i).EdgeEnde = reader.ReadInt32()
                    ' Overrides the stored visibility, so every imported group starts visible.
                    pla_arrGroups(i).bShow = True
                Next
                ' The grid is rebuilt with one row per group in group order, which plfsim_SaveFile
                ' relies on when it copies names back by row index.
                Form_Groups.DG_Groups.Rows.Clear()

                If pla_arrGroups Is Nothing Then
                Else
                    For i As Integer = 0 To UBound(pla_arrGroups)
                        ' Only the current language's name is shown; the other name stays in the
                        ' group and is saved unchanged.
                        If plfall_iLanguage = eLanguage.Englisch Then
                            'Datagrid
                            Form_Groups.DG_Groups.Rows.Add(pla_arrGroups(i).bShow,
                                           Trim(pla_arrGroups(i).Name_Englisch))
                        End If
                        If plfall_iLanguage = eLanguage.Deutsch Then
                            'Datagrid
                            Form_Groups.DG_Groups.Rows.Add(pla_arrGroups(i).bShow,
                                           Trim(pla_arrGroups(i).Name_Deutsch))
                        End If
                    Next
                End If

                ' Load cases and move-part flags are read only to reach the vertices; none of them
                ' are kept.
                If bhasGravity Then
                    'Lastfälle Eigengewicht

                    dummyI = reader.ReadInt32
                    ' A count of 0 reads no cases; V2013.1.1.1.0.0 records end after DZ, so the
                    ' translation values are read only when the header announced them.
                    For i As Integer = 0 To dummyI - 1
                        Dim p_SelfWeightLoadCase As New struc_SelfWeightLoadCase
                        p_SelfWeightLoadCase.Name = reader.ReadString()
                        p_SelfWeightLoadCase.iframe = reader.ReadInt32
                        p_SelfWeightLoadCase.DX = reader.ReadDouble
                        p_SelfWeightLoadCase.DY = reader.ReadDouble
                        p_SelfWeightLoadCase.DZ = reader.ReadDouble
                        If bHasTranslation Then
                            p_SelfWeightLoadCase.X0 = reader.ReadDouble
                            p_SelfWeightLoadCase.Y0 = reader.ReadDouble
                            p_SelfWeightLoadCase.Z0 = reader.ReadDouble
                            p_SelfWeightLoadCase.X1 = reader.ReadDouble
                            p_SelfWeightLoadCase.Y1 = reader.ReadDouble
                            p_SelfWeightLoadCase.Z1 = reader.ReadDouble
                            p_SelfWeightLoadCase.DA = reader.ReadDouble
                        End If
                    Next
                    dummyI = reader.ReadInt32
                    For i As Integer = 0 To dummyI - 1
                        dummyB = reader.ReadBoolean
                    Next

                End If

                ' Each coordinate is read whatever bOverwriteNodes says, so the stream reaches the
                ' triangles at the right offset.
                For i As Integer = 0 To UBound(pla_arrVertices)
                    dummyS = reader.ReadSingle
                    If bOverwriteNodes Then pla_arrVertices(i) = dummyS
                Next

                ' Triangle indices replace the old ones outright, read before the edges because
                ' that is the written order.
                For i As Integer = 0 To UBound(pla_arrTriangles)
                    dummyI = reader.ReadInt32()
                    pla_arrTriangles(i) = dummyI
                Next

                For i As Integer = 0 To UBound(pla_arrEdges)
                    pla_arrEdges(i) = reader.ReadInt32()
                Next
            Else
                ' Bound mismatch: the camera values were never reached, and no array has been
                ' touched.
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sMSG = "Die Punkteanzahl der zu importierenden Geometrie weicht von der aktuellen Knotenanzahl ab."
                Else
                    sMSG = "Point numbers of import geometry is different."
                End If
                MsgBox(sMSG, vbExclamation + vbOKOnly + vbDefaultButton1, synoBex)
            End If
            reader.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Reads only the header of a saved file and applies its amplification, orientation mode and
    ''' standard camera view; geometry and results stay as they are.
    ''' </summary>
    Public Sub plfsim_Import_View(ByVal sFile As String)

        Dim dummyI As Integer
        Dim sFILE_short As String = sFile
        Dim s As String
        Dim sMSG As String = ""

        If File.Exists(sFile) = False Then Exit Sub

        Dim encoding As Encoding = Encoding.UTF7
        Using reader As BinaryReader = New BinaryReader(File.Open(sFile, FileMode.Open, FileAccess.Read), encoding)

            'Dateiversion und Geometrieversion prüfen
            s = reader.ReadString()

            ' Same accepted versions as plfsim_Import_Geometry, listed in another order.
            If s <> "renlania GmbH plfsim V2013.1.1.0.0.0" And
               s <> "renlania GmbH plfsim V2013.1.1.1.0.0" And
               s <> "renlania GmbH plfsim V2013.1.1.0.1.0" And
               s <> "renlania GmbH plfsim V2013.1.1.2.0.0" Then

                If plfall_iLanguage = eLanguage.Deutsch Then
                    s = sFile & vbCrLf & "ist keine gültige *.plfsim-Datei"
                Else
                    s = sFile & vbCrLf & "is not a valid *.plfsim-file"
                End If
                MsgBox(s, vbExclamation + vbOKOnly + vbDefaultButton1, synoBex)
                Exit Sub
            End If

            'HEADER lesen
            dummyI = reader.ReadInt32
            ' With the read above these are the six header bounds (vertices, triangles, results,
            ' groups, result data, edges); none is needed, but all must be read to reach the
            ' values that follow.
            dummyI = reader.ReadInt32
            dummyI = reader.ReadInt32
            dummyI = reader.ReadInt32
            dummyI = reader.ReadInt32
            dummyI = reader.ReadInt32

            ' Every accepted version has the same header layout, so no version branch is needed
            ' here.
            plfsim_sngAmplification = reader.ReadDouble()
            plfall_OrientationMode = reader.ReadInt32()
            plfall_StandardView_CameraRotationX = reader.ReadDouble()
            plfall_StandardView_CameraRotationY = reader.ReadDouble()
            plfall_StandardView_CameraRotationZ = reader.ReadDouble()
            plfall_StandardView_CameraRotationW = reader.ReadDouble()
            plfall_StandardView_CameraTargetX = reader.ReadDouble()
            plfall_StandardView_CameraTargetY = reader.ReadDouble()
            plfall_StandardView_CameraTargetZ = reader.ReadDouble()
            plfall_StandardView_CameraDistance = reader.ReadDouble()
            plfall_StandardView_ZoomOut_Perspective = reader.ReadInt32()
            plfall_StandardView_ZoomOut_Ortho = reader.ReadInt32()

            reader.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Writes the whole in-memory model to sFile. Results flagged bShallBeDeleted are left out of
    ''' the header bounds, the records, the data blocks and the stress values alike. When any were
    ''' dropped, the file is opened again.
    ''' </summary>
    Public Sub plfsim_SaveFile(ByVal sFile As String)

        ' Runs even when sFile is empty and the method returns straight after.
        VP.ShowVertices = False
        If sFile = "" Then Exit Sub
        Dim i As Integer
        Dim j As Integer
        Dim anzUnRes As Integer
        Dim bHasDeleted As Boolean

        ' Copies edited names back from the group grid by row index, so row i must still belong to
        ' group i, as plfsim_Import_Geometry fills it; only the current language's name is taken.
        For i = 0 To pla_arrGroups.Length - 1
            If plfall_iLanguage = eLanguage.Englisch Then pla_arrGroups(i).Name_Englisch = Form_Groups.DG_Groups.Rows(i).Cells(1).Value
            If plfall_iLanguage = eLanguage.Deutsch Then pla_arrGroups(i).Name_Deutsch = Form_Groups.DG_Groups.Rows(i).Cells(1).Value
        Next
        anzUnRes = 0
        bHasDeleted = False
        ' This method only ever sets plfsim_bhasStressValues and never clears it.
        For i = 0 To UBound(pla_arrResults)
            If pla_arrResults(i).bShallBeDeleted Then anzUnRes += 1
            If pla_arrResults(i).bHasStressValues Then
                'nur ACS-Daten lassen sich speichern
                plfsim_bhasStressValues = True
            End If
        Next
        If anzUnRes > 0 Then
            bHasDeleted = True
        End If

        ' Coordinates are stored flat as x, y, z, so UBound 299 gives 300 \ 3 = 100 vertices; each
        ' result owns 300 data values and 100 stress values.
        pla_vcountmax = (UBound(pla_arrVertices) + 1) \ 3

        ' Runs before the edge bound goes into the header, so any change it makes to pla_arrEdges
        ' is what gets counted and written.
        If plfall_iDisplayMode = eDisplaymode.pla Then
            pla_Customize_Edges()
        End If

        Dim encoding As Encoding = Encoding.UTF7
        ' FileMode.Create truncates an existing file.
        Using writer As BinaryWriter = New BinaryWriter(File.Open(sFile, FileMode.Create), encoding)
            ' Self weight selects V2013.1.1.2.0.0, whose load cases include the translation values
            ' written below, also when there are stress values: that header has no stress, so the
            ' stress bytes at the end are not read back. Otherwise stress values select
            ' V2013.1.1.0.1.0. V2013.1.1.1.0.0 is only read, never written here.
            If plfsim_isSelfWeight = False And plfsim_bhasStressValues = False Then writer.Write("renlania GmbH plfsim V2013.1.1.0.0.0")
            If plfsim_isSelfWeight = False And plfsim_bhasStressValues = True Then writer.Write("renlania GmbH plfsim V2013.1.1.0.1.0")
            If plfsim_isSelfWeight = True Then writer.Write("renlania GmbH plfsim V2013.1.1.2.0.0")
            ' Header bounds, in the order both import methods read them; plfsim_Import_Geometry
            ' compares this first one with its own vertex bound.
            writer.Write(UBound(pla_arrVertices))
            writer.Write(UBound(pla_arrTriangles))
            ' With 5 results and 2 deleted, 4 − 2 = 2 is written, and 3 records follow.
            writer.Write(UBound(pla_arrResults) - anzUnRes)
            writer.Write(UBound(pla_arrGroups))
            ' Each deleted result drops one block of pla_vcountmax × 3 values: 100 vertices, 5
            ' results and 2 deleted give 1499 − 600 = 899, i.e. 900 values in three blocks.
            writer.Write(UBound(pla_arrResultData) - anzUnRes * pla_vcountmax * 3)
            writer.Write(UBound(pla_arrEdges))
            ' Written as Double, matching ReadDouble in both import methods.
            writer.Write(CDbl(plfsim_sngAmplification))
            writer.Write(plfall_OrientationMode)
            writer.Write(plfall_StandardView_CameraRotationX)
            writer.Write(plfall_StandardView_CameraRotationY)
            writer.Write(plfall_StandardView_CameraRotationZ)
            writer.Write(plfall_StandardView_CameraRotationW)
            writer.Write(plfall_StandardView_CameraTargetX)
            writer.Write(plfall_StandardView_CameraTargetY)
            writer.Write(plfall_StandardView_CameraTargetZ)
            writer.Write(plfall_StandardView_CameraDistance)
            If bKundenVersion = True Then
                'In der Kundenversion die Zoomfaktoren auf "gar nicht zoomen" setzen.
                writer.Write(0 * plfall_StandardView_ZoomOut_Perspective)
                writer.Write(0 * plfall_StandardView_ZoomOut_Ortho)
            Else
                writer.Write(plfall_StandardView_ZoomOut_Perspective)
                writer.Write(plfall_StandardView_ZoomOut_Ortho)
            End If

            'Ergebnisse speichern
            If plfsim_arrResultOrder.Count = pla_arrResults.Length Then
                'Sortierung ist geladen
                For i2 As Integer = 0 To plfsim_arrResultOrder.Count - 1
                    ' The loaded order is used only when it has one entry per result, otherwise
                    ' index order; the data blocks and stress values choose the same way, so the
                    ' n-th record and the n-th block belong together.
                    i = plfsim_arrResultOrder(i2)
                    If pla_arrResults(i).bShallBeDeleted Then
                    Else
                        writer.Write(pla_arrResults(i).Name)
                        ' The static flag is stored as Int32 -1 or 0, not as a Boolean.
                        If pla_arrResults(i).isStatic = True Then writer.Write(-1) Else writer.Write(0)
                        writer.Write(pla_arrResults(i).ResultStart)
                        writer.Write(pla_arrResults(i).ResultEnde)
                        writer.Write(CDbl(pla_arrResults(i).MaxDeformation))
                    End If
                Next
            Else
                'von alt auf neu
                For i = 0 To UBound(pla_arrResults)
                    If pla_arrResults(i).bShallBeDeleted Then
                    Else
                        writer.Write(pla_arrResults(i).Name)
                        If pla_arrResults(i).isStatic = True Then writer.Write(-1) Else writer.Write(0)
                        writer.Write(pla_arrResults(i).ResultStart)
                        writer.Write(pla_arrResults(i).ResultEnde)
                        writer.Write(CDbl(pla_arrResults(i).MaxDeformation))
                    End If
                Next
            End If

            For i = 0 To UBound(pla_arrGroups)
                writer.Write(pla_arrGroups(i).Name_Deutsch)
                writer.Write(pla_arrGroups(i).Name_Englisch)
                writer.Write(pla_arrGroups(i).bShow)
                writer.Write(pla_arrGroups(i).isBeams)
                writer.Write(CInt(pla_arrGroups(i).ColorR))
                writer.Write(CInt(pla_arrGroups(i).ColorG))
                writer.Write(CInt(pla_arrGroups(i).ColorB))
                writer.Write(pla_arrGroups(i).TriangleStart)
                writer.Write(pla_arrGroups(i).TriangleEnde)
                ' Beam groups get 0 for both edge positions, whatever their fields hold.
                If pla_arrGroups(i).isBeams Then
                    writer.Write(0)
                    writer.Write(0)
                Else
                    writer.Write(pla_arrGroups(i).EdgeStart)
                    writer.Write(pla_arrGroups(i).EdgeEnde)
                End If
            Next

            ' Present only together with the V2013.1.1.2.0.0 header; otherwise no count is written
            ' and the vertices follow the groups directly.
            If plfsim_isSelfWeight Then
                'Selbstgewicht mit speichern (Gravitation)
                writer.Write(plfsim_SelfWeightLoadCase.Count)
                For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
                    writer.Write(plfsim_SelfWeightLoadCase(i).Name)
                    writer.Write(plfsim_SelfWeightLoadCase(i).iframe)
                    writer.Write(plfsim_SelfWeightLoadCase(i).DX)
                    writer.Write(plfsim_SelfWeightLoadCase(i).DY)
                    writer.Write(plfsim_SelfWeightLoadCase(i).DZ)
                    writer.Write(plfsim_SelfWeightLoadCase(i).X0)
                    writer.Write(plfsim_SelfWeightLoadCase(i).Y0)
                    writer.Write(plfsim_SelfWeightLoadCase(i).Z0)
                    writer.Write(plfsim_SelfWeightLoadCase(i).X1)
                    writer.Write(plfsim_SelfWeightLoadCase(i).Y1)
                    writer.Write(plfsim_SelfWeightLoadCase(i).Z1)
                    writer.Write(plfsim_SelfWeightLoadCase(i).DA)
                Next

                ' plfsim_Import_Geometry reads this count and then one Boolean per entry.
                writer.Write(plfsim_SelfWeightMoveParts.Count)
                For i = 0 To plfsim_SelfWeightMoveParts.Count - 1
                    writer.Write(plfsim_SelfWeightMoveParts(i))
                Next
            End If

            Dim tt As Integer
            Dim dd As Single
            Dim tt1 As Double
            Dim tt2 As Double
            Dim dataUshort As UInt16
            For i = 0 To UBound(pla_arrVertices)
                ' Stored as Single, so coordinates keep single precision; the import reads them
                ' with ReadSingle.
                writer.Write(CSng(pla_arrVertices(i)))
            Next

            For i = 0 To UBound(pla_arrTriangles)
                writer.Write(pla_arrTriangles(i))
            Next
            For i = 0 To UBound(pla_arrEdges)
                writer.Write(pla_arrEdges(i))
            Next

            tt1 = -10000000
            tt2 = 10000000
            dd = 0

            If plfsim_arrResultOrder.Count = pla_arrResults.Length Then
                'Sortierung ist geladen
                For i2 As Integer = 0 To plfsim_arrResultOrder.Count - 1
                    j = plfsim_arrResultOrder(i2)
                    If pla_arrResults(j).bShallBeDeleted Then
                    Else
                        ' Block j covers j × pla_vcountmax × 3 through (j + 1) × pla_vcountmax × 3
                        ' − 1: with 100 vertices, j = 2 writes indices 600 to 899.
                        For tt = j * pla_vcountmax * 3 To (j + 1) * pla_vcountmax * 3 - 1
                            dd = CSng(pla_arrResultData(tt))
                            ' Maps -1…1 to about 0…65535 so each value takes two bytes: 0 gives
                            ' 32768, 0.5 gives 49151.75, which CUShort rounds to 49152, and 1
                            ' gives 65535.5, cut to 65535. Values outside that range are clamped
                            ' rather than overflowing CUShort.
                            dd = (dd * 65535) / 2 + 32768
                            If dd > 65535 Then dd = 65535
                            If dd < 0 Then dd = 0
                            dataUshort = CUShort(dd)
                            writer.Write(dataUshort)
                        Next
                    End If
                Next
            Else
                'von alt auf neu
                For j = 0 To UBound(pla_arrResults)
                    ' Same block layout and quantization, in index order.
                    If pla_arrResults(j).bShallBeDeleted Then
                    Else
                        For tt = j * pla_vcountmax * 3 To (j + 1) * pla_vcountmax * 3 - 1
                            dd = CSng(pla_arrResultData(tt))
                            dd = (dd * 65535) / 2 + 32768
                            If dd > 65535 Then dd = 65535
                            If dd < 0 Then dd = 0
                            dataUshort = CUShort(dd)
                            writer.Write(dataUshort)
                        Next
                    End If
                Next
            End If

            'FREQUENZANTWORT
            'frequenzanalyse (1)
            writer.Write(Trim(plfall_arrFREQ_Name))

            ' Each frequency section is the trimmed name, then the array bound and bound + 1
            ' Single values (bound 9 writes 10). A blank name writes bound -1 and no values, so a
            ' reader can tell an absent section by the bound alone.
            If Trim(plfall_arrFREQ_Name) <> "" Then
                i = UBound(plfall_arrFREQ)
                writer.Write(i)
                For ii = 0 To UBound(plfall_arrFREQ)
                    writer.Write(CSng(plfall_arrFREQ(ii)))
                Next
            Else
                i = -1
                writer.Write(i)
            End If


            'frequenzanalyse (2)
            writer.Write(Trim(plfall_arrGXXREL_Name))
            ' The five remaining sections use the same layout and must keep this order.
            If Trim(plfall_arrGXXREL_Name) <> "" Then
                i = UBound(plfall_arrGXXREL)
                writer.Write(i)
                For ii = 0 To UBound(plfall_arrGXXREL)
                    writer.Write(CSng(plfall_arrGXXREL(ii)))
                Next
            Else
                i = -1
                writer.Write(i)
            End If

            'frequenzanalyse (2,1)
            writer.Write(Trim(plfall_arrGXXRELPhase_Name))
            If Trim(plfall_arrGXXRELPhase_Name) <> "" Then
                i = UBound(plfall_arrGXXRELPhase)
                writer.Write(i)
                For ii = 0 To UBound(plfall_arrGXXRELPhase)
                    writer.Write(CSng(plfall_arrGXXRELPhase(ii)))
                Next
            Else
                i = -1
                writer.Write(i)
            End If

            'frequenzanalyse (3)
            writer.Write(Trim(plfall_arrGYYREL_Name))
            If Trim(plfall_arrGYYREL_Name) <> "" Then
                i = UBound(plfall_arrGYYREL)
                writer.Write(i)
                For ii = 0 To UBound(plfall_arrGYYREL)
                    writer.Write(CSng(plfall_arrGYYREL(ii)))
                Next
            Else
                i = -1
                writer.Write(i)
            End If

            'frequenzanalyse (3,1)
            writer.Write(Trim(plfall_arrGYYRELPhase_Name))
            If Trim(plfall_arrGYYRELPhase_Name) <> "" Then
                i = UBound(plfall_arrGYYRELPhase)
                writer.Write(i)
                For ii = 0 To UBound(plfall_arrGYYRELPhase)
                    writer.Write(CSng(plfall_arrGYYRELPhase(ii)))
                Next
            Else
                i = -1
                writer.Write(i)
            End If

            'frequenzanalyse (4)
            writer.Write(Trim(plfall_arrGZZREL_Name))
            If Trim(plfall_arrGZZREL_Name) <> "" Then
                i = UBound(plfall_arrGZZREL)
                writer.Write(i)
                For ii = 0 To UBound(plfall_arrGZZREL)
                    writer.Write(CSng(plfall_arrGZZREL(ii)))
                Next
            Else
                i = -1
                writer.Write(i)
            End If

            'frequenzanalyse (4,1)
            writer.Write(Trim(plfall_arrGZZRELPhase_Name))
            If Trim(plfall_arrGZZRELPhase_Name) <> "" Then
                i = UBound(plfall_arrGZZRELPhase)
                writer.Write(i)
                For ii = 0 To UBound(plfall_arrGZZRELPhase)
                    writer.Write(CSng(plfall_arrGZZRELPhase(ii)))
                Next
            Else
                i = -1
                writer.Write(i)
            End If

            'frequenzanalyse (5: Link zu Ergebnissen)
            i = UBound(plfall_ResultLinks)
            ' Links are stored from index 1 and index 0 is never written, so a bound of N means N
            ' records follow and a bound of 0 writes none.
            writer.Write(i)
            If UBound(plfall_ResultLinks) >= 1 Then
                For ii = 1 To UBound(plfall_ResultLinks)
                    writer.Write(plfall_ResultLinks(ii).ResultName)
                    ' Frequency is widened to Double; bx, by and bz follow in their own types.
                    writer.Write(CDbl(plfall_ResultLinks(ii).Frequency))
                    writer.Write(plfall_ResultLinks(ii).bx)
                    writer.Write(plfall_ResultLinks(ii).by)
                    writer.Write(plfall_ResultLinks(ii).bz)
                Next
            End If

            'axiswerte für frequenzanalyse-nodalverläufe speichern
            writer.Write(plfall_FRF_XAxis_min)
            ' These six axis values end the part written for every file; stress values, when
            ' present, follow them.
            writer.Write(plfall_FRF_XAxis_max)
            writer.Write(plfall_FRF_XAxis_Interval)
            writer.Write(plfall_FRF_YAxis_min)
            writer.Write(plfall_FRF_YAxis_max)
            writer.Write(plfall_FRF_YAxis_Interval)

            'wenn spannungswerte vorhanden sind: nach den ergebnisdaten auch die spannungswerte anfügen
            If plfsim_bhasStressValues Then
                ' Stress uses one value per vertex, so block j spans j × pla_vcountmax to (j + 1)
                ' × pla_vcountmax − 1: 100 vertices and j = 2 give 200 to 299.
                For i2 As Integer = 0 To UBound(pla_arrResults)
                    ' Same order as the result records and data above.
                    j = If(plfsim_arrResultOrder.Count = pla_arrResults.Length, plfsim_arrResultOrder(i2), i2)
                    If pla_arrResults(j).bShallBeDeleted Then
                    Else
                        For tt = j * pla_vcountmax * 1 To (j + 1) * pla_vcountmax * 1 - 1
                            writer.Write(pla_arrStressData(tt))
                        Next
                    End If
                Next
            End If

            writer.Close()
        End Using

        ' Deleted results still sit in memory with their data blocks, so the model is reloaded
        ' from the file just written, which no longer holds them; the Using block has already
        ' closed it.
        If bHasDeleted Then plfsim_OpenFile(sFile, eNormalsCorrection.None)

    End Sub


End Class
