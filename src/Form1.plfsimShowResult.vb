' Builds the 3D viewport content for one result set and rewrites a result file with the current
' display settings. plfsim_Mesh_Show_Result has two blocks keyed on plfall_iDisplayMode. In pla
' mode it moves the shared vertex array by one scaled result block and creates one Eyeshot Mesh
' per triangle group and Bar entities for beam groups; it can also rebuild the per-group edge
' table. In plfsim mode it refreshes prebuilt VBO meshes and hands them to the viewport. Both
' blocks read and write form-wide arrays and flags such as the frame maximum and the entity count.
' Write_plfsrf copies a result file, swapping its header for one built from current settings.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics

Imports System.IO
Imports System.Management


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ' csts

    '-- single cae-file 
    '--

    '-- all modules
    '--

    '-- animation
    '--

    '-- XAxis, Color coded Function
    '--

    '-- Standard View
    '--

    ' plfsim


    ' plfsrf


    '-- pla

    '--

    Public Sub plfsim_Mesh_Show_Result(ByVal ires As Integer, ByVal iFrames As Integer, ByVal bStartAnimation As Boolean, ByVal bGetEdges As Boolean)

        ' Rebuilds the viewport entities for result index ires; iFrames sets the frame range,
        ' bStartAnimation sets the animation flag at the end of plfsim mode, and bGetEdges also
        ' rebuilds pla_arrEdges in pla mode.
        Dim i As Integer

        Dim iTriangle As Integer, iVertex As Integer, iTriangleVertex As Integer
        ' iEdges is one running write position in pla_arrEdges across all groups, so each group's
        ' EdgeStart and EdgeEnde are offsets into a single flat array.
        Dim iEdges As Integer ' edges-index

        Dim iFrame As Integer
        Dim iAnimationFrame As Integer

        Dim sngAmplification_Scale As Single
        Dim Damping As Single
        Dim InitialAmplitude As Double

        ' Frame counts are clamped first: a negative count becomes 8 and anything above 100
        ' becomes 100.
        If iFrames < 0 Then iFrames = 8
        If iFrames > 100 Then iFrames = 100

        If ires < 0 Then ires = 0
        ' This exit comes before VP.Entities.Clear, so an index past the last entry of
        ' pla_arrResults leaves the current scene untouched; negative indices were already raised
        ' to 0.
        If ires > UBound(pla_arrResults) Then Exit Sub


        VP.Entities.Clear()

        plfsim_bTextureCoordsAreSet = False

        ' Frame indices run from 0 to iFrames - 1, so 8 frames give a maximum of 7; the plfsim
        ' block replaces this value with plfall_iDesiredFrames - 1.
        plfall_iFrameNumberMAX = iFrames - 1

        Dim aColor As Color

        Dim vectorLength As Single
        Dim iNodeCount As Integer

        vectorLength = 0.0F

        ' iNodeCount is the length of the flat x,y,z vertex array, not a vertex count: 100
        ' vertices give 300. It is also the size of one result block in pla_arrResultData.
        iNodeCount = UBound(pla_arrVertices) + 1
        plfsim_iMaxEntity = 0

        iFrame = 0

        If bStartAnimation Then iFrame = plfall_iFrameNumberMAX

        '***************************************************************************************************************************
        ' plasim
        '***************************************************************************************************************************
        If plfall_iDisplayMode = eDisplaymode.pla Then

            ' 0) Calculate new Node Coordinates



            Dim pnt1 As Point3D, pnt2 As Point3D
            Dim vertexcoords As Single


            Dim sngAmplification As Single = plfsim_sngAmplification
            ' Vectorlength
            If bGetEdges = True Then
                ' With bGetEdges the mesh is built undeformed (amplification 0), because the edge
                ' search below compares mesh vertex positions with the raw pla_arrVertices; the
                ' edge array restarts at one slot and grows per group.
                ReDim pla_arrEdges(0)
                sngAmplification = 0.0F
            Else
                sngAmplification = plfsim_sngAmplification
            End If

            vectorLength = plfsim_sngAmplification * Math.Cos(iAnimationFrame * 2 * Math.PI / iFrames)



            Dim CoordsNeu As New List(Of Point3D)


            '-- Calulate Mesh Coordinates
            For iTriangle = 0 To UBound(pla_arrVertices) Step 3
                ' Each vertex's x, y and z are offset by the matching entries of result block
                ' ires, scaled by sngAmplification. With 300 floats per block, ires = 2 and vertex
                ' offset 9 read entries 609, 610 and 611. CoordsNeu holds one Point3D per vertex
                ' in order, so a point's index is its offset divided by 3.
                CoordsNeu.Add(New Point3D(pla_arrVertices(iTriangle) + sngAmplification * pla_arrResultData(ires * iNodeCount + iTriangle), pla_arrVertices(iTriangle + 1) + sngAmplification * pla_arrResultData(ires * iNodeCount + iTriangle + 1), pla_arrVertices(iTriangle + 2) + sngAmplification * pla_arrResultData(ires * iNodeCount + iTriangle + 2)))
            Next
            '--


            '-- show mesh groups
            Dim iMeshGroup As Integer = 0

            iEdges = 0
            ' Each group is either a triangle mesh (isBeams False) or a set of beams; transparency
            ' is reset for every group on each rebuild.
            For iTriangleGroup = 0 To UBound(pla_arrGroups)

                pla_arrGroups(iTriangleGroup).bTransparent = False

                If pla_arrGroups(iTriangleGroup).isBeams = False Then


                    aColor = Color.FromArgb(pla_arrGroups(iTriangleGroup).ColorR, pla_arrGroups(iTriangleGroup).ColorG, pla_arrGroups(iTriangleGroup).ColorB)

                    Dim triangleIndex As IndexTriangle
                    Dim triangleList As List(Of IndexTriangle) = New List(Of IndexTriangle)()


                    For iTriangle = pla_arrGroups(iTriangleGroup).TriangleStart To pla_arrGroups(iTriangleGroup).TriangleEnde Step 3
                        ' pla_arrTriangles stores offsets into the flat vertex array, which are
                        ' multiples of 3, so dividing by 3 gives the point index in CoordsNeu:
                        ' offset 27 becomes point 9. A group spans TriangleStart to TriangleEnde
                        ' in steps of 3, one triangle per step.
                        triangleIndex = New IndexTriangle(CInt(pla_arrTriangles(iTriangle) / 3.0), CInt(pla_arrTriangles(iTriangle + 1) / 3.0), CInt(pla_arrTriangles(iTriangle + 2) / 3.0))
                        triangleList.Add(triangleIndex)
                    Next

                    ' create the Mesh
                    Dim aMesh As Mesh = New Mesh(CoordsNeu, triangleList)
                    aMesh.Selectable = False

                    ' Groups whose trimmed, upper-cased German name contains this text get a
                    ' smoothing angle of pi/4 (45 degrees). All others use about 29.9 degrees, a
                    ' lower threshold that leaves more edges shaded sharp.
                    If InStr(UCase(Trim(pla_arrGroups(iTriangleGroup).Name_Deutsch)), "HAUPTSPINDEL") > 0 Then
                        aMesh.SmoothingAngle = 0.7853981633974483
                    Else
                        aMesh.SmoothingAngle = 0.5218534463463045
                    End If


                    aMesh.EdgeStyle = devDept.Eyeshot.Entities.Mesh.edgeStyleType.Sharp
                    aMesh.NormalAveragingMode = devDept.Eyeshot.Entities.Mesh.normalAveragingType.Averaged

                    aMesh.LineWeight = 2

                    VP.Entities.Add(aMesh, aColor)
                    iMeshGroup = iMeshGroup + 1

                    ' The entity just added is last in the list, so Count - 1 addresses it; its
                    ' visibility follows the group's bShow flag.
                    VP.Entities(VP.Entities.Count - 1).Visible = pla_arrGroups(iTriangleGroup).bShow

                    '*****************************
                    ' ORGINAL EDGES
                    '*****************************


                    If bGetEdges = True Then

                        pla_arrGroups(iTriangleGroup).EdgeStart = iEdges

                        Dim iEDGEVERTEX1 As Integer, iEDGEVERTEX2 As Integer

                        ' The array grows by two slots per mesh edge before matching, so it can
                        ' hold every edge even if all of them match; edges that fail to match
                        ' leave slots unfilled at the end.
                        ReDim Preserve pla_arrEdges(UBound(pla_arrEdges) + aMesh.Edges.Length * 2)

                        ' A group without edges only raises a warning titled with synoBex, and
                        ' processing continues.
                        If aMesh.Edges.Length = 0 Then

                            Dim s As String = "No edges for " & pla_arrGroups(iTriangleGroup).Name_Deutsch
                            MsgBox(s, MsgBoxStyle.Exclamation, synoBex)

                        End If

                        For Each edge As devDept.Geometry.IndexLine In aMesh.Edges
                            Dim bEdge1FoundInTriangle As Boolean = False
                            Dim bEdge2FoundInTriangle As Boolean = False

                            pnt1 = aMesh.Vertices(edge.V1)
                            pnt2 = aMesh.Vertices(edge.V2)

                            ' Each mesh edge's first endpoint is searched among the group's
                            ' triangle corners with a tolerance of 0.1 on every axis. A hit ends
                            ' the search and leaves the matched corner's vertex-array offset in
                            ' iEDGEVERTEX1.
                            For iTriangleVertex = pla_arrGroups(iTriangleGroup).TriangleStart To pla_arrGroups(iTriangleGroup).TriangleEnde Step 3

                                iEDGEVERTEX1 = pla_arrTriangles(iTriangleVertex + 0)
                                If Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 0) - pnt1.X) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 1) - pnt1.Y) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 2) - pnt1.Z) < 0.1 Then
                                    bEdge1FoundInTriangle = True
                                    Exit For
                                End If

                                iEDGEVERTEX1 = pla_arrTriangles(iTriangleVertex + 1)
                                If Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 0) - pnt1.X) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 1) - pnt1.Y) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 2) - pnt1.Z) < 0.1 Then
                                    bEdge1FoundInTriangle = True
                                    Exit For
                                End If

                                iEDGEVERTEX1 = pla_arrTriangles(iTriangleVertex + 2)
                                If Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 0) - pnt1.X) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 1) - pnt1.Y) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX1 + 2) - pnt1.Z) < 0.1 Then
                                    bEdge1FoundInTriangle = True
                                    Exit For
                                End If

                            Next

                            ' The second endpoint is searched the same way, independently of the
                            ' first, so the two endpoints may be found in different triangles.
                            For iTriangleVertex = pla_arrGroups(iTriangleGroup).TriangleStart To pla_arrGroups(iTriangleGroup).TriangleEnde Step 3

                                iEDGEVERTEX2 = pla_arrTriangles(iTriangleVertex + 0)
                                If Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 0) - pnt2.X) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 1) - pnt2.Y) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 2) - pnt2.Z) < 0.1 Then
                                    bEdge2FoundInTriangle = True
                                    Exit For
                                End If

                                iEDGEVERTEX2 = pla_arrTriangles(iTriangleVertex + 1)
                                If Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 0) - pnt2.X) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 1) - pnt2.Y) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 2) - pnt2.Z) < 0.1 Then
                                    bEdge2FoundInTriangle = True
                                    Exit For
                                End If

                                iEDGEVERTEX2 = pla_arrTriangles(iTriangleVertex + 2)
                                If Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 0) - pnt2.X) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 1) - pnt2.Y) < 0.1 AndAlso Math.Abs(pla_arrVertices(iEDGEVERTEX2 + 2) - pnt2.Z) < 0.1 Then
                                    bEdge2FoundInTriangle = True
                                    Exit For
                                End If

                            Next

                            ' Only edges whose two endpoints were both found are stored, as a pair
                            ' of vertex-array offsets, and iEdges then advances by 2.
                            If bEdge1FoundInTriangle And bEdge2FoundInTriangle Then

                                pla_arrEdges(iEdges) = iEDGEVERTEX1
                                pla_arrEdges(iEdges + 1) = iEDGEVERTEX2
                                iEdges = iEdges + 2

                            Else
                            End If

                        Next

                        ' EdgeEnde names the first slot of the last stored pair, not one past it:
                        ' three pairs written from EdgeStart 0 fill slots 0 to 5 and give EdgeEnde
                        ' 4. When iEdges is below 2, start and end both equal iEdges.
                        If iEdges >= 2 Then
                            pla_arrGroups(iTriangleGroup).EdgeEnde = iEdges - 2
                        Else
                            pla_arrGroups(iTriangleGroup).EdgeStart = iEdges
                            pla_arrGroups(iTriangleGroup).EdgeEnde = iEdges

                        End If


                    End If
                    '--

                Else
                    ' pla_arrBeams holds four values per beam: start vertex offset, end vertex
                    ' offset, a size value and the owning group index. A list with fewer than four
                    ' entries holds no beams.
                    If pla_arrBeams.Count >= 4 Then
                        Dim lstEntities As New List(Of Entity)
                        For iBeams = 0 To pla_arrBeams.Count - 4 Step 4
                            If pla_arrBeams(iBeams + 3) = iTriangleGroup Then


                                Dim xx1 As Double, yy1 As Double, zz1 As Double
                                Dim xx2 As Double, yy2 As Double, zz2 As Double

                                ' Beam endpoints get the same scaled displacement as mesh
                                ' vertices, read from result block ires at each endpoint's vertex
                                ' offset.
                                xx1 = pla_arrVertices(pla_arrBeams(iBeams) + 0) + sngAmplification * pla_arrResultData(ires * iNodeCount + pla_arrBeams(iBeams) + 0)
                                yy1 = pla_arrVertices(pla_arrBeams(iBeams) + 1) + sngAmplification * pla_arrResultData(ires * iNodeCount + pla_arrBeams(iBeams) + 1)
                                zz1 = pla_arrVertices(pla_arrBeams(iBeams) + 2) + sngAmplification * pla_arrResultData(ires * iNodeCount + pla_arrBeams(iBeams) + 2)

                                xx2 = pla_arrVertices(pla_arrBeams(iBeams + 1) + 0) + sngAmplification * pla_arrResultData(ires * iNodeCount + pla_arrBeams(iBeams + 1) + 0)
                                yy2 = pla_arrVertices(pla_arrBeams(iBeams + 1) + 1) + sngAmplification * pla_arrResultData(ires * iNodeCount + pla_arrBeams(iBeams + 1) + 1)
                                zz2 = pla_arrVertices(pla_arrBeams(iBeams + 1) + 2) + sngAmplification * pla_arrResultData(ires * iNodeCount + pla_arrBeams(iBeams + 1) + 2)

                                ' Half the size value, negated and rounded by CInt with banker's
                                ' rounding, is passed as the Bar's radius argument with 16 slices;
                                ' a size of 6 gives -3, and a size of 5 gives -2.
                                InitialAmplitude = CInt(-1 * pla_arrBeams(iBeams + 2) / 2.0)
                                lstEntities.Add(New Bar(xx1, yy1, zz1, xx2, yy2, zz2, InitialAmplitude, 16))

                            End If

                        Next

                        aColor = Color.FromArgb(pla_arrGroups(iTriangleGroup).ColorR, pla_arrGroups(iTriangleGroup).ColorG, pla_arrGroups(iTriangleGroup).ColorB)

                        ' istart records where the appended beams begin, so only the entities
                        ' added by AddRange get the selectability and visibility settings.
                        Dim istart As Integer = VP.Entities.Count

                        VP.Entities.AddRange(lstEntities, aColor)

                        For i = istart To VP.Entities.Count - 1
                            VP.Entities.Item(i).Selectable = False
                            VP.Entities.Item(i).Visible = pla_arrGroups(iTriangleGroup).bShow
                        Next

                    Else
                    End If
                End If
            Next
            '--


            If iAnimationFrame = 0 Then
                ' plfsim_iMaxEntity counts mesh groups only; beam entities are not included in it.
                plfsim_iMaxEntity = iMeshGroup
            End If

            VP.Invalidate()

        End If
        '***************************************************************************************************************************


        '***************************************************************************************************************************
        ' plfsim 
        '***************************************************************************************************************************
        If plfall_iDisplayMode = eDisplaymode.plfsim Then


            ' In this mode the frame maximum comes from plfall_iDesiredFrames, overriding the
            ' value taken from iFrames above.
            plfall_iFrameNumberMAX = plfall_iDesiredFrames - 1


            ' The animation flag is cleared while the buffers and entities are rebuilt, and it is
            ' set again from bStartAnimation only after the new entities are in the viewport.
            plfall_AnimationRunning = False


            VP.Entities.Clear()

            ' 2) Daten eines Ergebnisses auslesen
            If plfsim_isSelfWeight = False Then
                ' The current frame number selects which results are loaded into the VBO meshes;
                ' self-weight mode loads them with 0.0 instead.
                plfsim_CreateVBOResults(plfall_iFrameNumber)
            Else
                plfsim_CreateVBOResults_SelfWeight(0.0F)
            End If
            plfsim_vboMesh.UpdateBoundingBox(Nothing)


            ' connect VBO's to new vertex buffers
            VBOvertexBuffer = 0

            ' With RegenMode None, Eyeshot does not regenerate these entities, so their bounding
            ' boxes are updated explicitly before they are added.
            plfsim_vboMesh.RegenMode = devDept.Eyeshot.Entities.regenType.None
            plfsim_vboMesh.LightWeight = True
            plfsim_vboMesh.Selectable = False


            plfsim_vboMesh.Visible = True
            ' Three VBO entities are added in a fixed order: the result mesh in white, then the
            ' deformed lines, then the undeformed lines.
            VP.Entities.Add(plfsim_vboMesh, Color.White)

            plfsim_vboMeshLines.UpdateBoundingBox(Nothing)
            plfsim_vboMeshLines.RegenMode = devDept.Eyeshot.Entities.regenType.None
            plfsim_vboMeshLines.Selectable = False

            VP.Entities.Add(plfsim_vboMeshLines)

            plfsim_vboMeshUndeformedLines.UpdateBoundingBox(Nothing)
            plfsim_vboMeshUndeformedLines.RegenMode = devDept.Eyeshot.Entities.regenType.None
            plfsim_vboMeshUndeformedLines.Selectable = False

            VP.Entities.Add(plfsim_vboMeshUndeformedLines)

            VP.Invalidate()


            If bStartAnimation = True Then
                plfall_AnimationRunning = True
            Else
                plfall_AnimationRunning = False
            End If

        End If
        '***************************************************************************************************************************

    End Sub

    ''' <summary>
    ''' Copies the file named by plfall_FileName to sFile and replaces its header. The new header
    ''' string is chosen from the procedure enum and the animation and forces flags, and the 18
    ''' doubles come from the current deformation, colour, FRF axis and standard-view settings. The
    ''' body after the old header is copied byte for byte.
    ''' </summary>
    Public Sub Write_plfsrf(ByVal sFile As String)


        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        'plfsrf wurde mit plfsrf version 2013-03.1.1.1.0 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.1.1.1 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.1.1.2 erzeugt

        'plfsrf wurde mit plfsrf version 2013-03.1.2.1.0 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.2.1.1 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.2.1.2 erzeugt

        'plfsrf wurde mit plfsrf version 2013-03.1.2.2.0 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.2.2.1 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.2.2.2 erzeugt

        'plfsrf wurde mit plfsrf version 2013-03.1.2.3.0 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.2.3.1 erzeugt
        'plfsrf wurde mit plfsrf version 2013-03.1.2.3.2 erzeugt
        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        Dim d1 As Double
        Dim Header As String
        Dim n As Integer
        Dim buffer() As Byte
        Dim bufferLength As Integer

        Dim s As String
        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////


        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        Header = ""


        ' Twelve combinations set Header, three per enum value: no animation and no forces,
        ' animation without forces, and animation with forces. Any other combination, such as
        ' forces without animation, leaves Header at its initial value.
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen And plfsrf_isAnimation = False And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.1.1.0"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen And plfsrf_isAnimation = True And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.1.1.1"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen And plfsrf_isAnimation = True And plfsrf_isForces = True Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.1.1.2"
        End If


        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen And plfsrf_isAnimation = False And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.2.0"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen And plfsrf_isAnimation = True And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.2.1"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen And plfsrf_isAnimation = True And plfsrf_isForces = True Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.2.2"
        End If


        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen And plfsrf_isAnimation = False And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.3.0"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen And plfsrf_isAnimation = True And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.3.1"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen And plfsrf_isAnimation = True And plfsrf_isForces = True Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.3.2"
        End If

        If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen And plfsrf_isAnimation = False And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.1.0"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen And plfsrf_isAnimation = True And plfsrf_isForces = False Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.1.1"
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen And plfsrf_isAnimation = True And plfsrf_isForces = True Then
            Header = "renlania GmbH plfsrf" & " V" & "2013.3.1.2.1.2"
        End If


        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        s = ""
        bufferLength = 0
        ' The old layout is a length-prefixed string, an Int32 count, that many doubles, then the
        ' body; the doubles are read only to skip past them.
        Using binR As New BinaryReader(File.Open(plfall_FileName, FileMode.Open, FileAccess.Read))
            s = Trim(binR.ReadString())
            plfsrf_HeaderDoublesCount = binR.ReadInt32()

            For n = 1 To plfsrf_HeaderDoublesCount
                d1 = binR.ReadDouble
            Next
            ' The body length is the file length minus the Int32, the doubles, and the string with
            ' its one-byte length prefix. This holds when the string is single-byte, under 128
            ' characters, and unchanged by Trim. For example, 10000 bytes with 18 doubles and 30
            ' characters give 10000-4-144-30-1 = 9821.
            bufferLength = CInt(binR.BaseStream.Length) - 4 - 8 * plfsrf_HeaderDoublesCount - s.Length - 1
            ReDim buffer(bufferLength - 1)

            buffer = binR.ReadBytes(bufferLength)
            binR.Close()
        End Using

        ' The source is read fully and closed before this opens, so sFile may name the same file;
        ' FileMode.Create truncates it.
        Using binOut As New BinaryWriter(File.Open(sFile, FileMode.Create))
            ' The shared count is reset to 18 to match the values written next. Their order
            ' defines the header layout: deformation factor, colour exponent, six FRF axis values,
            ' four camera rotations, three target coordinates, distance, and two zoom values.
            plfsrf_HeaderDoublesCount = 18
            binOut.Write(Header)
            binOut.Write(plfsrf_HeaderDoublesCount)

            binOut.Write(CDbl(plfsrf_iDeformationFactor))
            binOut.Write(CDbl(plfsrf_ColorExponent))


            binOut.Write(CDbl(plfall_FRF_XAxis_min))
            binOut.Write(CDbl(plfall_FRF_XAxis_max))
            binOut.Write(CDbl(plfall_FRF_XAxis_Interval))
            binOut.Write(CDbl(plfall_FRF_YAxis_min))
            binOut.Write(CDbl(plfall_FRF_YAxis_max))
            binOut.Write(CDbl(plfall_FRF_YAxis_Interval))

            binOut.Write(CDbl(plfall_StandardView_CameraRotationX))
            binOut.Write(CDbl(plfall_StandardView_CameraRotationY))
            binOut.Write(CDbl(plfall_StandardView_CameraRotationZ))
            binOut.Write(CDbl(plfall_StandardView_CameraRotationW))
            binOut.Write(CDbl(plfall_StandardView_CameraTargetX))
            binOut.Write(CDbl(plfall_StandardView_CameraTargetY))
            binOut.Write(CDbl(plfall_StandardView_CameraTargetZ))
            binOut.Write(CDbl(plfall_StandardView_CameraDistance))
            binOut.Write(CDbl(plfall_StandardView_ZoomOut_Perspective))
            binOut.Write(CDbl(plfall_StandardView_ZoomOut_Ortho))
            ' The body bytes follow the new header unchanged.
            binOut.Write(buffer)

        End Using

    End Sub

End Class
