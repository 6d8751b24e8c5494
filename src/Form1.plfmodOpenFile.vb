Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Runtime.InteropServices
Imports devDept.Eyeshot.Entities
Imports System.IO
Imports System.Drawing.Printing
Imports synoBex.My
Imports System.Text
Imports System.Collections.Generic
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel.ListSortDirection
Imports System.Net.Sockets

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Open File *.plfmod adapted on 2022-05-21"

    ''' <summary>
    ''' Copies the names edited in the groups grid (column 1) into the name field of the current
    ''' language, then writes the whole model to a binary file in the exact field order that
    ''' plfmod_OpenFile reads back. Row i of Form_Groups.DG_Groups is taken as group i, so the grid
    ''' must have at least as many rows as plfmod_Bauteile has entries. After the file is closed,
    ''' the results view is refreshed through plfmod_ShowResults_perFrame.
    ''' </summary>
    Public Sub Write_plfmod(ByVal sFile As String)

        ' Only the name for the active language is taken from the grid; the other language's name
        ' is kept as it was.
        If plfall_iLanguage = eLanguage.Englisch Then
            For i = 0 To plfmod_Bauteile.Length - 1

                plfmod_Bauteile(i).Langname_Englisch = Form_Groups.DG_Groups.Rows(i).Cells(1).Value

            Next
        End If

        If plfall_iLanguage = eLanguage.Deutsch Then
            For i = 0 To plfmod_Bauteile.Length - 1

                plfmod_Bauteile(i).Langname_Deutsch = Form_Groups.DG_Groups.Rows(i).Cells(1).Value

            Next
        End If

        ' The grid names are stored in memory before this check, so an empty path still updates
        ' them but writes no file.
        If sFile = "" Then
            Exit Sub
        End If

        ' The reader in plfmod_OpenFile opens its BinaryReader with the same encoding; the
        ' length-prefixed strings only read back correctly if both sides match.
        Dim enc = Encoding.UTF7
        Using bw As BinaryWriter = New BinaryWriter(File.Open(sFile, FileMode.Create), enc)

            ' The header string must match character for character, because plfmod_OpenFile
            ' compares it exactly and rejects the file otherwise.
            bw.Write("renlania GmbH plfmod V2013.2.1.0.0.0")
            bw.Write(plfmod_Maschinenhersteller)
            bw.Write(plfmod_Maschinentyp)
            bw.Write(plfmod_Maschinennummer)
            bw.Write(plfmod_Messdatum)
            bw.Write(plfmod_bIsOperationalModalAnalysis)
            ' Three Int32 placeholders of zero; the reader reads and discards exactly three Int32
            ' values here, so the count must stay in step.
            bw.Write(CInt(0))
            bw.Write(CInt(0))
            bw.Write(CInt(0))
            bw.Write(CDbl(plfmod_sngAmplification))
            bw.Write(CByte(plfall_OrientationMode))
            bw.Write(CDbl(plfall_StandardView_CameraRotationX))
            bw.Write(CDbl(plfall_StandardView_CameraRotationY))
            bw.Write(CDbl(plfall_StandardView_CameraRotationZ))
            bw.Write(CDbl(plfall_StandardView_CameraRotationW))
            bw.Write(CDbl(plfall_StandardView_CameraTargetX))
            bw.Write(CDbl(plfall_StandardView_CameraTargetY))
            bw.Write(CDbl(plfall_StandardView_CameraTargetZ))
            bw.Write(CDbl(plfall_StandardView_CameraDistance))
            bw.Write(CInt(plfall_StandardView_ZoomOut_Perspective))
            bw.Write(CInt(plfall_StandardView_ZoomOut_Ortho))
            bw.Write(CDbl(plfall_FRF_XAxis_min))
            bw.Write(CDbl(plfall_FRF_XAxis_max))
            bw.Write(CDbl(plfall_FRF_XAxis_Interval))
            bw.Write(CDbl(plfall_FRF_YAxis_min))
            bw.Write(CDbl(plfall_FRF_YAxis_max))
            bw.Write(CDbl(plfall_FRF_YAxis_Interval))
            ' Each array is stored as its upper bound (length minus one), not its length, so an
            ' empty array is written as -1. The reader passes these values straight to ReDim.
            bw.Write(UBound(plfmod_Bauteile))
            bw.Write(UBound(plfmod_Knoten))
            bw.Write(UBound(plfmod_Knoten_Mapping))
            bw.Write(UBound(plfmod_Linien))
            bw.Write(UBound(plfmod_Triangles_Backup))
            bw.Write(UBound(plfmod_Results))
            ' The FRF bounds are written even when plfmod_bNoFRFData is True. In that case the
            ' arrays' data blocks are left out below, and the reader notices the missing data at
            ' the end of the stream.
            bw.Write(UBound(plfmod_Frequenz))
            bw.Write(UBound(plfmod_UFs_Ampl))
            bw.Write(UBound(plfmod_UFs_Phase))

            For i = 0 To UBound(plfmod_Bauteile)
                bw.Write(plfmod_Bauteile(i).Kurzname)
                bw.Write(plfmod_Bauteile(i).Langname_Deutsch)
                bw.Write(plfmod_Bauteile(i).Langname_Englisch)
                bw.Write(plfmod_Bauteile(i).colR)
                bw.Write(plfmod_Bauteile(i).ColG)
                bw.Write(plfmod_Bauteile(i).colB)
                bw.Write(plfmod_Bauteile(i).bShow)
            Next
            For i = 0 To UBound(plfmod_Knoten)
                bw.Write(plfmod_Knoten(i).Nummer)
                bw.Write(plfmod_Knoten(i).Bauteil)
                ' Coordinates are narrowed to Single, which is the width the reader's ReadSingle
                ' expects.
                bw.Write(CSng(plfmod_Knoten(i).x))
                bw.Write(CSng(plfmod_Knoten(i).y))
                bw.Write(CSng(plfmod_Knoten(i).z))
            Next
            For i = 0 To UBound(plfmod_Knoten_Mapping)
                bw.Write(plfmod_Knoten_Mapping(i))
            Next
            For i = 0 To UBound(plfmod_Linien)
                bw.Write(plfmod_Linien(i).Bauteil)
                bw.Write(CInt(plfmod_Linien(i).Startknoten))
                bw.Write(CInt(plfmod_Linien(i).Endknoten))
            Next
            ' Triangles are saved from the backup copy filled at load time, so the stored
            ' triangles are the ones as read from the file.
            For i = 0 To UBound(plfmod_Triangles_Backup)
                bw.Write(plfmod_Triangles_Backup(i).Bauteil)
                bw.Write(CInt(plfmod_Triangles_Backup(i).V1))
                bw.Write(CInt(plfmod_Triangles_Backup(i).V2))
                bw.Write(CInt(plfmod_Triangles_Backup(i).V3))
                bw.Write(CInt(plfmod_Triangles_Backup(i).iPolygon))
            Next
            For i = 0 To UBound(plfmod_Results)
                bw.Write(plfmod_Results(i).Name)
                bw.Write(CSng(plfmod_Results(i).Resonanzstelle_Hz))
                bw.Write(plfmod_Results(i).iResonanzstelle)
                bw.Write(CSng(plfmod_Results(i).Individuelle_Verstaerkung))
                bw.Write(CSng(plfmod_Results(i).Individueller_Phasenwinkel))
                bw.Write(plfmod_Results(i).bDirectionX)
                bw.Write(plfmod_Results(i).bDirectionY)
                bw.Write(plfmod_Results(i).bDirectionZ)
            Next

            ' When there is no FRF data the file ends right after the results block.
            If plfmod_bNoFRFData = False Then
                For i = 0 To UBound(plfmod_Frequenz)
                    bw.Write(CSng(plfmod_Frequenz(i)))
                Next
                For i = 0 To UBound(plfmod_UFs_Ampl)
                    bw.Write(CSng(plfmod_UFs_Ampl(i)))
                Next
                Dim iPhase As Single
                For i = 0 To UBound(plfmod_UFs_Phase)
                    ' Phase in radians is quantized to one byte over 0..2π and clamped to 0..255.
                    ' For example, π gives 127.5, which CByte rounds to 128; the reader turns 128
                    ' back into 128/255·2π ≈ 3.154 rad.
                    iPhase = plfmod_UFs_Phase(i) / (2 * Math.PI) * 255.0
                    If iPhase > 255.0 Then iPhase = 255.0
                    If iPhase < 0.0 Then iPhase = 0.0
                    bw.Write(CByte(iPhase))
                Next
            End If

            bw.Close()

        End Using

        ' Refreshes the per-frame results display after the file has been written.
        plfmod_ShowResults_perFrame()

    End Sub

    ''' <summary>
    ''' Groups triangles into polygons for each group. A polygon is the set of triangles that share
    ''' an iPolygon id and whose first vertex maps to a node of that group. Results are appended to
    ''' plfmod_Polygone in group order, and each group's range is recorded in
    ''' Entities_Polygone_Start/Ende.
    ''' </summary>
    Sub plfmod_Erzeugung_Polygonliste()
        Dim p, p_max As Integer
        ' The highest iPolygon id sets the range of ids scanned per group. If there are no
        ' triangles it stays -1, so the inner loop does not run.
        Dim iAnzahl As Integer = -1
        For i = 0 To plfmod_Triangles.Length - 1
            If plfmod_Triangles(i).iPolygon > iAnzahl Then iAnzahl = plfmod_Triangles(i).iPolygon
        Next
        ' Starts from a single default element, which the first found polygon overwrites at index
        ' 0.
        ReDim plfmod_Polygone(0)
        p_max = 0
        For b = 0 To UBound(plfmod_Bauteile)

            ' Start is set even for groups that end up with no polygon. For such groups Ende is
            ' not updated, so bHasPolygons has to be checked before the range is used.
            plfmod_Bauteile(b).Entities_Polygone_Start = p_max
            plfmod_Bauteile(b).bHasPolygons = False

            ' Every id is checked against every triangle for each group, so the work grows with
            ' groups × ids × triangles.
            For p = 0 To iAnzahl Step +1
                Dim oPolygon As New plfmod_Polygon
                Dim oListVertices As New List(Of Integer)
                oPolygon.Bauteil = plfmod_Bauteile(b).Kurzname
                oPolygon.Vertices = oListVertices

                Dim bHasPolygon = False

                For i = 0 To plfmod_Triangles.Length - 1
                    ' The group is decided only by V1's node (vertex index → plfmod_Knoten_Mapping
                    ' → plfmod_Knoten entry). V2 and V3 are not checked.
                    If plfmod_Triangles(i).iPolygon = p AndAlso plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Triangles(i).V1)).Bauteil = plfmod_Bauteile(b).Kurzname Then
                        plfmod_Bauteile(b).bHasTriangles = True
                        bHasPolygon = True
                        Dim oListVerticesNew As New List(Of Integer)
                        oListVerticesNew = oPolygon.Vertices
                        ' Vertex indices are appended three per triangle, so a polygon made of n
                        ' triangles holds 3n entries, duplicates included.
                        oListVerticesNew.Add(plfmod_Triangles(i).V1)
                        oListVerticesNew.Add(plfmod_Triangles(i).V2)
                        oListVerticesNew.Add(plfmod_Triangles(i).V3)
                        oPolygon.Vertices = oListVerticesNew
                    End If
                Next

                If bHasPolygon AndAlso oPolygon.Vertices.Count >= 3 Then

                    ' Example: group A has triangles with ids 0, 0 and 1, and group B has none. A
                    ' gets polygon 0 (6 indices) at slot 0 and polygon 1 (3 indices) at slot 1, so
                    ' Start=0 and Ende=1. B then gets Start=2 and bHasPolygons=False.
                    ReDim Preserve plfmod_Polygone(p_max)
                    plfmod_Polygone(p_max) = oPolygon
                    plfmod_Bauteile(b).Entities_Polygone_Ende = p_max

                    plfmod_Bauteile(b).bHasPolygons = True
                    p_max += 1

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Returns the items in their original order, keeping only the first occurrence of each. The
    ''' Dictionary is used purely as a set of seen keys with its values ignored. For reference types
    ''' a Nothing item makes Dictionary.Add throw ArgumentNullException, because keys cannot be
    ''' null.
    ''' </summary>
    Function DeleteDoublicates(Of type)(oList As List(Of type)) As List(Of type)
        Dim oReturnList As New List(Of type)
        Dim oHashList As New Dictionary(Of type, type)
        For Each item In oList
            If oHashList.ContainsKey(item) = False Then
                oHashList.Add(item, Nothing)
                oReturnList.Add(item)
            End If
        Next
        Return oReturnList
    End Function

    ''' <summary>
    ''' Reads a stored upper bound and rejects it unless it is at least -1 (empty) and the bytes
    ''' left in the stream could hold that many items of at least iMinBytesPerItem bytes each.
    ''' Example: with 100 bytes left and 17 bytes per item, 100\17 = 5, so an upper bound of up to 4
    ''' is accepted.
    ''' </summary>
    Private Shared Function plfmod_ReadUpperBound(br As BinaryReader, iMinBytesPerItem As Integer) As Int32
        Dim iUpper As Int32 = br.ReadInt32
        Dim lRemaining As Long = br.BaseStream.Length - br.BaseStream.Position
        If iUpper < -1 OrElse CLng(iUpper) + 1 > lRemaining \ iMinBytesPerItem Then
            Throw New InvalidDataException()
        End If
        Return iUpper
    End Function

    ''' <summary>
    ''' True only when the vertex index lies inside plfmod_Knoten_Mapping and the value it maps to
    ''' is a valid index into plfmod_Knoten.
    ''' </summary>
    Private Function plfmod_IsMappedVertex(iVertex As Integer) As Boolean
        If iVertex < 0 OrElse iVertex > UBound(plfmod_Knoten_Mapping) Then Return False
        Dim iMapped As Integer = plfmod_Knoten_Mapping(iVertex)
        Return iMapped >= 0 AndAlso iMapped <= UBound(plfmod_Knoten)
    End Function

    ''' <summary>
    ''' Loads a model file into the shared plfmod_/plfall_ fields and then runs the derived
    ''' computations in a fixed order before configuring the viewport, toolbars and FRF menu.
    ''' Returns False for a missing file, a wrong header, or any exception while reading; returns
    ''' True once the model is fully prepared.
    ''' </summary>
    Function plfmod_OpenFile(sfile As String) As Boolean
        If IO.File.Exists(sfile) = False Then
            Return False
        End If

        Dim sFilename As String = sfile

        Dim iTransparentFaces As eTransparentFaces
        ' Accurate transparency is turned off while loading; the transparency mode saved below is
        ' reapplied at the end.
        VP.AccurateTransparency = False

        plfall_Progressbar.Visible = True
        plfall_Progressbar.Value = 0
        VP.Invalidate()
        Me.Refresh()

        ' Stays True unless the FRF block is actually read further down.
        plfmod_bNoFRFData = True

        Dim enc = Encoding.UTF7
        Try
            Using br As BinaryReader = New BinaryReader(File.Open(sfile, FileMode.Open, FileAccess.Read), enc)

                Dim sInfo As String = br.ReadString
                ' Only an exact header match is accepted; any other first string ends the load
                ' before anything in the viewport is cleared.
                If sInfo = "renlania GmbH plfmod V2013.2.1.0.0.0" Then
                Else
                    Dim msgText As String
                    If plfall_iLanguage = eLanguage.Deutsch Then
                        msgText = sfile & vbCrLf & "ist keine gültige *.plfmod-Datei"
                    Else
                        msgText = sfile & vbCrLf & "is not a valid *.plfmod-file"
                    End If
                    MsgBox(msgText, MsgBoxStyle.Exclamation, synoBex)
                    Return False
                End If

                ' From this point on the previous model is discarded, so a failure further down
                ' leaves the viewport empty and the arrays partly filled.
                VP.Clear()
                Reset_All()

                plfall_iDisplayMode = Form1.eDisplaymode.plfmod

                plfall_Init_Farbskala(plfmod_iColorScale, plfmod_bContourPlot, plfmod_FarbskalaR, plfmod_FarbskalaG, plfmod_FarbskalaB)

                plfmod_Maschinenhersteller = br.ReadString
                plfmod_Maschinentyp = br.ReadString
                plfmod_Maschinennummer = br.ReadString
                plfmod_Messdatum = br.ReadString
                Dim bRead As Boolean = br.ReadBoolean
                If bRead = True Then
                    plfmod_bIsOperationalModalAnalysis = True
                Else
                    plfmod_bIsOperationalModalAnalysis = False
                End If
                ' Consumes the three reserved Int32 values written as zeros by Write_plfmod.
                Dim iDummy As Integer
                iDummy = br.ReadInt32
                iDummy = br.ReadInt32
                iDummy = br.ReadInt32

                plfmod_sngAmplification = br.ReadDouble
                plfall_OrientationMode = br.ReadByte
                plfall_StandardView_CameraRotationX = br.ReadDouble
                plfall_StandardView_CameraRotationY = br.ReadDouble
                plfall_StandardView_CameraRotationZ = br.ReadDouble
                plfall_StandardView_CameraRotationW = br.ReadDouble
                plfall_StandardView_CameraTargetX = br.ReadDouble
                plfall_StandardView_CameraTargetY = br.ReadDouble
                plfall_StandardView_CameraTargetZ = br.ReadDouble
                plfall_StandardView_CameraDistance = br.ReadDouble
                plfall_StandardView_ZoomOut_Perspective = br.ReadInt32
                plfall_StandardView_ZoomOut_Ortho = br.ReadInt32
                plfall_FRF_XAxis_min = br.ReadDouble
                plfall_FRF_XAxis_max = br.ReadDouble
                plfall_FRF_XAxis_Interval = br.ReadDouble
                plfall_FRF_YAxis_min = br.ReadDouble
                plfall_FRF_YAxis_max = br.ReadDouble
                plfall_FRF_YAxis_Interval = br.ReadDouble

                ' The values read from the file are also kept in the *_default fields, separate
                ' from the working axis settings.
                plfall_FRF_XAxis_min_default = plfall_FRF_XAxis_min
                plfall_FRF_XAxis_max_default = plfall_FRF_XAxis_max
                plfall_FRF_XAxis_Interval_default = plfall_FRF_XAxis_Interval
                plfall_FRF_YAxis_min_default = plfall_FRF_YAxis_min
                plfall_FRF_YAxis_max_default = plfall_FRF_YAxis_max
                plfall_FRF_YAxis_Interval_default = plfall_FRF_YAxis_Interval

                ' The minimum sizes are the smallest possible bytes per record: 7 per group (three
                ' length prefixes of one byte each, three colour bytes and a Boolean), 17 per node
                ' (an Int32, a one-byte string prefix and three Singles), 4 per mapping entry, 9
                ' per line, and 17 per triangle.
                Dim iGruppen As Int32 = plfmod_ReadUpperBound(br, 7)
                ReDim plfmod_Bauteile(iGruppen)

                Dim iKnoten As Int32 = plfmod_ReadUpperBound(br, 17)
                ReDim plfmod_Knoten(iKnoten)

                Dim iKnoten_Mapping As Int32 = plfmod_ReadUpperBound(br, 4)
                ReDim plfmod_Knoten_Mapping(iKnoten_Mapping)

                Dim iLinien As Int32 = plfmod_ReadUpperBound(br, 9)
                ReDim plfmod_Linien(iLinien)

                Dim iDreiecke As Int32 = plfmod_ReadUpperBound(br, 17)
                ReDim plfmod_Triangles(iDreiecke)
                ' Both triangle arrays get the same size. The backup keeps the triangles as read,
                ' because plfmod_Triangles may be changed by the processing that follows.
                ReDim plfmod_Triangles_Backup(iDreiecke)

                ' These four bounds are used as read; their data blocks are read further down only
                ' if the stream still has bytes left.
                Dim iResults As Int32 = br.ReadInt32
                ReDim plfmod_Results(iResults)


                Dim iFrequenz As Int32 = br.ReadInt32
                ReDim plfmod_Frequenz(iFrequenz)

                Dim iAmpl As Int32 = br.ReadInt32
                ReDim plfmod_UFs_Ampl(iAmpl)

                Dim iPhase As Int32 = br.ReadInt32
                ReDim plfmod_UFs_Phase(iPhase)

                For i = 0 To UBound(plfmod_Bauteile)
                    plfmod_Bauteile(i).Kurzname = br.ReadString
                    plfmod_Bauteile(i).Langname_Deutsch = br.ReadString
                    plfmod_Bauteile(i).Langname_Englisch = br.ReadString
                    plfmod_Bauteile(i).colR = br.ReadByte
                    plfmod_Bauteile(i).ColG = br.ReadByte
                    plfmod_Bauteile(i).colB = br.ReadByte
                    plfmod_Bauteile(i).bShow = br.ReadBoolean
                    plfmod_Bauteile(i).bHasTriangles = False
                Next

                For i = 0 To UBound(plfmod_Knoten)
                    plfmod_Knoten(i).Nummer = br.ReadInt32
                    plfmod_Knoten(i).Bauteil = br.ReadString
                    plfmod_Knoten(i).x = br.ReadSingle
                    plfmod_Knoten(i).y = br.ReadSingle
                    plfmod_Knoten(i).z = br.ReadSingle
                Next
                ' One texture-coordinate slot per node, sized here before the nodes are processed
                ' later.
                ReDim plfmod_Knoten_Point3D_TextureCoord(UBound(plfmod_Knoten))

                For i = 0 To UBound(plfmod_Knoten_Mapping)
                    plfmod_Knoten_Mapping(i) = br.ReadInt32
                Next

                For i = 0 To UBound(plfmod_Linien)
                    plfmod_Linien(i).Bauteil = br.ReadString
                    plfmod_Linien(i).Startknoten = br.ReadInt32
                    plfmod_Linien(i).Endknoten = br.ReadInt32
                Next

                For i = 0 To UBound(plfmod_Triangles)
                    plfmod_Triangles(i).Bauteil = br.ReadString
                    plfmod_Triangles(i).V1 = br.ReadInt32
                    plfmod_Triangles(i).V2 = br.ReadInt32
                    plfmod_Triangles(i).V3 = br.ReadInt32
                    plfmod_Triangles(i).iPolygon = br.ReadInt32
                    plfmod_Triangles_Backup(i).Bauteil = plfmod_Triangles(i).Bauteil
                    plfmod_Triangles_Backup(i).V1 = plfmod_Triangles(i).V1
                    plfmod_Triangles_Backup(i).V2 = plfmod_Triangles(i).V2
                    plfmod_Triangles_Backup(i).V3 = plfmod_Triangles(i).V3
                    plfmod_Triangles_Backup(i).iPolygon = plfmod_Triangles(i).iPolygon
                Next

                ' Every triangle vertex has to pass through the mapping to an existing node; the
                ' polygon builder depends on this when it indexes plfmod_Knoten through V1.
                For i = 0 To UBound(plfmod_Triangles)
                    If Not plfmod_IsMappedVertex(plfmod_Triangles(i).V1) OrElse Not plfmod_IsMappedVertex(plfmod_Triangles(i).V2) OrElse Not plfmod_IsMappedVertex(plfmod_Triangles(i).V3) Then
                        Throw New InvalidDataException()
                    End If
                Next

                ' Checks that each node number is a valid mapping index and that its amplitude and
                ' phase blocks fit. The layout is three axes × frequency count values per mapped
                ' node. Example: mapped node 2 with 10 frequencies needs entries up to (2·3+3)·10
                ' = 90.
                Dim lFreqCount As Long = plfmod_Frequenz.Length
                For i = 0 To UBound(plfmod_Knoten)
                    Dim iNodeNumber As Integer = plfmod_Knoten(i).Nummer
                    If iNodeNumber < 0 OrElse iNodeNumber > UBound(plfmod_Knoten_Mapping) Then
                        Throw New InvalidDataException()
                    End If
                    If lFreqCount > 0 Then
                        Dim iMappedNode As Integer = plfmod_Knoten_Mapping(iNodeNumber)
                        Dim lEnd As Long = (CLng(iMappedNode) * 3 + 3) * lFreqCount
                        If iMappedNode < 0 OrElse lEnd > plfmod_UFs_Ampl.Length OrElse lEnd > plfmod_UFs_Phase.Length Then
                            Throw New InvalidDataException()
                        End If
                    End If
                Next

                ' Results are read only if data remains and the stored result bound is at least 0.
                ' An empty results array therefore also skips the FRF block.
                If br.PeekChar > -1 AndAlso plfmod_Results.Length > 0 Then

                    ' Slot 0 of plfall_ResultLinks is left unset; result i is stored at index i+1.
                    ReDim plfall_ResultLinks(0 + 1 + UBound(plfmod_Results))
                    For i = 0 To UBound(plfmod_Results)
                        plfmod_Results(i).Name = br.ReadString
                        plfmod_Results(i).Resonanzstelle_Hz = br.ReadSingle
                        plfmod_Results(i).iResonanzstelle = br.ReadInt32
                        plfmod_Results(i).Individuelle_Verstaerkung = br.ReadSingle
                        plfmod_Results(i).Individueller_Phasenwinkel = br.ReadSingle
                        plfmod_Results(i).bDirectionX = br.ReadBoolean
                        plfmod_Results(i).bDirectionY = br.ReadBoolean
                        plfmod_Results(i).bDirectionZ = br.ReadBoolean
                        plfall_ResultLinks(i + 1).ResultName = plfmod_Results(i).Name
                        plfall_ResultLinks(i + 1).Frequency = plfmod_Results(i).Resonanzstelle_Hz
                        plfall_ResultLinks(i + 1).bx = plfmod_Results(i).bDirectionX
                        plfall_ResultLinks(i + 1).by = plfmod_Results(i).bDirectionY
                        plfall_ResultLinks(i + 1).bz = plfmod_Results(i).bDirectionZ
                    Next

                    ' If the file ends after the results, no FRF data is read and
                    ' plfmod_bNoFRFData stays True.
                    If br.PeekChar > -1 Then

                        For i = 0 To UBound(plfmod_Frequenz)
                            plfmod_Frequenz(i) = br.ReadSingle
                        Next

                        Dim Single_UFsAmpl_Value As Single
                        For i = 0 To UBound(plfmod_UFs_Ampl)
                            Single_UFsAmpl_Value = br.ReadSingle
                            ' Amplitudes are capped at the Y-axis maximum that was read from this
                            ' same file earlier.
                            If Single_UFsAmpl_Value > plfall_FRF_YAxis_max Then Single_UFsAmpl_Value = plfall_FRF_YAxis_max
                            plfmod_UFs_Ampl(i) = Single_UFsAmpl_Value
                        Next

                        Dim Byte_UFsPhase_Value As Byte
                        For i = 0 To UBound(plfmod_UFs_Phase)
                            Byte_UFsPhase_Value = br.ReadByte
                            ' Reverses the byte quantization done by Write_plfmod: a stored 255
                            ' becomes 2π and 0 becomes 0.
                            plfmod_UFs_Phase(i) = Byte_UFsPhase_Value / 255.0 * 2 * Math.PI
                        Next

                        plfmod_bNoFRFData = False

                    End If

                End If

                br.Close()


            End Using
        Catch ex As Exception
            Dim sMessage As String = ""
            Select Case plfall_iLanguage
                Case eLanguage.Deutsch
                    sMessage = "Zugriff verweigert" & vbCrLf & vbCrLf & sfile
                Case Else
                    sMessage = "Access denied" & vbCrLf & vbCrLf & sfile
            End Select
            MessageBox.Show(Me, sMessage, synoBex, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            StatusText = ""
            plfall_Progressbar.Visible = False
            VP.Invalidate()
            Return False
        End Try
        If plfmod_bNoFRFData = True Then
            ' Clears the FRF name when the file carried no frequency data.
            plfall_arrFREQ_Name = ""
        End If

        plfall_Progressbar.Value = 20
        VP.Invalidate()
        Me.Refresh()

        ' Saves the user's transparency mode and switches transparency off while the geometry is
        ' processed; the mode is restored after the first display.
        iTransparentFaces = plfmod_iTransparentFaces
        plfmod_iTransparentFaces = eTransparentFaces._0_No_Transparency

        ' A stored value of 0 selects Z-up and 1 selects Y-up; other values leave the viewport
        ' orientation unchanged.
        If plfall_OrientationMode = 0 Then VP.OrientationMode = orientationType.UpAxisZ
        If plfall_OrientationMode = 1 Then VP.OrientationMode = orientationType.UpAxisY

        ' The polygon list is built, plfmod_Zusammenfassung_Dreiecke is run, and then the list is
        ' built again so it reflects plfmod_Triangles as that call leaves it.
        plfmod_Erzeugung_Polygonliste()
        plfmod_Zusammenfassung_Dreiecke()
        plfmod_Erzeugung_Polygonliste()

        plfall_Progressbar.Value = 50
        VP.Invalidate()
        Me.Refresh()

        ' Real and imaginary parts are computed before the steps that follow in this sequence.
        plfmod_Vorausberechnung_KomplexeZahlen()
        plfmod_Vorausberechnung_MaximaleDeformation()
        plfmod_Summenfrequenzgang()

        plfall_Progressbar.Value = 80
        VP.Invalidate()
        Me.Refresh()

        ' One VBO entry per triangle vertex, three for each triangle.
        ReDim plfmod_VBOData(3 * plfmod_Triangles.Length - 1)

        plfmod_Normalenmittlung()

        plfall_Progressbar.Value = 100
        VP.Invalidate()
        Me.Refresh()

        plfmod_ShowResults_FirstTime()

        plfall_Progressbar.Visible = False
        VP.Invalidate()

        plfmod_iTransparentFaces = iTransparentFaces
        ' Reapplies the saved transparency mode. Only modes 0 and 2 trigger a call here.
        If plfmod_iTransparentFaces = eTransparentFaces._0_No_Transparency Then
            plfmod_NoTranparency()
        End If
        If plfmod_iTransparentFaces = eTransparentFaces._2_Transparency Then
            plfmod_AccurateTransparency()
        End If

        plfmod_FRFSumButOnlySelected = True
        plfmod_DirectFrequencyAnalysis = False

        plfall_iDisplayMode = Form1.eDisplaymode.plfmod

        plfall_Erzeugung_Toolbars(False)

        plfall_Activate_UserButtons(True, True, True, True, True, True, True)

        FormFRF.ToolStripSeparator1.Visible = True
        FormFRF.AlleTeileToolStripMenuItem.Visible = True
        FormFRF.PunktToolStripMenuItem.Visible = True
        FormFRF.EingeblendeteTeileToolStripMenuItem.Visible = True
        FormFRF.ToolStripSeparator2.Visible = True
        FormFRF.ModeShapesToolStripMenuItem.Visible = True
        FormFRF.DirectFrequencyAnalysisToolStripMenuItem.Visible = True

        ' Builds the file description in both languages; the point count is the number of nodes
        ' read.
        plfall_Dateibeschreibung_Deutsch = "Hersteller: " & plfmod_Maschinenhersteller & vbCrLf & "Typ: " & plfmod_Maschinentyp & vbCrLf & "Nummer: " & plfmod_Maschinennummer & vbCrLf & "Datum: " & plfmod_Messdatum & vbCrLf & plfmod_Knoten.Length.ToString & " Messpunkte"
        plfall_Dateibeschreibung_Englisch = "Manufacturer: " & plfmod_Maschinenhersteller & vbCrLf & "Type: " & plfmod_Maschinentyp & vbCrLf & "No: " & plfmod_Maschinennummer & vbCrLf & "Date: " & plfmod_Messdatum & vbCrLf & plfmod_Knoten.Length.ToString & " Measuring Points"

        Me.Text = synoBex & " - " & sFilename
        plfall_Init_CMS()

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Converts each node's amplitude and phase into real and imaginary parts (A·cos φ and A·sin φ)
    ''' using the layout that plfmod_OpenFile validated. Index = mapped node·3·F + axis·F +
    ''' frequency, where F is the frequency count. Example: F=100, mapped node 2, Y axis, frequency
    ''' 5 gives 600+100+5 = 705.
    ''' </summary>
    Sub plfmod_Vorausberechnung_KomplexeZahlen()

        Dim Uxabs As Double
        Dim Uyabs As Double
        Dim Uzabs As Double

        Dim Uxphase As Double
        Dim Uyphase As Double
        Dim Uzphase As Double

        Dim iNode As Integer
        Dim iNodeMapping As Integer
        Dim xVector As Integer

        ' Both arrays have the same length as the amplitude array. Entries that no node maps to
        ' stay 0, and nodes sharing one mapping entry just write the same values again.
        ReDim plfmod_Real(plfmod_UFs_Ampl.Length - 1)
        ReDim plfmod_Imag(plfmod_UFs_Ampl.Length - 1)

        For i = 0 To plfmod_Knoten.Length - 1

            iNode = plfmod_Knoten(i).Nummer
            iNodeMapping = plfmod_Knoten_Mapping(iNode)
            ' With no frequencies this loop does not run, and plfmod_Real and plfmod_Imag keep
            ' only their zero entries.
            For iFreq = 0 To plfmod_Frequenz.Length - 1

                xVector = iNodeMapping * 3 * plfmod_Frequenz.Length + 0 * plfmod_Frequenz.Length + iFreq
                Uxabs = plfmod_UFs_Ampl(xVector)
                Uxphase = plfmod_UFs_Phase(xVector)
                plfmod_Real(xVector) = CSng(Uxabs * Math.Cos(Uxphase))
                plfmod_Imag(xVector) = CSng(Uxabs * Math.Sin(Uxphase))

                xVector = iNodeMapping * 3 * plfmod_Frequenz.Length + 1 * plfmod_Frequenz.Length + iFreq
                Uyabs = plfmod_UFs_Ampl(xVector)
                Uyphase = plfmod_UFs_Phase(xVector)
                plfmod_Real(xVector) = CSng(Uyabs * Math.Cos(Uyphase))
                plfmod_Imag(xVector) = CSng(Uyabs * Math.Sin(Uyphase))

                xVector = iNodeMapping * 3 * plfmod_Frequenz.Length + 2 * plfmod_Frequenz.Length + iFreq
                Uzabs = plfmod_UFs_Ampl(xVector)
                Uzphase = plfmod_UFs_Phase(xVector)
                plfmod_Real(xVector) = CSng(Uzabs * Math.Cos(Uzphase))
                plfmod_Imag(xVector) = CSng(Uzabs * Math.Sin(Uzphase))

            Next

        Next

    End Sub

End Class
