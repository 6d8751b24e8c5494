' Builds vertex data for the simulation view and routes keyboard input on the viewport. Beam caps
' are appended as triangles behind the non-beam vertices of the result buffer. They reuse
' coordinates already stored in that buffer. The undeformed outline is built group by group from a
' master line buffer: copied, zeroed for hidden groups, or moved rigidly by the self-weight
' transformation, with plfsim_Set_Undeformed_Structure choosing the path from plfsim_isSelfWeight.
' The key handler tests display and action modes in separate If blocks, so one key press can
' trigger several of them, and the early exit in the Space block skips all later blocks.
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports System.Math
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Appends four cap triangles per edge beam after the first
    ''' iplfsim_VBOVerticesCount_WithoutBeams floats of the result buffer. Each beam takes 12
    ''' entries of plfsim_arrEdgeBeams, which are vertex indices into that same buffer. Cap corners
    ''' copy whatever coordinates those vertices hold when this runs, so they must be written first.
    ''' </summary>
    Public Sub plfsim_AddBeamCaps()
        ' With no beams, or no base geometry to append after, nothing is written.
        If Me.plfsim_arrEdgeBeams.Count <= 0 Then Exit Sub
        '
        If Me.iplfsim_VBOVerticesCount_WithoutBeams = 0 Then Exit Sub
        '
        Dim iStep As Integer = Me.plfsim_arrEdgeBeams.Count \ 12 * 4
        ' ic is a float index into the result buffer at three floats per vertex, so it grows by 9
        ' per triangle and 36 per beam.
        Dim ic As Integer = Me.iplfsim_VBOVerticesCount_WithoutBeams
        ' ict is kept at four times the vertex index, so ict \ 4 is the texture entry of the
        ' vertex being written. For example, 900 base floats give vertex 300, ict = 1200 and
        ' texture entry 300. Each triangle adds 12, moving the texture entry by 3 in step with its
        ' 3 vertices. CInt rounds the quotient, which only matters if the base count is not a
        ' multiple of 3.
        Dim ict As Integer = CInt(Me.iplfsim_VBOVerticesCount_WithoutBeams / 3) * 4
        Dim i As Integer
        ' Multiplying by iShow puts every cap vertex of a hidden group at the origin, giving
        ' zero-area triangles while the buffer layout stays the same.
        Dim iShow As Integer = 1
        ' Integer division ignores trailing entries that do not fill a group of 12; fewer than 12
        ' entries means no iterations.
        For i = 0 To Me.plfsim_arrEdgeBeams.Count \ 12 - 1
            ' Visibility comes from the group stored for the beam's first entry only.
            If pla_arrGroups(Me.plfsim_arrEdgeBeams_Groups(i * 12)).bShow Then
                iShow = 1
            Else
                iShow = 0
            End If
            '
            '1. Dreieck
            Me.plfsim_VBOverticesRESULT(ic) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 0)
            ' The corners of this triangle are the vertices of entries 0, 1 and 3. The next
            ' triangles use 3, 5, 7, then 7, 9, 0, and last 0, 3, 7. If the six corners run around
            ' the cap in that order, the first three cut the rim and the last fills the middle.
            Me.plfsim_VBOverticesRESULT(ic + 1) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 2) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 3) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 1) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 4) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 1) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 5) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 1) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 6) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 7) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 8) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 2)
            ' Since (4 * n + 4) \ 4 is n + 1 and (4 * n + 8) \ 4 is n + 2, this copies the texture
            ' values of the entry-0 vertex and its two successors. All four triangles of a beam
            ' read from that same source.
            Me.plfsim_VBOTextureCoords(ict \ 4 + 0) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 0) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 1) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 4) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 2) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 8) \ 4)
            '
            ic = ic + 9
            ' Moves one triangle forward in both buffers: 9 coordinate floats and 3 texture
            ' entries.
            ict = ict + 12
            '2.Dreieck
            Me.plfsim_VBOverticesRESULT(ic) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 0)
            ' Second triangle, from entries 3, 5 and 7.
            Me.plfsim_VBOverticesRESULT(ic + 1) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 2) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 3) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 5) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 4) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 5) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 5) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 5) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 6) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 7) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 8) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 2)
            ' As for the first triangle, texture values are taken from the entry-0 vertex and the
            ' two entries after it.
            Me.plfsim_VBOTextureCoords(ict \ 4 + 0) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 0) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 1) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 4) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 2) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 8) \ 4)
            '
            ic = ic + 9
            ict = ict + 12
            '3.Dreieck
            Me.plfsim_VBOverticesRESULT(ic) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 0)
            ' Third triangle, from entries 7, 9 and back to 0.
            Me.plfsim_VBOverticesRESULT(ic + 1) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 2) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 3) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 9) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 4) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 9) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 5) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 9) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 6) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 7) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 8) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 2)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 0) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 0) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 1) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 4) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 2) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 8) \ 4)
            '
            ic = ic + 9
            ict = ict + 12
            '
            '4.Dreieck
            Me.plfsim_VBOverticesRESULT(ic) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 0)
            ' Fourth triangle, from entries 0, 3 and 7.
            Me.plfsim_VBOverticesRESULT(ic + 1) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 2) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 3) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 4) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 5) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 3) + 2)
            Me.plfsim_VBOverticesRESULT(ic + 6) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 0)
            Me.plfsim_VBOverticesRESULT(ic + 7) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 1)
            Me.plfsim_VBOverticesRESULT(ic + 8) = iShow * Me.plfsim_VBOverticesRESULT(3 * Me.plfsim_arrEdgeBeams(i * 12 + 7) + 2)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 0) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 0) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 1) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 4) \ 4)
            Me.plfsim_VBOTextureCoords(ict \ 4 + 2) = Me.plfsim_VBOTextureCoords((4 * Me.plfsim_arrEdgeBeams(i * 12 + 0) + 8) \ 4)
            '
            ic = ic + 9
            ict = ict + 12
        Next
    End Sub
    ''' <summary>
    ''' Both paths write plfsim_VBOUndeformedLines from plfsim_VBOUndeformedLines_AllParts, so the
    ''' master buffer is never changed here.
    ''' </summary>
    Public Sub plfsim_Set_Undeformed_Structure()
        If Me.plfsim_isSelfWeight = False Then
            Call Me.plfsim_Set_Undeformed_Structure_Standard()
        Else
            Call Me.plfsim_Set_Undeformed_Structure_SelfWeight()
        End If
    End Sub
    ''' <summary>
    ''' Copies each group's segments from the master buffer when the group is shown or hidden-part
    ''' edges are to be drawn, and zeroes them otherwise. EdgeStart and EdgeEnde count line
    ''' endpoints, so \ 2 gives the segment number and * 6 gives the float offset of its two xyz
    ''' endpoints.
    ''' </summary>
    Public Sub plfsim_Set_Undeformed_Structure_Standard()
        '
        '
        Dim i, j, k As Integer
        For i = 0 To UBound(Me.pla_arrGroups, 1)
            If Me.pla_arrGroups(i).bShow Or Me.plfsim_bShowEdgesofHiddenParts Then
                If Me.pla_arrGroups(i).EdgeStart > 0 Or Me.pla_arrGroups(i).EdgeEnde > 0 Then
                    ' For example, EdgeStart 10 and EdgeEnde 18 give j = 30, 36, 42, 48 and 54.
                    ' That is five segments, with the end segment included.
                    For j = (Me.pla_arrGroups(i).EdgeStart \ 2) * 6 To (Me.pla_arrGroups(i).EdgeEnde \ 2) * 6 Step 6
                        Me.plfsim_VBOUndeformedLines(j) = Me.plfsim_VBOUndeformedLines_AllParts(j)
                        Me.plfsim_VBOUndeformedLines(j + 1) = Me.plfsim_VBOUndeformedLines_AllParts(j + 1)
                        Me.plfsim_VBOUndeformedLines(j + 2) = Me.plfsim_VBOUndeformedLines_AllParts(j + 2)
                        Me.plfsim_VBOUndeformedLines(j + 3) = Me.plfsim_VBOUndeformedLines_AllParts(j + 3)
                        Me.plfsim_VBOUndeformedLines(j + 4) = Me.plfsim_VBOUndeformedLines_AllParts(j + 4)
                        Me.plfsim_VBOUndeformedLines(j + 5) = Me.plfsim_VBOUndeformedLines_AllParts(j + 5)
                    Next
                Else
                    ' A group whose bounds are both 0 or below writes zeros into the buffer's
                    ' first segment, not into a range of its own.
                    Me.plfsim_VBOUndeformedLines(0) = 0.0F
                    Me.plfsim_VBOUndeformedLines(1) = 0.0F
                    Me.plfsim_VBOUndeformedLines(2) = 0.0F
                    Me.plfsim_VBOUndeformedLines(3) = 0.0F
                    Me.plfsim_VBOUndeformedLines(4) = 0.0F
                    Me.plfsim_VBOUndeformedLines(5) = 0.0F
                End If
            Else
                ' Hidden groups keep their slots but are set to zero, so the offsets of all later
                ' groups stay valid.
                For k = (Me.pla_arrGroups(i).EdgeStart \ 2) * 6 To (Me.pla_arrGroups(i).EdgeEnde \ 2) * 6 Step 6
                    Me.plfsim_VBOUndeformedLines(k + 0) = 0.0F
                    Me.plfsim_VBOUndeformedLines(k + 1) = 0.0F
                    Me.plfsim_VBOUndeformedLines(k + 2) = 0.0F
                    Me.plfsim_VBOUndeformedLines(k + 3) = 0.0F
                    Me.plfsim_VBOUndeformedLines(k + 4) = 0.0F
                    Me.plfsim_VBOUndeformedLines(k + 5) = 0.0F
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Groups flagged in plfsim_SelfWeightMoveParts, which is indexed by group number, are moved
    ''' rigidly; other shown groups are copied and hidden ones zeroed. The list needs an entry for
    ''' every group index reached. When it is empty, the line buffer keeps its previous contents.
    ''' </summary>
    Public Sub plfsim_Set_Undeformed_Structure_SelfWeight()
        '
        '
        If Me.plfsim_SelfWeightMoveParts.Count < 1 Then Exit Sub
        '
        Dim i, j, k, l, m As Integer
        Dim dX, dY, dZ, X0, Y0, Z0, X1, Y1, Z1, DA As Single
        For i = 0 To UBound(Me.pla_arrGroups, 1)
            If Me.pla_arrGroups(i).bShow Or Me.plfsim_bShowEdgesofHiddenParts Then
                ' Only flagged groups are transformed; the unflagged branch below copies
                ' coordinates unchanged.
                If Me.plfsim_SelfWeightMoveParts(i) Then
                    dX = Me.plfsim_SelfWeight_dX
                    dY = Me.plfsim_SelfWeight_dY
                    dZ = Me.plfsim_SelfWeight_dZ
                    X0 = Me.plfsim_SelfWeight_X0
                    Y0 = Me.plfsim_SelfWeight_Y0
                    Z0 = Me.plfsim_SelfWeight_Z0
                    X1 = Me.plfsim_SelfWeight_X1
                    Y1 = Me.plfsim_SelfWeight_Y1
                    Z1 = Me.plfsim_SelfWeight_Z1
                    DA = Me.plfsim_SelfWeight_DA
                    'Die Transformationsmatrix für die Einzelteile
                    If DA = 0 Then
                        If Me.pla_arrGroups(i).EdgeStart > 0 Or Me.pla_arrGroups(i).EdgeEnde > 0 Then
                            For j = (Me.pla_arrGroups(i).EdgeStart \ 2) * 6 To (Me.pla_arrGroups(i).EdgeEnde \ 2) * 6 Step 6
                                Me.plfsim_VBOUndeformedLines(j) = Me.plfsim_VBOUndeformedLines_AllParts(j) + Me.plfsim_SelfWeight_dX
                                Me.plfsim_VBOUndeformedLines(j + 1) = Me.plfsim_VBOUndeformedLines_AllParts(j + 1) + Me.plfsim_SelfWeight_dY
                                Me.plfsim_VBOUndeformedLines(j + 2) = Me.plfsim_VBOUndeformedLines_AllParts(j + 2) + Me.plfsim_SelfWeight_dZ
                                Me.plfsim_VBOUndeformedLines(j + 3) = Me.plfsim_VBOUndeformedLines_AllParts(j + 3) + Me.plfsim_SelfWeight_dX
                                Me.plfsim_VBOUndeformedLines(j + 4) = Me.plfsim_VBOUndeformedLines_AllParts(j + 4) + Me.plfsim_SelfWeight_dY
                                Me.plfsim_VBOUndeformedLines(j + 5) = Me.plfsim_VBOUndeformedLines_AllParts(j + 5) + Me.plfsim_SelfWeight_dZ
                            Next
                        Else
                            ' As in the standard path, a group without an edge range zeroes the
                            ' first segment of the buffer.
                            Me.plfsim_VBOUndeformedLines(0) = 0.0F
                            Me.plfsim_VBOUndeformedLines(1) = 0.0F
                            Me.plfsim_VBOUndeformedLines(2) = 0.0F
                            Me.plfsim_VBOUndeformedLines(3) = 0.0F
                            Me.plfsim_VBOUndeformedLines(4) = 0.0F
                            Me.plfsim_VBOUndeformedLines(5) = 0.0F
                        End If
                        'Ende Translation um dX,dY,dZ
                    End If
                    'Die Transformationsmatrix für die Unterkonstruktion
                    If DA <> 0 Then
                        If Me.pla_arrGroups(i).EdgeStart > 0 Or Me.pla_arrGroups(i).EdgeEnde > 0 Then
                            ' DA is in degrees, and DA / 360 * 2 * PI converts it to radians; 90
                            ' gives PI / 2. The axis points from (X0, Y0, Z0) toward (X1, Y1, Z1)
                            ' and passes through the first point.
                            Dim translationA As Translation = New Translation(dX, dY, dZ)
                            Dim rotationH As Rotation = New Rotation(DA / 360 * 2 * PI, New Vector3D(X1 - X0, Y1 - Y0, Z1 - Z0), New Point3D(X0, Y0, Z0))
                            ' Both motions are joined into one matrix so each endpoint is
                            ' transformed once. The operand order decides whether the rotation
                            ' acts before or after the shift.
                            Dim MatrixD As Transformation = translationA * rotationH
                            ' Punkt is reused for every endpoint and is refilled from the master
                            ' buffer each time. TransformBy changes it in place, so reading it
                            ' without refilling would apply the transformation twice.
                            Dim Punkt As Point3D = New Point3D(0, 0, 0)
                            For j = (Me.pla_arrGroups(i).EdgeStart \ 2) * 6 To (Me.pla_arrGroups(i).EdgeEnde \ 2) * 6 Step 6
                                Punkt.X = Me.plfsim_VBOUndeformedLines_AllParts(j + 0)
                                Punkt.Y = Me.plfsim_VBOUndeformedLines_AllParts(j + 1)
                                Punkt.Z = Me.plfsim_VBOUndeformedLines_AllParts(j + 2)
                                Punkt.TransformBy(MatrixD)
                                Me.plfsim_VBOUndeformedLines(j + 0) = Punkt.X
                                Me.plfsim_VBOUndeformedLines(j + 1) = Punkt.Y
                                Me.plfsim_VBOUndeformedLines(j + 2) = Punkt.Z
                                Punkt.X = Me.plfsim_VBOUndeformedLines_AllParts(j + 3)
                                Punkt.Y = Me.plfsim_VBOUndeformedLines_AllParts(j + 4)
                                Punkt.Z = Me.plfsim_VBOUndeformedLines_AllParts(j + 5)
                                Punkt.TransformBy(MatrixD)
                                Me.plfsim_VBOUndeformedLines(j + 3) = Punkt.X
                                Me.plfsim_VBOUndeformedLines(j + 4) = Punkt.Y
                                Me.plfsim_VBOUndeformedLines(j + 5) = Punkt.Z
                            Next
                        Else
                            Me.plfsim_VBOUndeformedLines(0) = 0.0F
                            Me.plfsim_VBOUndeformedLines(1) = 0.0F
                            Me.plfsim_VBOUndeformedLines(2) = 0.0F
                            Me.plfsim_VBOUndeformedLines(3) = 0.0F
                            Me.plfsim_VBOUndeformedLines(4) = 0.0F
                            Me.plfsim_VBOUndeformedLines(5) = 0.0F
                        End If
                    End If
                Else
                    ' Shown but unflagged groups keep their undeformed coordinates.
                    For k = (Me.pla_arrGroups(i).EdgeStart \ 2) * 6 To (Me.pla_arrGroups(i).EdgeEnde \ 2) * 6 Step 6
                        Me.plfsim_VBOUndeformedLines(k) = Me.plfsim_VBOUndeformedLines_AllParts(k)
                        Me.plfsim_VBOUndeformedLines(k + 1) = Me.plfsim_VBOUndeformedLines_AllParts(k + 1)
                        Me.plfsim_VBOUndeformedLines(k + 2) = Me.plfsim_VBOUndeformedLines_AllParts(k + 2)
                        Me.plfsim_VBOUndeformedLines(k + 3) = Me.plfsim_VBOUndeformedLines_AllParts(k + 3)
                        Me.plfsim_VBOUndeformedLines(k + 4) = Me.plfsim_VBOUndeformedLines_AllParts(k + 4)
                        Me.plfsim_VBOUndeformedLines(k + 5) = Me.plfsim_VBOUndeformedLines_AllParts(k + 5)
                    Next
                End If
            Else
                ' Hidden groups are zeroed over their whole range, the same as in the standard
                ' path.
                For m = (Me.pla_arrGroups(i).EdgeStart \ 2) * 6 To (Me.pla_arrGroups(i).EdgeEnde \ 2) * 6 Step 6
                    Me.plfsim_VBOUndeformedLines(m + 0) = 0.0F
                    Me.plfsim_VBOUndeformedLines(m + 1) = 0.0F
                    Me.plfsim_VBOUndeformedLines(m + 2) = 0.0F
                    Me.plfsim_VBOUndeformedLines(m + 3) = 0.0F
                    Me.plfsim_VBOUndeformedLines(m + 4) = 0.0F
                    Me.plfsim_VBOUndeformedLines(m + 5) = 0.0F
                Next
            End If
        Next
        '
    End Sub
    ''' <summary>
    ''' With no display mode the viewport view is set directly from the literal cast to viewType;
    ''' otherwise Set_Standard_View chooses it.
    ''' </summary>
    Public Sub plfall_StandardView()
        If Me.plfall_iDisplayMode = eDisplaymode.None Then
            Me.VP.SetView(CType(8, viewType), True, False)
        Else
            Call Me.Set_Standard_View(True)
        End If
    End Sub
    ''' <summary>
    ''' Every block below is a separate If, so a key can match several blocks. The Exit Sub in the
    ''' Space block ends the handler before the remaining blocks run.
    ''' </summary>
    Private Sub VP_KeyDown(sender As Object, e As KeyEventArgs) Handles VP.KeyDown
        ' Delete hands the current selection to the handler for the active plfsim action mode.
        ' ActionMode holds a single value, so at most one of these three calls runs.
        If Me.plfall_iDisplayMode = eDisplaymode.plfsim And Me.plfsim_ActionMode = eActionMode.DeleteLines And e.KeyValue = Keys.Delete Then
            Call Me.plfsim_DeleteLines_ProcessSelection()
        End If
        If Me.plfall_iDisplayMode = eDisplaymode.plfsim And Me.plfsim_ActionMode = eActionMode.DeleteElements And e.KeyValue = Keys.Delete Then
            Call Me.plfsim_DeleteElements_ProcessSelection()
        End If
        If Me.plfall_iDisplayMode = eDisplaymode.plfsim And Me.plfsim_ActionMode = eActionMode.SwitchElementNormals And e.KeyValue = Keys.Delete Then
            Call Me.plfsim_SwitchElements_ProcessSelection()
        End If
        ' In add-lines mode Delete works as an undo step.
        If Me.plfall_iDisplayMode = eDisplaymode.plfsim And Me.plfsim_ActionMode = eActionMode.Addlines Then
            If e.KeyValue = Keys.Delete Then
                Me.VP.Entities.ClearSelection()
                If Me.plfsim_arrManuelleLinien.Count >= 1 Then
                    ' A nonzero pla_iLine1 means a first point is picked but the line is not
                    ' finished; Delete only cancels that pick.
                    If Me.pla_iLine1 <> 0 Then
                        Me.pla_iLine1 = 0
                        Me.pla_iLine2 = 0
                        Me.plfall_SelectedVertexID = -1
                    Else
                        ' Otherwise the newest manual line is dropped. The last viewport entity is
                        ' removed with it, but only while Entities.Count is at least
                        ' plfsim_iAddLines_StartEntity.
                        Me.plfsim_arrManuelleLinien.RemoveAt(Me.plfsim_arrManuelleLinien.Count - 1)
                        If Me.VP.Entities.Count >= Me.plfsim_iAddLines_StartEntity Then
                            Me.VP.Entities.RemoveAt(Me.VP.Entities.Count - 1)
                            Me.VP.Entities.Regen()
                            Me.VP.Invalidate()

                        End If
                    End If
                End If
            End If
            ' This second Delete test runs on the same key press after the undo step. In add-lines
            ' mode each Delete therefore also clears the selection, both line picks and the status
            ' text.
            If e.KeyValue = Keys.Delete Then
                Me.VP.Entities.ClearSelection()
                Me.pla_iLine1 = 0
                Me.pla_iLine2 = 0
                Me.StatusText = ""
            End If
        End If
        If e.KeyCode = Keys.Space Then
            If Me.plfall_iDisplayMode = eDisplaymode.plfmod OrElse Me.plfall_iDisplayMode = eDisplaymode.plfsim OrElse Me.plfall_iDisplayMode = eDisplaymode.plfsrf OrElse Me.plfall_iDisplayMode = eDisplaymode.plftda OrElse Me.plfall_iDisplayMode = eDisplaymode.plftmp Then
                ' Leaving here skips the pla, measure, plfsrf and plftda blocks whenever any
                ' action mode is active.
                If Me.plfsim_ActionMode <> eActionMode.None Then Exit Sub
                ' While an animation runs, Space toggles plfall_SpacePressed. This test comes
                ' before the start-playback test, so a press that starts playback is not toggled
                ' in the same call.
                If e.KeyCode = Keys.Space And Me.plfall_AnimationRunning = True Then
                    If Me.plfall_SpacePressed = True Then
                        Me.plfall_SpacePressed = False
                    Else
                        Me.plfall_SpacePressed = True
                    End If
                End If
                If e.KeyCode = Keys.Space And Me.plfall_AnimationRunning = False Then
                    ' Pressing toolbar button 5 in code keeps its state in step with the playback
                    ' that starts next.
                    Me.VP.ToolBar.Buttons(5).Pushed = True
                    Call Me.ButtonPressed_PlayPause(True)
                End If
            End If
        End If
        If Me.plfall_iDisplayMode = eDisplaymode.pla Then
            If e.KeyCode = Keys.Delete Then
                If Me.pla_iLine1 <> 0 Then
                    Me.pla_iLine1 = 0
                    Me.pla_iLine2 = 0
                Else
                    ' An entity is removed only while the viewport holds more entities than
                    ' pla_arrGroups has elements. pla_arrManuelleLinien shrinks by one with it,
                    ' but only while its upper bound is above 0, so the array never drops below
                    ' one element.
                    If Me.VP.Entities.Count - 1 > UBound(Me.pla_arrGroups, 1) Then
                        Me.VP.Entities.RemoveAt(Me.VP.Entities.Count - 1)
                        Me.VP.Entities.Regen()
                        Me.VP.Invalidate()
                        '
                        If UBound(Me.pla_arrManuelleLinien, 1) > 0 Then ReDim Preserve Me.pla_arrManuelleLinien(UBound(Me.pla_arrManuelleLinien, 1) - 1)
                    End If
                End If
            End If
        End If
        '
        If Me.plfsim_ActionMode = eActionMode.MeasureDistance Then
            ' Escape in measure mode calls plfsim_MeasureDistance and clears the status text,
            ' whatever the display mode is.
            If e.KeyValue = Keys.Escape Then
                Call plfsim_MeasureDistance()
                Me.StatusText = ""
            End If
        End If
        '
        If Me.plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' Escape sets both fixed joint picks back to -1 and redraws the joints; it does
            ' nothing while an animation is playing.
            If Me.plfall_AnimationRunning = False And e.KeyValue = Keys.Escape Then
                Me.plfsrf_ifixed1 = -1
                Me.plfsrf_ifixed2 = -1
                Me.StatusText = ""
                Call Me.plfsrf_Zeichnen_Joints()
            End If
            If Me.plfsrf_isAnimation = True And Me.plfsrf_bAnimationControl = True And Me.plfall_AnimationRunning = False Then
                If e.KeyValue = Keys.Add Then
                    ' The frame only advances when plfsrf_bFramehochzaehlen is already true. The
                    ' flag is set after drawing, so a press while it is false redraws the current
                    ' frame and the next press advances. The result is clamped to the last index
                    ' of plfsrf_Frames.
                    If Me.plfsrf_bFramehochzaehlen = True Then Me.plfsrf_iFrameNumber = Me.plfsrf_iFrameNumber + 1
                    If Me.plfsrf_iFrameNumber > Me.plfsrf_Frames.Length - 1 Then Me.plfsrf_iFrameNumber = Me.plfsrf_Frames.Length - 1
                    Call Me.plfsrf_Animation_ZeichneFrame(False, True)
                    Me.plfsrf_bFramehochzaehlen = True
                    ' The picture on the surface form is refreshed only when that form is visible.
                    If My.Forms.Form_plfsrf.Visible = True Then My.Forms.Form_plfsrf.PictureBox1.Invalidate()
                End If
            End If
        End If

        If Me.plfall_iDisplayMode = eDisplaymode.plftda Then
            If Me.plfall_AnimationRunning = False Then
                If e.KeyValue = Keys.Add Then
                    ' Steps forward by plftda_iSpeed frames at a time. For example, frame 95 with
                    ' speed 10 and 100 time steps gives 105, clamped to 99.
                    Me.plftda_iFrameNumber = Me.plftda_iFrameNumber + Me.plftda_iSpeed
                    If Me.plftda_iFrameNumber > Me.plftda_Result.iAnzahl_Zeitschritte - 1 Then Me.plftda_iFrameNumber = Me.plftda_Result.iAnzahl_Zeitschritte - 1
                    Call Me.plfmod_ShowResults_perFrame()
                End If
            End If
            If Me.plfall_AnimationRunning = False Then
                If e.KeyValue = Keys.Subtract Then
                    ' Steps back by the same amount, clamped at frame 0.
                    Me.plftda_iFrameNumber = Me.plftda_iFrameNumber - Me.plftda_iSpeed
                    If Me.plftda_iFrameNumber < 0 Then Me.plftda_iFrameNumber = 0
                    Call Me.plfmod_ShowResults_perFrame()
                End If
            End If
        End If

    End Sub

End Class
