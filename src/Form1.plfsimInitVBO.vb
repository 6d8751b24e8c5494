' Builds the vertex-buffer arrays (the plfsim_VBO fields) for a loaded simulation mesh from the
' shared arrays pla_arrVertices, pla_arrTriangles, pla_arrEdges, pla_arrGroups and
' pla_arrResultData. It can first reorient triangle windings and decimate flat regions. The single
' method runs as a fixed pipeline: it chains each group's feature edges, averages results of
' coincident beam points, grows coplanar regions to align normals and collect decimation
' candidates, collapses interior vertices of those regions over repeated passes, and then writes
' unindexed per-corner position, result, colour and line buffers. The triangle, edge and group
' arrays are rewritten in place, so each stage depends on the earlier ones having run. Beam groups
' then get ring edges and flat end-cap triangles appended after the surface data, and the method
' ends with FE edge lists, a padded bounding box and the undeformed structure.
Imports System.Drawing.Imaging
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Windows.Forms

Imports System.Collections.Generic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both arguments may be overridden inside: the automatic-decimation flag forces decimation,
    ''' and outside auto-save mode a dialog replaces any correction choice other than None. The
    ''' method reads and rewrites the shared pla_ arrays in place (edge order, triangle winding, the
    ''' triangle list, group ranges and beam result data), so running it a second time works on
    ''' already altered input. Progress is reported through plfall_Progressbar, with a forced
    ''' repaint after each stage.
    ''' </summary>
    Public Sub plfsim_Init_VBO_Data(ByVal bMeshDecimation As Boolean, ByVal iNormalenausrichtung As eNormalsCorrection)

        ' Two kinds of vertex reference are used throughout. Entries of pla_arrTriangles and
        ' pla_arrEdges are offsets into pla_arrVertices (vertex index times three, pointing at the
        ' X value), while adjacency lists and flag arrays use the plain vertex index (offset \ 3).
        ' For example, vertex 7 appears as 21 in the triangle array and as 7 in
        ' plfsim_arrTrianglesOfVertex. Mixing the two forms indexes the wrong vertex without
        ' raising any error.
        Dim v1n, v2n, v3n As Int32
        Dim nRefX, nRefY, nRefZ As Double
        Dim iZielVertex As Int32
        Dim n2mult, a1, nx, ny, nz As Double
        ' Indexed by the smaller corner offset of an FE triangle edge, each list holds the larger
        ' offsets already paired with it, so an edge shared by two triangles is stored once.
        ' arrKanten_FE_Group records the group that last added an edge under that offset.
        Dim arrKanten_FE As List(Of Int32)()
        Dim arrKanten_FE_Group As Int32()
        Dim arrAllTriangles As List(Of Int32)
        Dim iRest As Int32
        Dim arrDreiecke As List(Of Int32)
        Dim arrPlanarFlaechen As List(Of Int32)()
        Dim arrFlaechenVertices As List(Of Int32)
        Dim x1, y1, z1, x2, y2, z2, l2 As Double
        Dim bEnde As Boolean
        Dim n1, n2, n3 As Double
        Dim bHatInnereVertices As Boolean
        Dim bPartiellAusrichtenAktuellePart As Boolean
        Dim ix1, iy1, iz1, ix2, iy2, iz2 As Double
        Dim bColorR, bColorG, bColorB As Byte
        ' Neighbour lists, by plain vertex index, of the feature edges in the group currently
        ' being chained. They are rebuilt for every group and tell chain vertices (two neighbours)
        ' apart from branch vertices (three or more).
        Dim arrAlleVertices As List(Of Int32)()
        Dim dot As Double
        Dim v1, v2 As Int32
        Dim keyKante As Int64
        Dim vNext, vAkt, vStartAkt, vStartNext As Int32
        Dim i1, i2, i3 As Int32
        Dim j1, j2, j3, j4, j5, j6, j7, j8 As Int32
        Dim results_i, group_i, iGroup As Int32
        Dim p1As, p2As, p3As As Int32
        Dim iv1, iv2, iv3 As Int32
        Dim countL1, countL2 As Int32
        Dim iAnzahlKantenVertices As Int32
        Dim eine As Int32
        Dim iKantenAnzahl As Int32
        Dim iNummer As Int32
        Dim iLastCount As Int32
        Dim AnzahlResults As Int32
        Dim aktuellZuPruefendesDreieck As Int32
        Dim AnzahlTriangles As Int32
        ' arrsaveTriangles flags the triangles of the planar region being grown. arrsaveTriangles2
        ' flags triangles already assigned to any earlier region of the same group.
        ' arrsaveTriangles3 flags vertices (plain index) already in the current region's vertex
        ' list.
        Dim arrsaveTriangles() As Boolean
        Dim iAnzahlFlaechen As Int32
        Dim arrsaveTriangles2() As Boolean
        Dim arrsaveTriangles3() As Boolean
        Dim AnzahlVertices As Int32
        Dim PointNumberTriangle As Int32()
        Dim iBeamKanten As Int32
        Dim iResultFeld As Int32
        Dim iResult As Int32
        Dim vFrom, vTo As Int32
        Dim xx, yy, zz As Double
        Dim keyV1, keyV2 As Int64
        Dim xMax, yMax, zMax As Double
        ' Vertices that decimation may not move: the ends of region boundary edges, plus vertices
        ' whose collapse was rolled back in an earlier pass.
        Dim arrSinglePoints As Boolean()
        Dim xMin, yMin, zMin As Double
        Dim arr_1 As Point3D, arr_2 As Point3D, arr_3 As Point3D
        Dim iz As Int32
        Dim iVBOlinesLaenge As Int32
        Dim pkt1, pkt2, pkt3 As Point3D
        Dim sngAmplification As Single
        Dim it1, it2, it3 As Int32
        Dim xp, yp, zp As Double
        Dim fErgebnisgroesse1As, fErgebnisgroesse1Bs, fErgebnisgroesse1Cs As Single
        Dim fErgebnisgroesse2As, fErgebnisgroesse2Bs, fErgebnisgroesse2Cs As Single
        Dim fErgebnisgroesse3As, fErgebnisgroesse3Bs, fErgebnisgroesse3Cs As Single
        Dim text1 As String
        Dim dlgResult1 As MsgBoxResult
        Dim lnExemplare As List(Of Int32)
        Dim iEdgeIndex As Int32
        Dim arrKantenNeu As List(Of Int32)
        Dim arrKantenKeys As List(Of Int64)
        Dim arrBeamVertices As List(Of Int32)
        Dim arrGleichePunkte As List(Of Int32)
        Dim lnTriangles As List(Of Int32)
        Dim text2 As String
        Dim dlgResult2, dlgResult3 As MsgBoxResult
        Dim planeDreieck As Plane
        Dim lNormale, n11, n22, n33 As Double
        Dim vv1x, vv1y, vv1z As Double
        Dim vv2x, vv2y, vv2z As Double
        Dim arrt As List(Of Int32)
        Dim v1t, v2t, v3t As Int32
        Dim key12, key13, key23 As Int64
        Dim arrFlaechenKanten, arrFlaechenKantenEinzeln As List(Of Int64)
        Dim iKantenZaehler As Int32
        Dim arrtx As List(Of Int32)
        Dim px, py, pz As Double
        Dim d1, d2, d3 As Double
        Dim iVertex As Int32
        Dim iTriangle As Int32
        ' Bookkeeping per stored planar region. arrFlaecheFertig stops further work on a region,
        ' and arrFlaecheAnzahl is compared with the region's current interior vertex count to
        ' decide when it is done.
        Dim arrFlaecheFertig As Boolean()
        Dim arrFlaecheAnzahl As Int32()
        Dim arrFlaechenSumme As List(Of Double)
        ' Area of each triangle by triangle index, refreshed at the start of every decimation
        ' pass. Removed triangles get zero, so they add nothing to a vertex's summed area.
        Dim arrTriangleArea As Double()
        Dim arrInnereVertices As List(Of Int32)
        ' Per-pass vertex lock by plain index. It is seeded from arrSinglePoints and then widened
        ' around every chosen collapse, so that no two collapses in the same pass touch
        ' overlapping neighbourhoods.
        Dim arrVertexGesperrt As Boolean()
        ' Pairs of vertex offsets (moving vertex, then target vertex) chosen during a pass. They
        ' are applied only after every region has been scanned.
        Dim arrCollapsePairs As List(Of Int32)
        Dim iEntfernt As Int32
        Dim arrBackup As List(Of Int32)
        Dim t1, t2, t3 As Int32
        Dim minFlaeche As Double
        Dim minAbstand As Double
        Dim lNormale2 As Double
        Dim nAltX, nAltY, nAltZ As Double
        Dim nNeuX, nNeuY, nNeuZ As Double
        Dim arrNeueTriangles As List(Of Int32)
        Dim arrVertexBenutzt As Boolean()
        Dim arrGroupEnde, arrGroupStart As List(Of Int32)
        Dim summe As Double
        Dim wx1, wy1, wz1, wx2, wy2, wz2 As Double
        Dim lnMapping As List(Of Int32)
        Dim bVerworfen As Boolean
        Dim iDurchlauf As Int32
        Dim arrAbstaende As Double()
        Dim bGefunden As Boolean
        Dim iVersuche As Int32
        Dim nextMin As Double
        Dim iTri3, iTri3Ziel As Int32
        Dim quality As Double
        Dim fArea As Double
        Dim ddx, ddy, ddz As Double
        Dim kante1, kante2, kante3 As Double
        Dim hoehe As Double
        Dim iBackupIndex As Int32
        Dim lnKanten, lnMapping2, lnMapping3 As List(Of Int32)
        Dim iTexIndex, iBeamTriangles, iVBOIndex As Int32
        Dim lBeam, bnx, bny, bnz As Double
        Dim bx1, by1, bz1, bx2, by2, bz2 As Double

        ' The automatic-decimation setting overrides the caller's flag. Later checks still test
        ' both values, so either one alone enables the decimation stages.
        If plfsim_bAutomaticOpenWithMeshDecimation Then
            bMeshDecimation = True
        End If

        ' The dialog appears only interactively and only when some correction was requested. Its
        ' answer replaces the requested mode, so Cancel turns correction off even if the caller
        ' asked for it.
        If Not pla_bAutoSaveMode AndAlso iNormalenausrichtung <> eNormalsCorrection.None Then
            If plfall_iLanguage = eLanguage.Deutsch Then
                text1 = "Normalenausrichtung vollständig durchführen?" & vbCrLf & vbCrLf
                text1 = text1 + "Ja = vollständig durchführen" & vbCrLf
                text1 = text1 + "Nein = teilweise durchführen" & vbCrLf
                text1 = text1 + "Abbrechen = nicht durchführen"
                ' Yes, No and Cancel map to complete, partial and no correction. The English
                ' branch below maps the same buttons the same way.
                dlgResult1 = MsgBox(text1, vbYesNoCancel, synoBex)
                Select Case dlgResult1
                    Case vbYes
                        iNormalenausrichtung = eNormalsCorrection.Complete
                    Case vbNo
                        iNormalenausrichtung = eNormalsCorrection.Partly
                    Case vbCancel
                        iNormalenausrichtung = eNormalsCorrection.None
                End Select
            Else
                text1 = "Correct Normals for All Parts?" & vbCrLf & vbCrLf
                text1 = text1 + "Yes = Complete correction" & vbCrLf
                text1 = text1 + "No = Partly correction" & vbCrLf
                text1 = text1 + "Cancel = No correction"
                Select Case MsgBox(text1, vbYesNoCancel, synoBex)
                    Case vbYes
                        iNormalenausrichtung = eNormalsCorrection.Complete
                    Case vbNo
                        iNormalenausrichtung = eNormalsCorrection.Partly
                    Case vbCancel
                        iNormalenausrichtung = eNormalsCorrection.None
                End Select
            End If
        End If

        ' The bar's later ranges depend on decimation. With decimation, edge chaining moves it
        ' from 20 to 30, normals from 30 to 50 and decimation from 50 to 80. Without it, edge
        ' chaining alone spans 20 to 80.
        If bMeshDecimation Then
            plfall_Progressbar.Value = 20
        Else
            plfall_Progressbar.Value = 20
        End If
        ' Invalidate plus Refresh repaints the viewport and the form immediately, so the progress
        ' bar visibly advances during this long synchronous run.
        VP.Invalidate()
        Refresh()

        ' AnzahlVertices is taken once here and keeps the original count, because
        ' pla_arrResultData stores three floats per original vertex for each result set.
        ' AnzahlTriangles is recounted after decimation, before the buffers are sized.
        AnzahlResults = pla_arrResults.Length
        AnzahlTriangles = pla_arrTriangles.Length \ 3
        AnzahlVertices = (UBound(pla_arrVertices) + 1) \ 3
        ' Has one entry per vertex plus one spare. It later holds the buffer vertex slot at which
        ' each vertex is first written.
        ReDim PointNumberTriangle(AnzahlVertices)

        arr_1 = New Point3D()
        arr_2 = New Point3D()
        arr_3 = New Point3D()
        pkt1 = New Point3D()
        pkt2 = New Point3D()
        pkt3 = New Point3D()

        ' These arrays are sized one larger than the counts they cover. The later ReDim calls with
        ' the same bound clear them to False without changing their size.
        ReDim arrsaveTriangles(AnzahlTriangles)
        ReDim arrsaveTriangles2(AnzahlTriangles)
        ReDim arrsaveTriangles3(pla_arrVertices.Length \ 3)

        arrDreiecke = New List(Of Int32)
        arrFlaechenVertices = New List(Of Int32)
        arrAllTriangles = New List(Of Int32)
        ' arrPlanarFlaechen starts with one unfilled slot, and ReDim Preserve grows it as
        ' qualifying regions are found. iAnzahlFlaechen counts the filled slots, and decimation
        ' runs only when it is above zero.
        iAnzahlFlaechen = 0
        ReDim arrPlanarFlaechen(iAnzahlFlaechen)
        ReDim arrSinglePoints(pla_arrVertices.Length \ 3 - 1)

        ' Both statistics fields temporarily hold the original vertex and triangle counts. The
        ' decimation summary at the end divides by the stored triangle count before overwriting it
        ' with a percentage.
        plfsim_DecimatedNodesPercentage = pla_arrVertices.Length \ 3
        plfsim_DecimatedTrianglesPercentage = AnzahlTriangles

        ' Kanten sortieren: kleinerer Index zuerst
        For i3 = 0 To UBound(pla_arrEdges) - 1 Step 2
            ' Puts the smaller vertex offset of each edge pair first, so (36, 9) becomes (9, 36).
            v1 = pla_arrEdges(i3)
            v2 = pla_arrEdges(i3 + 1)
            If v1 > v2 Then
                pla_arrEdges(i3) = v2
                pla_arrEdges(i3 + 1) = v1
            Else
                pla_arrEdges(i3) = v1
                pla_arrEdges(i3 + 1) = v2
            End If
        Next

        ' Each vertex gets one neighbour list, allocated once and cleared for every group, so the
        ' chain search sees only the current group's edges.
        ReDim arrAlleVertices(pla_arrVertices.Length \ 3 - 1)
        bEnde = False
        For i1 = 0 To arrAlleVertices.Length - 1
            lnExemplare = New List(Of Int32)
            arrAlleVertices(i1) = lnExemplare
        Next

        ' Kanten je Gruppe als zusammenhängende Linienzüge neu anordnen
        For i3 = 0 To pla_arrGroups.Length - 1
            ' The reordering runs in three passes per group. It walks out from branch vertices,
            ' walks the remaining chains and loops, then emits any edge still unvisited.
            ' arrKantenKeys stops an edge from being emitted twice.
            If bMeshDecimation Or plfsim_bAutomaticOpenWithMeshDecimation Then
                plfall_Progressbar.Value = CInt(20 + i3 / pla_arrGroups.Length * 10)
            Else
                plfall_Progressbar.Value = CInt(20 + i3 / pla_arrGroups.Length * 60)
            End If
            VP.Invalidate()
            Refresh()

            ' arrKantenNeu collects the chained edges as plain vertex index pairs. arrKantenKeys
            ' holds the packed key of every edge already emitted.
            arrKantenNeu = New List(Of Int32)
            arrKantenKeys = New List(Of Int64)
            ' Clearing is required here. Neighbours left over from the previous group would
            ' otherwise join unrelated edges into one chain.
            For i2 = 0 To arrAlleVertices.Length - 1
                arrAlleVertices(i2).Clear()
            Next
            ' Builds undirected adjacency from the group's edge pairs. EdgeStart and EdgeEnde are
            ' the offsets of the first and last pair in pla_arrEdges, so stepping by 2 visits each
            ' pair once.
            For i2 = pla_arrGroups(i3).EdgeStart To pla_arrGroups(i3).EdgeEnde Step 2
                v1 = pla_arrEdges(i2 + 0) \ 3
                v2 = pla_arrEdges(i2 + 1) \ 3
                arrAlleVertices(v1).Add(v2)
                arrAlleVertices(v2).Add(v1)
            Next

            ' First pass: from every branch vertex, follow each neighbour that has exactly two
            ' neighbours. The walk continues through two-neighbour vertices until it reaches an
            ' end or another branch, emitting each edge on the way.
            For i2 = 0 To arrAlleVertices.Length - 1
                If arrAlleVertices(i2).Count >= 3 Then
                    For j1 = 0 To arrAlleVertices(i2).Count - 1
                        vAkt = i2
                        vNext = arrAlleVertices(i2)(j1)
                        If arrAlleVertices(vNext).Count = 2 Then
                            If vAkt < vNext Then
                                ' The key adds the smaller index to 100000000 times the larger
                                ' one, so direction does not matter. Vertices 5 and 12 give
                                ' 1200000005 either way.
                                keyKante = vAkt + 100000000L * vNext
                            Else
                                keyKante = vNext + 100000000L * vAkt
                            End If
                            ' The first edge out of the branch is emitted before the walk starts.
                            ' The key check prevents emitting it a second time when the same chain
                            ' is reached from its other end.
                            If Not arrKantenKeys.Contains(keyKante) Then
                                arrKantenNeu.Add(vAkt)
                                arrKantenNeu.Add(vNext)
                                arrKantenKeys.Add(keyKante)
                            End If
                            bEnde = False
                            Do While Not bEnde
                                If arrAlleVertices(vNext).Count = 2 Then
                                    ' At a two-neighbour vertex, the next step goes to whichever
                                    ' neighbour is not the vertex just left.
                                    If arrAlleVertices(vNext)(0) = vAkt Then
                                        vAkt = vNext
                                        vNext = arrAlleVertices(vNext)(1)
                                    Else
                                        vAkt = vNext
                                        vNext = arrAlleVertices(vNext)(0)
                                    End If
                                    If vAkt < vNext Then
                                        keyKante = vAkt + 100000000L * vNext
                                    Else
                                        keyKante = vNext + 100000000L * vAkt
                                    End If
                                    If Not arrKantenKeys.Contains(keyKante) Then
                                        arrKantenNeu.Add(vAkt)
                                        arrKantenNeu.Add(vNext)
                                        arrKantenKeys.Add(keyKante)
                                    End If
                                Else
                                    bEnde = True
                                End If
                            Loop
                        End If
                    Next
                End If
            Next

            For i2 = 0 To arrAlleVertices.Length - 1
                ' Second pass: start at any two-neighbour vertex whose first edge is still
                ' unvisited. This covers closed loops that contain no branch vertex and chains the
                ' first pass did not reach.
                If arrAlleVertices(i2).Count = 2 Then
                    vAkt = i2
                    vNext = arrAlleVertices(i2)(0)
                    If vAkt < vNext Then
                        keyKante = vAkt + 100000000L * vNext
                    Else
                        keyKante = vNext + 100000000L * vAkt
                    End If
                    ' A vertex whose first edge was already emitted is skipped entirely.
                    If Not arrKantenKeys.Contains(keyKante) Then
                        arrKantenNeu.Add(vAkt)
                        arrKantenNeu.Add(vNext)
                        arrKantenKeys.Add(keyKante)
                        bEnde = False
                        vStartAkt = vAkt
                        vStartNext = vNext
                        Do While Not bEnde
                            If arrAlleVertices(vNext).Count = 2 Then
                                If arrAlleVertices(vNext)(0) = vAkt Then
                                    vAkt = vNext
                                    vNext = arrAlleVertices(vNext)(1)
                                Else
                                    vAkt = vNext
                                    vNext = arrAlleVertices(vNext)(0)
                                End If
                                If vAkt < vNext Then
                                    keyKante = vAkt + 100000000L * vNext
                                Else
                                    keyKante = vNext + 100000000L * vAkt
                                End If
                                If Not arrKantenKeys.Contains(keyKante) Then
                                    arrKantenNeu.Add(vAkt)
                                    arrKantenNeu.Add(vNext)
                                    arrKantenKeys.Add(keyKante)
                                End If
                            Else
                                bEnde = True
                            End If
                            ' The walk also ends when it comes back to the start vertex or to the
                            ' start's first neighbour, so a closed loop is walked around only
                            ' once.
                            If vStartAkt = vAkt Then
                                bEnde = True
                            End If
                            If vStartNext = vNext Then
                                bEnde = True
                            End If
                            If vStartAkt = vAkt Then
                                bEnde = True
                            End If
                            If vStartNext = vNext Then
                                bEnde = True
                            End If
                        Loop
                    End If
                End If
            Next

            ' Third pass: emits every edge still unvisited, in adjacency order. Examples are
            ' isolated segments between two one-neighbour vertices, or edges joining two branch
            ' vertices directly.
            For i2 = 0 To arrAlleVertices.Length - 1
                If arrAlleVertices(i2).Count > 0 Then
                    vAkt = i2
                    For j2 = 0 To arrAlleVertices(i2).Count - 1
                        vNext = arrAlleVertices(i2)(j2)
                        If vAkt < vNext Then
                            keyKante = vAkt + 100000000L * vNext
                        Else
                            keyKante = vNext + 100000000L * vAkt
                        End If
                        If Not arrKantenKeys.Contains(keyKante) Then
                            arrKantenNeu.Add(vAkt)
                            arrKantenNeu.Add(vNext)
                            arrKantenKeys.Add(keyKante)
                        End If
                    Next
                End If
            Next

            ' The group's slice of pla_arrEdges is zeroed, then refilled from its start with the
            ' chained pairs converted back to offsets (times three). If duplicate input edges were
            ' dropped, the tail of the slice keeps the zeros written here.
            For i2 = pla_arrGroups(i3).EdgeStart To pla_arrGroups(i3).EdgeEnde Step 2
                pla_arrEdges(i2 + 0) = 0
                pla_arrEdges(i2 + 1) = 0
            Next
            iEdgeIndex = pla_arrGroups(i3).EdgeStart
            For i2 = 0 To arrKantenNeu.Count - 1
                ' iEdgeIndex runs through consecutive slots. The chained list is never longer than
                ' the slice, because each distinct edge is emitted at most once.
                pla_arrEdges(iEdgeIndex) = arrKantenNeu(i2) * 3
                iEdgeIndex += 1
            Next
        Next

        ' Ergebnisse gleicher Punkte bei Balken mitteln
        For i3 = 0 To UBound(pla_arrGroups)
            ' Only beam groups are processed here. Coincident beam points stored as separate
            ' vertices are clustered when closer than 0.0001. For each result set, every point in
            ' a cluster gets the cluster average, so the copies move together when animated.
            If pla_arrGroups(i3).isBeams Then
                arrBeamVertices = New List(Of Int32)
                ' Collects each distinct vertex offset used by the group's triangles.
                ' TriangleStart and TriangleEnde are offsets, so dividing by 3 gives triangle
                ' indices.
                For i1 = pla_arrGroups(i3).TriangleStart \ 3 To pla_arrGroups(i3).TriangleEnde \ 3
                    p1As = pla_arrTriangles(i1 * 3 + 0)
                    p2As = pla_arrTriangles(i1 * 3 + 1)
                    p3As = pla_arrTriangles(i1 * 3 + 2)
                    If Not arrBeamVertices.Contains(p1As) Then
                        arrBeamVertices.Add(p1As)
                    End If
                    If Not arrBeamVertices.Contains(p2As) Then
                        arrBeamVertices.Add(p2As)
                    End If
                    If Not arrBeamVertices.Contains(p3As) Then
                        arrBeamVertices.Add(p3As)
                    End If
                Next
                If arrBeamVertices.Count > 0 Then
                    For i1 = 0 To arrBeamVertices.Count - 1
                        p1As = arrBeamVertices(i1)
                        ' An entry is overwritten with -1 once it has been assigned, so each
                        ' vertex joins only the first cluster that reaches it.
                        arrBeamVertices(i1) = -1
                        If p1As > -1 Then
                            arrGleichePunkte = New List(Of Int32)
                            arrGleichePunkte.Add(p1As)
                            For i2 = 0 To arrBeamVertices.Count - 1
                                p2As = arrBeamVertices(i2)
                                If p2As > -1 Then
                                    ' Offsets point at X, so +1 and +2 read Y and Z.
                                    xx = pla_arrVertices(p1As + 0) - pla_arrVertices(p2As + 0)
                                    yy = pla_arrVertices(p1As + 1) - pla_arrVertices(p2As + 1)
                                    zz = pla_arrVertices(p1As + 2) - pla_arrVertices(p2As + 2)
                                    If Math.Sqrt(xx * xx + yy * yy + zz * zz) < 0.0001 Then
                                        arrGleichePunkte.Add(p2As)
                                        arrBeamVertices(i2) = -1
                                    End If
                                End If
                            Next
                            If arrGleichePunkte.Count > 0 Then
                                ' Result data layout is vertex offset + result set ×
                                ' AnzahlVertices × 3 + component. For example, two coincident
                                ' points with X components 0.2 and 0.4 both end up with 0.3. A
                                ' cluster of one point keeps its own values.
                                For results_i = 0 To UBound(pla_arrResults)
                                    fErgebnisgroesse1As = 0
                                    fErgebnisgroesse1Bs = 0
                                    fErgebnisgroesse1Cs = 0
                                    For i2 = 0 To arrGleichePunkte.Count - 1
                                        p1As = arrGleichePunkte(i2)
                                        fErgebnisgroesse1As += pla_arrResultData(p1As + results_i * AnzahlVertices * 3 + 0)
                                        fErgebnisgroesse1Bs += pla_arrResultData(p1As + results_i * AnzahlVertices * 3 + 1)
                                        fErgebnisgroesse1Cs += pla_arrResultData(p1As + results_i * AnzahlVertices * 3 + 2)
                                    Next
                                    fErgebnisgroesse1As /= arrGleichePunkte.Count
                                    fErgebnisgroesse1Bs /= arrGleichePunkte.Count
                                    fErgebnisgroesse1Cs /= arrGleichePunkte.Count
                                    For i2 = 0 To arrGleichePunkte.Count - 1
                                        p1As = arrGleichePunkte(i2)
                                        pla_arrResultData(p1As + results_i * AnzahlVertices * 3 + 0) = fErgebnisgroesse1As
                                        pla_arrResultData(p1As + results_i * AnzahlVertices * 3 + 1) = fErgebnisgroesse1Bs
                                        pla_arrResultData(p1As + results_i * AnzahlVertices * 3 + 2) = fErgebnisgroesse1Cs
                                    Next
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' Lists, for each plain vertex index, the triangle indices that touch it across all
        ' groups. The planar region growth below uses these lists.
        ReDim plfsim_arrTrianglesOfVertex(pla_arrVertices.Length \ 3)
        For i1 = 0 To plfsim_arrTrianglesOfVertex.Length - 1
            lnTriangles = New List(Of Int32)
            plfsim_arrTrianglesOfVertex(i1) = lnTriangles
        Next
        For i3 = 0 To pla_arrGroups.Length - 1
            For i1 = pla_arrGroups(i3).TriangleStart \ 3 To pla_arrGroups(i3).TriangleEnde \ 3
                p1As = pla_arrTriangles(i1 * 3 + 0) \ 3
                p2As = pla_arrTriangles(i1 * 3 + 1) \ 3
                p3As = pla_arrTriangles(i1 * 3 + 2) \ 3
                plfsim_arrTrianglesOfVertex(p1As).Add(i1)
                plfsim_arrTrianglesOfVertex(p2As).Add(i1)
                plfsim_arrTrianglesOfVertex(p3As).Add(i1)
            Next
        Next

        ' Flags the vertices that are endpoints of any feature edge. Such vertices never count as
        ' interior, so decimation never moves them.
        ReDim plfsim_arrVertexHasEdge(pla_arrVertices.Length \ 3 - 1)
        For i1 = 0 To pla_arrEdges.Length - 1
            plfsim_arrVertexHasEdge(pla_arrEdges(i1) \ 3) = True
        Next
        For i1 = 0 To arrSinglePoints.Length - 1
            arrSinglePoints(i1) = False
        Next

        ' Normalenausrichtung je Gruppe über ebene Dreiecksbereiche
        For i3 = 0 To pla_arrGroups.Length - 1
            ' For each non-beam group, the triangles are split into coplanar regions grown from a
            ' seed triangle. Region triangles whose normal differs from the seed's get their
            ' winding flipped, and when decimating, suitable regions are stored for vertex
            ' collapse.
            bPartiellAusrichtenAktuellePart = True
            ' In partial mode, each group gets its own yes/no question. Answering No still lets
            ' the region search run for decimation but suppresses the winding flips.
            If iNormalenausrichtung = eNormalsCorrection.Partly Then
                If plfall_iLanguage = eLanguage.Deutsch Then
                    text2 = "Normalenausrichtung für " & pla_arrGroups(i3).Name_Deutsch & "?"
                    dlgResult2 = MsgBox(text2, vbYesNo, synoBex)
                    If dlgResult2 = vbNo Then
                        bPartiellAusrichtenAktuellePart = False
                    End If
                Else
                    text2 = "Correct Normals for " & pla_arrGroups(i3).Name_Englisch & "?"
                    dlgResult3 = MsgBox(text2, vbYesNo, synoBex)
                    If dlgResult3 = vbNo Then
                        bPartiellAusrichtenAktuellePart = False
                    End If
                End If
            End If
            If bMeshDecimation Or plfsim_bAutomaticOpenWithMeshDecimation Then
                ' The bar moves from 30 towards 50 in proportion to the groups done.
                plfall_Progressbar.Value = 30 + CInt(i3 / pla_arrGroups.Length * 20)
            Else
                plfall_Progressbar.Value = 80
            End If
            VP.Invalidate()
            Refresh()

            ' Region growth runs when decimating or correcting normals, and never for beam groups.
            If (bMeshDecimation Or plfsim_bAutomaticOpenWithMeshDecimation Or iNormalenausrichtung = eNormalsCorrection.Complete Or iNormalenausrichtung = eNormalsCorrection.Partly) And Not pla_arrGroups(i3).isBeams Then
                arrAllTriangles.Clear()
                For i1 = pla_arrGroups(i3).TriangleStart \ 3 To pla_arrGroups(i3).TriangleEnde \ 3
                    arrAllTriangles.Add(i1)
                Next
                ' iRest counts group triangles not yet assigned to a region. The loop ends once
                ' two or fewer remain.
                iRest = arrAllTriangles.Count
                ' ReDim without Preserve at the same size clears the flags to False.
                ' arrsaveTriangles2 is cleared once per group; the region flags below are cleared
                ' once per region.
                ReDim arrsaveTriangles2(arrsaveTriangles2.Length - 1)
                Do While iRest > 2
                    arrDreiecke.Clear()
                    arrFlaechenVertices.Clear()
                    ReDim arrsaveTriangles(arrsaveTriangles.Length - 1)
                    ReDim arrsaveTriangles3(arrsaveTriangles3.Length - 1)
                    ' The seed is the first group triangle not yet in any region. Its three
                    ' vertices start the region's vertex list.
                    For i1 = 0 To arrAllTriangles.Count - 1
                        If Not arrsaveTriangles2(arrAllTriangles(i1)) Then
                            v1n = pla_arrTriangles(3 * arrAllTriangles(i1) + 0) \ 3
                            v2n = pla_arrTriangles(3 * arrAllTriangles(i1) + 1) \ 3
                            v3n = pla_arrTriangles(3 * arrAllTriangles(i1) + 2) \ 3
                            aktuellZuPruefendesDreieck = arrAllTriangles(i1)
                            arrDreiecke.Add(aktuellZuPruefendesDreieck)
                            arrsaveTriangles(aktuellZuPruefendesDreieck) = True
                            Exit For
                        End If
                    Next
                    arrFlaechenVertices.Add(v1n)
                    arrFlaechenVertices.Add(v2n)
                    arrFlaechenVertices.Add(v3n)
                    arrsaveTriangles3(v1n) = True
                    arrsaveTriangles3(v2n) = True
                    arrsaveTriangles3(v3n) = True
                    ' Plain indexes are turned back into offsets to read coordinates. The
                    ' increments step from X to Y to Z.
                    v1n = v1n * 3
                    v2n = v2n * 3
                    v3n = v3n * 3
                    arr_1.X = pla_arrVertices(v1n)
                    v1n += 1
                    arr_1.Y = pla_arrVertices(v1n)
                    v1n += 1
                    arr_1.Z = pla_arrVertices(v1n)
                    arr_2.X = pla_arrVertices(v2n)
                    v2n += 1
                    arr_2.Y = pla_arrVertices(v2n)
                    v2n += 1
                    arr_2.Z = pla_arrVertices(v2n)
                    arr_3.X = pla_arrVertices(v3n)
                    v3n += 1
                    arr_3.Y = pla_arrVertices(v3n)
                    v3n += 1
                    arr_3.Z = pla_arrVertices(v3n)
                    ' The seed plane is the reference for coplanarity. nx, ny, nz is its unit
                    ' normal, taken from the cross product of two edge vectors.
                    planeDreieck = New Plane(arr_1, arr_2, arr_3)
                    x1 = arr_2.X - arr_1.X
                    y1 = arr_2.Y - arr_1.Y
                    z1 = arr_2.Z - arr_1.Z
                    x2 = arr_3.X - arr_1.X
                    y2 = arr_3.Y - arr_1.Y
                    z2 = arr_3.Z - arr_1.Z
                    nx = y1 * z2 - z1 * y2
                    ny = z1 * x2 - x1 * z2
                    nz = x1 * y2 - y1 * x2
                    n2mult = Math.Sqrt(nx * nx + ny * ny + nz * nz)
                    nx /= n2mult
                    ny /= n2mult
                    nz /= n2mult

                    iLastCount = 0
                    ' Growth repeats until a pass adds no new vertex. Each pass checks every
                    ' triangle touching a region vertex and accepts it when all three corners lie
                    ' within 0.1 of the seed plane. Afterwards, the vertices of accepted triangles
                    ' are appended, which can pull in further triangles on the next pass.
                    Do While iLastCount <> arrFlaechenVertices.Count
                        iLastCount = arrFlaechenVertices.Count
                        For i1 = 0 To arrFlaechenVertices.Count - 1
                            arrt = New List(Of Int32)
                            arrt = plfsim_arrTrianglesOfVertex(arrFlaechenVertices(i1))
                            For i2 = 0 To arrt.Count - 1
                                If Not arrsaveTriangles(arrt(i2)) Then
                                    it1 = pla_arrTriangles(3 * arrt(i2) + 0)
                                    it2 = pla_arrTriangles(3 * arrt(i2) + 1)
                                    it3 = pla_arrTriangles(3 * arrt(i2) + 2)
                                    pkt1 = New Point3D(pla_arrVertices(it1 + 0), pla_arrVertices(it1 + 1), pla_arrVertices(it1 + 2))
                                    ' Corners are tested one at a time, so later distances are
                                    ' computed only when the earlier corners passed.
                                    If Math.Abs(pkt1.DistanceTo(planeDreieck)) < 0.1 Then
                                        pkt2 = New Point3D(pla_arrVertices(it2 + 0), pla_arrVertices(it2 + 1), pla_arrVertices(it2 + 2))
                                        If Math.Abs(pkt2.DistanceTo(planeDreieck)) < 0.1 Then
                                            pkt3 = New Point3D(pla_arrVertices(it3 + 0), pla_arrVertices(it3 + 1), pla_arrVertices(it3 + 2))
                                            If Math.Abs(pkt3.DistanceTo(planeDreieck)) < 0.1 AndAlso Not arrsaveTriangles(plfsim_arrTrianglesOfVertex(arrFlaechenVertices(i1))(i2)) Then
                                                ix1 = pla_arrVertices(it2 + 0) - pla_arrVertices(it1 + 0)
                                                iy1 = pla_arrVertices(it2 + 1) - pla_arrVertices(it1 + 1)
                                                iz1 = pla_arrVertices(it2 + 2) - pla_arrVertices(it1 + 2)
                                                ix2 = pla_arrVertices(it3 + 0) - pla_arrVertices(it1 + 0)
                                                iy2 = pla_arrVertices(it3 + 1) - pla_arrVertices(it1 + 1)
                                                iz2 = pla_arrVertices(it3 + 2) - pla_arrVertices(it1 + 2)
                                                n1 = iy1 * iz2 - iz1 * iy2
                                                n2 = iz1 * ix2 - ix1 * iz2
                                                n3 = ix1 * iy2 - iy1 * ix2
                                                l2 = Math.Sqrt(n1 * n1 + n2 * n2 + n3 * n3)
                                                n1 /= l2
                                                n2 /= l2
                                                n3 /= l2
                                                dot = nx * n1 + ny * n2 + nz * n3
                                                If Math.Abs(dot) - 1 < plfsim_ToleranzWinkel AndAlso Not arrsaveTriangles(plfsim_arrTrianglesOfVertex(arrFlaechenVertices(i1))(i2)) Then
                                                    arrDreiecke.Add(plfsim_arrTrianglesOfVertex(arrFlaechenVertices(i1))(i2))
                                                    arrsaveTriangles(plfsim_arrTrianglesOfVertex(arrFlaechenVertices(i1))(i2)) = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        ' The loop starts at 1 because the seed's vertices were already added.
                        ' arrsaveTriangles3 keeps arrFlaechenVertices free of duplicates.
                        For i1 = 1 To arrDreiecke.Count - 1
                            p1As = pla_arrTriangles(arrDreiecke(i1) * 3 + 0) \ 3
                            p2As = pla_arrTriangles(arrDreiecke(i1) * 3 + 1) \ 3
                            p3As = pla_arrTriangles(arrDreiecke(i1) * 3 + 2) \ 3
                            If Not arrsaveTriangles3(p1As) Then
                                arrFlaechenVertices.Add(p1As)
                                arrsaveTriangles3(p1As) = True
                            End If
                            If Not arrsaveTriangles3(p2As) Then
                                arrFlaechenVertices.Add(p2As)
                                arrsaveTriangles3(p2As) = True
                            End If
                            If Not arrsaveTriangles3(p3As) Then
                                arrFlaechenVertices.Add(p3As)
                                arrsaveTriangles3(p3As) = True
                            End If
                        Next
                    Loop

                    ' The first region triangle (the seed) sets the reference normal. Any other
                    ' triangle whose unit normal differs by 0.01 or more in some component has its
                    ' last two corners swapped. For example, reference (0, 0, 1) against a
                    ' triangle at (0, 0, -1) differs by 2 in Z, and the swap turns its normal into
                    ' (0, 0, 1).
                    If arrDreiecke.Count > 1 Then
                        For i1 = 0 To arrDreiecke.Count - 1
                            p1As = pla_arrTriangles(arrDreiecke(i1) * 3 + 0)
                            p2As = pla_arrTriangles(arrDreiecke(i1) * 3 + 1)
                            p3As = pla_arrTriangles(arrDreiecke(i1) * 3 + 2)
                            vv1x = pla_arrVertices(p2As + 0) - pla_arrVertices(p1As + 0)
                            vv1y = pla_arrVertices(p2As + 1) - pla_arrVertices(p1As + 1)
                            vv1z = pla_arrVertices(p2As + 2) - pla_arrVertices(p1As + 2)
                            vv2x = pla_arrVertices(p3As + 0) - pla_arrVertices(p1As + 0)
                            vv2y = pla_arrVertices(p3As + 1) - pla_arrVertices(p1As + 1)
                            vv2z = pla_arrVertices(p3As + 2) - pla_arrVertices(p1As + 2)
                            n11 = vv1y * vv2z - vv1z * vv2y
                            n22 = vv1z * vv2x - vv1x * vv2z
                            n33 = vv1x * vv2y - vv1y * vv2x
                            lNormale = Math.Sqrt(n11 * n11 + n22 * n22 + n33 * n33)
                            n11 /= lNormale
                            n22 /= lNormale
                            n33 /= lNormale
                            If i1 = 0 Then
                                nRefX = n11
                                nRefY = n22
                                nRefZ = n33
                            Else
                                ' Triangles that already match the reference within 0.01 per
                                ' component are left unchanged.
                                If Math.Abs(nRefX - n11) < 0.01 AndAlso Math.Abs(nRefY - n22) < 0.01 AndAlso Math.Abs(nRefZ - n33) < 0.01 Then
                                    Continue For
                                End If
                                ' Flips happen only when correction is on and, in partial mode,
                                ' the group was confirmed. Otherwise the region still serves
                                ' decimation with its windings unchanged.
                                If (iNormalenausrichtung = eNormalsCorrection.Complete Or iNormalenausrichtung = eNormalsCorrection.Partly) And bPartiellAusrichtenAktuellePart Then
                                    pla_arrTriangles(arrDreiecke(i1) * 3 + 0) = p1As
                                    pla_arrTriangles(arrDreiecke(i1) * 3 + 1) = p3As
                                    pla_arrTriangles(arrDreiecke(i1) * 3 + 2) = p2As
                                End If
                            End If
                        Next
                    End If

                    ' All region triangles are marked as assigned so later seeds skip them, and
                    ' iRest drops by the region size.
                    For i1 = 0 To arrDreiecke.Count - 1
                        If arrsaveTriangles(arrDreiecke(i1)) Then
                            arrsaveTriangles2(arrDreiecke(i1)) = True
                        End If
                    Next
                    iRest = iRest - arrDreiecke.Count

                    ' Ebene Bereiche für die Netzvereinfachung merken
                    If (bMeshDecimation Or plfsim_bAutomaticOpenWithMeshDecimation) AndAlso arrDreiecke.Count >= 6 Then
                        ' Only regions of at least six triangles are examined. Their edges are
                        ' collected as packed keys. An edge that occurs once lies on the region's
                        ' boundary, so both its ends are pinned in arrSinglePoints.
                        iAnzahlKantenVertices = 0
                        bHatInnereVertices = False
                        arrFlaechenKanten = New List(Of Int64)
                        For i1 = 0 To arrDreiecke.Count - 1
                            v1t = pla_arrTriangles(3 * arrDreiecke(i1) + 0) \ 3
                            v2t = pla_arrTriangles(3 * arrDreiecke(i1) + 1) \ 3
                            v3t = pla_arrTriangles(3 * arrDreiecke(i1) + 2) \ 3
                            ' A triangle whose three corners are all offset 0 is treated as empty,
                            ' here and throughout decimation.
                            If v1t = 0 And v2t = 0 And v3t = 0 Then
                                Continue For
                            End If
                            If v1t < v2t Then
                                key12 = v1t + 100000000L * v2t
                            Else
                                key12 = v2t + 100000000L * v1t
                            End If
                            If v1t < v3t Then
                                key13 = v1t + 100000000L * v3t
                            Else
                                key13 = v3t + 100000000L * v1t
                            End If
                            If v2t < v3t Then
                                key23 = v2t + 100000000L * v3t
                            Else
                                key23 = v3t + 100000000L * v2t
                            End If
                            arrFlaechenKanten.Add(key12)
                            arrFlaechenKanten.Add(key13)
                            arrFlaechenKanten.Add(key23)
                            ' Counts triangle corners that lie on feature edges, so a shared edge
                            ' vertex counts once per triangle. Any corner off the feature edges
                            ' marks the region as having interior vertices.
                            If plfsim_arrVertexHasEdge(v1t) Then
                                iAnzahlKantenVertices += 1
                            Else
                                bHatInnereVertices = True
                            End If
                            If plfsim_arrVertexHasEdge(v2t) Then
                                iAnzahlKantenVertices += 1
                            Else
                                bHatInnereVertices = True
                            End If
                            If plfsim_arrVertexHasEdge(v3t) Then
                                iAnzahlKantenVertices += 1
                            Else
                                bHatInnereVertices = True
                            End If
                        Next
                        If arrFlaechenKanten.Count > 0 Then
                            arrFlaechenKantenEinzeln = New List(Of Int64)
                            ' Distinct keys are found first, then each is counted in the full
                            ' list. Edges shared by two region triangles occur twice; boundary
                            ' edges occur once.
                            For i1 = 0 To arrFlaechenKanten.Count - 1
                                If Not arrFlaechenKantenEinzeln.Contains(arrFlaechenKanten(i1)) Then
                                    arrFlaechenKantenEinzeln.Add(arrFlaechenKanten(i1))
                                End If
                            Next
                            iKantenZaehler = 0
                            For i1 = 0 To arrFlaechenKantenEinzeln.Count - 1
                                iKantenZaehler = 0
                                key12 = arrFlaechenKantenEinzeln(i1)
                                For i2 = 0 To arrFlaechenKanten.Count - 1
                                    If arrFlaechenKanten(i2) = key12 Then
                                        iKantenZaehler += 1
                                    End If
                                Next
                                ' Randkante: beide Punkte festhalten
                                If iKantenZaehler <= 1 Then
                                    ' Splits the key back into its two indexes: the rounded
                                    ' quotient by 100000000 is the larger index and the remainder
                                    ' is the smaller one, so 1200000005 gives 12 and 5.
                                    keyV1 = CLng(key12 / 100000000.0)
                                    keyV2 = key12 - keyV1 * 100000000L
                                    arrSinglePoints(CInt(keyV1)) = True
                                    arrSinglePoints(CInt(keyV2)) = True
                                End If
                            Next
                        End If
                        ' A region is kept for decimation only if at least six of its corners lie
                        ' on feature edges and it has at least one interior vertex. A copy is
                        ' stored because arrDreiecke is cleared and reused for the next region.
                        If iAnzahlKantenVertices >= 6 And bHatInnereVertices Then
                            ReDim Preserve arrPlanarFlaechen(iAnzahlFlaechen)
                            arrtx = New List(Of Int32)
                            For i1 = 0 To arrDreiecke.Count - 1
                                arrtx.Add(arrDreiecke(i1))
                            Next
                            arrPlanarFlaechen(iAnzahlFlaechen) = arrtx
                            iAnzahlFlaechen += 1
                        End If
                    End If
                Loop
            End If
        Next

        If bMeshDecimation Or plfsim_bAutomaticOpenWithMeshDecimation Then
            plfall_Progressbar.Value = 50
        Else
            plfall_Progressbar.Value = 80
        End If
        VP.Invalidate()
        Refresh()

        ' Netzvereinfachung: innere Punkte ebener Bereiche zusammenlegen
        If bMeshDecimation Or plfsim_bAutomaticOpenWithMeshDecimation Then
            ' Runs up to 51 passes. Each pass picks non-overlapping collapse pairs inside the
            ' stored regions, moving an interior vertex onto its nearest neighbouring corner, then
            ' applies them. A collapse is kept only if the surrounding triangles stay large
            ' enough, well shaped and coplanar.
            arrBackup = New List(Of Int32)
            ReDim arrVertexGesperrt(pla_arrVertices.Length \ 3 - 1)
            arrCollapsePairs = New List(Of Int32)
            arrInnereVertices = New List(Of Int32)
            arrFlaechenSumme = New List(Of Double)
            ReDim arrTriangleArea(AnzahlTriangles - 1)
            iEntfernt = 0
            ReDim arrFlaecheFertig(arrPlanarFlaechen.Length - 1)
            ReDim arrFlaecheAnzahl(arrPlanarFlaechen.Length - 1)
            ReDim plfsim_arrVertexMappingTriangles(pla_arrVertices.Length \ 3 - 1)
            For i1 = 0 To plfsim_arrVertexMappingTriangles.Length - 1
                lnMapping = New List(Of Int32)
                plfsim_arrVertexMappingTriangles(i1) = lnMapping
            Next
            ' Feature-edge flags are set again, so these vertices are never collected as interior.
            For i1 = 0 To pla_arrEdges.Length - 1
                plfsim_arrVertexHasEdge(pla_arrEdges(i1) \ 3) = True
            Next
            For i1 = 0 To arrFlaecheFertig.Length - 1
                arrFlaecheFertig(i1) = False
            Next

            ' Skipped when no region qualified, which also keeps the unfilled first slot of
            ' arrPlanarFlaechen from being read.
            If iAnzahlFlaechen > 0 Then
                For iDurchlauf = 0 To 50
                    ' The bar moves from 50 towards 80 over the 51 passes.
                    plfall_Progressbar.Value = 50 + CInt(iDurchlauf / 51 * 30)
                    VP.Invalidate()
                    Refresh()
                    ' Locks restart each pass from the permanent pins. Vertices that were locked
                    ' only as neighbours of last pass's collapses can be chosen again.
                    For i1 = 0 To arrVertexGesperrt.Length - 1
                        arrVertexGesperrt(i1) = arrSinglePoints(i1)
                    Next
                    ' Triangle lists and areas are rebuilt from the current triangle array for
                    ' unfinished regions only, so every earlier collapse is reflected.
                    For i1 = 0 To plfsim_arrVertexMappingTriangles.Length - 1
                        plfsim_arrVertexMappingTriangles(i1).Clear()
                    Next
                    For i1 = 0 To arrPlanarFlaechen.Length - 1
                        If Not arrFlaecheFertig(i1) AndAlso arrPlanarFlaechen(i1).Count > 0 Then
                            For i2 = 0 To arrPlanarFlaechen(i1).Count - 1
                                iTriangle = arrPlanarFlaechen(i1)(i2)
                                t1 = pla_arrTriangles(3 * iTriangle + 0)
                                t2 = pla_arrTriangles(3 * iTriangle + 1)
                                t3 = pla_arrTriangles(3 * iTriangle + 2)
                                ' Triangles cleared by an earlier collapse get zero area and no
                                ' vertex mapping.
                                If t1 = 0 And t2 = 0 And t3 = 0 Then
                                    arrTriangleArea(iTriangle) = 0
                                Else
                                    plfsim_arrVertexMappingTriangles(pla_arrTriangles(3 * iTriangle + 0) \ 3).Add(iTriangle)
                                    plfsim_arrVertexMappingTriangles(pla_arrTriangles(3 * iTriangle + 1) \ 3).Add(iTriangle)
                                    plfsim_arrVertexMappingTriangles(pla_arrTriangles(3 * iTriangle + 2) \ 3).Add(iTriangle)
                                    arrTriangleArea(iTriangle) = devDept.Eyeshot.Entities.Triangle.Area(New Point3D(pla_arrVertices(t1 + 0), pla_arrVertices(t1 + 1), pla_arrVertices(t1 + 2)), New Point3D(pla_arrVertices(t2 + 0), pla_arrVertices(t2 + 1), pla_arrVertices(t2 + 2)), New Point3D(pla_arrVertices(t3 + 0), pla_arrVertices(t3 + 1), pla_arrVertices(t3 + 2)))
                                End If
                            Next
                        End If
                    Next

                    For i1 = 0 To arrPlanarFlaechen.Length - 1
                        ' Interior vertices are those on no feature edge. A region becomes
                        ' finished when their count equals arrFlaecheAnzahl, which holds zero
                        ' here, so a region finishes once no interior vertex is left.
                        arrInnereVertices.Clear()
                        arrFlaechenSumme.Clear()
                        If Not arrFlaecheFertig(i1) And arrPlanarFlaechen(i1).Count > 0 Then
                            For i2 = 0 To arrPlanarFlaechen(i1).Count - 1
                                t1 = pla_arrTriangles(arrPlanarFlaechen(i1)(i2) * 3 + 0) \ 3
                                t2 = pla_arrTriangles(arrPlanarFlaechen(i1)(i2) * 3 + 1) \ 3
                                t3 = pla_arrTriangles(arrPlanarFlaechen(i1)(i2) * 3 + 2) \ 3
                                If t1 = 0 And t2 = 0 And t3 = 0 Then
                                    Continue For
                                End If
                                If Not plfsim_arrVertexHasEdge(t1) AndAlso Not arrInnereVertices.Contains(t1) Then
                                    arrInnereVertices.Add(t1)
                                End If
                                If Not plfsim_arrVertexHasEdge(t2) AndAlso Not arrInnereVertices.Contains(t2) Then
                                    arrInnereVertices.Add(t2)
                                End If
                                If Not plfsim_arrVertexHasEdge(t3) AndAlso Not arrInnereVertices.Contains(t3) Then
                                    arrInnereVertices.Add(t3)
                                End If
                            Next
                            If arrFlaecheAnzahl(i1) = arrInnereVertices.Count Then
                                arrFlaecheFertig(i1) = True
                            End If
                            ' A vertex's size measure is the summed area of its region triangles.
                            ' minFlaeche is the smallest positive sum among unlocked interior
                            ' vertices, and it stays at Double.MaxValue when every interior vertex
                            ' is locked.
                            minFlaeche = Double.MaxValue
                            If arrInnereVertices.Count > 0 Then
                                For i2 = 0 To arrInnereVertices.Count - 1
                                    summe = 0
                                    For i3 = 0 To plfsim_arrVertexMappingTriangles(arrInnereVertices(i2)).Count - 1
                                        summe += arrTriangleArea(plfsim_arrVertexMappingTriangles(arrInnereVertices(i2))(i3) \ 1)
                                    Next
                                    arrFlaechenSumme.Add(summe)
                                    ' Locked vertices still add a sum, which keeps
                                    ' arrFlaechenSumme aligned with arrInnereVertices, but they
                                    ' cannot set the minimum.
                                    If Not arrVertexGesperrt(arrInnereVertices(i2)) AndAlso summe > 0 AndAlso summe < minFlaeche Then
                                        minFlaeche = summe
                                    End If
                                Next
                                For i2 = 0 To arrInnereVertices.Count - 1
                                    ' Candidates are vertices whose sum is at most three times the
                                    ' minimum, so with a minimum of 2.0 any sum up to 6.0
                                    ' qualifies. A candidate that was locked by an earlier pair in
                                    ' this pass is skipped.
                                    If arrFlaechenSumme(i2) > 0 And arrFlaechenSumme(i2) <= minFlaeche * 3 Then
                                        iVertex = arrInnereVertices(i2) * 3
                                        If Not arrVertexGesperrt(iVertex \ 3) Then
                                            px = pla_arrVertices(iVertex + 0)
                                            py = pla_arrVertices(iVertex + 1)
                                            pz = pla_arrVertices(iVertex + 2)
                                            minAbstand = Double.MaxValue
                                            ' Holds the distances from the candidate to each
                                            ' corner of its triangles, three entries per triangle
                                            ' in list order. The candidate's own corner gets 0,
                                            ' and zeros are never taken as the minimum.
                                            ReDim arrAbstaende(3 * plfsim_arrVertexMappingTriangles(arrInnereVertices(i2)).Count - 1)
                                            For i3 = 0 To plfsim_arrVertexMappingTriangles(arrInnereVertices(i2)).Count - 1
                                                t1 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(arrInnereVertices(i2))(i3) + 0)
                                                t2 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(arrInnereVertices(i2))(i3) + 1)
                                                t3 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(arrInnereVertices(i2))(i3) + 2)
                                                If t1 = iVertex Then
                                                    d1 = 0
                                                Else
                                                    d1 = Abstand_Punkt_Punkt(px, py, pz, pla_arrVertices(t1 + 0), pla_arrVertices(t1 + 1), pla_arrVertices(t1 + 2))
                                                End If
                                                If t2 = iVertex Then
                                                    d2 = 0
                                                Else
                                                    d2 = Abstand_Punkt_Punkt(px, py, pz, pla_arrVertices(t2 + 0), pla_arrVertices(t2 + 1), pla_arrVertices(t2 + 2))
                                                End If
                                                If t3 = iVertex Then
                                                    d3 = 0
                                                Else
                                                    d3 = Abstand_Punkt_Punkt(px, py, pz, pla_arrVertices(t3 + 0), pla_arrVertices(t3 + 1), pla_arrVertices(t3 + 2))
                                                End If
                                                arrAbstaende(3 * i3 + 0) = d1
                                                arrAbstaende(3 * i3 + 1) = d2
                                                arrAbstaende(3 * i3 + 2) = d3
                                                If d1 > 0 And d1 < minAbstand Then
                                                    minAbstand = d1
                                                End If
                                                If d2 > 0 And d2 < minAbstand Then
                                                    minAbstand = d2
                                                End If
                                                If d3 > 0 And d3 < minAbstand Then
                                                    minAbstand = d3
                                                End If
                                            Next
                                            ' Looks for a corner at the current minimum distance
                                            ' whose vertex is unlocked. If none exists, every
                                            ' entry at that distance is set to 0 and the next
                                            ' larger distance is tried. The search gives up when
                                            ' no positive distance is left, and then no pair is
                                            ' recorded.
                                            bGefunden = False
                                            iVersuche = 0
                                            Do While Not bGefunden
                                                For i3 = 0 To plfsim_arrVertexMappingTriangles(arrInnereVertices(i2)).Count - 1
                                                    If arrAbstaende(3 * i3 + 0) = minAbstand Then
                                                        iZielVertex = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(arrInnereVertices(i2))(i3) + 0)
                                                        ' Both the moving vertex and the target must be
                                                        ' unlocked. The target may be any corner of an
                                                        ' adjacent triangle, including one on a feature
                                                        ' edge, as long as it is not locked.
                                                        If Not arrVertexGesperrt(iVertex \ 3) And Not arrVertexGesperrt(iZielVertex \ 3) Then
                                                            arrCollapsePairs.Add(iVertex)
                                                            arrCollapsePairs.Add(iZielVertex)
                                                            bGefunden = True
                                                            Exit For
                                                        End If
                                                    End If
                                                    If arrAbstaende(3 * i3 + 1) = minAbstand Then
                                                        iZielVertex = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(arrInnereVertices(i2))(i3) + 1)
                                                        If Not arrVertexGesperrt(iVertex \ 3) And Not arrVertexGesperrt(iZielVertex \ 3) Then
                                                            arrCollapsePairs.Add(iVertex)
                                                            arrCollapsePairs.Add(iZielVertex)
                                                            bGefunden = True
                                                            Exit For
                                                        End If
                                                    End If
                                                    If arrAbstaende(3 * i3 + 2) = minAbstand Then
                                                        iZielVertex = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(arrInnereVertices(i2))(i3) + 2)
                                                        If Not arrVertexGesperrt(iVertex \ 3) And Not arrVertexGesperrt(iZielVertex \ 3) Then
                                                            arrCollapsePairs.Add(iVertex)
                                                            arrCollapsePairs.Add(iZielVertex)
                                                            bGefunden = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                                If Not bGefunden Then
                                                    iVersuche += 1
                                                    nextMin = Double.MaxValue
                                                    For i3 = 0 To arrAbstaende.Length - 1
                                                        If arrAbstaende(i3) = minAbstand Then
                                                            arrAbstaende(i3) = 0
                                                        End If
                                                    Next
                                                    For i3 = 0 To arrAbstaende.Length - 1
                                                        If arrAbstaende(i3) > 0 AndAlso arrAbstaende(i3) < nextMin Then
                                                            nextMin = arrAbstaende(i3)
                                                        End If
                                                    Next
                                                    If nextMin = Double.MaxValue Then
                                                        Exit Do
                                                    End If
                                                    minAbstand = nextMin
                                                End If
                                            Loop
                                            ' After a pair is chosen, the moving vertex, the
                                            ' target, the corners of their triangles and the
                                            ' corners of those corners' triangles are all locked.
                                            ' This two-ring lock stops any other collapse in the
                                            ' same pass from changing triangles near this one.
                                            If bGefunden Then
                                                arrVertexGesperrt(iVertex \ 3) = True
                                                If plfsim_arrVertexMappingTriangles(iVertex \ 3).Count > 0 Then
                                                    For i3 = 0 To plfsim_arrVertexMappingTriangles(iVertex \ 3).Count - 1
                                                        iTri3 = 3 * plfsim_arrVertexMappingTriangles(iVertex \ 3)(i3)
                                                        arrVertexGesperrt(pla_arrTriangles(iTri3 + 0) \ 3) = True
                                                        arrVertexGesperrt(pla_arrTriangles(iTri3 + 1) \ 3) = True
                                                        arrVertexGesperrt(pla_arrTriangles(iTri3 + 2) \ 3) = True
                                                        If plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 0) \ 3).Count > 0 Then
                                                            For j3 = 0 To plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 0) \ 3).Count - 1
                                                                t1 = 3 * plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 0) \ 3)(j3)
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 0) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 1) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 2) \ 3) = True
                                                            Next
                                                        End If
                                                        If plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 1) \ 3).Count > 0 Then
                                                            For j4 = 0 To plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 1) \ 3).Count - 1
                                                                t1 = 3 * plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 1) \ 3)(j4)
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 0) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 1) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 2) \ 3) = True
                                                            Next
                                                        End If
                                                        If plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 2) \ 3).Count > 0 Then
                                                            For j5 = 0 To plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 2) \ 3).Count - 1
                                                                t1 = 3 * plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3 + 2) \ 3)(j5)
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 0) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 1) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 2) \ 3) = True
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                                arrVertexGesperrt(iZielVertex \ 3) = True
                                                If plfsim_arrVertexMappingTriangles(iZielVertex \ 3).Count > 0 Then
                                                    For i3 = 0 To plfsim_arrVertexMappingTriangles(iZielVertex \ 3).Count - 1
                                                        iTri3Ziel = 3 * plfsim_arrVertexMappingTriangles(iZielVertex \ 3)(i3)
                                                        arrVertexGesperrt(pla_arrTriangles(iTri3Ziel + 0) \ 3) = True
                                                        arrVertexGesperrt(pla_arrTriangles(iTri3Ziel + 1) \ 3) = True
                                                        arrVertexGesperrt(pla_arrTriangles(iTri3Ziel + 2) \ 3) = True
                                                        If plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 0) \ 3).Count > 0 Then
                                                            For j6 = 0 To plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 0) \ 3).Count - 1
                                                                t1 = 3 * plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 0) \ 3)(j6)
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 0) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 1) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 2) \ 3) = True
                                                            Next
                                                        End If
                                                        If plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 1) \ 3).Count > 0 Then
                                                            For j7 = 0 To plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 1) \ 3).Count - 1
                                                                t1 = 3 * plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 1) \ 3)(j7)
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 0) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 1) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 2) \ 3) = True
                                                            Next
                                                        End If
                                                        If plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 2) \ 3).Count > 0 Then
                                                            For j8 = 0 To plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 2) \ 3).Count - 1
                                                                t1 = 3 * plfsim_arrVertexMappingTriangles(pla_arrTriangles(iTri3Ziel + 2) \ 3)(j8)
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 0) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 1) \ 3) = True
                                                                arrVertexGesperrt(pla_arrTriangles(t1 + 2) \ 3) = True
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' Applies the pairs. Each moving vertex's triangles are saved, rewired to the
                    ' target and checked, then restored from the backup if any check fails.
                    bVerworfen = False
                    If arrCollapsePairs.Count > 0 Then
                        For i1 = 0 To arrCollapsePairs.Count - 1 Step 2
                            ' Pairs were stored as offsets; from here on, iVertex and iZielVertex
                            ' are plain indexes.
                            iVertex = arrCollapsePairs(i1 + 0) \ 3
                            iZielVertex = arrCollapsePairs(i1 + 1) \ 3
                            bVerworfen = False
                            If plfsim_arrVertexMappingTriangles(iVertex).Count > 0 Then
                                nAltX = 0
                                nAltY = 0
                                nAltZ = 0
                                ' The reference normal is the unit normal of the moving vertex's
                                ' first triangle before the move. Every rewired triangle must
                                ' later match it within 0.001 per component.
                                t1 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(0) + 0)
                                t2 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(0) + 1)
                                t3 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(0) + 2)
                                wx1 = pla_arrVertices(t2 + 0) - pla_arrVertices(t1 + 0)
                                wy1 = pla_arrVertices(t2 + 1) - pla_arrVertices(t1 + 1)
                                wz1 = pla_arrVertices(t2 + 2) - pla_arrVertices(t1 + 2)
                                wx2 = pla_arrVertices(t3 + 0) - pla_arrVertices(t1 + 0)
                                wy2 = pla_arrVertices(t3 + 1) - pla_arrVertices(t1 + 1)
                                wz2 = pla_arrVertices(t3 + 2) - pla_arrVertices(t1 + 2)
                                nAltX = wy1 * wz2 - wz1 * wy2
                                nAltY = wz1 * wx2 - wx1 * wz2
                                nAltZ = wx1 * wy2 - wy1 * wx2
                                lNormale2 = Math.Sqrt(nAltX * nAltX + nAltY * nAltY + nAltZ * nAltZ)
                                If lNormale2 > 0 Then
                                    nAltX /= lNormale2
                                    nAltY /= lNormale2
                                    nAltZ /= lNormale2
                                End If
                                ' The backup holds three offsets per mapped triangle in list
                                ' order, and the restore loop below walks the same list in the
                                ' same order.
                                arrBackup.Clear()
                                For i2 = 0 To plfsim_arrVertexMappingTriangles(iVertex).Count - 1
                                    arrBackup.Add(pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 0))
                                    arrBackup.Add(pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 1))
                                    arrBackup.Add(pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 2))
                                Next
                                ' Every corner that referenced the moving vertex, compared as an
                                ' offset, is rewired to the target.
                                For i2 = 0 To plfsim_arrVertexMappingTriangles(iVertex).Count - 1
                                    If pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 0) = 3 * iVertex Then
                                        pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 0) = 3 * iZielVertex
                                    End If
                                    If pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 1) = 3 * iVertex Then
                                        pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 1) = 3 * iZielVertex
                                    End If
                                    If pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 2) = 3 * iVertex Then
                                        pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 2) = 3 * iZielVertex
                                    End If
                                Next
                                If plfsim_arrVertexMappingTriangles(iVertex).Count > 0 Then
                                    For i2 = 0 To plfsim_arrVertexMappingTriangles(iVertex).Count - 1
                                        t1 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 0)
                                        t2 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 1)
                                        t3 = pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 2)
                                        If t1 = 0 And t2 = 0 And t3 = 0 Then
                                            Continue For
                                        End If
                                        ' A triangle with two equal corners contained both ends of
                                        ' the collapsed edge. It is cleared to all zeros, which
                                        ' marks it as removed.
                                        If t1 = t2 Or t1 = t3 Or t2 = t3 Then
                                            pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 0) = 0
                                            pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 1) = 0
                                            pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 2) = 0
                                        Else
                                            fArea = devDept.Eyeshot.Entities.Triangle.Area(New Point3D(pla_arrVertices(t1 + 0), pla_arrVertices(t1 + 1), pla_arrVertices(t1 + 2)), New Point3D(pla_arrVertices(t2 + 0), pla_arrVertices(t2 + 1), pla_arrVertices(t2 + 2)), New Point3D(pla_arrVertices(t3 + 0), pla_arrVertices(t3 + 1), pla_arrVertices(t3 + 2)))
                                            ' The collapse is rejected if any rewired triangle has
                                            ' an area below 0.01. The vertex is then pinned in
                                            ' arrSinglePoints, so later passes lock it from the
                                            ' start and never try it again.
                                            If fArea < 0.01 Then
                                                bVerworfen = True
                                                arrSinglePoints(iVertex) = True
                                                Exit For
                                            End If
                                            ddx = pla_arrVertices(t1 + 0) - pla_arrVertices(t2 + 0)
                                            ddy = pla_arrVertices(t1 + 1) - pla_arrVertices(t2 + 1)
                                            ddz = pla_arrVertices(t1 + 2) - pla_arrVertices(t2 + 2)
                                            kante1 = Math.Sqrt(ddx * ddx + ddy * ddy + ddz * ddz)
                                            ddx = pla_arrVertices(t2 + 0) - pla_arrVertices(t3 + 0)
                                            ddy = pla_arrVertices(t2 + 1) - pla_arrVertices(t3 + 1)
                                            ddz = pla_arrVertices(t2 + 2) - pla_arrVertices(t3 + 2)
                                            kante2 = Math.Sqrt(ddx * ddx + ddy * ddy + ddz * ddz)
                                            ddx = pla_arrVertices(t1 + 0) - pla_arrVertices(t3 + 0)
                                            ddy = pla_arrVertices(t1 + 1) - pla_arrVertices(t3 + 1)
                                            ddz = pla_arrVertices(t1 + 2) - pla_arrVertices(t3 + 2)
                                            kante3 = Math.Sqrt(ddx * ddx + ddy * ddy + ddz * ddz)
                                            ' Dreiecksqualität: Höhe zu längster Kante, bezogen auf das gleichseitige Dreieck
                                            quality = -1
                                            ' Quality is 0.866 times the height divided by the
                                            ' longest edge. The three tests pick the longest edge,
                                            ' and the -1 start ensures only the first match sets
                                            ' it. Abstand_Punkt_Gerade is passed the longest
                                            ' edge's two ends first and the opposite corner last.
                                            ' An equilateral triangle with side 1 has height 0.866
                                            ' and quality 0.75; a longest edge of 10 with height 1
                                            ' gives about 0.087, below the 0.1 limit.
                                            If quality = -1 AndAlso (kante1 >= kante2 And kante1 >= kante3) Then
                                                hoehe = Abstand_Punkt_Gerade(pla_arrVertices(t1 + 0), pla_arrVertices(t1 + 1), pla_arrVertices(t1 + 2), pla_arrVertices(t2 + 0), pla_arrVertices(t2 + 1), pla_arrVertices(t2 + 2), pla_arrVertices(t3 + 0), pla_arrVertices(t3 + 1), pla_arrVertices(t3 + 2))
                                                quality = 0.8660254037844386 / (kante1 / hoehe)
                                            End If
                                            If quality = -1 AndAlso (kante2 >= kante1 And kante2 >= kante3) Then
                                                hoehe = Abstand_Punkt_Gerade(pla_arrVertices(t2 + 0), pla_arrVertices(t2 + 1), pla_arrVertices(t2 + 2), pla_arrVertices(t3 + 0), pla_arrVertices(t3 + 1), pla_arrVertices(t3 + 2), pla_arrVertices(t1 + 0), pla_arrVertices(t1 + 1), pla_arrVertices(t1 + 2))
                                                quality = 0.8660254037844386 / (kante2 / hoehe)
                                            End If
                                            If quality = -1 AndAlso (kante3 >= kante1 And kante3 >= kante2) Then
                                                hoehe = Abstand_Punkt_Gerade(pla_arrVertices(t1 + 0), pla_arrVertices(t1 + 1), pla_arrVertices(t1 + 2), pla_arrVertices(t3 + 0), pla_arrVertices(t3 + 1), pla_arrVertices(t3 + 2), pla_arrVertices(t2 + 0), pla_arrVertices(t2 + 1), pla_arrVertices(t2 + 2))
                                                quality = 0.8660254037844386 / (kante3 / hoehe)
                                            End If
                                            If quality < 0.1 Then
                                                bVerworfen = True
                                                arrSinglePoints(iVertex) = True
                                                Exit For
                                            End If
                                            ' Rejects the collapse if a rewired triangle's unit
                                            ' normal moves more than 0.001 in any component from
                                            ' the reference, which would tilt or flip part of the
                                            ' flat region.
                                            wx1 = pla_arrVertices(t2 + 0) - pla_arrVertices(t1 + 0)
                                            wy1 = pla_arrVertices(t2 + 1) - pla_arrVertices(t1 + 1)
                                            wz1 = pla_arrVertices(t2 + 2) - pla_arrVertices(t1 + 2)
                                            wx2 = pla_arrVertices(t3 + 0) - pla_arrVertices(t1 + 0)
                                            wy2 = pla_arrVertices(t3 + 1) - pla_arrVertices(t1 + 1)
                                            wz2 = pla_arrVertices(t3 + 2) - pla_arrVertices(t1 + 2)
                                            nNeuX = wy1 * wz2 - wz1 * wy2
                                            nNeuY = wz1 * wx2 - wx1 * wz2
                                            nNeuZ = wx1 * wy2 - wy1 * wx2
                                            lNormale2 = Math.Sqrt(nNeuX * nNeuX + nNeuY * nNeuY + nNeuZ * nNeuZ)
                                            ' A zero-length normal skips this check, but a
                                            ' triangle like that already failed the area test
                                            ' above.
                                            If lNormale2 > 0 Then
                                                nNeuX /= lNormale2
                                                nNeuY /= lNormale2
                                                nNeuZ /= lNormale2
                                                If Math.Abs(nAltX - nNeuX) < 0.001 AndAlso Math.Abs(nAltY - nNeuY) < 0.001 AndAlso Math.Abs(nAltZ - nNeuZ) < 0.001 Then
                                                    Continue For
                                                End If
                                                bVerworfen = True
                                                arrSinglePoints(iVertex) = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                                ' Rollback restores all triangles of the moving vertex, including
                                ' any cleared to zero. iEntfernt counts only the collapses that
                                ' were kept, and it is recomputed after the passes.
                                If bVerworfen Then
                                    iBackupIndex = 0
                                    For i2 = 0 To plfsim_arrVertexMappingTriangles(iVertex).Count - 1
                                        pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 0) = arrBackup(iBackupIndex + 0)
                                        pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 1) = arrBackup(iBackupIndex + 1)
                                        pla_arrTriangles(3 * plfsim_arrVertexMappingTriangles(iVertex)(i2) + 2) = arrBackup(iBackupIndex + 2)
                                        iBackupIndex += 3
                                    Next
                                Else
                                    iEntfernt += 1
                                End If
                            End If
                        Next
                    End If
                    ' Pairs are cleared so the next pass chooses afresh.
                    arrCollapsePairs.Clear()
                Next
            End If

            ' Dreiecksliste ohne entfernte Dreiecke neu aufbauen
            arrNeueTriangles = New List(Of Int32)
            ' Group ranges are rebuilt as offsets into the compacted list. Start is the list
            ' length before the group, and end is the offset of its last triangle. For example, a
            ' first group of 10 triangles gets start 0 and end 27, and the next group starts at
            ' 30.
            arrGroupStart = New List(Of Int32)
            arrGroupEnde = New List(Of Int32)
            ReDim arrVertexBenutzt(pla_arrVertices.Length \ 3 - 1)
            For i3 = 0 To pla_arrGroups.Length - 1
                arrGroupStart.Add(arrNeueTriangles.Count)
                For i1 = pla_arrGroups(i3).TriangleStart \ 3 To pla_arrGroups(i3).TriangleEnde \ 3
                    p1As = pla_arrTriangles(i1 * 3 + 0)
                    p2As = pla_arrTriangles(i1 * 3 + 1)
                    p3As = pla_arrTriangles(i1 * 3 + 2)
                    ' Vertices of every group triangle are marked as used before empty triangles
                    ' are skipped.
                    arrVertexBenutzt(p1As \ 3) = True
                    arrVertexBenutzt(p2As \ 3) = True
                    arrVertexBenutzt(p3As \ 3) = True
                    If p1As = 0 And p2As = 0 And p3As = 0 Then
                        Continue For
                    End If
                    arrNeueTriangles.Add(p1As)
                    arrNeueTriangles.Add(p2As)
                    arrNeueTriangles.Add(p3As)
                Next
                arrGroupEnde.Add(arrNeueTriangles.Count - 3)
            Next
            For i3 = 0 To pla_arrGroups.Length - 1
                pla_arrGroups(i3).TriangleStart = arrGroupStart(i3)
                pla_arrGroups(i3).TriangleEnde = arrGroupEnde(i3)
            Next
            ' The compacted list replaces pla_arrTriangles, so every later stage sees the
            ' decimated mesh.
            ReDim pla_arrTriangles(arrNeueTriangles.Count - 1)
            For i1 = 0 To pla_arrTriangles.Length - 1
                pla_arrTriangles(i1) = arrNeueTriangles(i1)
            Next
            iEntfernt = 0
            For i1 = 0 To arrVertexBenutzt.Length - 1
                If arrVertexBenutzt(i1) Then
                    iEntfernt += 1
                End If
            Next
            ' iEntfernt becomes the number of vertices that no triangle references any more.
            iEntfernt = pla_arrVertices.Length \ 3 - iEntfernt
            ' Gives the percentage of vertices left unreferenced, so 800 of 1000 still used gives
            ' 20. The triangle percentage divides by the original count stored at the start, so
            ' 2000 reduced to 1500 gives 25.
            plfsim_DecimatedNodesPercentage = 100 * (1 - (pla_arrVertices.Length \ 3 - iEntfernt) / (pla_arrVertices.Length \ 3))
            plfsim_DecimatedTrianglesPercentage = 100 * (1 - (pla_arrTriangles.Length \ 3) / plfsim_DecimatedTrianglesPercentage)
            plfsim_DecimatedNodeNumber = pla_arrVertices.Length \ 3 - iEntfernt
            plfsim_DecimatedTriangleNumber = pla_arrTriangles.Length \ 3
        End If

        ' The deformation scale for the current animation frame is the amplification times a
        ' cosine over plfall_iFrameNumberMAX + 1 frames. With a maximum of 23, frame 0 gives the
        ' full amplification, frame 6 about zero and frame 12 its negative.
        sngAmplification = CSng(plfsim_sngAmplification * Math.Cos(plfall_iFrameNumber * 2 * Math.PI / (plfall_iFrameNumberMAX + 1)))

        ' Sized from the triangle count before the recount below, which is never lower than the
        ' new count. Entries are indexed by vertex offset, and only offsets below this length are
        ' stored.
        ReDim arrKanten_FE(AnzahlTriangles * 3 - 1)
        ReDim arrKanten_FE_Group(AnzahlTriangles * 3 - 1)
        For i1 = 0 To arrKanten_FE.Length - 1
            lnKanten = New List(Of Int32)
            arrKanten_FE(i1) = lnKanten
        Next

        ' From here, AnzahlTriangles is the count after decimation. Every buffer below is
        ' unindexed: each triangle owns three vertex slots of three floats each.
        AnzahlTriangles = CInt((UBound(pla_arrTriangles) + 1) / 3)
        ReDim plfsim_VBOvertices(AnzahlTriangles * 3 * 3 - 1)
        ReDim plfsim_VBOverticesRESULT(AnzahlTriangles * 3 * 3 - 1)
        ReDim plfsim_VBOnormals(AnzahlTriangles * 3 * 3 - 1)
        ReDim plfsim_VBOtriangles(AnzahlTriangles * 3 - 1)
        ReDim plfsim_VBOTextureCoords(AnzahlTriangles * 1 * 3 - 1)
        ' The result buffers hold one block per result set: AnzahlTriangles × 9 floats of
        ' displacement, and AnzahlTriangles × 3 colour and stress values.
        ReDim plfsim_VBOAllResults(AnzahlTriangles * 3 * 3 * AnzahlResults - 1)
        ReDim plfsim_VBOverticesRESULT_ColorIndex(AnzahlTriangles * 3 * AnzahlResults - 1)
        ReDim plfsim_VBOverticesSTRESS_ColorTexCoord(AnzahlTriangles * 3 * AnzahlResults - 1)
        ' One entry per pla_arrEdges entry. It is filled after the triangle loop with buffer
        ' vertex slots instead of vertex offsets.
        ReDim plfsim_VBOlines(UBound(pla_arrEdges))
        ReDim plfsim_VBOlinesFE(AnzahlTriangles * 3 * 2 - 1)
        ' plfsim_arrVertexMapping lists, for each plain vertex index, the float offsets in the
        ' unindexed buffer where copies of that vertex begin. plfsim_arrVertexMappingTriangles
        ' lists the triangles that use it.
        ReDim plfsim_arrVertexMapping(pla_arrVertices.Length \ 3 - 1)
        ReDim plfsim_arrVertexMappingTriangles(pla_arrVertices.Length \ 3 - 1)
        ReDim plfsim_arrVertexHasEdge(pla_arrVertices.Length \ 3 - 1)
        ' The feature-edge flags are reallocated and refilled from the current edge list.
        For i1 = 0 To pla_arrEdges.Length - 1
            plfsim_arrVertexHasEdge(pla_arrEdges(i1) \ 3) = True
        Next
        For i1 = 0 To plfsim_arrVertexMapping.Length - 1
            lnMapping2 = New List(Of Int32)
            plfsim_arrVertexMapping(i1) = lnMapping2
            lnMapping3 = New List(Of Int32)
            plfsim_arrVertexMappingTriangles(i1) = lnMapping3
        Next

        ' Float offset of the selected result set's block in plfsim_VBOAllResults, used below to
        ' deform the positions.
        iz = plfsim_iresult * AnzahlTriangles * 9

        iNummer = 0
        For group_i = 0 To UBound(pla_arrGroups)
            bColorR = pla_arrGroups(group_i).ColorR
            bColorG = pla_arrGroups(group_i).ColorG
            bColorB = pla_arrGroups(group_i).ColorB
            ' Loops over triangle indices. Each triangle's data starts at i1 × 9 floats and i1 × 3
            ' vertex slots, so after decimation the compacted group ranges fill the buffers
            ' without gaps.
            For i1 = pla_arrGroups(group_i).TriangleStart \ 3 To pla_arrGroups(group_i).TriangleEnde \ 3
                i2 = i1 * 3
                eine = i1 * 9
                p1As = pla_arrTriangles(i2 + 0)
                p2As = pla_arrTriangles(i2 + 1)
                p3As = pla_arrTriangles(i2 + 2)
                ' All-zero triangles are skipped, which leaves their slots at zero.
                If p1As = 0 And p2As = 0 And p3As = 0 Then
                    Continue For
                End If

                iNummer += 1
                iv1 = p1As \ 3
                iv2 = p2As \ 3
                iv3 = p3As \ 3
                ' PointNumberTriangle records the buffer vertex slot where a vertex first appears.
                ' A zero entry counts as unset, so a later corner can still fill it. The edge
                ' lines use it to find a buffer vertex for each original vertex.
                If PointNumberTriangle(iv1) = 0 Then
                    PointNumberTriangle(iv1) = i2 + 0
                End If
                If PointNumberTriangle(iv2) = 0 Then
                    PointNumberTriangle(iv2) = i2 + 1
                End If
                If PointNumberTriangle(iv3) = 0 Then
                    PointNumberTriangle(iv3) = i2 + 2
                End If

                ' +0, +3 and +6 are the float offsets of the three corners within the triangle's
                ' nine floats.
                plfsim_arrVertexMapping(iv1).Add(eine + 0)
                plfsim_arrVertexMapping(iv2).Add(eine + 3)
                plfsim_arrVertexMapping(iv3).Add(eine + 6)

                plfsim_arrVertexMappingTriangles(iv1).Add(i1)
                plfsim_arrVertexMappingTriangles(iv2).Add(i1)
                plfsim_arrVertexMappingTriangles(iv3).Add(i1)

                ' Each triangle edge is stored under its smaller offset and skipped if it is
                ' already present. The length check keeps offsets beyond the array from being used
                ' as indexes.
                If p1As < p2As Then
                    If p1As < arrKanten_FE.Length AndAlso Not arrKanten_FE(p1As).Contains(p2As) Then
                        arrKanten_FE(p1As).Add(p2As)
                        arrKanten_FE_Group(p1As) = group_i
                    End If
                ElseIf p2As < arrKanten_FE.Length AndAlso Not arrKanten_FE(p2As).Contains(p1As) Then
                    arrKanten_FE(p2As).Add(p1As)
                    arrKanten_FE_Group(p2As) = group_i
                End If

                If p2As < p3As Then
                    If p2As < arrKanten_FE.Length AndAlso Not arrKanten_FE(p2As).Contains(p3As) Then
                        arrKanten_FE(p2As).Add(p3As)
                        arrKanten_FE_Group(p2As) = group_i
                    End If
                ElseIf p3As < arrKanten_FE.Length AndAlso Not arrKanten_FE(p3As).Contains(p2As) Then
                    arrKanten_FE(p3As).Add(p2As)
                    arrKanten_FE_Group(p3As) = group_i
                End If

                If p1As < p3As Then
                    If p1As < arrKanten_FE.Length AndAlso Not arrKanten_FE(p1As).Contains(p3As) Then
                        arrKanten_FE(p1As).Add(p3As)
                        arrKanten_FE_Group(p1As) = group_i
                    End If
                ElseIf p3As < arrKanten_FE.Length AndAlso Not arrKanten_FE(p3As).Contains(p1As) Then
                    arrKanten_FE(p3As).Add(p1As)
                    arrKanten_FE_Group(p3As) = group_i
                End If

                ' Undeformed corner positions are copied per triangle, so a vertex shared by
                ' several triangles appears once per triangle.
                plfsim_VBOvertices(eine) = pla_arrVertices(p1As + 0) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p1As + 1) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p1As + 2) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p2As + 0) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p2As + 1) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p2As + 2) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p3As + 0) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p3As + 1) : eine += 1
                plfsim_VBOvertices(eine) = pla_arrVertices(p3As + 2)

                eine = i1 * 9
                ' For each result set, the corners' nine displacement components are copied into
                ' that set's block. iResult locates the vertices in the source, and iResultFeld
                ' locates the set's block in the target.
                For results_i = 0 To UBound(pla_arrResults)
                    iResult = results_i * AnzahlVertices * 3
                    iResultFeld = results_i * AnzahlTriangles * 9
                    fErgebnisgroesse1As = pla_arrResultData(p1As + iResult + 0)
                    fErgebnisgroesse1Bs = pla_arrResultData(p1As + iResult + 1)
                    fErgebnisgroesse1Cs = pla_arrResultData(p1As + iResult + 2)

                    fErgebnisgroesse2As = pla_arrResultData(p2As + iResult + 0)
                    fErgebnisgroesse2Bs = pla_arrResultData(p2As + iResult + 1)
                    fErgebnisgroesse2Cs = pla_arrResultData(p2As + iResult + 2)

                    fErgebnisgroesse3As = pla_arrResultData(p3As + iResult + 0)
                    fErgebnisgroesse3Bs = pla_arrResultData(p3As + iResult + 1)
                    fErgebnisgroesse3Cs = pla_arrResultData(p3As + iResult + 2)

                    plfsim_VBOAllResults(eine + iResultFeld + 0) = fErgebnisgroesse1As
                    plfsim_VBOAllResults(eine + iResultFeld + 1) = fErgebnisgroesse1Bs
                    plfsim_VBOAllResults(eine + iResultFeld + 2) = fErgebnisgroesse1Cs

                    plfsim_VBOAllResults(eine + iResultFeld + 3) = fErgebnisgroesse2As
                    plfsim_VBOAllResults(eine + iResultFeld + 4) = fErgebnisgroesse2Bs
                    plfsim_VBOAllResults(eine + iResultFeld + 5) = fErgebnisgroesse2Cs

                    plfsim_VBOAllResults(eine + iResultFeld + 6) = fErgebnisgroesse3As
                    plfsim_VBOAllResults(eine + iResultFeld + 7) = fErgebnisgroesse3Bs
                    plfsim_VBOAllResults(eine + iResultFeld + 8) = fErgebnisgroesse3Cs

                    ' überträgt die Ergebniswerte der translatorischen Bewegungen (Bezogen auf die Amplitude 1 !!)
                    a1 = Math.Sqrt(fErgebnisgroesse1As * fErgebnisgroesse1As + fErgebnisgroesse1Bs * fErgebnisgroesse1Bs + fErgebnisgroesse1Cs * fErgebnisgroesse1Cs)
                    ' The colour index is the displacement magnitude clamped to 1: (0.6, 0.8, 0)
                    ' gives 1, and (0.3, 0.4, 0) gives 0.5.
                    If a1 > 1 Then
                        a1 = 1
                    End If
                    ' Index layout is triangle × 3 + result set × AnzahlTriangles × 3 + corner.
                    plfsim_VBOverticesRESULT_ColorIndex(i1 * 3 + results_i * AnzahlTriangles * 3 + 0) = CSng(a1)

                    a1 = Math.Sqrt(fErgebnisgroesse2As * fErgebnisgroesse2As + fErgebnisgroesse2Bs * fErgebnisgroesse2Bs + fErgebnisgroesse2Cs * fErgebnisgroesse2Cs)
                    If a1 > 1 Then
                        a1 = 1
                    End If
                    plfsim_VBOverticesRESULT_ColorIndex(i1 * 3 + results_i * AnzahlTriangles * 3 + 1) = CSng(a1)

                    a1 = Math.Sqrt(fErgebnisgroesse3As * fErgebnisgroesse3As + fErgebnisgroesse3Bs * fErgebnisgroesse3Bs + fErgebnisgroesse3Cs * fErgebnisgroesse3Cs)
                    If a1 > 1 Then
                        a1 = 1
                    End If
                    plfsim_VBOverticesRESULT_ColorIndex(i1 * 3 + results_i * AnzahlTriangles * 3 + 2) = CSng(a1)

                    ' Stress data has one value per vertex per result set, hence the divisions by
                    ' 3. Dividing by 255 maps values from 0 to 255 onto a 0 to 1 texture
                    ' coordinate.
                    If plfsim_bhasStressValues = True Then
                        plfsim_VBOverticesSTRESS_ColorTexCoord(i1 * 3 + results_i * AnzahlTriangles * 3 + 0) = CSng(pla_arrStressData(p1As \ 3 + iResult \ 3) / 255)
                        plfsim_VBOverticesSTRESS_ColorTexCoord(i1 * 3 + results_i * AnzahlTriangles * 3 + 1) = CSng(pla_arrStressData(p2As \ 3 + iResult \ 3) / 255)
                        plfsim_VBOverticesSTRESS_ColorTexCoord(i1 * 3 + results_i * AnzahlTriangles * 3 + 2) = CSng(pla_arrStressData(p3As \ 3 + iResult \ 3) / 255)
                    End If
                Next

                ' Deformed position equals undeformed position plus amplification times the
                ' selected set's displacement, so 10 + 2 × 0.5 = 11.
                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1
                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1
                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1

                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1
                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1
                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1

                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1
                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz) : eine += 1
                plfsim_VBOverticesRESULT(eine) = plfsim_VBOvertices(eine) + sngAmplification * plfsim_VBOAllResults(eine + iz)

                ' The index buffer is the identity, because vertices are not shared between
                ' triangles.
                plfsim_VBOtriangles(i2) = i2 : i2 += 1
                plfsim_VBOtriangles(i2) = i2 : i2 += 1
                plfsim_VBOtriangles(i2) = i2
            Next
        Next

        plfall_Progressbar.Value = 80
        VP.Invalidate()
        Refresh()

        ' Converts each edge endpoint from a vertex offset into its buffer vertex slot.
        For i1 = 0 To plfsim_VBOlines.Length - 1
            plfsim_VBOlines(i1) = PointNumberTriangle(pla_arrEdges(i1) \ 3)
        Next

        ' Balkenkanten suchen
        countL1 = 0
        ' For each beam group, the first triangle of every block of twelve is inspected. If its
        ' first or second corner coincides within 0.001 with exactly three corners in the group,
        ' itself included, that corner gets a closed ring of six line segments. The ring runs
        ' through buffer slots i1 × 3 + 0, 2, 8, 14, 20, 26 for the first corner, and i1 × 3 + 1,
        ' 5, 11, 17, 23, 29 for the second.
        countL2 = 0
        iKantenAnzahl = pla_arrEdges.Length
        For i3 = 0 To pla_arrGroups.Length - 1
            If pla_arrGroups(i3).isBeams Then
                ' The group's edge range is moved past all existing edge entries. EdgeStart is the
                ' current total, and EdgeEnde becomes the offset of its last pair. For example,
                ' 400 existing entries and two rings of 12 entries give EdgeStart 400 and EdgeEnde
                ' 422.
                pla_arrGroups(i3).EdgeStart = iKantenAnzahl
                iBeamKanten = 0
                For i1 = pla_arrGroups(i3).TriangleStart \ 3 To pla_arrGroups(i3).TriangleEnde \ 3 Step 12
                    fErgebnisgroesse1As = plfsim_VBOvertices(3 * (i1 * 3 + 0) + 0)
                    fErgebnisgroesse1Bs = plfsim_VBOvertices(3 * (i1 * 3 + 0) + 1)
                    fErgebnisgroesse1Cs = plfsim_VBOvertices(3 * (i1 * 3 + 0) + 2)
                    fErgebnisgroesse2As = plfsim_VBOvertices(3 * (i1 * 3 + 1) + 0)
                    fErgebnisgroesse2Bs = plfsim_VBOvertices(3 * (i1 * 3 + 1) + 1)
                    fErgebnisgroesse2Cs = plfsim_VBOvertices(3 * (i1 * 3 + 1) + 2)
                    countL1 = 0
                    countL2 = 0
                    ' Compares the two corners with every corner of every triangle in the group,
                    ' so the inspected corner itself counts once.
                    For i2 = pla_arrGroups(i3).TriangleStart \ 3 To pla_arrGroups(i3).TriangleEnde \ 3
                        If Abstand_Punkt_Punkt(fErgebnisgroesse1As, fErgebnisgroesse1Bs, fErgebnisgroesse1Cs, plfsim_VBOvertices(3 * (i2 * 3 + 0) + 0), plfsim_VBOvertices(3 * (i2 * 3 + 0) + 1), plfsim_VBOvertices(3 * (i2 * 3 + 0) + 2)) < 0.001 Then
                            countL1 += 1
                        End If
                        If Abstand_Punkt_Punkt(fErgebnisgroesse1As, fErgebnisgroesse1Bs, fErgebnisgroesse1Cs, plfsim_VBOvertices(3 * (i2 * 3 + 1) + 0), plfsim_VBOvertices(3 * (i2 * 3 + 1) + 1), plfsim_VBOvertices(3 * (i2 * 3 + 1) + 2)) < 0.001 Then
                            countL1 += 1
                        End If
                        If Abstand_Punkt_Punkt(fErgebnisgroesse1As, fErgebnisgroesse1Bs, fErgebnisgroesse1Cs, plfsim_VBOvertices(3 * (i2 * 3 + 2) + 0), plfsim_VBOvertices(3 * (i2 * 3 + 2) + 1), plfsim_VBOvertices(3 * (i2 * 3 + 2) + 2)) < 0.001 Then
                            countL1 += 1
                        End If
                        If Abstand_Punkt_Punkt(fErgebnisgroesse2As, fErgebnisgroesse2Bs, fErgebnisgroesse2Cs, plfsim_VBOvertices(3 * (i2 * 3 + 0) + 0), plfsim_VBOvertices(3 * (i2 * 3 + 0) + 1), plfsim_VBOvertices(3 * (i2 * 3 + 0) + 2)) < 0.001 Then
                            countL2 += 1
                        End If
                        If Abstand_Punkt_Punkt(fErgebnisgroesse2As, fErgebnisgroesse2Bs, fErgebnisgroesse2Cs, plfsim_VBOvertices(3 * (i2 * 3 + 1) + 0), plfsim_VBOvertices(3 * (i2 * 3 + 1) + 1), plfsim_VBOvertices(3 * (i2 * 3 + 1) + 2)) < 0.001 Then
                            countL2 += 1
                        End If
                        If Abstand_Punkt_Punkt(fErgebnisgroesse2As, fErgebnisgroesse2Bs, fErgebnisgroesse2Cs, plfsim_VBOvertices(3 * (i2 * 3 + 2) + 0), plfsim_VBOvertices(3 * (i2 * 3 + 2) + 1), plfsim_VBOvertices(3 * (i2 * 3 + 2) + 2)) < 0.001 Then
                            countL2 += 1
                        End If
                    Next
                    If countL1 = 3 Then
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 0)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 2)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 2)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 8)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 8)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 14)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 14)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 20)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 20)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 26)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 26)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 0)
                        ' One group entry is added per ring entry, which keeps the two lists
                        ' parallel.
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        iBeamKanten += 12
                    End If
                    If countL2 = 3 Then
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 1)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 5)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 5)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 11)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 11)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 17)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 17)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 23)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 23)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 29)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 29)
                        plfsim_arrEdgeBeams.Add(i1 * 3 + 1)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        plfsim_arrEdgeBeams_Groups.Add(i3)
                        iBeamKanten += 12
                    End If
                Next
                iKantenAnzahl = iKantenAnzahl + iBeamKanten
                pla_arrGroups(i3).EdgeEnde = iKantenAnzahl - 2
            End If
        Next

        ' Float length of the surface part of plfsim_VBOverticesRESULT. The end-cap triangles are
        ' written after it.
        iplfsim_VBOVerticesCount_WithoutBeams = plfsim_VBOverticesRESULT.Length

        ' Balken-Endflächen als zusätzliche Dreiecke anhängen
        If plfsim_arrEdgeBeams.Count > 0 Then
            ' Each ring of twelve entries lists its six distinct points at entries 0, 1, 3, 5, 7
            ' and 9. Four triangles cover the hexagon: (P0,P1,P2), (P2,P3,P4), (P4,P5,P0) and
            ' (P0,P2,P4). Three rings therefore give 12 extra triangles.
            iBeamTriangles = (plfsim_arrEdgeBeams.Count \ 12) * 4
            ' ReDim Preserve keeps the surface data and adds nine floats per cap triangle.
            ReDim Preserve plfsim_VBOverticesRESULT(iplfsim_VBOVerticesCount_WithoutBeams - 1 + iBeamTriangles * 3 * 3)
            ReDim Preserve plfsim_VBOnormals(plfsim_VBOnormals.Length - 1 + iBeamTriangles * 3 * 3)
            ReDim Preserve plfsim_VBOTextureCoords(plfsim_VBOTextureCoords.Length - 1 + iBeamTriangles * 1 * 4)
            iVBOIndex = iplfsim_VBOVerticesCount_WithoutBeams
            iTexIndex = CInt(iplfsim_VBOVerticesCount_WithoutBeams / 3) * 4
            For i1 = 0 To plfsim_arrEdgeBeams.Count \ 12 - 1
                ' Each cap gets one flat normal, the cross product of P0→P1 and P0→P2, shared by
                ' all four of its triangles.
                bx1 = plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 1) + 0) - plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 0)
                by1 = plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 1) + 1) - plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 1)
                bz1 = plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 1) + 2) - plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 2)
                bx2 = plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 0) - plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 0)
                by2 = plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 1) - plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 1)
                bz2 = plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 2) - plfsim_VBOvertices(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 2)
                bnx = by1 * bz2 - bz1 * by2
                bny = bz1 * bx2 - bx1 * bz2
                bnz = bx1 * by2 - by1 * bx2
                lBeam = Math.Sqrt(bnx * bnx + bny * bny + bnz * bnz)
                bnx /= lBeam
                bny /= lBeam
                bnz /= lBeam

                ' Caps copy the already deformed positions, so they follow the beam end for the
                ' current frame.
                plfsim_VBOverticesRESULT(iVBOIndex + 0) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 1) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 2) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 3) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 1) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 4) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 1) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 5) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 1) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 6) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 7) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 8) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 2)
                plfsim_VBOnormals(iVBOIndex + 0) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 1) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 2) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 3) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 4) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 5) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 6) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 7) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 8) = CSng(bnz)
                ' Advances by one triangle, or nine floats.
                iVBOIndex += 9
                iTexIndex += 12

                plfsim_VBOverticesRESULT(iVBOIndex + 0) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 1) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 2) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 3) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 5) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 4) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 5) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 5) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 5) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 6) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 7) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 8) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 2)
                plfsim_VBOnormals(iVBOIndex + 0) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 1) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 2) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 3) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 4) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 5) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 6) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 7) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 8) = CSng(bnz)
                iVBOIndex += 9
                iTexIndex += 12

                plfsim_VBOverticesRESULT(iVBOIndex + 0) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 1) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 2) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 3) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 9) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 4) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 9) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 5) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 9) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 6) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 7) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 8) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 2)
                plfsim_VBOnormals(iVBOIndex + 0) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 1) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 2) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 3) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 4) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 5) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 6) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 7) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 8) = CSng(bnz)
                iVBOIndex += 9
                iTexIndex += 12

                plfsim_VBOverticesRESULT(iVBOIndex + 0) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 1) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 2) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 0) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 3) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 4) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 5) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 3) + 2)
                plfsim_VBOverticesRESULT(iVBOIndex + 6) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 0)
                plfsim_VBOverticesRESULT(iVBOIndex + 7) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 1)
                plfsim_VBOverticesRESULT(iVBOIndex + 8) = plfsim_VBOverticesRESULT(3 * plfsim_arrEdgeBeams(i1 * 12 + 7) + 2)
                plfsim_VBOnormals(iVBOIndex + 0) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 1) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 2) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 3) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 4) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 5) = CSng(bnz)
                plfsim_VBOnormals(iVBOIndex + 6) = CSng(bnx)
                plfsim_VBOnormals(iVBOIndex + 7) = CSng(bny)
                plfsim_VBOnormals(iVBOIndex + 8) = CSng(bnz)
                iVBOIndex += 9
                iTexIndex += 12
            Next
        End If

        plfall_Progressbar.Value = 90
        VP.Invalidate()
        Refresh()

        ' Runs after the cap triangles are appended and before the beam rings are added to the
        ' line buffer.
        plfsim_Calculate_Normals_without_Deformation()

        iVBOlinesLaenge = plfsim_VBOlines.Length
        ' Beam ring entries are already buffer slots, so they are appended without conversion.
        If plfsim_arrEdgeBeams.Count > 0 Then
            ReDim Preserve plfsim_VBOlines(iVBOlinesLaenge - 1 + plfsim_arrEdgeBeams.Count)
            For i1 = 0 To plfsim_arrEdgeBeams.Count - 1
                plfsim_VBOlines(iVBOlinesLaenge + i1) = plfsim_arrEdgeBeams(i1)
            Next
        End If

        ' Each line segment becomes six floats of undeformed positions, one set of three for each
        ' endpoint.
        ReDim plfsim_VBOUndeformedLines(((UBound(plfsim_VBOlines) + 1) \ 2) * 6)
        ReDim plfsim_VBOUndeformedLines_AllParts(((UBound(plfsim_VBOlines) + 1) \ 2) * 6)
        i3 = 0
        For i1 = 0 To UBound(plfsim_VBOlines) - 1 Step 2
            plfsim_VBOUndeformedLines_AllParts(i3 + 0) = plfsim_VBOvertices(3 * plfsim_VBOlines(i1) + 0)
            plfsim_VBOUndeformedLines_AllParts(i3 + 1) = plfsim_VBOvertices(3 * plfsim_VBOlines(i1) + 1)
            plfsim_VBOUndeformedLines_AllParts(i3 + 2) = plfsim_VBOvertices(3 * plfsim_VBOlines(i1) + 2)
            plfsim_VBOUndeformedLines_AllParts(i3 + 3) = plfsim_VBOvertices(3 * plfsim_VBOlines(i1 + 1) + 0)
            plfsim_VBOUndeformedLines_AllParts(i3 + 4) = plfsim_VBOvertices(3 * plfsim_VBOlines(i1 + 1) + 1)
            plfsim_VBOUndeformedLines_AllParts(i3 + 5) = plfsim_VBOvertices(3 * plfsim_VBOlines(i1 + 1) + 2)
            i3 += 6
        Next

        ' FE-Kanten je Gruppe
        i3 = 0
        ' Builds each group's slice of plfsim_VBOlinesFE from the arrKanten_FE entries tagged with
        ' that group, translating endpoints into buffer slots. FEEdgeStart is the running length,
        ' and FEEdgeEnde is the offset of the group's last pair.
        For iGroup = 0 To UBound(pla_arrGroups)
            pla_arrGroups(iGroup).FEEdgeStart = i3
            For i1 = 0 To arrKanten_FE.Length - 1
                If arrKanten_FE_Group(i1) = iGroup AndAlso arrKanten_FE(i1).Count > 0 Then
                    vFrom = i1 \ 3
                    For i2 = 0 To arrKanten_FE(i1).Count - 1
                        vTo = arrKanten_FE(i1)(i2)
                        plfsim_VBOlinesFE(i3) = PointNumberTriangle(vFrom)
                        i3 += 1
                        plfsim_VBOlinesFE(i3) = PointNumberTriangle(vTo \ 3)
                        i3 += 1
                    Next
                End If
            Next
            If i3 >= 2 Then
                pla_arrGroups(iGroup).FEEdgeEnde = i3 - 2
            End If
        Next
        ' Trims the buffer to the pairs written. It was sized for three edges per triangle, which
        ' is an upper bound once shared edges are stored only once.
        If i3 >= 2 Then
            ReDim Preserve plfsim_VBOlinesFE(i3 - 1)
        End If

        ' Bounding Box
        xMin = 1.0E+20
        ' The start values are beyond any expected coordinate, so the first sampled point replaces
        ' them.
        yMin = 1.0E+20
        zMin = 1.0E+20
        xMax = -1.0E+20
        yMax = -1.0E+20
        zMax = -1.0E+20
        ' Steps by 9 floats, which samples only the first corner of each triangle.
        For i1 = 0 To plfsim_VBOvertices.Length - 9 Step 9
            xp = plfsim_VBOvertices(i1 + 0)
            yp = plfsim_VBOvertices(i1 + 1)
            zp = plfsim_VBOvertices(i1 + 2)
            If xMin > xp Then
                xMin = xp
            End If
            If xMax < xp Then
                xMax = xp
            End If
            If yMin > yp Then
                yMin = yp
            End If
            If yMax < yp Then
                yMax = yp
            End If
            If zMin > zp Then
                zMin = zp
            End If
            If zMax < zp Then
                zMax = zp
            End If
        Next
        ' Each side is padded by a quarter of the extent, so X from 0 to 8 becomes -2 to 10.
        plfsim_BoundingBox_min.X = xMin - Math.Abs(xMax - xMin) / 4
        plfsim_BoundingBox_min.Y = yMin - Math.Abs(yMax - yMin) / 4
        plfsim_BoundingBox_min.Z = zMin - Math.Abs(zMax - zMin) / 4
        plfsim_BoundingBox_max.X = xMax + Math.Abs(xMax - xMin) / 4
        plfsim_BoundingBox_max.Y = yMax + Math.Abs(yMax - yMin) / 4
        plfsim_BoundingBox_max.Z = zMax + Math.Abs(zMax - zMin) / 4

        ' The final step, called only after all buffers and the bounding box exist.
        plfsim_Set_Undeformed_Structure()
    End Sub

End Class
