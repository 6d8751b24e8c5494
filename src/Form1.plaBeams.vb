' Turns beam elements into triangulated cylinder surfaces and appends them, with their per-step
' displacement data, to the form's shared mesh arrays; it also fills each group's English name
' from its German one. plfpla_Beams_to_Triangles reads pla_arrBeams in fours: start coordinate
' offset, end coordinate offset, a negative value whose half is the radius, and a group id. It
' builds an Eyeshot cylinder per beam, once at rest and once per result step with displaced
' endpoints, keeping rest ring points in pla_lngRefX and their per-step offsets in
' pla_dblResultVertices. It then grows pla_arrVertices, pla_arrTriangles, pla_arrResultData and
' pla_arrStressData, moves existing per-step blocks to the wider stride, and writes two triangles
' per side facet plus matching displacements. pla_arrResultData must already hold one displacement
' block per step, laid out like pla_arrVertices.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    '-------------Simulationsergebnisse


    Sub pla_Uebersetzung_Deutsch_Englisch()
        ' Walks every group and overwrites Name_Englisch with the result of Bauteil_auf_Englisch
        ' for its Name_Deutsch; an empty group array leaves everything untouched.
        If Me.pla_arrGroups.Length < 1 Then Exit Sub

        Dim sDeutsch As String

        For i As Integer = 0 To Me.pla_arrGroups.Length - 1
            sDeutsch = pla_arrGroups(i).Name_Deutsch
            pla_arrGroups(i).Name_Englisch = Bauteil_auf_Englisch(sDeutsch)
        Next

    End Sub


    ''' <summary>
    ''' Returns the given name unchanged, so after the translation pass each group's English name
    ''' equals its German name.
    ''' </summary>
    Public Function Bauteil_auf_Englisch(ByVal sName As String) As String
        Return sName
    End Function

    Sub plfpla_Beams_to_Triangles()
        ' Fewer than 4 entries means no complete beam, and nothing is added then.
        If pla_arrBeams.Count < 4 Then Exit Sub

        Dim pla_sngRadius As Single

        ' In x11 through z22 the first digit is the ring (1 = ring at the start point, 2 = ring at
        ' the end point) and the second digit is the current (1) or next (2) vertex around that
        ' ring.
        Dim x11, x12, x21, x22, y11, y12, y21, y22, z11, z12, z21, z22 As Double
        Dim i, ii, iDreieck, iVertice, iGroup As Integer
        Dim iPointAnzahl, iTriAnzahl, iResultVertices, iResultTris, iResultElements As Integer

        ' Each beam takes two rings of (slices + 2) points with 3 coordinates each: a centre
        ' point, one point per slice, and the centre again. With 2 beams (8 entries) and 16 slices
        ' this is 2*3*18*2 - 1 = 215, giving 216 doubles, 108 per beam.
        iResultVertices = ((pla_arrBeams.Count \ 4) * 3 * (plfsim_iSlices + 1 + 1) * 2) - 1
        ' Room for one beam-block set per result step; with 215 from above and 3 steps the upper
        ' bound is 645.
        iResultTris = (((pla_arrBeams.Count \ 4) * 3 * (plfsim_iSlices + 1 + 1) * 2) - 1) * pla_arrResults.Length
        Dim pla_lngRefX(iResultVertices) As Double
        Dim pla_dblResultVertices(iResultTris) As Double
        ' Same value as iResultVertices; used below as the offset between result steps inside
        ' pla_dblResultVertices.
        iResultElements = ((pla_arrBeams.Count \ 4) * 3 * (plfsim_iSlices + 1 + 1) * 2) - 1

        Dim pla_lngVertice As Integer
        Dim pla_lngTriangle As Integer

        pla_lngVertice = 0
        Dim pt1, pt2 As New Point3D
        ' Tolerance in model units for deciding whether a coordinate changes along a beam.
        Const dblTol As Double = 0.1
        ' Scale applied to displacements before the cylinder is built and divided out again
        ' afterwards; at 1 it changes nothing.
        Dim l As Double = 1
        Dim sol As Solid
        Dim msh As Mesh
        Dim lngN_arrVertices As Integer
        ' Coordinate count of the mesh before beams are added; also the stride of one result step
        ' in pla_arrResultData until the arrays are widened below.
        lngN_arrVertices = UBound(pla_arrVertices) + 1

        sol = New Solid
        msh = New Mesh

        i = 0
        ' Entries 0 and 1 of each group of four are offsets of the X coordinate of the start and
        ' end point in pla_arrVertices, so +1 and +2 reach Y and Z.
        For pla_lngTriangle = 0 To pla_arrBeams.Count - 3 Step 4
            pt1.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 0)
            pt1.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 1)
            pt1.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 2)
            pt2.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 0)
            pt2.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 1)
            pt2.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 2)

            ' A beam that rises by more than the tolerance while its X or its Y stays nearly
            ' constant is read with X and Z exchanged. The cylinder is built in that exchanged
            ' frame, and every write below puts X at +2 and Z at +0, so pla_lngRefX still ends up
            ' in X, Y, Z order.
            If Abs(pt2.Z - pt1.Z) > dblTol And (Abs(pt2.X - pt1.X) < dblTol Or Abs(pt2.Y - pt1.Y) < dblTol) Then
                '---Rohr steht wie auf dem Kopf, muss gedreht werden--
                pt1.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 2)
                pt1.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 1)
                pt1.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 0)
                pt2.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 2)
                pt2.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 1)
                pt2.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 0)

                ' Radius is half of the negated third entry, rounded by CInt before it is stored
                ' as Single: -30 gives 15, and -25 gives 12.5, which CInt rounds to the even 12.
                pla_sngRadius = CInt(-1 * pla_arrBeams(pla_lngTriangle + 2) / 2)
                sol = Solid.CreateCylinder(pla_sngRadius, pt1, pt2, plfsim_iSlices)
                ' The mesh's vertex array is split in halves: the first half is filed after pt1 as
                ' the start ring and the second half after pt2 as the end ring. The buffer sizes
                ' above only fit when each half holds plfsim_iSlices vertices.
                msh = sol.ConvertToMesh(True)

                ' Per-beam block layout: pt1, start ring, pt1 again, then pt2, end ring, pt2
                ' again. The triangle loops below skip the centre points and read only ring
                ' points.
                pla_lngRefX(pla_lngVertice + 2) = pt1.X
                pla_lngRefX(pla_lngVertice + 1) = pt1.Y
                pla_lngRefX(pla_lngVertice + 0) = pt1.Z
                pla_lngVertice += 3
                For i = 0 To msh.Vertices.Length \ 2 - 1
                    pla_lngRefX(pla_lngVertice + 2) = msh.Vertices(i).X
                    pla_lngRefX(pla_lngVertice + 1) = msh.Vertices(i).Y
                    pla_lngRefX(pla_lngVertice + 0) = msh.Vertices(i).Z
                    pla_lngVertice += 3
                Next
                pla_lngRefX(pla_lngVertice + 2) = pt1.X
                pla_lngRefX(pla_lngVertice + 1) = pt1.Y
                pla_lngRefX(pla_lngVertice + 0) = pt1.Z
                pla_lngVertice += 3
                pla_lngRefX(pla_lngVertice + 2) = pt2.X
                pla_lngRefX(pla_lngVertice + 1) = pt2.Y
                pla_lngRefX(pla_lngVertice + 0) = pt2.Z
                pla_lngVertice += 3
                For i = msh.Vertices.Length \ 2 To msh.Vertices.Length - 1
                    pla_lngRefX(pla_lngVertice + 2) = msh.Vertices(i).X
                    pla_lngRefX(pla_lngVertice + 1) = msh.Vertices(i).Y
                    pla_lngRefX(pla_lngVertice + 0) = msh.Vertices(i).Z
                    pla_lngVertice += 3
                Next
                pla_lngRefX(pla_lngVertice + 2) = pt2.X
                pla_lngRefX(pla_lngVertice + 1) = pt2.Y
                pla_lngRefX(pla_lngVertice + 0) = pt2.Z
                pla_lngVertice += 3
            Else
                pla_sngRadius = CInt(-1 * pla_arrBeams(pla_lngTriangle + 2) / 2)
                sol = Solid.CreateCylinder(pla_sngRadius, pt1, pt2, plfsim_iSlices)
                msh = sol.ConvertToMesh(True)

                ' Same block layout as the exchanged branch, but written in plain X, Y, Z order.
                pla_lngRefX(pla_lngVertice + 0) = pt1.X
                pla_lngRefX(pla_lngVertice + 1) = pt1.Y
                pla_lngRefX(pla_lngVertice + 2) = pt1.Z
                pla_lngVertice += 3
                For i = 0 To msh.Vertices.Length \ 2 - 1
                    pla_lngRefX(pla_lngVertice + 0) = msh.Vertices(i).X
                    pla_lngRefX(pla_lngVertice + 1) = msh.Vertices(i).Y
                    pla_lngRefX(pla_lngVertice + 2) = msh.Vertices(i).Z
                    pla_lngVertice += 3
                Next
                pla_lngRefX(pla_lngVertice + 0) = pt1.X
                pla_lngRefX(pla_lngVertice + 1) = pt1.Y
                pla_lngRefX(pla_lngVertice + 2) = pt1.Z
                pla_lngVertice += 3
                pla_lngRefX(pla_lngVertice + 0) = pt2.X
                pla_lngRefX(pla_lngVertice + 1) = pt2.Y
                pla_lngRefX(pla_lngVertice + 2) = pt2.Z
                pla_lngVertice += 3
                For i = msh.Vertices.Length \ 2 To msh.Vertices.Length - 1
                    pla_lngRefX(pla_lngVertice + 0) = msh.Vertices(i).X
                    pla_lngRefX(pla_lngVertice + 1) = msh.Vertices(i).Y
                    pla_lngRefX(pla_lngVertice + 2) = msh.Vertices(i).Z
                    pla_lngVertice += 3
                Next
                pla_lngRefX(pla_lngVertice + 0) = pt2.X
                pla_lngRefX(pla_lngVertice + 1) = pt2.Y
                pla_lngRefX(pla_lngVertice + 2) = pt2.Z
                pla_lngVertice += 3
            End If

        Next


        ' Second pass: for every result step the cylinders are rebuilt at the displaced endpoints.
        ' pla_lngVertice restarts at 0 so that each written value lines up with the same slot in
        ' pla_lngRefX.
        For iResultCount As Integer = 0 To Me.pla_arrResults.Length - 1
            pla_lngVertice = 0
            For pla_lngTriangle = 0 To pla_arrBeams.Count - 3 Step 4
                pt1.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 0)
                pt1.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 1)
                pt1.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 2)
                pt2.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 0)
                pt2.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 1)
                pt2.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 2)

                If Abs(pt2.Z - pt1.Z) > dblTol And (Abs(pt2.X - pt1.X) < dblTol Or Abs(pt2.Y - pt1.Y) < dblTol) Then
                    '---Rohr steht wie auf dem Kopf, muss gedreht werden--
                    pt1.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 2)
                    pt1.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 1)
                    pt1.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle) + 0)
                    pt2.X = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 2)
                    pt2.Y = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 1)
                    pt2.Z = pla_arrVertices(pla_arrBeams(pla_lngTriangle + 1) + 0)

                    ' Displacements are read from result step iResultCount, whose block starts at
                    ' iResultCount * lngN_arrVertices, at the same coordinate offset as the
                    ' vertex; in this branch they are read exchanged as well, matching the
                    ' exchanged point.
                    pt1.X += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle) + 2)
                    pt1.Y += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle) + 1)
                    pt1.Z += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle) + 0)
                    pt2.X += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle + 1) + 2)
                    pt2.Y += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle + 1) + 1)
                    pt2.Z += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle + 1) + 0)

                    pla_sngRadius = CInt(-1 * pla_arrBeams(pla_lngTriangle + 2) / 2)
                    sol = Solid.CreateCylinder(pla_sngRadius, pt1, pt2, plfsim_iSlices)
                    msh = sol.ConvertToMesh(True)

                    ' Stored is deformed minus rest position, so pla_dblResultVertices holds
                    ' per-point displacements; step iResultCount begins at iResultCount *
                    ' iResultElements.
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt1.X - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt1.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (pt1.Z - pla_lngRefX(pla_lngVertice + 0)) / l
                    pla_lngVertice += 3
                    For i = 0 To msh.Vertices.Length \ 2 - 1
                        pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (msh.Vertices(i).X - pla_lngRefX(pla_lngVertice + 2)) / l
                        pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (msh.Vertices(i).Y - pla_lngRefX(pla_lngVertice + 1)) / l
                        pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (msh.Vertices(i).Z - pla_lngRefX(pla_lngVertice + 0)) / l
                        pla_lngVertice += 3
                    Next
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt1.X - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt1.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (pt1.Z - pla_lngRefX(pla_lngVertice + 0)) / l
                    pla_lngVertice += 3
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt2.X - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt2.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (pt2.Z - pla_lngRefX(pla_lngVertice + 0)) / l
                    pla_lngVertice += 3
                    For i = msh.Vertices.Length \ 2 To msh.Vertices.Length - 1
                        pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (msh.Vertices(i).X - pla_lngRefX(pla_lngVertice + 2)) / l
                        pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (msh.Vertices(i).Y - pla_lngRefX(pla_lngVertice + 1)) / l
                        pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (msh.Vertices(i).Z - pla_lngRefX(pla_lngVertice + 0)) / l
                        pla_lngVertice += 3
                    Next
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt2.X - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt2.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (pt2.Z - pla_lngRefX(pla_lngVertice + 0)) / l
                    pla_lngVertice += 3
                Else
                    ' Plain-axis branch: displacement X, Y and Z are added to the point's X, Y and
                    ' Z directly.
                    pt1.X += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle) + 0)
                    pt1.Y += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle) + 1)
                    pt1.Z += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle) + 2)
                    pt2.X += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle + 1) + 0)
                    pt2.Y += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle + 1) + 1)
                    pt2.Z += l * pla_arrResultData(iResultCount * lngN_arrVertices + pla_arrBeams(pla_lngTriangle + 1) + 2)

                    pla_sngRadius = CInt(-1 * pla_arrBeams(pla_lngTriangle + 2) / 2)
                    sol = Solid.CreateCylinder(pla_sngRadius, pt1, pt2, plfsim_iSlices)
                    msh = sol.ConvertToMesh(True)

                    ' Deltas are written in the same slot order as the rest block from the first
                    ' pass: centre, start ring, centre, pt2, end ring, pt2.
                    pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (pt1.X - pla_lngRefX(pla_lngVertice + 0)) / l
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt1.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt1.Z - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_lngVertice += 3

                    For i = 0 To msh.Vertices.Length \ 2 - 1
                        pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (msh.Vertices(i).X - pla_lngRefX(pla_lngVertice + 0)) / l
                        pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (msh.Vertices(i).Y - pla_lngRefX(pla_lngVertice + 1)) / l
                        pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (msh.Vertices(i).Z - pla_lngRefX(pla_lngVertice + 2)) / l
                        pla_lngVertice += 3
                    Next
                    pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (pt1.X - pla_lngRefX(pla_lngVertice + 0)) / l
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt1.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt1.Z - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_lngVertice += 3
                    pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (pt2.X - pla_lngRefX(pla_lngVertice + 0)) / l
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt2.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt2.Z - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_lngVertice += 3
                    For i = msh.Vertices.Length \ 2 To msh.Vertices.Length - 1
                        pla_dblResultVertices(pla_lngVertice + 0 + iResultCount * iResultElements) = (msh.Vertices(i).X - pla_lngRefX(pla_lngVertice + 0)) / l
                        pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (msh.Vertices(i).Y - pla_lngRefX(pla_lngVertice + 1)) / l
                        pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (msh.Vertices(i).Z - pla_lngRefX(pla_lngVertice + 2)) / l
                        pla_lngVertice += 3
                    Next
                    pla_dblResultVertices(pla_lngVertice + 1 + iResultCount * iResultElements) = (pt2.Y - pla_lngRefX(pla_lngVertice + 1)) / l
                    pla_dblResultVertices(pla_lngVertice + 2 + iResultCount * iResultElements) = (pt2.Z - pla_lngRefX(pla_lngVertice + 2)) / l
                    pla_lngVertice += 3

                End If
            Next
        Next


        ' iGroup here counts new triangles: each slice gives one quad between the two rings, split
        ' into 2 triangles. With 2 beams and 16 slices that is 64 triangles.
        iGroup = (pla_arrBeams.Count \ 4) * (plfsim_iSlices + 0) * 2
        lngN_arrVertices = UBound(pla_arrVertices) + 1
        iTriAnzahl = UBound(pla_arrTriangles) + 1
        ' Each triangle gets its own three vertices (9 coordinates) and three index entries; no
        ' vertices are shared. For 64 triangles this adds 576 coordinates and 192 indices.
        ReDim Preserve pla_arrVertices(UBound(pla_arrVertices) + iGroup * (3 * 3))
        ReDim Preserve pla_arrTriangles(UBound(pla_arrTriangles) + iGroup * 3)

        ' Every result step needs 9 displacement values per new triangle and stress data needs 1
        ' value per new vertex, so both grow by one extra slice per step.
        ReDim Preserve pla_arrResultData(UBound(pla_arrResultData) + iGroup * (3 * 3 * pla_arrResults.Length))
        ReDim Preserve pla_arrStressData(UBound(pla_arrStressData) + iGroup * (3 * 1 * pla_arrResults.Length))


        ' Each old step block must move to a wider stride, and moving them in place from first to
        ' last would overwrite blocks not yet moved, so they are copied into a fresh array first.
        ' Example: old length 300, 576 new coordinates, so step 2 moves from offset 600 to 2 * 876
        ' = 1752.
        Dim pla_Temp(UBound(pla_arrResultData)) As Single
        For i = 0 To pla_arrResults.Length - 1
            ' The gap after each moved block stays zero here and is filled with the beam
            ' displacements in the last loop.
            System.Array.Copy(pla_arrResultData, i * lngN_arrVertices, pla_Temp, i * (lngN_arrVertices + iGroup * (3 * 3)), lngN_arrVertices)
        Next
        System.Array.Copy(pla_Temp, pla_arrResultData, pla_Temp.Length)
        ' Stress data holds one value per vertex (coordinate count divided by 3), so its step
        ' stride grows from lngN_arrVertices \ 3 by 3 per new triangle; the new tail of each step
        ' stays zero.
        Dim pla_dblTemp(UBound(pla_arrStressData)) As Byte
        For i = 0 To pla_arrResults.Length - 1
            System.Array.Copy(pla_arrStressData, i * (lngN_arrVertices \ 3), pla_dblTemp, i * (lngN_arrVertices \ 3 + iGroup * (3 * 1)), (lngN_arrVertices \ 3))
        Next
        System.Array.Copy(pla_dblTemp, pla_arrStressData, pla_dblTemp.Length)
        ' The large temporary arrays are replaced by one-element arrays to release them, and a
        ' collection is forced right away.
        pla_Temp = New Single(0) {}
        pla_dblTemp = New Byte(0) {}
        System.GC.Collect()

        ' iDreieck is the next free slot in pla_arrTriangles and iPointAnzahl the next free
        ' coordinate offset in pla_arrVertices; both start where the existing mesh ends.
        iDreieck = iTriAnzahl
        iPointAnzahl = lngN_arrVertices
        ' iGroup now holds the group id from the fourth entry of the first beam, and that group's
        ' triangle range opens at the first new triangle.
        iGroup = pla_arrBeams(3)
        pla_arrGroups(iGroup).TriangleStart = iDreieck


        For i = 0 To (pla_arrBeams.Count \ 4) - 1
            ' Ranges are kept per run of equal group ids, so beams of one group must be contiguous
            ' in pla_arrBeams to end up in a single range.
            If iGroup <> pla_arrBeams(i * 4 + 3) Then
                ' TriangleEnde is the start index of the group's last triangle, which is why 3 is
                ' subtracted from the next free slot.
                pla_arrGroups(iGroup).TriangleEnde = iDreieck - 3
                iGroup = pla_arrBeams(i * 4 + 3)
                pla_arrGroups(iGroup).TriangleStart = iDreieck
            End If
            ' Walks the plfsim_iSlices points of the start ring, skipping the leading centre point
            ' at +0. With 16 slices the ring stride is 18 * 3 = 54, so for beam 1 ii runs 111,
            ' 114, ... 156 and the partner on the end ring sits 54 further on.
            For ii = (i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 To (i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + ((plfsim_iSlices - 1) * 3) Step 3
                x11 = pla_lngRefX(ii + 0) : y11 = pla_lngRefX(ii + 1) : z11 = pla_lngRefX(ii + 2)
                x21 = pla_lngRefX(ii + 0 + ((plfsim_iSlices + 1 + 1) * 3)) : y21 = pla_lngRefX(ii + 1 + ((plfsim_iSlices + 1 + 1) * 3)) : z21 = pla_lngRefX(ii + 2 + ((plfsim_iSlices + 1 + 1) * 3))
                ' At the last ring point the next vertex wraps to the first ring point of each
                ' ring, closing the cylinder; for beam 1 with 16 slices that is 111 and 165.
                If ii = (i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + ((plfsim_iSlices - 1) * 3) Then
                    '--abschließendes Dreieck
                    x12 = pla_lngRefX((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 0) : y12 = pla_lngRefX((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 1) : z12 = pla_lngRefX((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 2)
                    x22 = pla_lngRefX((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 0 + ((plfsim_iSlices + 1 + 1) * 3)) : y22 = pla_lngRefX((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 1 + ((plfsim_iSlices + 1 + 1) * 3)) : z22 = pla_lngRefX((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 2 + ((plfsim_iSlices + 1 + 1) * 3))
                Else
                    '—normales Dreieck
                    x12 = pla_lngRefX(ii + 3) : y12 = pla_lngRefX(ii + 4) : z12 = pla_lngRefX(ii + 5)
                    x22 = pla_lngRefX(ii + 3 + ((plfsim_iSlices + 1 + 1) * 3)) : y22 = pla_lngRefX(ii + 4 + ((plfsim_iSlices + 1 + 1) * 3)) : z22 = pla_lngRefX(ii + 5 + ((plfsim_iSlices + 1 + 1) * 3))
                End If
                ' First triangle of the quad: current start-ring point, current end-ring point,
                ' next start-ring point.
                pla_arrVertices(iPointAnzahl + 0) = x11 : pla_arrVertices(iPointAnzahl + 1) = y11 : pla_arrVertices(iPointAnzahl + 2) = z11
                pla_arrVertices(iPointAnzahl + 3) = x21 : pla_arrVertices(iPointAnzahl + 4) = y21 : pla_arrVertices(iPointAnzahl + 5) = z21
                pla_arrVertices(iPointAnzahl + 6) = x12 : pla_arrVertices(iPointAnzahl + 7) = y12 : pla_arrVertices(iPointAnzahl + 8) = z12
                ' Index entries are coordinate offsets into pla_arrVertices, not vertex numbers,
                ' matching how pla_arrBeams addresses points.
                pla_arrTriangles(iDreieck + 0) = iPointAnzahl + 0
                pla_arrTriangles(iDreieck + 1) = iPointAnzahl + 3
                pla_arrTriangles(iDreieck + 2) = iPointAnzahl + 6
                iPointAnzahl += 9
                iDreieck = iDreieck + 3
                ' Second triangle: next start-ring point, current end-ring point, next end-ring
                ' point.
                pla_arrVertices(iPointAnzahl + 0) = x12 : pla_arrVertices(iPointAnzahl + 1) = y12 : pla_arrVertices(iPointAnzahl + 2) = z12
                pla_arrVertices(iPointAnzahl + 3) = x21 : pla_arrVertices(iPointAnzahl + 4) = y21 : pla_arrVertices(iPointAnzahl + 5) = z21
                pla_arrVertices(iPointAnzahl + 6) = x22 : pla_arrVertices(iPointAnzahl + 7) = y22 : pla_arrVertices(iPointAnzahl + 8) = z22
                pla_arrTriangles(iDreieck + 0) = iPointAnzahl + 0
                pla_arrTriangles(iDreieck + 1) = iPointAnzahl + 3
                pla_arrTriangles(iDreieck + 2) = iPointAnzahl + 6
                iPointAnzahl += 9
                iDreieck = iDreieck + 3
            Next
        Next

        ' Closes the range of the group of the last beam.
        pla_arrGroups(iGroup).TriangleEnde = iDreieck - 3


        '*** jetzt kommt der Sprung zur Geometrie des naechsten kleinsten Schritts
        For ii = 0 To pla_arrResults.Length - 1

            ' After widening, pla_arrVertices' length equals the step stride in pla_arrResultData,
            ' so this points at the new tail inside step ii, just after the moved old data.
            iVertice = (lngN_arrVertices) + ii * (UBound(pla_arrVertices) + 1)
            For i = 0 To (pla_arrBeams.Count \ 4) - 1
                For ii2 As Integer = (i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 To (i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + ((plfsim_iSlices - 1) * 3) Step 3
                    ' Repeats the triangle walk over the displacement deltas of step ii, producing
                    ' the same vertex order as the position walk so positions and displacements
                    ' stay aligned.
                    x11 = pla_dblResultVertices(ii2 + 0 + ii * iResultElements) : y11 = pla_dblResultVertices(ii2 + 1 + ii * iResultElements) : z11 = pla_dblResultVertices(ii2 + 2 + ii * iResultElements)
                    x21 = pla_dblResultVertices(ii2 + 0 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements) : y21 = pla_dblResultVertices(ii2 + 1 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements) : z21 = pla_dblResultVertices(ii2 + 2 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements)
                    If ii2 = (i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + ((plfsim_iSlices - 1) * 3) Then
                        '--abschließendes Dreieck
                        x12 = pla_dblResultVertices((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 0 + ii * iResultElements) : y12 = pla_dblResultVertices((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 1 + ii * iResultElements) : z12 = pla_dblResultVertices((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 2 + ii * iResultElements)
                        x22 = pla_dblResultVertices((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 0 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements) : y22 = pla_dblResultVertices((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 1 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements) : z22 = pla_dblResultVertices((i * ((plfsim_iSlices + 1 + 1) * 3 * 2)) + 3 + 2 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements)
                    Else
                        '—normales Dreieck
                        x12 = pla_dblResultVertices(ii2 + 3 + ii * iResultElements) : y12 = pla_dblResultVertices(ii2 + 4 + ii * iResultElements) : z12 = pla_dblResultVertices(ii2 + 5 + ii * iResultElements)
                        x22 = pla_dblResultVertices(ii2 + 3 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements) : y22 = pla_dblResultVertices(ii2 + 4 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements) : z22 = pla_dblResultVertices(ii2 + 5 + ((plfsim_iSlices + 1 + 1) * 3) + ii * iResultElements)
                    End If
                    ' Nine values per triangle, in the same order as the nine coordinates written
                    ' to pla_arrVertices for that triangle.
                    pla_arrResultData(iVertice + 0) = x11
                    pla_arrResultData(iVertice + 1) = y11
                    pla_arrResultData(iVertice + 2) = z11
                    pla_arrResultData(iVertice + 3) = x21
                    pla_arrResultData(iVertice + 4) = y21
                    pla_arrResultData(iVertice + 5) = z21
                    pla_arrResultData(iVertice + 6) = x12
                    pla_arrResultData(iVertice + 7) = y12
                    pla_arrResultData(iVertice + 8) = z12
                    iVertice += 9
                    pla_arrResultData(iVertice + 0) = x12
                    pla_arrResultData(iVertice + 1) = y12
                    pla_arrResultData(iVertice + 2) = z12
                    pla_arrResultData(iVertice + 3) = x21
                    pla_arrResultData(iVertice + 4) = y21
                    pla_arrResultData(iVertice + 5) = z21
                    pla_arrResultData(iVertice + 6) = x22
                    pla_arrResultData(iVertice + 7) = y22
                    pla_arrResultData(iVertice + 8) = z22
                    iVertice += 9
                Next
            Next


        Next
    End Sub


End Class
