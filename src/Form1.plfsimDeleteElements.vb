' Edits the shared mesh arrays of a plfsim model: the flat edge list pla_arrEdges, the per-group
' edge and triangle ranges in pla_arrGroups, and the triangle list pla_arrTriangles.
' plfsim_CustomizeEdges and plfsim_Remove_Multiple_Edges both first mark unwanted edges with the
' pair (0,0). They then compact the edges of every non-beam group, in group order, into a new
' list, record the new ranges in TempEdgeStart/TempEdgeEnde, and only afterwards copy these into
' EdgeStart/EdgeEnde. plfsim_DeleteElements is a toggle. The first call shows the triangles of the
' first visible group as selectable viewport entities. The second call removes them again and, if
' changes were accepted, zeroes the picked triangles, saves the model, and reloads it from that
' file.
Option Strict Off
Imports System.Management
Imports System.Runtime.InteropServices
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports devDept.Eyeshot.Entities
Imports System.Drawing.Imaging
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the edge list from the manual lines and the ring lines. It exits at once when there
    ''' is no full ring-line triple and no manual line, because then neither pass could change
    ''' anything.
    ''' </summary>
    Sub plfsim_CustomizeEdges()
        If pla_arrRingLinien.Count < 3 And plfsim_arrManuelleLinien.Count < 1 Then Exit Sub
        Dim p1x, p1y, p1z As Double
        Dim p2x, p2y, p2z As Double
        Dim p3x, p3y, p3z As Double
        Dim p4x, p4y, p4z As Double
        Dim p5x, p5y, p5z As Double
        Dim summe1 As Double
        Dim summe2 As Double
        Dim summe3 As Double
        Dim summen As Double
        Dim summe As Double
        Dim daneben1 As Double
        Dim daneben2 As Double
        Dim daneben3 As Double
        Dim daneben4 As Double
        Dim daneben5 As Double
        ' Collects the rebuilt edges of all non-beam groups one after another, so that each
        ' group's new range is contiguous.
        Dim arrayEdges2 As New List(Of Int32) 'Dynamisches Array
        'Manuelle Linien prüfen
        If plfsim_arrManuelleLinien.Count > 0 Then
            ' First pass: every manual line flagged bLoeschen removes each edge lying on it inside
            ' its span. Edges of all groups are tested, not only those of the line's group.
            For li = 0 To plfsim_arrManuelleLinien.Count - 1
                If plfsim_arrManuelleLinien(li).bLoeschen = True Then
                    ' Edges are stored as pairs, and each value is used directly as the offset of
                    ' x in pla_arrVertices, so it is a flat offset rather than a vertex index. The
                    ' bound UBound-1 keeps e+1 inside the array.
                    For e As Int32 = 0 To UBound(pla_arrEdges) - 1 Step 2
                        If pla_arrEdges(e) > -1 And pla_arrEdges(e + 1) > -1 Then
                            ' Manual line endpoints go through plfsim_arrAddNodes, whose entries
                            ' are likewise used as flat vertex offsets.
                            p1x = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex1) + 0)
                            p1y = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex1) + 1)
                            p1z = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex1) + 2)
                            p2x = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex2) + 0)
                            p2y = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex2) + 1)
                            p2z = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex2) + 2)
                            p3x = pla_arrVertices(pla_arrEdges(e) + 0)
                            p3y = pla_arrVertices(pla_arrEdges(e) + 1)
                            p3z = pla_arrVertices(pla_arrEdges(e) + 2)
                            p4x = pla_arrVertices(pla_arrEdges(e + 1) + 0)
                            p4y = pla_arrVertices(pla_arrEdges(e + 1) + 1)
                            p4z = pla_arrVertices(pla_arrEdges(e + 1) + 2)
                            ' Perpendicular distance of the first edge end from the infinite line
                            ' through the manual line's endpoints; 0.1 model units counts as lying
                            ' on it.
                            summe1 = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                          p2x, p2y, p2z, _
                                                          p3x, p3y, p3z)
                            If summe1 < 0.1 Then
                                ' The second end is only measured when the first one already lies
                                ' on the line.
                                summe2 = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                              p2x, p2y, p2z, _
                                                              p4x, p4y, p4z)
                                If summe2 < 0.1 Then
                                    daneben1 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p2x, p2y, p2z)
                                    daneben2 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p3x, p3y, p3z)
                                    daneben3 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p4x, p4y, p4z)
                                    daneben4 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p3x, p3y, p3z)
                                    daneben5 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p4x, p4y, p4z)
                                    ' Span check: a point on the line lies between p1 and p2 when
                                    ' it is no farther from either endpoint than the line is long.
                                    ' For p1=(0,0,0) and p2=(10,0,0), the point (2,0,0) gives 2
                                    ' and 8, so it is inside; (12,0,0) gives 12 > 10, so it is
                                    ' outside.
                                    If daneben2 <= daneben1 And daneben3 <= daneben1 And daneben4 <= daneben1 And daneben5 <= daneben1 Then
                                        ' (0,0) is the deletion marker that the compaction below
                                        ' recognises. An edge with only one zero end is kept.
                                        pla_arrEdges(e) = 0 'Kante weg
                                        pla_arrEdges(e + 1) = 0
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' Second pass per non-beam group: copy the surviving edges, then append triangle sides
        ' lying on the group's kept manual lines and ring lines.
        For g = 0 To pla_arrGroups.Length - 1
            If pla_arrGroups(g).isBeams = False Then
                ' Only the Temp fields are written here, because EdgeStart/EdgeEnde still describe
                ' the old array that this loop reads.
                pla_arrGroups(g).TempEdgeStart = arrayEdges2.Count
                ' EdgeEnde is the index of the first entry of the group's last pair, so the
                ' inclusive step-2 loop visits every pair.
                For e As Int32 = pla_arrGroups(g).EdgeStart To pla_arrGroups(g).EdgeEnde Step 2
                    If pla_arrEdges(e) = 0 And pla_arrEdges(e + 1) = 0 Then
                        'Löschen
                    Else
                        arrayEdges2.Add(pla_arrEdges(e))
                        arrayEdges2.Add(pla_arrEdges(e + 1))
                    End If
                Next
                'Manuelle Linien prüfen
                If plfsim_arrManuelleLinien.Count > 0 Then
                    ' Kept manual lines add edges only in the group they are assigned to through
                    ' iGRP.
                    For li = 0 To plfsim_arrManuelleLinien.Count - 1
                        If plfsim_arrManuelleLinien(li).bLoeschen = False Then
                            If plfsim_arrManuelleLinien(li).iGRP = g Then
                                p1x = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex1) + 0)
                                p1y = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex1) + 1)
                                p1z = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex1) + 2)
                                p2x = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex2) + 0)
                                p2y = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex2) + 1)
                                p2z = pla_arrVertices(plfsim_arrAddNodes(plfsim_arrManuelleLinien(li).iVertex2) + 2)

                                ' Triangles are three flat vertex offsets each. TriangleStart and
                                ' TriangleEnde are indices of the first entry of the group's first
                                ' and last triangle.
                                For t = pla_arrGroups(g).TriangleStart To pla_arrGroups(g).TriangleEnde Step 3
                                    p3x = pla_arrVertices(pla_arrTriangles(t) + 0)
                                    p3y = pla_arrVertices(pla_arrTriangles(t) + 1)
                                    p3z = pla_arrVertices(pla_arrTriangles(t) + 2)

                                    p4x = pla_arrVertices(pla_arrTriangles(t + 1) + 0)
                                    p4y = pla_arrVertices(pla_arrTriangles(t + 1) + 1)
                                    p4z = pla_arrVertices(pla_arrTriangles(t + 1) + 2)

                                    p5x = pla_arrVertices(pla_arrTriangles(t + 2) + 0)
                                    p5y = pla_arrVertices(pla_arrTriangles(t + 2) + 1)
                                    p5z = pla_arrVertices(pla_arrTriangles(t + 2) + 2)

                                    ' summen, summe and summe3 are the distances of the three
                                    ' corners from the line. The three cases below pick the one
                                    ' side whose two corners lie on it.
                                    summen = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                                     p2x, p2y, p2z, _
                                                                     p3x, p3y, p3z)
                                    summe = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                                    p2x, p2y, p2z, _
                                                                    p4x, p4y, p4z)
                                    summe3 = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                                    p2x, p2y, p2z, _
                                                                    p5x, p5y, p5z)
                                    ' Corners 1 and 2 on the line and corner 3 off it gives side
                                    ' (t, t+1). A triangle with all three corners on the line, or
                                    ' with only one, matches no case and adds nothing.
                                    If summen < 0.1 And summe < 0.1 And summe3 > 0.1 Then 'Abstand ~ 0
                                        daneben1 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p2x, p2y, p2z)
                                        daneben2 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p3x, p3y, p3z)
                                        daneben3 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p4x, p4y, p4z)
                                        daneben4 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p3x, p3y, p3z)
                                        daneben5 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p4x, p4y, p4z)
                                        ' The same span check as in the first pass keeps sides
                                        ' that reach beyond the line's endpoints out of the list.
                                        ' A side shared by two triangles of the group is added
                                        ' once per triangle.
                                        If daneben2 <= daneben1 And daneben3 <= daneben1 And daneben4 <= daneben1 And daneben5 <= daneben1 Then
                                            arrayEdges2.Add(pla_arrTriangles(t + 0))
                                            arrayEdges2.Add(pla_arrTriangles(t + 1))
                                        End If
                                    End If
                                    ' Corners 1 and 3 on the line gives side (t, t+2); the span
                                    ' check uses corner 3 in place of corner 2.
                                    If summen < 0.1 And summe > 0.1 And summe3 < 0.1 Then 'Abstand ~ 0
                                        daneben1 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p2x, p2y, p2z)
                                        daneben2 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p3x, p3y, p3z)
                                        daneben3 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p5x, p5y, p5z)
                                        daneben4 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p3x, p3y, p3z)
                                        daneben5 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p5x, p5y, p5z)
                                        If daneben2 <= daneben1 And daneben3 <= daneben1 And daneben4 <= daneben1 And daneben5 <= daneben1 Then
                                            arrayEdges2.Add(pla_arrTriangles(t + 0))
                                            arrayEdges2.Add(pla_arrTriangles(t + 2))
                                        End If
                                    End If
                                    ' Corners 2 and 3 on the line gives side (t+1, t+2).
                                    If summen > 0.1 And summe < 0.1 And summe3 < 0.1 Then 'Abstand ~ 0
                                        daneben1 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p2x, p2y, p2z)
                                        daneben2 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p4x, p4y, p4z)
                                        daneben3 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p5x, p5y, p5z)
                                        daneben4 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p4x, p4y, p4z)
                                        daneben5 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p5x, p5y, p5z)
                                        If daneben2 <= daneben1 And daneben3 <= daneben1 And daneben4 <= daneben1 And daneben5 <= daneben1 Then
                                            arrayEdges2.Add(pla_arrTriangles(t + 1))
                                            arrayEdges2.Add(pla_arrTriangles(t + 2))
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                'Ringlinien prüfen
                If pla_arrRingLinien.Count > 0 Then
                    ' Ring lines are stored as triples (vertex, vertex, group). Count \ 3 triples
                    ' are read, and a trailing incomplete triple is ignored.
                    For r = 0 To pla_arrRingLinien.Count \ 3 - 1
                        If pla_arrRingLinien(3 * r + 2) = g Then
                            ' Unlike edges and triangles, ring-line entries are vertex indices, so
                            ' they are multiplied by 3 to get the flat offset. Vertex 7, for
                            ' example, reads x, y and z at 21, 22 and 23.
                            p1x = pla_arrVertices(pla_arrRingLinien(3 * r + 0) * 3 + 0)
                            p1y = pla_arrVertices(pla_arrRingLinien(3 * r + 0) * 3 + 1)
                            p1z = pla_arrVertices(pla_arrRingLinien(3 * r + 0) * 3 + 2)
                            p2x = pla_arrVertices(pla_arrRingLinien(3 * r + 1) * 3 + 0)
                            p2y = pla_arrVertices(pla_arrRingLinien(3 * r + 1) * 3 + 1)
                            p2z = pla_arrVertices(pla_arrRingLinien(3 * r + 1) * 3 + 2)

                            ' The same triangle-side test as for manual lines, applied to each
                            ' ring line of this group.
                            For t = pla_arrGroups(g).TriangleStart To pla_arrGroups(g).TriangleEnde Step 3
                                p3x = pla_arrVertices(pla_arrTriangles(t) + 0)
                                p3y = pla_arrVertices(pla_arrTriangles(t) + 1)
                                p3z = pla_arrVertices(pla_arrTriangles(t) + 2)

                                p4x = pla_arrVertices(pla_arrTriangles(t + 1) + 0)
                                p4y = pla_arrVertices(pla_arrTriangles(t + 1) + 1)
                                p4z = pla_arrVertices(pla_arrTriangles(t + 1) + 2)

                                p5x = pla_arrVertices(pla_arrTriangles(t + 2) + 0)
                                p5y = pla_arrVertices(pla_arrTriangles(t + 2) + 1)
                                p5z = pla_arrVertices(pla_arrTriangles(t + 2) + 2)

                                summen = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                                p2x, p2y, p2z, _
                                                                p3x, p3y, p3z)
                                summe = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                                p2x, p2y, p2z, _
                                                                p4x, p4y, p4z)
                                summe3 = Abstand_Punkt_Gerade(p1x, p1y, p1z, _
                                                                p2x, p2y, p2z, _
                                                                p5x, p5y, p5z)
                                If summen < 0.1 And summe < 0.1 And summe3 > 0.1 Then 'Abstand ~ 0
                                    daneben1 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p2x, p2y, p2z)
                                    daneben2 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p3x, p3y, p3z)
                                    daneben3 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p4x, p4y, p4z)
                                    daneben4 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p3x, p3y, p3z)
                                    daneben5 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p4x, p4y, p4z)
                                    If daneben2 <= daneben1 And daneben3 <= daneben1 And daneben4 <= daneben1 And daneben5 <= daneben1 Then
                                        arrayEdges2.Add(pla_arrTriangles(t + 0))
                                        arrayEdges2.Add(pla_arrTriangles(t + 1))
                                    End If
                                End If
                                If summen < 0.1 And summe > 0.1 And summe3 < 0.1 Then 'Abstand ~ 0
                                    daneben1 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p2x, p2y, p2z)
                                    daneben2 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p3x, p3y, p3z)
                                    daneben3 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p5x, p5y, p5z)
                                    daneben4 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p3x, p3y, p3z)
                                    daneben5 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p5x, p5y, p5z)
                                    If daneben2 <= daneben1 And daneben3 <= daneben1 And daneben4 <= daneben1 And daneben5 <= daneben1 Then
                                        arrayEdges2.Add(pla_arrTriangles(t + 0))
                                        arrayEdges2.Add(pla_arrTriangles(t + 2))
                                    End If
                                End If
                                If summen > 0.1 And summe < 0.1 And summe3 < 0.1 Then 'Abstand ~ 0
                                    daneben1 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p2x, p2y, p2z)
                                    daneben2 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p4x, p4y, p4z)
                                    daneben3 = Abstand_Punkt_Punkt(p1x, p1y, p1z, p5x, p5y, p5z)
                                    daneben4 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p4x, p4y, p4z)
                                    daneben5 = Abstand_Punkt_Punkt(p2x, p2y, p2z, p5x, p5y, p5z)
                                    If daneben2 <= daneben1 And daneben3 <= daneben1 And daneben4 <= daneben1 And daneben5 <= daneben1 Then
                                        arrayEdges2.Add(pla_arrTriangles(t + 1))
                                        arrayEdges2.Add(pla_arrTriangles(t + 2))
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' The end index is the first entry of the group's last pair. A group that kept
                ' nothing gets TempEdgeStart - 2 (start 40 gives end 38), so later step-2 loops
                ' over its range run zero times.
                pla_arrGroups(g).TempEdgeEnde = arrayEdges2.Count - 2
            End If
        Next
        ' ReDim without Preserve drops the old edges, which are no longer needed because the whole
        ' result is in arrayEdges2. An empty list gives an empty array.
        ReDim pla_arrEdges(arrayEdges2.Count - 1)
        For e As Int32 = 0 To arrayEdges2.Count - 1 Step 2
            pla_arrEdges(e + 0) = arrayEdges2(e + 0)
            pla_arrEdges(e + 1) = arrayEdges2(e + 1)
        Next
        ' The new ranges are copied only after the complete new array exists. This loop runs over
        ' every group, including beam groups.
        For g = 0 To pla_arrGroups.Length - 1
            pla_arrGroups(g).EdgeStart = pla_arrGroups(g).TempEdgeStart
            pla_arrGroups(g).EdgeEnde = pla_arrGroups(g).TempEdgeEnde
        Next
        arrayEdges2.Clear()
    End Sub
    ''' <summary>
    ''' Removes repeated edges inside each non-beam group, treating (a,b) and (b,a) as the same
    ''' edge. It then compacts the edge array and the group ranges the same way
    ''' plfsim_CustomizeEdges does.
    ''' </summary>
    Sub plfsim_Remove_Multiple_Edges()
        Dim iErster As Int32
        Dim iZweiter As Int32
        Dim lHash As Int64
        Dim arrayTmpEdges As List(Of Int32) 'Dynamisches Array
        Dim hash As List(Of Int64) 'Dynamisches Array
        For g = 0 To pla_arrGroups.Length - 1
            If pla_arrGroups(g).isBeams = False Then
                'Dopplung entfernen
                hash = New List(Of Int64) 'Dynamisches Array
                For e As Int32 = pla_arrGroups(g).EdgeStart To pla_arrGroups(g).EdgeEnde Step 2
                    'Kante rotieren zu 2>3
                    If pla_arrEdges(e + 0) > pla_arrEdges(e + 1) Then
                        iErster = pla_arrEdges(e + 0)
                        iZweiter = pla_arrEdges(e + 1)
                        pla_arrEdges(e + 0) = iZweiter
                        pla_arrEdges(e + 1) = iErster
                    End If
                    'Hashliste bilden
                    lHash = pla_arrEdges(e + 0) + _
                        100000000L * pla_arrEdges(e + 1)
                    ' A (0,0) marker gives key 0 and is skipped, so deleted edges never count as
                    ' first occurrences.
                    If lHash > 0 Then
                        'Prüfen ob schon vorhanden
                        If hash.Contains(lHash) = True Then
                            'Wenn ja Kante löschen
                            pla_arrEdges(e + 0) = 0
                            pla_arrEdges(e + 1) = 0
                        Else
                            'Wenn nein Hash hinzufügen
                            hash.Add(lHash)
                        End If
                    End If
                Next
            End If
        Next

        ' Compaction identical to the one in plfsim_CustomizeEdges: surviving pairs are copied in
        ' group order and the new ranges go into the Temp fields first.
        arrayTmpEdges = New List(Of Int32) 'Dynamisches Array
        For g = 0 To pla_arrGroups.Length - 1
            If pla_arrGroups(g).isBeams = False Then
                pla_arrGroups(g).TempEdgeStart = arrayTmpEdges.Count
                For e As Int32 = pla_arrGroups(g).EdgeStart To pla_arrGroups(g).EdgeEnde Step 2
                    If pla_arrEdges(e) = 0 And pla_arrEdges(e + 1) = 0 Then
                        'Löschen
                    Else
                        arrayTmpEdges.Add(pla_arrEdges(e))
                        arrayTmpEdges.Add(pla_arrEdges(e + 1))
                    End If
                Next
                ' An empty group again gets TempEdgeStart - 2 as its end, which makes its range
                ' empty.
                pla_arrGroups(g).TempEdgeEnde = arrayTmpEdges.Count - 2
            End If
        Next
        ReDim pla_arrEdges(arrayTmpEdges.Count - 1)
        For e As Int32 = 0 To arrayTmpEdges.Count - 1 Step 2
            pla_arrEdges(e + 0) = arrayTmpEdges(e + 0)
            pla_arrEdges(e + 1) = arrayTmpEdges(e + 1)
        Next
        For g = 0 To pla_arrGroups.Length - 1
            pla_arrGroups(g).EdgeStart = pla_arrGroups(g).TempEdgeStart
            pla_arrGroups(g).EdgeEnde = pla_arrGroups(g).TempEdgeEnde
        Next
        arrayTmpEdges.Clear()
    End Sub

    ''' <summary>
    ''' The menu entry only forwards to the toggle, so entering and leaving the mode share one
    ''' handler.
    ''' </summary>
    Private Sub MENU_plfsim_DeleteElements_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_DeleteElements.Click
        plfsim_DeleteElements()
    End Sub
    ''' <summary>
    ''' A call while the mode is None enters triangle deletion; a call while it is DeleteElements
    ''' leaves it and applies accepted changes. Any other action mode makes the call do nothing.
    ''' </summary>
    Sub plfsim_DeleteElements()
        If plfsim_ActionMode = eActionMode.None Or plfsim_ActionMode = eActionMode.DeleteElements Then
            ' Works only while a plfsim model is displayed. The message is the menu caption
            ' followed by a sentence in the current language.
            If plfall_iDisplayMode <> eDisplaymode.plfsim Then
                Dim sMeldung As String = MENU_plfsim_DeleteElements.Text + vbCrLf
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sMeldung += "ist nur möglich bei *.plfsim-Dateien"
                Else
                    sMeldung += "is only possible with *.plfsim files"
                End If
                MsgBox(sMeldung, MsgBoxStyle.Information)
                Exit Sub
            End If
            ' The target is the first group with bShow set, or -1 if there is none. It is
            ' recomputed on exit, where it must resolve to the same group to map the selected
            ' triangles back. The group grid is disabled meanwhile when it is visible.
            Dim ausgewaehlteGruppe As Int32 = -1
            For i = 0 To pla_arrGroups.Length - 1
                If pla_arrGroups(i).bShow = True Then
                    ausgewaehlteGruppe = i
                    Exit For
                End If
            Next
            ' Column 0 of the group grid shows only the target group checked; the bShow flags
            ' themselves are not changed here.
            For j = 0 To pla_arrGroups.Length - 1
                If j = ausgewaehlteGruppe Then
                    Form_Groups.DG_Groups.Rows(j).Cells(0).Value = 1
                Else
                    Form_Groups.DG_Groups.Rows(j).Cells(0).Value = 0
                End If
            Next
            If plfsim_ActionMode = eActionMode.None Then
                plfsim_ActionMode = eActionMode.DeleteElements
                MENU_plfsim_DeleteElements.Checked = True
                'Ansicht vorbereiten / Backup
                plfsim_sngAmplification_Backup = plfsim_sngAmplification
                plfsim_iProjection_Backup = plfall_iProjection
                'Vorbereiten
                plfall_iProjection = eProjection._0_Ortho
                plfall_Set_Perspective()
                VP.Invalidate()
                If Form_Groups.Visible = True Then
                    Form_Groups.DG_Groups.Enabled = False
                End If

                ' With no visible group, everything set just above is undone and the mode is not
                ' entered.
                If ausgewaehlteGruppe = -1 Then
                    plfsim_ActionMode = eActionMode.None
                    MENU_plfsim_DeleteElements.Checked = False
                    plfall_iProjection = plfsim_iProjection_Backup
                    plfall_Set_Perspective()
                    VP.Invalidate()
                    If Form_Groups.Visible = True Then
                        Form_Groups.DG_Groups.Enabled = True
                    End If
                    Exit Sub
                End If

                ' Temporary triangles are appended after the existing entities. Entity StartEntity
                ' + k is the k-th triangle of the group, which is the mapping the exit branch
                ' uses.
                plfsim_arrDeleteElements_IDs.Clear()
                plfsim_iDeleteElements_StartEntity = VP.Entities.Count
                'Alle Sichtbar ausschalten
                For v = 0 To VP.Entities.Count - 1
                    VP.Entities(v).Visible = False
                Next
                VP.Rendered.ShowEdges = True
                ' Flat indices divided by 3 give triangle numbers. TriangleStart 30 and
                ' TriangleEnde 57, for example, give t = 10..19, ten triangles.
                For t = pla_arrGroups(ausgewaehlteGruppe).TriangleStart \ 3 To pla_arrGroups(ausgewaehlteGruppe).TriangleEnde \ 3
                    Dim p1 As Int32 = pla_arrTriangles(t * 3 + 0)
                    Dim p2 As Int32 = pla_arrTriangles(t * 3 + 1)
                    Dim p3 As Int32 = pla_arrTriangles(t * 3 + 2)
                    Dim p1x, p1y, p1z As Double
                    Dim p2x, p2y, p2z As Double
                    Dim p3x, p3y, p3z As Double
                    p1x = pla_arrVertices(p1 + 0)
                    p1y = pla_arrVertices(p1 + 1)
                    p1z = pla_arrVertices(p1 + 2)
                    p2x = pla_arrVertices(p2 + 0)
                    p2y = pla_arrVertices(p2 + 1)
                    p2z = pla_arrVertices(p2 + 2)
                    p3x = pla_arrVertices(p3 + 0)
                    p3y = pla_arrVertices(p3 + 1)
                    p3z = pla_arrVertices(p3 + 2)
                    ' Each mesh triangle becomes a separate Eyeshot Triangle built from its corner
                    ' coordinates, so it can be picked on its own.
                    Dim tri As New Triangle(p1x, p1y, p1z, _
                                            p2x, p2y, p2z, _
                                            p3x, p3y, p3z)
                    tri.LineWeight = 1
                    tri.Selectable = True
                    VP.Entities.Add(tri, Color.DimGray)
                Next
                VP.Entities.Regen()
                ' Box selection restricted to triangles. The TSM flags record which selection
                ' option of CMS_DeleteLines is checked.
                VP.ContextMenuStrip = CMS_DeleteLines
                VP.ActionMode = actionType.SelectVisibleByBox
                VP.SelectionFilterMode = selectionFilterType.TriangleOnly
                TSM_plfsim_DeleteLines_SelectByBoxChecked = True
                TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = False
                TSM_plfsim_DeleteLines_SelectByPickChecked = False
                TSM_plfsim_DeleteLines_SelectByPolygonChecked = False
                TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = False
                VP.Invalidate()
                ' Cleared on entry so the exit branch applies changes only if the flag is set to
                ' True while Form_ChangesAccept is open.
                plfsim_AcceptChanges = False
                Form_ChangesAccept.Show(Me)
                Form_ChangesAccept.BringToFront()
                ' The main menu stays disabled until the mode is left.
                MenuStrip2.Enabled = False
            Else
                ' Exit branch: restores the viewport and UI state first, then applies the deletion
                ' if it was accepted.
                plfsim_ActionMode = eActionMode.None
                MENU_plfsim_DeleteElements.Checked = False

                If Form_Groups.Visible = True Then
                    Form_Groups.DG_Groups.Enabled = True
                End If
                VP.ActionMode = actionType.None
                VP.ContextMenuStrip = CMS_plfsim
                MenuStrip2.Enabled = True
                If Form_ChangesAccept.Visible = True Then
                    Form_ChangesAccept.Hide()
                    Form_ChangesAccept.Close()
                End If

                ' The temporary triangles are removed by position from StartEntity onward, before
                ' the original entities are made visible again.
                If VP.Entities.Count > plfsim_iDeleteElements_StartEntity Then
                    VP.Entities.RemoveRange(plfsim_iDeleteElements_StartEntity, VP.Entities.Count - plfsim_iDeleteElements_StartEntity)
                End If
                For v = 0 To VP.Entities.Count - 1
                    VP.Entities(v).Visible = True
                Next
                ' Both the current and the _old amplification are set to the backup.
                plfsim_sngAmplification = plfsim_sngAmplification_Backup
                plfsim_sngAmplification_old = plfsim_sngAmplification_Backup
                ' Saves each group's bShow so it can be written back after the model is reloaded.
                Dim arrViewGroups As New List(Of Boolean)
                For g = 0 To pla_arrGroups.Length - 1
                    arrViewGroups.Add(pla_arrGroups(g).bShow)
                Next
                plfall_iProjection = plfsim_iProjection_Backup
                plfall_Set_Perspective()
                VP.Entities.Regen()
                VP.Invalidate()
                If plfsim_AcceptChanges = True Then
                    ' The model is rebuilt from file below, so the viewport entities are cleared
                    ' first.
                    VP.Entities.Clear()
                    Me.Cursor = Cursors.WaitCursor

                    Dim i As Int32 = 0
                    ' Here g is the flat index of the target group's first triangle entry, not a
                    ' group number.
                    Dim g As Int32 = pla_arrGroups(ausgewaehlteGruppe).TriangleStart
                    If plfsim_arrDeleteElements_IDs.Count > 0 Then
                        For d = 0 To plfsim_arrDeleteElements_IDs.Count - 1
                            ' Converts each stored entity index back to a triangle within the
                            ' group and zeroes its three entries. With StartEntity 5,
                            ' TriangleStart 30 and ID 8: i = 3, so entries 39, 40 and 41 become 0.
                            i = plfsim_arrDeleteElements_IDs(d) - plfsim_iDeleteElements_StartEntity
                            pla_arrTriangles(g + i * 3 + 0) = 0
                            pla_arrTriangles(g + i * 3 + 1) = 0
                            pla_arrTriangles(g + i * 3 + 2) = 0
                        Next
                    End If
                    plfsim_AcceptChanges = False
                    ' Saves the edited arrays, resets all state, and reopens the same file, so the
                    ' model is rebuilt from what was just written.
                    plfsim_SaveFile(plfall_sModelFile)
                    Reset_All()
                    plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.None)

                    Me.Cursor = Cursors.Default
                    'Refill of Groups panel
                    Form_Groups.DG_Groups.BeginEdit(True)

                    ' Writes the saved visibility back by index. This needs the reloaded model to
                    ' have no more groups than before, because arrViewGroups is indexed with the
                    ' new group count.
                    For k = 0 To pla_arrGroups.Length - 1
                        pla_arrGroups(k).bShow = arrViewGroups(k)
                        If pla_arrGroups(k).bShow = True Then
                            Form_Groups.DG_Groups.Rows(k).Cells(0).Value = 1
                        Else
                            Form_Groups.DG_Groups.Rows(k).Cells(0).Value = 0
                        End If
                        ' Refreshes the checkbox display for the row whose value was just set.
                        Form_Groups.DG_Groups.UpdateCellValue(0, k)
                    Next
                    Form_Groups.DG_Groups.EndEdit()
                    Form_Groups.DG_Groups.ClearSelection()
                End If
                If Form_Groups.Visible = True Then
                    Form_Groups.DG_Groups.Enabled = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The menu entry only forwards to plfsim_SwitchElementNormals.
    ''' </summary>
    Private Sub MENU_plfsim_SwitchElementNormals_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_SwitchElementNormals.Click
        plfsim_SwitchElementNormals()
    End Sub
End Class
