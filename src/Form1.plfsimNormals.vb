' Builds the per-corner normals in plfsim_VBOnormals for the triangle buffer plfsim_VBOvertices,
' which holds 9 floats per triangle (three corners with x, y and z each).
' plfsim_Calculate_Normals_without_Deformation first builds per-vertex lookup lists of the
' triangles and edges that touch each vertex. It then writes one flat cross-product normal to all
' three corners of each triangle, group by group, and calls plfsim_Averaging_Beam_Normals for beam
' groups right after that group's face normals exist. Vertices that lie on no edge are then
' smoothed across all their buffer copies. Vertices on an edge get one averaged normal per region
' of triangles that the vertex's edges split apart, which keeps hard edges sharp.
Imports devDept.Geometry
Imports devDept.Graphics
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Smooths the flat face normals of one beam group by merging corner normals that share a
    ''' position on the beam surface. It must run after that group's face normals are written,
    ''' because it reads them as input and overwrites them in place.
    ''' </summary>
    Public Sub plfsim_Averaging_Beam_Normals(ByVal k As Integer)

        ' Non-beam groups are left with their flat face normals.
        If pla_arrGroups(k).isBeams = False Then Exit Sub

        Dim ix, iy, iz As Single
        Dim px1, px2, px3, px4, px5, px6, px7, px8, px9, px10, px11, px12, px13, px14, px15, px16, px17, px18 As Integer
        Dim dl As Single
        Dim i, j As Integer
        ' The "/" operator divides as floating point and the result is rounded to the nearest
        ' Integer, so TriangleStart 3 gives 4/3 = 1.33, which becomes triangle 1, and TriangleEnde
        ' 8 gives 9/3 = 3.
        j = (pla_arrGroups(k).TriangleStart + 1) / 3
        Dim n = (pla_arrGroups(k).TriangleEnde + 1) / 3
        ' Each pass handles a window of triangles i to i+11 through the fixed offsets below, while
        ' the step depends on plfsim_iSlices; with plfsim_iSlices = 6 the step is 12 and the
        ' windows follow each other without gaps.
        For i = j To n Step plfsim_iSlices * 2
            ' Corner c of triangle t begins at float 9*t + 3*c, so +0, +3 and +6 select corners 0,
            ' 1 and 2. This first block mixes triangles i, i+1, i+10 and i+11, which joins the end
            ' of the 12-triangle window back to its start.
            px1 = 9 * (i + 0) + 0
            px2 = 9 * (i + 11) + 0
            px3 = 9 * (i + 0) + 3
            px4 = 9 * (i + 1) + 3
            px5 = 9 * (i + 10) + 6
            px6 = 9 * (i + 11) + 6
            ' The six face normals are summed without normalizing them first, so larger triangles
            ' pull the result harder. For example, a corner normal of length 2 counts twice as
            ' much as one of length 1.
            ix = plfsim_VBOnormals(px1 + 0) + plfsim_VBOnormals(px2 + 0) + plfsim_VBOnormals(px3 + 0) + plfsim_VBOnormals(px4 + 0) + plfsim_VBOnormals(px5 + 0) + plfsim_VBOnormals(px6 + 0)
            iy = plfsim_VBOnormals(px1 + 1) + plfsim_VBOnormals(px2 + 1) + plfsim_VBOnormals(px3 + 1) + plfsim_VBOnormals(px4 + 1) + plfsim_VBOnormals(px5 + 1) + plfsim_VBOnormals(px6 + 1)
            iz = plfsim_VBOnormals(px1 + 2) + plfsim_VBOnormals(px2 + 2) + plfsim_VBOnormals(px3 + 2) + plfsim_VBOnormals(px4 + 2) + plfsim_VBOnormals(px5 + 2) + plfsim_VBOnormals(px6 + 2)
            ' Math.Sqrt returns a Double that is narrowed into the Single dl. If the six normals
            ' cancel out, dl is 0 and the Single divisions give NaN or Infinity instead of
            ' throwing an exception.
            dl = Math.Sqrt(ix * ix + iy * iy + iz * iz)
            ix = ix / dl
            iy = iy / dl
            iz = iz / dl
            ' All six corners get the same unit normal, so they shade as one smooth vertex.
            plfsim_VBOnormals(px1 + 0) = ix
            plfsim_VBOnormals(px2 + 0) = ix
            plfsim_VBOnormals(px3 + 0) = ix
            plfsim_VBOnormals(px4 + 0) = ix
            plfsim_VBOnormals(px5 + 0) = ix
            plfsim_VBOnormals(px6 + 0) = ix
            plfsim_VBOnormals(px1 + 1) = iy
            plfsim_VBOnormals(px2 + 1) = iy
            plfsim_VBOnormals(px3 + 1) = iy
            plfsim_VBOnormals(px4 + 1) = iy
            plfsim_VBOnormals(px5 + 1) = iy
            plfsim_VBOnormals(px6 + 1) = iy
            plfsim_VBOnormals(px1 + 2) = iz
            plfsim_VBOnormals(px2 + 2) = iz
            plfsim_VBOnormals(px3 + 2) = iz
            plfsim_VBOnormals(px4 + 2) = iz
            plfsim_VBOnormals(px5 + 2) = iz
            plfsim_VBOnormals(px6 + 2) = iz

            ' The window moves two triangles forward: corners 0 of i+1 and i+2, corners 1 of i+2
            ' and i+3, and corners 2 of i+0 and i+1. The blocks below repeat this pattern with
            ' offsets 2, 4, 6 and 8 added.
            px1 = 9 * (i + 1) + 0
            px2 = 9 * (i + 2) + 0
            px3 = 9 * (i + 2) + 3
            px4 = 9 * (i + 3) + 3
            px5 = 9 * (i + 0) + 6
            px6 = 9 * (i + 1) + 6
            ix = plfsim_VBOnormals(px1 + 0) + plfsim_VBOnormals(px2 + 0) + plfsim_VBOnormals(px3 + 0) + plfsim_VBOnormals(px4 + 0) + plfsim_VBOnormals(px5 + 0) + plfsim_VBOnormals(px6 + 0)
            iy = plfsim_VBOnormals(px1 + 1) + plfsim_VBOnormals(px2 + 1) + plfsim_VBOnormals(px3 + 1) + plfsim_VBOnormals(px4 + 1) + plfsim_VBOnormals(px5 + 1) + plfsim_VBOnormals(px6 + 1)
            iz = plfsim_VBOnormals(px1 + 2) + plfsim_VBOnormals(px2 + 2) + plfsim_VBOnormals(px3 + 2) + plfsim_VBOnormals(px4 + 2) + plfsim_VBOnormals(px5 + 2) + plfsim_VBOnormals(px6 + 2)
            dl = Math.Sqrt(ix * ix + iy * iy + iz * iz)
            ix = ix / dl
            iy = iy / dl
            iz = iz / dl
            plfsim_VBOnormals(px1 + 0) = ix
            plfsim_VBOnormals(px2 + 0) = ix
            plfsim_VBOnormals(px3 + 0) = ix
            plfsim_VBOnormals(px4 + 0) = ix
            plfsim_VBOnormals(px5 + 0) = ix
            plfsim_VBOnormals(px6 + 0) = ix
            plfsim_VBOnormals(px1 + 1) = iy
            plfsim_VBOnormals(px2 + 1) = iy
            plfsim_VBOnormals(px3 + 1) = iy
            plfsim_VBOnormals(px4 + 1) = iy
            plfsim_VBOnormals(px5 + 1) = iy
            plfsim_VBOnormals(px6 + 1) = iy
            plfsim_VBOnormals(px1 + 2) = iz
            plfsim_VBOnormals(px2 + 2) = iz
            plfsim_VBOnormals(px3 + 2) = iz
            plfsim_VBOnormals(px4 + 2) = iz
            plfsim_VBOnormals(px5 + 2) = iz
            plfsim_VBOnormals(px6 + 2) = iz

            ' Third shared position, built from triangles i+2 to i+5 with the same corner pattern
            ' as the block above.
            px1 = 9 * (i + 3) + 0
            px2 = 9 * (i + 4) + 0
            px3 = 9 * (i + 4) + 3
            px4 = 9 * (i + 5) + 3
            px5 = 9 * (i + 2) + 6
            px6 = 9 * (i + 3) + 6
            ix = plfsim_VBOnormals(px1 + 0) + plfsim_VBOnormals(px2 + 0) + plfsim_VBOnormals(px3 + 0) + plfsim_VBOnormals(px4 + 0) + plfsim_VBOnormals(px5 + 0) + plfsim_VBOnormals(px6 + 0)
            iy = plfsim_VBOnormals(px1 + 1) + plfsim_VBOnormals(px2 + 1) + plfsim_VBOnormals(px3 + 1) + plfsim_VBOnormals(px4 + 1) + plfsim_VBOnormals(px5 + 1) + plfsim_VBOnormals(px6 + 1)
            iz = plfsim_VBOnormals(px1 + 2) + plfsim_VBOnormals(px2 + 2) + plfsim_VBOnormals(px3 + 2) + plfsim_VBOnormals(px4 + 2) + plfsim_VBOnormals(px5 + 2) + plfsim_VBOnormals(px6 + 2)
            dl = Math.Sqrt(ix * ix + iy * iy + iz * iz)
            ix = ix / dl
            iy = iy / dl
            iz = iz / dl
            plfsim_VBOnormals(px1 + 0) = ix
            plfsim_VBOnormals(px2 + 0) = ix
            plfsim_VBOnormals(px3 + 0) = ix
            plfsim_VBOnormals(px4 + 0) = ix
            plfsim_VBOnormals(px5 + 0) = ix
            plfsim_VBOnormals(px6 + 0) = ix
            plfsim_VBOnormals(px1 + 1) = iy
            plfsim_VBOnormals(px2 + 1) = iy
            plfsim_VBOnormals(px3 + 1) = iy
            plfsim_VBOnormals(px4 + 1) = iy
            plfsim_VBOnormals(px5 + 1) = iy
            plfsim_VBOnormals(px6 + 1) = iy
            plfsim_VBOnormals(px1 + 2) = iz
            plfsim_VBOnormals(px2 + 2) = iz
            plfsim_VBOnormals(px3 + 2) = iz
            plfsim_VBOnormals(px4 + 2) = iz
            plfsim_VBOnormals(px5 + 2) = iz
            plfsim_VBOnormals(px6 + 2) = iz

            ' Fourth shared position, built from triangles i+4 to i+7.
            px1 = 9 * (i + 5) + 0
            px2 = 9 * (i + 6) + 0
            px3 = 9 * (i + 6) + 3
            px4 = 9 * (i + 7) + 3
            px5 = 9 * (i + 4) + 6
            px6 = 9 * (i + 5) + 6
            ix = plfsim_VBOnormals(px1 + 0) + plfsim_VBOnormals(px2 + 0) + plfsim_VBOnormals(px3 + 0) + plfsim_VBOnormals(px4 + 0) + plfsim_VBOnormals(px5 + 0) + plfsim_VBOnormals(px6 + 0)
            iy = plfsim_VBOnormals(px1 + 1) + plfsim_VBOnormals(px2 + 1) + plfsim_VBOnormals(px3 + 1) + plfsim_VBOnormals(px4 + 1) + plfsim_VBOnormals(px5 + 1) + plfsim_VBOnormals(px6 + 1)
            iz = plfsim_VBOnormals(px1 + 2) + plfsim_VBOnormals(px2 + 2) + plfsim_VBOnormals(px3 + 2) + plfsim_VBOnormals(px4 + 2) + plfsim_VBOnormals(px5 + 2) + plfsim_VBOnormals(px6 + 2)
            dl = Math.Sqrt(ix * ix + iy * iy + iz * iz)
            ix = ix / dl
            iy = iy / dl
            iz = iz / dl
            plfsim_VBOnormals(px1 + 0) = ix
            plfsim_VBOnormals(px2 + 0) = ix
            plfsim_VBOnormals(px3 + 0) = ix
            plfsim_VBOnormals(px4 + 0) = ix
            plfsim_VBOnormals(px5 + 0) = ix
            plfsim_VBOnormals(px6 + 0) = ix
            plfsim_VBOnormals(px1 + 1) = iy
            plfsim_VBOnormals(px2 + 1) = iy
            plfsim_VBOnormals(px3 + 1) = iy
            plfsim_VBOnormals(px4 + 1) = iy
            plfsim_VBOnormals(px5 + 1) = iy
            plfsim_VBOnormals(px6 + 1) = iy
            plfsim_VBOnormals(px1 + 2) = iz
            plfsim_VBOnormals(px2 + 2) = iz
            plfsim_VBOnormals(px3 + 2) = iz
            plfsim_VBOnormals(px4 + 2) = iz
            plfsim_VBOnormals(px5 + 2) = iz
            plfsim_VBOnormals(px6 + 2) = iz

            ' Fifth shared position, built from triangles i+6 to i+9.
            px1 = 9 * (i + 7) + 0
            px2 = 9 * (i + 8) + 0
            px3 = 9 * (i + 8) + 3
            px4 = 9 * (i + 9) + 3
            px5 = 9 * (i + 6) + 6
            px6 = 9 * (i + 7) + 6
            ix = plfsim_VBOnormals(px1 + 0) + plfsim_VBOnormals(px2 + 0) + plfsim_VBOnormals(px3 + 0) + plfsim_VBOnormals(px4 + 0) + plfsim_VBOnormals(px5 + 0) + plfsim_VBOnormals(px6 + 0)
            iy = plfsim_VBOnormals(px1 + 1) + plfsim_VBOnormals(px2 + 1) + plfsim_VBOnormals(px3 + 1) + plfsim_VBOnormals(px4 + 1) + plfsim_VBOnormals(px5 + 1) + plfsim_VBOnormals(px6 + 1)
            iz = plfsim_VBOnormals(px1 + 2) + plfsim_VBOnormals(px2 + 2) + plfsim_VBOnormals(px3 + 2) + plfsim_VBOnormals(px4 + 2) + plfsim_VBOnormals(px5 + 2) + plfsim_VBOnormals(px6 + 2)
            dl = Math.Sqrt(ix * ix + iy * iy + iz * iz)
            ix = ix / dl
            iy = iy / dl
            iz = iz / dl
            plfsim_VBOnormals(px1 + 0) = ix
            plfsim_VBOnormals(px2 + 0) = ix
            plfsim_VBOnormals(px3 + 0) = ix
            plfsim_VBOnormals(px4 + 0) = ix
            plfsim_VBOnormals(px5 + 0) = ix
            plfsim_VBOnormals(px6 + 0) = ix
            plfsim_VBOnormals(px1 + 1) = iy
            plfsim_VBOnormals(px2 + 1) = iy
            plfsim_VBOnormals(px3 + 1) = iy
            plfsim_VBOnormals(px4 + 1) = iy
            plfsim_VBOnormals(px5 + 1) = iy
            plfsim_VBOnormals(px6 + 1) = iy
            plfsim_VBOnormals(px1 + 2) = iz
            plfsim_VBOnormals(px2 + 2) = iz
            plfsim_VBOnormals(px3 + 2) = iz
            plfsim_VBOnormals(px4 + 2) = iz
            plfsim_VBOnormals(px5 + 2) = iz
            plfsim_VBOnormals(px6 + 2) = iz

            ' Last shared position, built from triangles i+8 to i+11. Together with the first
            ' block, which reuses i+10 and i+11, it closes the ring of six positions.
            px1 = 9 * (i + 9) + 0
            px2 = 9 * (i + 10) + 0
            px3 = 9 * (i + 10) + 3
            px4 = 9 * (i + 11) + 3
            px5 = 9 * (i + 8) + 6
            px6 = 9 * (i + 9) + 6
            ix = plfsim_VBOnormals(px1 + 0) + plfsim_VBOnormals(px2 + 0) + plfsim_VBOnormals(px3 + 0) + plfsim_VBOnormals(px4 + 0) + plfsim_VBOnormals(px5 + 0) + plfsim_VBOnormals(px6 + 0)
            iy = plfsim_VBOnormals(px1 + 1) + plfsim_VBOnormals(px2 + 1) + plfsim_VBOnormals(px3 + 1) + plfsim_VBOnormals(px4 + 1) + plfsim_VBOnormals(px5 + 1) + plfsim_VBOnormals(px6 + 1)
            iz = plfsim_VBOnormals(px1 + 2) + plfsim_VBOnormals(px2 + 2) + plfsim_VBOnormals(px3 + 2) + plfsim_VBOnormals(px4 + 2) + plfsim_VBOnormals(px5 + 2) + plfsim_VBOnormals(px6 + 2)
            dl = Math.Sqrt(ix * ix + iy * iy + iz * iz)
            ix = ix / dl
            iy = iy / dl
            iz = iz / dl
            plfsim_VBOnormals(px1 + 0) = ix
            plfsim_VBOnormals(px2 + 0) = ix
            plfsim_VBOnormals(px3 + 0) = ix
            plfsim_VBOnormals(px4 + 0) = ix
            plfsim_VBOnormals(px5 + 0) = ix
            plfsim_VBOnormals(px6 + 0) = ix
            plfsim_VBOnormals(px1 + 1) = iy
            plfsim_VBOnormals(px2 + 1) = iy
            plfsim_VBOnormals(px3 + 1) = iy
            plfsim_VBOnormals(px4 + 1) = iy
            plfsim_VBOnormals(px5 + 1) = iy
            plfsim_VBOnormals(px6 + 1) = iy
            plfsim_VBOnormals(px1 + 2) = iz
            plfsim_VBOnormals(px2 + 2) = iz
            plfsim_VBOnormals(px3 + 2) = iz
            plfsim_VBOnormals(px4 + 2) = iz
            plfsim_VBOnormals(px5 + 2) = iz
            plfsim_VBOnormals(px6 + 2) = iz
        Next i
    End Sub
    ''' <summary>
    ''' Rebuilds every normal from the current triangle positions in plfsim_VBOvertices and then
    ''' smooths them. It reads plfsim_arrVertexMapping, plfsim_arrVertexMappingTriangles and
    ''' plfsim_arrVertexHasEdge, which this method does not fill, so they must already match the
    ''' current mesh.
    ''' </summary>
    Public Sub plfsim_Calculate_Normals_without_Deformation()
        Dim centerTriangles = New List(Of Integer)
        Dim triangleAlreadySelected As Boolean
        Dim neighborTriangles = New List(Of Integer)

        Dim i As Integer
        ' Number of triangles in the vertex buffer. For example, 90 floats give UBound 89, and (89
        ' + 1) / 9 = 10.
        Dim n1 As Integer = (UBound(plfsim_VBOvertices) + 1) / (9 * 1)
        Dim t1, t2, t3 As Integer
        Dim pi1, pi2, pi3, pi As Integer
        Dim ix, iy, iz, ux, uy, uz, vx, vy, vz, r, g, b As Single
        ' lösche die Liste der Dreiecke die an einem Vertex hängen
        ReDim plfsim_arrTrianglesOfVertex(0 To Me.pla_arrVertices.Length \ 3 - 1)
        ' pla_arrVertices stores 3 coordinates per vertex, so there is one fresh list per vertex
        ' index. Refilling the lists on every call keeps out entries left over from an earlier
        ' mesh.
        For i = 0 To plfsim_arrTrianglesOfVertex.Length - 1
            Dim a = New List(Of Integer)
            plfsim_arrTrianglesOfVertex(i) = a
        Next

        For j = 0 To Me.pla_arrGroups.Length - 1
            ' The "\" operator divides as an integer, so TriangleStart 3 and TriangleEnde 8 give
            ' triangles 1 to 2 here.
            For i = pla_arrGroups(j).TriangleStart \ 3 To pla_arrGroups(j).TriangleEnde \ 3
                ' pla_arrTriangles holds coordinate offsets, so dividing by 3 turns each one into
                ' a vertex index. For example, offset 12 becomes vertex 4.
                t1 = Me.pla_arrTriangles(i * 3 + 0) \ 3
                t2 = Me.pla_arrTriangles(i * 3 + 1) \ 3
                t3 = Me.pla_arrTriangles(i * 3 + 2) \ 3
                ' A triangle whose three indices are all 0 is not recorded for any vertex.
                If t1 = 0 And t2 = 0 And t3 = 0 Then Continue For
                ' The Contains checks keep each triangle at most once per vertex list, even if a
                ' triangle is visited again through overlapping group ranges.
                If plfsim_arrTrianglesOfVertex(t1).Contains(i) = False Then plfsim_arrTrianglesOfVertex(t1).Add(i)
                If plfsim_arrTrianglesOfVertex(t2).Contains(i) = False Then plfsim_arrTrianglesOfVertex(t2).Add(i)
                If plfsim_arrTrianglesOfVertex(t3).Contains(i) = False Then plfsim_arrTrianglesOfVertex(t3).Add(i)
            Next
        Next

        ' erstelle die Liste der Dreiecke an der Kante
        ReDim plfsim_arrEdgeMapping(0 To pla_arrVertices.Length \ 3 - 1)
        ' One list per vertex, holding the numbers of the edges that end at that vertex.
        For i = 0 To plfsim_arrEdgeMapping.Length - 1
            Dim a = New List(Of Integer)
            plfsim_arrEdgeMapping(i) = a
        Next

        ' pla_arrEdges holds pairs of coordinate offsets, one pair per edge, and edge number i \ 2
        ' is added to both endpoint vertices. For example, i = 4 is edge 2, with its ends at
        ' pla_arrEdges(4) \ 3 and pla_arrEdges(5) \ 3.
        For i = 0 To Me.pla_arrEdges.Length - 1 Step 2
            If Me.plfsim_arrEdgeMapping(Me.pla_arrEdges(i + 0) \ 3).Contains(i \ 2) = False Then Me.plfsim_arrEdgeMapping(Me.pla_arrEdges(i + 0) \ 3).Add(i \ 2)
            If Me.plfsim_arrEdgeMapping(Me.pla_arrEdges(i + 1) \ 3).Contains(i \ 2) = False Then Me.plfsim_arrEdgeMapping(Me.pla_arrEdges(i + 1) \ 3).Add(i \ 2)
        Next

        Dim shift As Integer
        Dim tn As Integer = Me.pla_arrTriangles.Length \ 3
        For j = 0 To Me.pla_arrGroups.Length - 1
            shift = plfsim_iresult * n1 * 9
            ' This range uses "/" with rounding, while the lookup loop above uses "\".
            ' TriangleEnde 5 gives 6/3 = 2 here but 5 \ 3 = 1 above.
            For i = (pla_arrGroups(j).TriangleStart + 1) / 3 To (pla_arrGroups(j).TriangleEnde + 1) / 3
                ' t1 is the first float of triangle i in both plfsim_VBOvertices and
                ' plfsim_VBOnormals, so one offset addresses both buffers.
                t1 = i * 9
                pi = t1 + shift

                pi2 = t1 + 3
                ' u = corner 1 minus corner 0. pi2 steps through floats t1+3 to t1+5.
                ux = (plfsim_VBOvertices(pi2) - plfsim_VBOvertices(t1 + 0))
                pi2 = pi2 + 1
                uy = (plfsim_VBOvertices(pi2) - plfsim_VBOvertices(t1 + 1))
                pi2 = pi2 + 1
                uz = (plfsim_VBOvertices(pi2) - plfsim_VBOvertices(t1 + 2))

                pi2 = pi2 + 1
                ' v = corner 2 minus corner 0, read from floats t1+6 to t1+8.
                vx = (plfsim_VBOvertices(pi2) - plfsim_VBOvertices(t1 + 0))
                pi2 = pi2 + 1
                vy = (plfsim_VBOvertices(pi2) - plfsim_VBOvertices(t1 + 1))
                pi2 = pi2 + 1
                vz = (plfsim_VBOvertices(pi2) - plfsim_VBOvertices(t1 + 2))

                ' The cross product u × v is left unnormalized, so its length is twice the
                ' triangle's area and the sums further down weight each face by its area. Its
                ' direction follows the corner order, so reversing the order would flip the
                ' normal.
                r = (uy * vz - uz * vy)
                g = (uz * vx - ux * vz)
                b = (ux * vy - uy * vx)

                pi2 = 0
                pi1 = t1
                ' The same face normal goes to all three corners, which gives flat shading until
                ' the averaging passes below change it.
                plfsim_VBOnormals(pi1) = r
                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = g
                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = b

                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = r
                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = g
                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = b

                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = r
                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = g
                pi1 = pi1 + 1
                plfsim_VBOnormals(pi1) = b
            Next i
            ' Beam smoothing runs per group right after that group's face normals are written,
            ' because plfsim_Averaging_Beam_Normals reads those face normals.
            If pla_arrGroups(j).isBeams = True Then plfsim_Averaging_Beam_Normals(j)
        Next j


        Dim indexes() As Integer
        ' teile die Normale an den Übergängen der GameObjecte
        For i = 0 To Me.plfsim_arrVertexMapping.Length - 1
            ' Only vertices on no edge with two or more copies are merged into one smooth normal.
            ' A vertex with a single copy keeps its face normal exactly as written above,
            ' unnormalized.
            If Me.plfsim_arrVertexHasEdge(i) = False AndAlso Me.plfsim_arrVertexMapping(i).Count > 1 Then
                Dim nx = 0.0
                Dim ny = 0.0
                Dim nz = 0.0
                Dim d1 = 0.0
                For j = 0 To Me.plfsim_arrVertexMapping(i).Count - 1
                    ' The sum uses the current values, which for beam groups are already the
                    ' averaged unit normals from plfsim_Averaging_Beam_Normals.
                    nx += Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(j) + 0)
                    ny += Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(j) + 1)
                    nz += Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(j) + 2)
                Next
                ' If the summed normals cancel out, d1 is 0 and the division yields NaN or
                ' Infinity.
                d1 = Math.Sqrt(nx * nx + ny * ny + nz * nz)
                nx = nx / d1
                ny = ny / d1
                nz = nz / d1
                ' Writing the one unit normal to every copy makes all triangles meeting at this
                ' vertex shade smoothly across it.
                For j = 0 To Me.plfsim_arrVertexMapping(i).Count - 1
                    Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(j) + 0) = nx
                    Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(j) + 1) = ny
                    Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(j) + 2) = nz
                Next
            End If
        Next


        'beams
        Dim centerTriangles2 = New List(Of Integer)
        Dim centerTriangles3 = New List(Of Integer)
        Dim arr_Edges As List(Of Integer)

        ' Vertices on an edge are split into regions of triangles that are connected without
        ' crossing one of this vertex's edges, and each region gets its own averaged normal.
        For i = 0 To Me.plfsim_arrVertexMapping.Length - 1
            ' wenn kein Übergang zu anderem GameObjekt 
            If Me.plfsim_arrVertexHasEdge(i) = True AndAlso Me.plfsim_arrVertexMapping(i).Count > 0 Then
                'Die berechneten Kanten des Punktes i ermitteln
                arr_Edges = Me.plfsim_arrEdgeMapping(i)

                ' The assignment two lines down makes centerTriangles2 refer to
                ' plfsim_arrTrianglesOfVertex(i) itself. The removals below therefore empty that
                ' stored list for every vertex handled here.
                centerTriangles2 = New List(Of Integer)
                centerTriangles = New List(Of Integer)
                centerTriangles2 = Me.plfsim_arrTrianglesOfVertex(i)


                ' Each pass takes the first unassigned triangle as a seed, grows one region from
                ' it and removes that region's triangles. The loop ends because every pass removes
                ' at least the seed.
                Do While centerTriangles2.Count > 0
                    ' Dreiecksmittelpunkte wegspeichern
                    centerTriangles.Clear()
                    ' nicht berechneten Punkte wegspeichern
                    neighborTriangles.Clear()
                    'der erste Mittelpunkt der Liste wird ausgewählt
                    centerTriangles.Add(centerTriangles2(0))
                    'der gewählte Mittelpunkt wird aus der Liste entfernt
                    centerTriangles2.RemoveAt(0)
                    ' dies ist wichtig wenn der Prozess mehrfach durchlaufen wird
                    centerTriangles3 = New List(Of Integer)
                    ' zähler für den Abbruch
                    Dim lastCount = -1
                    ' The region keeps growing until a full pass adds no new triangle to
                    ' centerTriangles.
                    Do While centerTriangles.Count <> lastCount

                        lastCount = centerTriangles.Count
                        ' Each corner of a region triangle is collected in neighborTriangles,
                        ' which holds vertex indices. A corner on no edge is always collected, and
                        ' a corner on an edge is collected only if it shares none of vertex i's
                        ' edges.
                        For j = 0 To centerTriangles.Count - 1
                            'die Dreickspunkte werden ermittelt
                            t1 = Me.pla_arrTriangles(3 * centerTriangles(j) + 0) \ 3
                            t2 = Me.pla_arrTriangles(3 * centerTriangles(j) + 1) \ 3
                            t3 = Me.pla_arrTriangles(3 * centerTriangles(j) + 2) \ 3
                            'es wird überprüft ob die Punkte an einer Kante liegen

                            If Me.plfsim_arrVertexHasEdge(t1) = False Then
                                ' nein dann wird die Liste mit den Punkten die berechnet werden sollen ergänzt
                                If neighborTriangles.Contains(t1) = False Then neighborTriangles.Add(t1)
                            Else

                                ' wenn der Punkt an einer kante liegt wird überprüft ob der Dreickspunkt zur gleichen Kante gehört 
                                triangleAlreadySelected = False

                                ' Vertex i is itself a corner of every triangle in the region, so
                                ' when arr_Edges is not empty it matches itself and is never used
                                ' as a link. If arr_Edges is empty, nothing matches, vertex i
                                ' becomes a link and all of its triangles form one region.
                                For k = 0 To arr_Edges.Count - 1
                                    For n = 0 To Me.plfsim_arrEdgeMapping(t1).Count - 1
                                        If arr_Edges(k) = (Me.plfsim_arrEdgeMapping(t1))(n) Then
                                            triangleAlreadySelected = True
                                        End If
                                    Next
                                Next
                                If triangleAlreadySelected = False Then
                                    If neighborTriangles.Contains(t1) = False Then neighborTriangles.Add(t1)
                                End If
                            End If


                            ' Same test as for the first corner, applied to the second corner.
                            If Me.plfsim_arrVertexHasEdge(t2) = False Then
                                ' nein dann wird die Liste mit den Punkten die berechnet werden sollen ergänzt
                                If neighborTriangles.Contains(t2) = False Then neighborTriangles.Add(t2)
                            Else

                                ' wenn der Punkt an einer kante liegt wird überprüft ob der Dreickspunkt zur gleichen Kante gehört 
                                triangleAlreadySelected = False

                                For k = 0 To arr_Edges.Count - 1
                                    For n = 0 To Me.plfsim_arrEdgeMapping(t2).Count - 1
                                        If arr_Edges(k) = (Me.plfsim_arrEdgeMapping(t2))(n) Then
                                            triangleAlreadySelected = True
                                        End If
                                    Next
                                Next
                                If triangleAlreadySelected = False Then
                                    If neighborTriangles.Contains(t2) = False Then neighborTriangles.Add(t2)
                                End If
                            End If


                            ' Same test applied to the third corner.
                            If Me.plfsim_arrVertexHasEdge(t3) = False Then
                                ' nein dann wird die Liste mit den Punkten die berechnet werden sollen ergänzt
                                If neighborTriangles.Contains(t3) = False Then neighborTriangles.Add(t3)
                            Else

                                ' wenn der Punkt an einer kante liegt wird überprüft ob der Dreickspunkt zur gleichen Kante gehört 
                                triangleAlreadySelected = False

                                For k = 0 To arr_Edges.Count - 1
                                    For n = 0 To Me.plfsim_arrEdgeMapping(t3).Count - 1
                                        If arr_Edges(k) = (Me.plfsim_arrEdgeMapping(t3))(n) Then
                                            triangleAlreadySelected = True
                                        End If
                                    Next
                                Next
                                If triangleAlreadySelected = False Then
                                    If neighborTriangles.Contains(t3) = False Then neighborTriangles.Add(t3)
                                End If
                            End If
                        Next

                        ' für alle gefunden Punkte die bisher nicht berechnet wurden
                        For j = 0 To neighborTriangles.Count - 1
                            'durchlaufe die Liste der Dreiecke die an dem Punkt hängen
                            For k = 0 To centerTriangles2.Count - 1

                                ' Every triangle still waiting at vertex i that has a collected
                                ' vertex as a corner joins the region. Removal is put off until
                                ' the growth loop ends, so each index k kept in centerTriangles3
                                ' still points to the same entry.
                                t1 = Me.pla_arrTriangles(3 * centerTriangles2(k) + 0) \ 3
                                t2 = Me.pla_arrTriangles(3 * centerTriangles2(k) + 1) \ 3
                                t3 = Me.pla_arrTriangles(3 * centerTriangles2(k) + 2) \ 3
                                ' wenn die Punkte aneinander liegen
                                If neighborTriangles(j) = t1 Or neighborTriangles(j) = t2 Or neighborTriangles(j) = t3 Then
                                    'dann ergänze die Liste der passenden Dreiecke die an das Maximum liegen
                                    If centerTriangles.Contains(centerTriangles2(k)) = False Then centerTriangles.Add(centerTriangles2(k))
                                    'Weil die Punkte gefunden wurden können sie später wieder gelöscht werden
                                    If centerTriangles3.Contains(k) = False Then centerTriangles3.Add(k)
                                End If
                            Next
                        Next
                    Loop

                    'wenn die Dreiecke gefunden wurden die aneinanderliegen
                    If centerTriangles3.Count > 0 Then
                        ' nach der weitergabe der Punkte an den Normalen müssen diese wieder gelöscht werden
                        centerTriangles3.Sort()
                        ' Indices are removed from highest to lowest so that earlier removals do
                        ' not shift later ones. For example, [1, 3] removes index 3 and then index
                        ' 1, whereas removing 1 first would move the old entry 3 to index 2.
                        centerTriangles3.Reverse()
                        For j = 0 To centerTriangles3.Count - 1
                            centerTriangles2.RemoveAt(centerTriangles3(j))
                        Next
                    End If

                    'wenn die Punkte gefunden wurden die aneinanderliegen
                    If centerTriangles.Count > 0 Then

                        ' The sums are Doubles and are narrowed to Single when written back into
                        ' plfsim_VBOnormals.
                        Dim nx = 0.0
                        Dim ny = 0.0
                        Dim nz = 0.0
                        Dim d1 = 0.0

                        'die Normalen an dem aktuellen Punkt werden aufsummiert
                        For j = 0 To centerTriangles.Count - 1
                            ' plfsim_arrVertexMappingTriangles(i) runs in parallel with
                            ' plfsim_arrVertexMapping(i): entry k names the triangle that owns the
                            ' normal stored at offset plfsim_arrVertexMapping(i)(k).
                            For k = 0 To Me.plfsim_arrVertexMappingTriangles(i).Count - 1
                                If Me.plfsim_arrVertexMappingTriangles(i)(k) = centerTriangles(j) Then
                                    nx += Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(k) + 0)
                                    ny += Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(k) + 1)
                                    nz += Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(k) + 2)
                                End If
                            Next
                        Next
                        'normalen werden normalisiert
                        d1 = Math.Sqrt(nx * nx + ny * ny + nz * nz)
                        ' As above, a zero-length sum would give NaN or Infinity here.
                        nx = nx / d1
                        ny = ny / d1
                        nz = nz / d1
                        ' Normalen werden an die Punkte übergeben
                        For j = 0 To centerTriangles.Count - 1
                            ' Only the copies that belong to this region's triangles are
                            ' overwritten, so triangles across one of vertex i's edges keep their
                            ' own normal, which keeps the crease sharp.
                            For k = 0 To Me.plfsim_arrVertexMappingTriangles(i).Count - 1
                                If Me.plfsim_arrVertexMappingTriangles(i)(k) = centerTriangles(j) Then
                                    Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(k) + 0) = nx
                                    Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(k) + 1) = ny
                                    Me.plfsim_VBOnormals(Me.plfsim_arrVertexMapping(i)(k) + 2) = nz
                                End If
                            Next
                        Next
                    End If
                Loop
            End If
        Next

        ' Runs once, after every write to plfsim_VBOnormals in this method has finished.
        plfsim_vboMesh.Assign_Normals()
    End Sub
End Class
