' Fills the shared array plfsim_VBOverticesRESULT with deformed vertex positions. Each value is
' built from the undeformed array plfsim_VBOvertices plus displacements from the flat store
' plfsim_VBOAllResults, where every result set is one block of nine floats per triangle, in the
' same order as the vertices. plfsim_CreateVBOResults scales a single result set by a cosine of
' the animation frame number. plfsim_CreateVBOResults_SelfWeight blends two result sets and can
' also move flagged groups as a whole. Both methods write only the triangle ranges listed in
' pla_arrGroups, then call a colouring routine and plfsim_AddBeamCaps after all positions are
' written.
Imports System.Math
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Environment
Imports devDept.Geometry
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Control



Imports System.DateTime
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.VBMath

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "definitions_2"

#End Region

#Region "imports_simulation_solid"
#End Region


#Region "definitions"

#End Region

    ''' <summary>
    ''' Builds one animation frame iFN from the result set chosen by plfsim_iresult, scaling that
    ''' set's displacements by a factor that varies with the frame number.
    ''' </summary>
    Public Sub plfsim_CreateVBOResults(ByVal iFN As Integer)
        ' A result index past the last entry of pla_arrResults leaves the previous frame's
        ' vertices and colours untouched, because the method returns before anything is written.
        If plfsim_iresult > pla_arrResults.Length - 1 Then
            Exit Sub
        End If

        Dim iResultOffset, iTriangleCount, iPos, iResPos As Integer
        ' The angle steps through one full period over plfall_iFrameNumberMAX + 1 frames, so frame
        ' MAX is one step short of frame 0 and a looping animation does not repeat a frame. With
        ' MAX = 19 and amplification A, frame 0 gives A, frame 5 gives 0 and frame 10 gives -A, so
        ' the shape swings to both sides of the rest position.
        Dim sngFactor As Single = CSng(plfsim_sngAmplification * Cos(iFN * 2 * PI / (plfall_iFrameNumberMAX + 1)))
        If pla_arrResults(plfsim_iresult).isStatic Then
            ' A static result is instead shifted into the range 0 to A, so it never deflects the
            ' wrong way. With MAX = 19, frame 0 gives A, frame 5 gives 0.5·A and frame 10 gives 0.
            sngFactor = CSng(plfsim_sngAmplification * 0.5 * (1 + Cos(iFN * 2 * PI / (plfall_iFrameNumberMAX + 1))))
        End If

        ' Nine floats make one triangle (three vertices with x, y and z each), so integer division
        ' by 9 gives the triangle count. Only the vertex count stored in
        ' iplfsim_VBOVerticesCount_WithoutBeams takes part.
        iTriangleCount = iplfsim_VBOVerticesCount_WithoutBeams \ 9
        ' Result sets are stored back to back, each as long as the vertex block. With 100
        ' triangles, result 2 starts at float 2·100·9 = 1800.
        iResultOffset = plfsim_iresult * iTriangleCount * 9

        For iGroup As Integer = 0 To UBound(pla_arrGroups)
            ' The group bounds are shifted by one, divided by three and rounded to the nearest
            ' whole number by CInt. For example, bounds 2 and 8 give triangles 1 to 3 inclusive.
            For iTriangle As Integer = CInt((pla_arrGroups(iGroup).TriangleStart + 1) / 3) To CInt((pla_arrGroups(iGroup).TriangleEnde + 1) / 3)
                iPos = iTriangle * 9
                iResPos = iPos + iResultOffset
                ' The nine unrolled lines handle x, y and z of the three vertices in turn. Each
                ' writes the rest coordinate plus factor times the matching displacement, and iPos
                ' and iResPos advance together so both arrays stay aligned.
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
                iPos += 1
                iResPos += 1
                plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngFactor * plfsim_VBOAllResults(iResPos)
            Next
        Next

        ' Both calls come after the vertex loop so they run on the completed frame.
        plfsim_SetDeformColors()
        plfsim_AddBeamCaps()
    End Sub

    ''' <summary>
    ''' Blends two result sets, plfsim_iresult and plfsim_iresult2, with weight sngInterpol. Groups
    ''' flagged in plfsim_SelfWeightMoveParts can also be translated and rotated as a whole before
    ''' the blended displacement is added.
    ''' </summary>
    Public Sub plfsim_CreateVBOResults_SelfWeight(ByVal sngInterpol As Single)
        Dim sngDA, sngDX, sngDY, sngDZ As Single
        Dim iResultOffset1, iResultOffset2, iTriangleCount, iPos, iResPos1, iResPos2 As Integer
        ' The amplification is applied to the blended displacement as is, with no frame-based
        ' oscillation.
        Dim sngAmp As Single = plfsim_sngAmplification

        iTriangleCount = iplfsim_VBOVerticesCount_WithoutBeams \ 9
        ' Both offsets use the block layout of plfsim_VBOAllResults, one result set per
        ' vertex-sized block. No bounds check on either index is made here.
        iResultOffset1 = plfsim_iresult * iTriangleCount * 9
        iResultOffset2 = plfsim_iresult2 * iTriangleCount * 9

        Dim sngX0, sngX1, sngY0, sngY1, sngZ0, sngZ1 As Single
        Dim ptVertex As Point3D
        Dim oRotation As Rotation
        Dim oTranslation As Translation
        Dim oTransformation As Transformation

        For iGroup As Integer = 0 To UBound(pla_arrGroups)
            ' Every flagged group receives the same shared offset, rotation axis and angle.
            ' Unflagged groups get all zeros, so they fall into the pure-interpolation branch
            ' below.
            If plfsim_SelfWeightMoveParts(iGroup) Then
                sngDX = plfsim_SelfWeight_dX
                sngDY = plfsim_SelfWeight_dY
                sngDZ = plfsim_SelfWeight_dZ
                sngX0 = plfsim_SelfWeight_X0
                sngY0 = plfsim_SelfWeight_Y0
                sngZ0 = plfsim_SelfWeight_Z0
                sngX1 = plfsim_SelfWeight_X1
                sngY1 = plfsim_SelfWeight_Y1
                sngZ1 = plfsim_SelfWeight_Z1
                sngDA = plfsim_SelfWeight_DA
            Else
                sngDX = 0
                sngDY = 0
                sngDZ = 0
                sngX0 = 0
                sngY0 = 0
                sngZ0 = 0
                sngX1 = 0
                sngY1 = 0
                sngZ1 = 0
                sngDA = 0
            End If

            ' The three branches are mutually exclusive and together cover every case: no motion
            ' at all, translation only with zero angle, or any nonzero angle.
            If sngDX = 0 And sngDY = 0 And sngDZ = 0 And sngDA = 0 Then
                For iTriangle As Integer = CInt((pla_arrGroups(iGroup).TriangleStart + 1) / 3) To CInt((pla_arrGroups(iGroup).TriangleEnde + 1) / 3)
                    iPos = iTriangle * 9
                    iResPos1 = iPos + iResultOffset1
                    iResPos2 = iPos + iResultOffset2
                    ' The blend is r1 + t·(r2 − r1). With t = 0 it gives r1 and with t = 1 it
                    ' gives r2. With t = 0.25, r1 = 4 and r2 = 8 it gives 5, which is then scaled
                    ' by the amplification.
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                Next
            End If

            ' With no rotation, the rigid move is a plain offset added on top of the blended
            ' displacement. This avoids building transformation objects.
            If (sngDX <> 0 Or sngDY <> 0 Or sngDZ <> 0) And sngDA = 0 Then
                For iTriangle As Integer = CInt((pla_arrGroups(iGroup).TriangleStart + 1) / 3) To CInt((pla_arrGroups(iGroup).TriangleEnde + 1) / 3)
                    iPos = iTriangle * 9
                    iResPos1 = iPos + iResultOffset1
                    iResPos2 = iPos + iResultOffset2
                    ' The offsets cycle dX, dY, dZ across the nine floats because each vertex
                    ' stores x, y and z in that order.
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDX
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDY
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDZ
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDX
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDY
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDZ
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDX
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDY
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    plfsim_VBOverticesRESULT(iPos) = plfsim_VBOvertices(iPos) + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1)) + sngDZ
                Next
            End If

            ' A nonzero angle uses the full rigid transform. Any translation held in dX, dY and dZ
            ' is folded into the same transformation.
            If sngDA <> 0 Then
                oTranslation = New Translation(sngDX, sngDY, sngDZ)
                ' The angle is read in degrees and converted to radians; 90 becomes π/2. The axis
                ' runs from (X0, Y0, Z0) toward (X1, Y1, Z1) and passes through the first point.
                oRotation = New Rotation(sngDA / 360 * 2 * PI, New Vector3D(sngX1 - sngX0, sngY1 - sngY0, sngZ1 - sngZ0), New Point3D(sngX0, sngY0, sngZ0))
                ' The translation and the rotation are combined once per group into a single
                ' transformation, which every vertex of that group reuses.
                oTransformation = oTranslation * oRotation
                ' One Point3D is created per group and overwritten for each vertex, so the loop
                ' allocates no new points.
                ptVertex = New Point3D(0, 0, 0)
                For iTriangle As Integer = CInt((pla_arrGroups(iGroup).TriangleStart + 1) / 3) To CInt((pla_arrGroups(iGroup).TriangleEnde + 1) / 3)
                    iPos = iTriangle * 9
                    iResPos1 = iPos + iResultOffset1
                    iResPos2 = iPos + iResultOffset2
                    ptVertex.X = plfsim_VBOvertices(iPos + 0)
                    ptVertex.Y = plfsim_VBOvertices(iPos + 1)
                    ptVertex.Z = plfsim_VBOvertices(iPos + 2)
                    ' Only the rest position is transformed. The blended displacement is added
                    ' afterwards in global x, y and z without being rotated.
                    ptVertex.TransformBy(oTransformation)
                    ptVertex.X = ptVertex.X + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    ' The transformed coordinates are double precision and are narrowed to Single
                    ' to fit the vertex array.
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.X)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ptVertex.Y = ptVertex.Y + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.Y)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ptVertex.Z = ptVertex.Z + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.Z)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ' iPos has already moved past the first vertex's three floats, so offsets 0 to
                    ' 2 now read the second vertex. The same holds for the third vertex further
                    ' down.
                    ptVertex.X = plfsim_VBOvertices(iPos + 0)
                    ptVertex.Y = plfsim_VBOvertices(iPos + 1)
                    ptVertex.Z = plfsim_VBOvertices(iPos + 2)
                    ptVertex.TransformBy(oTransformation)
                    ptVertex.X = ptVertex.X + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.X)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ptVertex.Y = ptVertex.Y + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.Y)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ptVertex.Z = ptVertex.Z + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.Z)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ptVertex.X = plfsim_VBOvertices(iPos + 0)
                    ptVertex.Y = plfsim_VBOvertices(iPos + 1)
                    ptVertex.Z = plfsim_VBOvertices(iPos + 2)
                    ptVertex.TransformBy(oTransformation)
                    ptVertex.X = ptVertex.X + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.X)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ptVertex.Y = ptVertex.Y + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.Y)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                    ptVertex.Z = ptVertex.Z + sngAmp * (sngInterpol * (plfsim_VBOAllResults(iResPos2) - plfsim_VBOAllResults(iResPos1)) + plfsim_VBOAllResults(iResPos1))
                    plfsim_VBOverticesRESULT(iPos) = CSng(ptVertex.Z)
                    iPos += 1
                    iResPos1 += 1
                    iResPos2 += 1
                Next
            End If
        Next

        ' This uses the self-weight colouring variant rather than plfsim_SetDeformColors, and, as
        ' in the frame method, both calls run only after every group's vertices are written.
        plfsim_SetDeformColors_SelfWeight()
        plfsim_AddBeamCaps()
    End Sub

End Class
