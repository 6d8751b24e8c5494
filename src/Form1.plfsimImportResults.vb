' Post-processes the triangle mesh's drawn edges, handles several menu and viewport events, and
' appends simulation results read from a binary file. The edge correction runs per non-beam group.
' It builds a table of triangle edges and the triangles that share each one, then zeroes pairs in
' the shared pla_arrEdges array where two coplanar triangles meet. Edges shared by three or more
' triangles become manual lines, after which pla_arrEdges is compacted and each group's EdgeStart
' and EdgeEnde are rewritten. The import checks the file's counts against pla_arrVertices, then
' appends frame descriptors to pla_arrResults and 16-bit values to pla_arrResultData, with result
' ranges shifted to absolute positions. The display handlers set shared flags and menu check
' states, then redraw through plfsim_Mesh_Show_Result or plfsim_ShowSelfWeightFrame.
Option Explicit On
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Constants

    Private Const plfsim_ToleranzWinkel As Double = 0.00001


    ''' <summary>
    ''' plfsim_arrManuelleLinien is cleared first so lines from an earlier run are not appended
    ''' again. Vertex references come in two forms here: pla_arrTriangles and pla_arrEdges hold flat
    ''' offsets into pla_arrVertices (multiples of 3), while the edge table works with offset \ 3.
    ''' Values are therefore multiplied by 3 again wherever they are compared with, or written to,
    ''' pla_arrEdges.
    ''' </summary>
    Public Sub plfsim_AutomatischeKantenkorrektur()

        'Arbeitsmaterial
        plfsim_arrManuelleLinien.Clear()

        'Finde alle Knoten, die nur zwei Kanten verbinden
        '------------------------------------------------
        For g = 0 To pla_arrGroups.Length - 1

            ' Built afresh for each non-beam group, so edges are matched only between triangles of
            ' the same group; two triangles in different groups never count as sharing an edge.
            Dim arrKanten As List(Of struc_plfsim_Kante)

            If pla_arrGroups(g).isBeams = False Then

                arrKanten = New List(Of struc_plfsim_Kante)

                'Sammeln von Kanten
                '------------------

                For t = pla_arrGroups(g).TriangleStart \ 3 To pla_arrGroups(g).TriangleEnde \ 3

                    ' TriangleStart and TriangleEnde index pla_arrTriangles, so \ 3 in the loop
                    ' header turns them into triangle numbers t, and t * 3 + k reads corner k
                    ' again.
                    Dim iV1, iV2, iV3 As Integer

                    ' Dividing the stored offset by 3 gives the vertex number, e.g. offset 36 is
                    ' vertex 12.
                    iV1 = pla_arrTriangles(t * 3 + 0) \ 3
                    iV2 = pla_arrTriangles(t * 3 + 1) \ 3
                    iV3 = pla_arrTriangles(t * 3 + 2) \ 3

                    'Für eindeutige Kanten-ID
                    Dim edge0, edge1, edge2 As Long

                    ' The key puts the smaller vertex number first, so both triangles sharing an
                    ' edge get the same key whatever their winding: vertices 5 and 12 give 5 +
                    ' 10000000 * 12 = 120000005 in either order. Keys stay distinct while vertex
                    ' numbers are below 10000000, and Long keeps the product from overflowing.
                    If iV1 < iV2 Then
                        edge0 = iV1 + 10000000L * iV2
                    Else
                        edge0 = iV2 + 10000000L * iV1
                    End If
                    If iV2 < iV3 Then
                        edge1 = iV2 + 10000000L * iV3
                    Else
                        edge1 = iV3 + 10000000L * iV2
                    End If
                    If iV1 < iV3 Then
                        edge2 = iV1 + 10000000L * iV3
                    Else
                        edge2 = iV3 + 10000000L * iV1
                    End If

                    'Wenn Kante schon in Liste eingetragen, iE bereits für nächstes Dreieck setzten

                    Dim isEdge0, isEdge1, isEdge2 As Boolean

                    isEdge0 = False
                    isEdge1 = False
                    isEdge2 = False

                    ' With an empty table, the three edges are added directly in the Else branch;
                    ' otherwise the existing entries are searched first.
                    If arrKanten.Count > 0 Then

                        ' Searches from the newest entry backwards and leaves the loop once all
                        ' three keys are found. Adding through arrKanten(i).Elemente changes the
                        ' stored entry, because Elemente holds a List reference.
                        For i = arrKanten.Count - 1 To 0 Step -1

                            If isEdge0 = False Then
                                If arrKanten(i).ID = edge0 Then
                                    arrKanten(i).Elemente.Add(t)
                                    isEdge0 = True
                                End If
                            End If

                            If isEdge1 = False Then
                                If arrKanten(i).ID = edge1 Then
                                    arrKanten(i).Elemente.Add(t)
                                    isEdge1 = True
                                End If
                            End If

                            If isEdge2 = False Then
                                If arrKanten(i).ID = edge2 Then
                                    arrKanten(i).Elemente.Add(t)
                                    isEdge2 = True
                                End If
                            End If

                            If isEdge0 = True And isEdge1 = True And isEdge2 = True Then
                                Exit For
                            End If

                        Next

                        ' A key that was not found creates a new entry with its own list, holding
                        ' t as its first triangle. iVertex1 and iVertex2 keep the triangle's
                        ' corner order, not the sorted order used in the key.
                        If isEdge0 = False Then
                            Dim NeueKante As New struc_plfsim_Kante
                            Dim arrElemente As New List(Of Integer)
                            arrElemente.Add(t)
                            NeueKante.Elemente = arrElemente
                            NeueKante.ID = edge0
                            NeueKante.iVertex1 = iV1
                            NeueKante.iVertex2 = iV2
                            NeueKante.iGRP = g
                            arrKanten.Add(NeueKante)
                        End If

                        If isEdge1 = False Then
                            Dim NeueKante As New struc_plfsim_Kante
                            Dim arrElemente As New List(Of Integer)
                            arrElemente.Add(t)
                            NeueKante.Elemente = arrElemente
                            NeueKante.ID = edge1
                            NeueKante.iVertex1 = iV2
                            NeueKante.iVertex2 = iV3
                            NeueKante.iGRP = g
                            arrKanten.Add(NeueKante)
                        End If

                        If isEdge2 = False Then
                            Dim NeueKante As New struc_plfsim_Kante
                            Dim arrElemente As New List(Of Integer)
                            arrElemente.Add(t)
                            NeueKante.Elemente = arrElemente
                            NeueKante.ID = edge2
                            NeueKante.iVertex1 = iV1
                            NeueKante.iVertex2 = iV3
                            NeueKante.iGRP = g
                            arrKanten.Add(NeueKante)
                        End If
                    Else
                        ' As New on a multi-name Dim creates a separate instance for each name, so
                        ' the three edges get three distinct lists; one shared list would make
                        ' each triangle count for all three edges.
                        Dim NeueKante0, NeueKante1, NeueKante2 As New struc_plfsim_Kante
                        Dim arrElemente0, arrElemente1, arrElemente2 As New List(Of Integer)
                        arrElemente0.Add(t)
                        arrElemente1.Add(t)
                        arrElemente2.Add(t)
                        NeueKante0.Elemente = arrElemente0
                        NeueKante1.Elemente = arrElemente1
                        NeueKante2.Elemente = arrElemente2
                        NeueKante0.ID = edge0
                        NeueKante1.ID = edge1
                        NeueKante2.ID = edge2
                        NeueKante0.iVertex1 = iV1
                        NeueKante0.iVertex2 = iV2
                        NeueKante1.iVertex1 = iV2
                        NeueKante1.iVertex2 = iV3
                        NeueKante2.iVertex1 = iV1
                        NeueKante2.iVertex2 = iV3
                        NeueKante0.iGRP = g
                        NeueKante1.iGRP = g
                        NeueKante2.iGRP = g
                        arrKanten.Add(NeueKante0)
                        arrKanten.Add(NeueKante1)
                        arrKanten.Add(NeueKante2)
                    End If
                Next

                '------------------

                If arrKanten.Count > 0 Then

                    ' Elemente.Count is the number of triangles using the edge: 1 on an open
                    ' border, 2 for an ordinary interior edge, 3 or more where surfaces branch.
                    ' Only the count of 2 is handled in this pass.
                    For i = 0 To arrKanten.Count - 1

                        '-------------------
                        '-2 Dreiecke-
                        '-------------------

                        If arrKanten(i).Elemente.Count = 2 Then

                            ' Corner values are used unchanged as indices into pla_arrVertices,
                            ' because they are flat offsets with x, y and z at +0, +1 and +2.
                            Dim d0T0, d0T1, d0T2, d1T0, d1T1, d1T2 As Integer

                            'Normalen der Dreieck 0

                            d0T0 = pla_arrTriangles(3 * arrKanten(i).Elemente(0) + 0)
                            d0T1 = pla_arrTriangles(3 * arrKanten(i).Elemente(0) + 1)
                            d0T2 = pla_arrTriangles(3 * arrKanten(i).Elemente(0) + 2)

                            Dim u0xD0, u0yD0, u0zD0 As Double

                            u0xD0 = pla_arrVertices(d0T1 + 0) - pla_arrVertices(d0T0 + 0)
                            u0yD0 = pla_arrVertices(d0T1 + 1) - pla_arrVertices(d0T0 + 1)
                            u0zD0 = pla_arrVertices(d0T1 + 2) - pla_arrVertices(d0T0 + 2)

                            Dim v0xD0, v0yD0, v0zD0 As Double

                            v0xD0 = pla_arrVertices(d0T2 + 0) - pla_arrVertices(d0T0 + 0)
                            v0yD0 = pla_arrVertices(d0T2 + 1) - pla_arrVertices(d0T0 + 1)
                            v0zD0 = pla_arrVertices(d0T2 + 2) - pla_arrVertices(d0T0 + 2)

                            Dim u0, v0, w0 As Double

                            ' The cross product of the two side vectors gives the triangle normal;
                            ' its sign depends on the corner order.
                            u0 = u0yD0 * v0zD0 - u0zD0 * v0yD0
                            v0 = u0zD0 * v0xD0 - u0xD0 * v0zD0
                            w0 = u0xD0 * v0yD0 - u0yD0 * v0xD0

                            Dim l0 As Double

                            ' For a degenerate triangle l0 is 0, and the Double divisions below
                            ' give NaN. The tolerance comparison is then false, so the edge is
                            ' kept.
                            l0 = Sqrt(u0 * u0 + v0 * v0 + w0 * w0)

                            u0 = u0 / l0
                            v0 = v0 / l0
                            w0 = w0 / l0

                            'Normalen der Dreieck 1

                            d1T0 = pla_arrTriangles(3 * arrKanten(i).Elemente(1) + 0)
                            d1T1 = pla_arrTriangles(3 * arrKanten(i).Elemente(1) + 1)
                            d1T2 = pla_arrTriangles(3 * arrKanten(i).Elemente(1) + 2)

                            Dim u1xD0, u1yD0, u1zD0 As Double

                            u1xD0 = pla_arrVertices(d1T1 + 0) - pla_arrVertices(d1T0 + 0)
                            u1yD0 = pla_arrVertices(d1T1 + 1) - pla_arrVertices(d1T0 + 1)
                            u1zD0 = pla_arrVertices(d1T1 + 2) - pla_arrVertices(d1T0 + 2)

                            Dim v1xD0, v1yD0, v1zD0 As Double

                            v1xD0 = pla_arrVertices(d1T2 + 0) - pla_arrVertices(d1T0 + 0)
                            v1yD0 = pla_arrVertices(d1T2 + 1) - pla_arrVertices(d1T0 + 1)
                            v1zD0 = pla_arrVertices(d1T2 + 2) - pla_arrVertices(d1T0 + 2)

                            Dim u1, v1, w1 As Double

                            u1 = u1yD0 * v1zD0 - u1zD0 * v1yD0
                            v1 = u1zD0 * v1xD0 - u1xD0 * v1zD0
                            w1 = u1xD0 * v1yD0 - u1yD0 * v1xD0

                            Dim l1 As Double

                            l1 = Sqrt(u1 * u1 + v1 * v1 + w1 * w1)

                            u1 = u1 / l1
                            v1 = v1 / l1
                            w1 = w1 / l1

                            'Berechne Dreieckswinkel

                            Dim SkalarProdukt As Double

                            ' The dot product of two unit normals is the cosine of the angle
                            ' between them. Taking Abs before subtracting 1 treats opposite
                            ' normals as parallel, because neighbouring triangles may be wound the
                            ' other way: normals (0,0,1) and (0,0,-1) give |-1| - 1 = 0.
                            SkalarProdukt = u0 * u1 + v0 * v1 + w0 * w1

                            SkalarProdukt = Math.Abs(Math.Abs(SkalarProdukt) - 1)

                            ' Since cos θ ≈ 1 - θ²/2, a value below 0.00001 means the fold angle
                            ' is under about sqrt(0.00002) ≈ 0.0045 rad, roughly 0.26 degrees.
                            ' Such an edge lies inside a flat surface, and its drawn edge is
                            ' removed.
                            If SkalarProdukt < plfsim_ToleranzWinkel Then
                                Dim iGrenzeLo, iGrenzeHi As Integer

                                ' The bounds are put in ascending order and offset form, like the
                                ' pla_arrEdges pairs read below, so a pair stored as (b, a) still
                                ' matches (a, b).
                                If arrKanten(i).iVertex1 < arrKanten(i).iVertex2 Then
                                    iGrenzeLo = arrKanten(i).iVertex1 * 3
                                    iGrenzeHi = arrKanten(i).iVertex2 * 3
                                Else
                                    iGrenzeHi = arrKanten(i).iVertex1 * 3
                                    iGrenzeLo = arrKanten(i).iVertex2 * 3
                                End If

                                ' A pair of zeros marks a deleted entry, so offset 0 cannot be
                                ' told apart from a deletion; edges touching offset 0 are left
                                ' alone here and in the test below.
                                If iGrenzeLo > 0 And iGrenzeHi > 0 Then

                                    ' EdgeStart and EdgeEnde are inclusive indices of the first
                                    ' entry of the first and last pair, hence Step 2. Every
                                    ' matching pair in the range is zeroed, repeated ones
                                    ' included.
                                    For e As Integer = pla_arrGroups(arrKanten(i).iGRP).EdgeStart To pla_arrGroups(arrKanten(i).iGRP).EdgeEnde Step 2

                                        Dim iLo, iHi As Integer

                                        If pla_arrEdges(e + 0) < pla_arrEdges(e + 1) Then
                                            iLo = pla_arrEdges(e + 0)
                                            iHi = pla_arrEdges(e + 1)
                                        Else
                                            iHi = pla_arrEdges(e + 0)
                                            iLo = pla_arrEdges(e + 1)
                                        End If

                                        ' Zeroed entries stay in place until the rebuild below,
                                        ' and the > 0 tests make later passes skip them.
                                        If (iLo > 0 And iHi > 0 AndAlso iLo = iGrenzeLo And iHi = iGrenzeHi) Then
                                            pla_arrEdges(e + 0) = 0
                                            pla_arrEdges(e + 1) = 0
                                        End If

                                    Next

                                End If

                            End If

                        End If

                    Next

                End If

                'Finde alle Kanten mit mindestens drei Elementen, speichere in manuelle Linien

                If arrKanten.Count > 0 Then

                    ' A separate pass after the coplanar check. An edge shared by three or more
                    ' triangles is kept as a manual line for this group, stored in offset form
                    ' (vertex * 3) like pla_arrEdges.
                    For i = 0 To arrKanten.Count - 1

                        '-------------------
                        '-3 Elementen-
                        '-------------------

                        If arrKanten(i).Elemente.Count >= 3 Then
                            Dim z_plfsim_ManuelleLinie As plfsim_ManuelleLinie
                            z_plfsim_ManuelleLinie.bLoeschen = False
                            z_plfsim_ManuelleLinie.iGRP = g
                            z_plfsim_ManuelleLinie.iVertex1 = arrKanten(i).iVertex1 * 3
                            z_plfsim_ManuelleLinie.iVertex2 = arrKanten(i).iVertex2 * 3
                            plfsim_arrManuelleLinien.Add(z_plfsim_ManuelleLinie)
                        End If
                    Next

                End If

            End If

        Next
        '------------------------------------------------

        'Kanten neu einlesen
        '-------------------

        Dim arrnewEdges As New List(Of Integer)

        ' Copies the surviving pairs of each non-beam group, then that group's manual lines, into
        ' one new list, so each group's edges are contiguous again. The new ranges go to
        ' TempEdgeStart and TempEdgeEnde first, because EdgeStart and EdgeEnde are still needed to
        ' read the old array inside this loop.
        For g = 0 To pla_arrGroups.Length - 1
            If pla_arrGroups(g).isBeams = False Then
                pla_arrGroups(g).TempEdgeStart = arrnewEdges.Count

                For e As Integer = pla_arrGroups(g).EdgeStart To pla_arrGroups(g).EdgeEnde Step 2

                    ' Only a pair with both entries zero counts as deleted; a pair with a single
                    ' zero is copied.
                    If (pla_arrEdges(e + 0) = 0 And pla_arrEdges(e + 1) = 0) Then
                        'Kante wurde gelöscht
                    Else
                        arrnewEdges.Add(pla_arrEdges(e + 0))
                        arrnewEdges.Add(pla_arrEdges(e + 1))
                    End If

                Next

                ' Lines with bLoeschen set are skipped; every line added in this method has it
                ' False.
                For i = 0 To plfsim_arrManuelleLinien.Count - 1
                    If plfsim_arrManuelleLinien(i).bLoeschen = False Then
                        If plfsim_arrManuelleLinien(i).iGRP = g Then
                            arrnewEdges.Add(plfsim_arrManuelleLinien(i).iVertex1)
                            arrnewEdges.Add(plfsim_arrManuelleLinien(i).iVertex2)
                        End If
                    End If
                Next

                ' Points at the first entry of the last pair. A group left with no edges gets Ende
                ' = Start - 2, e.g. Start 40 and Ende 38, so a For ... Step 2 over it runs zero
                ' times.
                pla_arrGroups(g).TempEdgeEnde = arrnewEdges.Count - 2
            End If

        Next

        'Neue Kanten aufsetzten

        ReDim pla_arrEdges(arrnewEdges.Count - 1)

        ' The ReDim above drops the old contents without Preserve, and the array is refilled
        ' pairwise from the list; an empty list leaves an empty array. Group ranges switch only
        ' after this copy, so the ranges and the array agree.
        For i = 0 To arrnewEdges.Count - 1 Step 2
            pla_arrEdges(i + 0) = arrnewEdges(i + 0)
            pla_arrEdges(i + 1) = arrnewEdges(i + 1)
        Next

        ' Copies the Temp values into EdgeStart and EdgeEnde for every group in pla_arrGroups.
        For g = 0 To pla_arrGroups.Length - 1
            pla_arrGroups(g).EdgeStart = pla_arrGroups(g).TempEdgeStart
            pla_arrGroups(g).EdgeEnde = pla_arrGroups(g).TempEdgeEnde
        Next
        '-------------------

        arrnewEdges.Clear()

        'Doppelte Kanten löschen
        '-----------------------
        plfsim_Remove_Multiple_Edges()
        '-----------------------

    End Sub

    ''' <summary>
    ''' Flips the flag and the menu check state together so the two never disagree, then repaints
    ''' the viewport. The click is ignored while plfall_CMSisLoading is set.
    ''' </summary>
    Private Sub TSM_plftda_DisplacementPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftda_DisplacementPoint.Click
        If plfall_CMSisLoading Then Exit Sub 'Wenn fromLoadCMS gerade noch läuft
        If plftda_bDisplacementPoint Then 'Umschalten des Points der geklickt wurde
            plftda_bDisplacementPoint = False
            TSM_plftda_DisplacementPointChecked = False
        Else
            plftda_bDisplacementPoint = True
            TSM_plftda_DisplacementPointChecked = True
        End If
        VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Same toggle pattern as the displacement point, here for the connecting lines.
    ''' </summary>
    Private Sub TSM_plftda_ConnectingLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftda_ConnectingLines.Click
        If plfall_CMSisLoading Then Exit Sub 'Wenn fromLoad gerade noch läuft
        If plftda_bConnectingLines Then 'Umschalten der Connectinglines zum Displacement point
            plftda_bConnectingLines = False
            TSM_plftda_ConnectingLinesChecked = False
        Else
            plftda_bConnectingLines = True
            TSM_plftda_ConnectingLinesChecked = True
        End If
        VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Switches the colouring to displacement: FE colours on, stress off, and of the three menu
    ''' entries only the displacement entry checked.
    ''' </summary>
    Private Sub TSM_plfsim_FiniteElementColorsDisplacement_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_FiniteElementColorsDisplacement.Click
        If plfall_CMSisLoading Then Exit Sub

        plfsim_bTextureCoordsAreSet = False ' Damit in plfsim_MeshMove die Textur und Materialeigenschaften neu gesetzt werden
        plfsim_bPartColorsAreSet = False ' Dito

        ' Cleared here and set by the stress handler; both of these modes set plfsim_FEColors to
        ' True.
        plfsim_bShowStress = False

        'Buttons Checked einstellen
        TSM_plfsim_FiniteElementColorsOffChecked = False
        TSM_plfsim_FiniteElementColorsDisplacementChecked = True
        TSM_plfsim_FiniteElementColorsStressChecked = False

        plfsim_FEColors = True
        ' Outside self-weight, in pla or plfsim display mode, the current result plfsim_iresult is
        ' shown again. The self-weight view is redrawn by the block below instead; both blocks
        ' test plfsim_isSelfWeight, so at most one of them runs.
        If (plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim) And plfsim_isSelfWeight = False Then 'plfsim_MeshMove je nachdem wie die Startview ist
            ' If toolbar button 5 is not pushed, or Space is held, the frame counter goes back to
            ' 0, the result is shown with False and the viewport is repainted. Otherwise the call
            ' passes True and no Invalidate is issued here.
            If VP.ToolBar.Buttons(5).Pushed = False Or (VP.ToolBar.Buttons(5).Pushed And plfall_SpacePressed) Then 'wenn die ToolBarTaste "change display mode" gedrückt wurde oder Space Taste gedrückt wurde
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                VP.Invalidate()
            Else
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, True, False)
            End If
        End If
        ' The self-weight frame is redrawn only in plfsim mode; in pla mode with self-weight set,
        ' this handler redraws nothing.
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_isSelfWeight Then 'plfsim_MeshMove je nachdem wie die Startview ist
            If VP.ToolBar.Buttons(5).Pushed = False Or (VP.ToolBar.Buttons(5).Pushed And plfall_SpacePressed) Then 'wenn die ToolBarTaste "change display mode" gedrückt wurde oder Space Taste gedrückt wurde
                plfsim_ShowSelfWeightFrame(False, False)
                VP.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The check states change only when colours were on; if they were already off, the states stay
    ''' as they are but the redraw still runs. plfsim_bShowStress keeps its value.
    ''' </summary>
    Private Sub TSM_plfsim_FiniteElementColorsOff_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_FiniteElementColorsOff.Click
        If plfall_CMSisLoading Then Exit Sub

        plfsim_bTextureCoordsAreSet = False ' Damit in plfsim_MeshMove die Textur und Materialeigenschaften neu gesetzt werden
        plfsim_bPartColorsAreSet = False ' Dito

        If plfsim_FEColors = True Then
            plfsim_FEColors = False

            'Buttons Checked einstellen
            TSM_plfsim_FiniteElementColorsOffChecked = True
            TSM_plfsim_FiniteElementColorsDisplacementChecked = False
            TSM_plfsim_FiniteElementColorsStressChecked = False

        End If
        If (plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim) And plfsim_isSelfWeight = False Then 'plfsim_MeshMove je nachdem wie die Startview ist
            If VP.ToolBar.Buttons(5).Pushed = False Or (VP.ToolBar.Buttons(5).Pushed And plfall_SpacePressed) Then 'wenn die ToolBarTaste "change display mode" gedrückt wurde oder Space Taste gedrückt wurde
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                VP.Invalidate()
            Else
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, True, False)
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_isSelfWeight Then 'plfsim_MeshMove je nachdem wie die Startview ist
            If VP.ToolBar.Buttons(5).Pushed = False Or (VP.ToolBar.Buttons(5).Pushed And plfall_SpacePressed) Then 'wenn die ToolBarTaste "change display mode" gedrückt wurde oder Space Taste gedrückt wurde
                plfsim_ShowSelfWeightFrame(False, False)
                VP.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the displacement handler, except that plfsim_bShowStress is set and the stress
    ''' entry is the one checked.
    ''' </summary>
    Private Sub TSM_plfsim_FiniteElementColorsStress_Click(Sender As Object, e As EventArgs) Handles TSM_plfsim_FiniteElementColorsStress.Click
        If plfall_CMSisLoading Then Exit Sub

        plfsim_bTextureCoordsAreSet = False ' Damit in plfsim_MeshMove die Textur und Materialeigenschaften neu gesetzt werden
        plfsim_bPartColorsAreSet = False ' Dito

        plfsim_FEColors = True
        plfsim_bShowStress = True

        'Buttons Checked einstellen
        TSM_plfsim_FiniteElementColorsOffChecked = False
        TSM_plfsim_FiniteElementColorsDisplacementChecked = False
        TSM_plfsim_FiniteElementColorsStressChecked = True

        If (plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim) And plfsim_isSelfWeight = False Then 'plfsim_MeshMove je nachdem wie die Startview ist
            If VP.ToolBar.Buttons(5).Pushed = False Or (VP.ToolBar.Buttons(5).Pushed And plfall_SpacePressed) Then 'wenn die ToolBarTaste "change display mode" gedrückt wurde oder Space Taste gedrückt wurde
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                VP.Invalidate()
            Else
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, True, False)
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_isSelfWeight Then 'plfsim_MeshMove je nachdem wie die Startview ist
            If VP.ToolBar.Buttons(5).Pushed = False Or (VP.ToolBar.Buttons(5).Pushed And plfall_SpacePressed) Then 'wenn die ToolBarTaste "change display mode" gedrückt wurde oder Space Taste gedrückt wurde
                plfsim_ShowSelfWeightFrame(False, False)
                VP.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the result order window owned by this form. If it is already visible, the click does
    ''' nothing and the window is not brought to the front.
    ''' </summary>
    Private Sub MENU_plfsim_ChangeResultOrder_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_ChangeResultOrder.Click
        If Form_plfsim_MoveResults.Visible = False Then
            Form_plfsim_MoveResults.Show(Me)
            Form_plfsim_MoveResults.BringToFront()
        End If
    End Sub

    Private Sub MENU_plfsrf_Screenshotbereichfestlegen_Click(sender As Object, e As EventArgs) Handles MENU_plfsrf_Screenshotbereichfestlegen.Click
        view_Screenshot_Start(False)
    End Sub

    ''' <summary>
    ''' Only a double click with the middle button resets the view; other buttons are ignored.
    ''' </summary>
    Private Sub VP_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles VP.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            plfall_StandardView()
        End If
    End Sub

    ''' <summary>
    ''' Appends the results of a file to the loaded model, which must have the same geometry. Each
    ''' count in the file is an upper bound, so every loop 0 To N reads N + 1 records. A missing
    ''' file ends the import silently.
    ''' </summary>
    Public Sub plfsim_Import_Results(sFile As String)

        Dim sPath As String = sFile
        Dim ErrMsg As String
        Dim OrgMsg As String = ""
        If IO.File.Exists(sFile) = False Then Exit Sub
        ' BinaryReader uses this encoding to decode each length-prefixed string read by
        ' ReadString, the header compared below included; another encoding could decode the same
        ' bytes differently and fail that test.
        Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF7 ' Wichtig!!! 

        ' Using disposes the reader and its file stream on every Exit Sub below as well.
        Using reader = New IO.BinaryReader(IO.File.Open(sFile, IO.FileMode.Open, IO.FileAccess.Read), encoding)

            Dim header As String = reader.ReadString()
            ' The header must match this exact string; any other text ends the import after a
            ' message.
            If header <> "renlania GmbH plfsim V2013.1.1.0.0.0" Then
                'Header checken
                If plfall_iLanguage = eLanguage.Deutsch Then
                    ErrMsg = sFile & vbNewLine & "ist keine gültige *.plfsim-Datei für das Importieren von Ergebnissen"
                Else
                    ErrMsg = sFile & vbNewLine & "is not a valid *.plfsim-file for the import of results"
                End If
                MsgBox(ErrMsg, vbExclamation, synoBex)
                Exit Sub
            End If

            Dim verticesNo As Integer
            Dim resultFramesNo As Integer
            Dim resultsNo As Integer
            Dim groupsNo As Integer
            Dim trianglesNo As Integer
            Dim Seed As Single
            Dim requestedNodesNo As Integer

            Dim summaxvoltmp As Double ' temporary sum of mximum control voltages
            Dim partIDs As Integer ' temporary partIDs[] control input

            Dim contentSave As Boolean ' is the content of the file saved?

            Dim ID As String

            ' Compared with pla_arrVertices.Length - 1, the last index of the flat coordinate
            ' array, so verticesNo + 1 is the number of coordinates, three per vertex. Each frame
            ' therefore holds one value per coordinate.
            verticesNo = reader.ReadInt32() 'Anzahl der Nodes

            If verticesNo = pla_arrVertices.Length - 1 Then
                ' These reads must follow the file's field order exactly. The values assigned to
                ' summaxvoltmp and partIDs are overwritten and never used; the reads only move the
                ' stream forward.
                trianglesNo = reader.ReadInt32()
                resultFramesNo = reader.ReadInt32() 'Anzahl der Results
                requestedNodesNo = reader.ReadInt32()
                resultsNo = reader.ReadInt32()
                groupsNo = reader.ReadInt32()
                summaxvoltmp = CSng(reader.ReadDouble())
                partIDs = reader.ReadInt32() 'bool
                summaxvoltmp = reader.ReadDouble()
                summaxvoltmp = reader.ReadDouble()
                summaxvoltmp = reader.ReadDouble()
                summaxvoltmp = reader.ReadDouble()
                summaxvoltmp = reader.ReadDouble()
                summaxvoltmp = reader.ReadDouble()
                summaxvoltmp = reader.ReadDouble()
                summaxvoltmp = reader.ReadDouble()
                partIDs = reader.ReadInt32()
                partIDs = reader.ReadInt32()

                ' Any negative frame bound ends the import before arrays are sized.
                If resultFramesNo < 0 Then
                    reader.Close()
                    Exit Sub
                End If

                ' Size checks run before any array grows. A frame record needs at least 21 bytes
                ' (a 1-byte length prefix for an empty name plus 4 + 4 + 4 + 8), and each value
                ' takes 2 bytes. For example, verticesNo 299 with resultFramesNo 2 gives
                ' frameCount 3 and dataCount 900, needing at least 63 and 1800 bytes. The
                ' Integer.MaxValue tests keep the ReDim sizes from overflowing; a failed check
                ' ends the import without a message.
                Dim frameCount As Long = CLng(resultFramesNo) + 1
                Dim dataCount As Long = frameCount * (CLng(verticesNo) + 1)
                Dim remainingBytes As Long = reader.BaseStream.Length - reader.BaseStream.Position
                If frameCount * 21 > remainingBytes OrElse dataCount > remainingBytes \ 2 OrElse
                   CLng(pla_arrResults.Length) + frameCount > Integer.MaxValue OrElse
                   CLng(pla_arrResultData.Length) + dataCount > Integer.MaxValue Then
                    reader.Close()
                    Exit Sub
                End If

                ' New descriptors go after the existing ones, so earlier results keep their
                ' indices.
                Dim resultsStart As Integer = pla_arrResults.Length
                ReDim Preserve pla_arrResults(resultsStart + resultFramesNo)
                For j = 0 To resultFramesNo
                    pla_arrResults(resultsStart + j).Name = reader.ReadString()
                    pla_arrResults(resultsStart + j).isStatic = reader.ReadInt32()
                    ' The file stores ranges relative to its own value block. pla_arrResultData is
                    ' not grown until later, so adding its current length turns them into the
                    ' absolute indices where the values will land: with 600 existing values, a
                    ' file start of 0 becomes 600.
                    pla_arrResults(resultsStart + j).ResultStart = pla_arrResultData.Length + reader.ReadInt32()
                    pla_arrResults(resultsStart + j).ResultEnde = pla_arrResultData.Length + reader.ReadInt32()
                    pla_arrResults(resultsStart + j).MaxDeformation = reader.ReadDouble()
                    pla_arrResults(resultsStart + j).bShallBeDeleted = False
                Next

                ' Each requested node record (two strings, two booleans and seven Int32 values) is
                ' skipped.
                For j = 0 To requestedNodesNo

                    ID = reader.ReadString()
                    ID = reader.ReadString()

                    contentSave = reader.ReadBoolean()
                    contentSave = reader.ReadBoolean()

                    partIDs = reader.ReadInt32()
                    partIDs = reader.ReadInt32()
                    partIDs = reader.ReadInt32()
                    partIDs = reader.ReadInt32()
                    partIDs = reader.ReadInt32()
                    partIDs = reader.ReadInt32()
                    partIDs = reader.ReadInt32()

                Next

                ' One Single per coordinate, then one Int32 per triangle and per group, are read
                ' only to reach the value block.
                For j = 0 To verticesNo
                    Seed = reader.ReadSingle
                Next

                For j = 0 To trianglesNo
                    partIDs = reader.ReadInt32()
                Next

                For j = 0 To groupsNo
                    partIDs = reader.ReadInt32()
                Next

                'Loop through pla_arrResults

                Dim startindex As Integer = pla_arrResultData.Length
                ' Grows the array by (resultFramesNo + 1) * (verticesNo + 1) values; the old
                ' length, kept in startindex, is the base used for ResultStart above. The stress
                ' array is sized from pla_arrResults.Length, which already includes the new
                ' frames: 2 old and 3 new frames with verticesNo 299 give 5 * 100 = 500 entries.
                ReDim Preserve pla_arrResultData(pla_arrResultData.Length + ((resultFramesNo + 1) * (verticesNo + 1)) - 1)
                ' The imported file has no stress values; its frames get stress 0, one byte per vertex.
                If plfsim_bhasStressValues Then ReDim Preserve pla_arrStressData(pla_arrResults.Length * ((verticesNo + 1) \ 3) - 1)

                For j = 0 To (resultFramesNo + 1) * (verticesNo + 1) - 1 Step 1

                    Dim halfValue As UShort 'For exchange the 16 bit data used for pla_arrResultData
                    halfValue = reader.ReadUInt16()
                    ' Values come frame after frame, each UInt16 mapped linearly to about -1..1:
                    ' 32768 gives 0, 0 gives about -1.00003, and 65535 gives about 0.99997.
                    Dim value As Double = (CInt(halfValue) - 32768) / 65535.0 * 2.0 'create from halfValue
                    pla_arrResultData(startindex + j) = value

                Next

            Else 'Anzahl Nodes
                ' On a vertex count mismatch, the message is shown in the user's language and
                ' nothing is read or changed.
                If plfall_iLanguage = eLanguage.Deutsch Then
                    ErrMsg = "Die Punkteanzahl der zu importierenden Geometrie weicht von der aktuellen Knotenanzahl ab."
                Else
                    ErrMsg = "Point numbers of import geometry is different."
                End If
                MsgBox(ErrMsg, vbExclamation, synoBex)
            End If

            reader.Close()


        End Using

    End Sub

    Private Sub MENU_plfsim_MoveVertices_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_MoveVertices.Click
        plfsim_MoveVertices()
    End Sub
End Class
