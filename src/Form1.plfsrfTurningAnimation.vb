' Builds one frame of a turning animation as a coloured, shaded 3D mesh of a revolved surface and
' sends only the changed parts to the vertex buffer. Recorded frame entries write radial offsets
' into a grid of axial rows by angle columns (plfsrf_Z_DR). Each affected row is then rebuilt as
' quads on a circle of radius ZSoll plus scaled offset, with face normals averaged at shared
' corners and end walls down to a blank radius. The rows that changed, plus the walls, are copied
' into staging arrays and handed to plfsrf_VBO. Tool visibility and the tool centre are then
' updated from frame r, and the viewport is repainted.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports System
Imports System.Math
Imports System.Security
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Management
Imports System.Threading.Thread
Imports System.Data.SqlClient




Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws frame plfsrf_iFrameNumber. With bEinstiegbeiFrame False it applies only the frame
    ''' entries of the last plfsrf_iSpeed frames to the grid state left by earlier calls, so frames
    ''' must be drawn in order; with True it replays every frame from 0 and rebuilds the whole mesh.
    ''' </summary>
    Public Sub plfsrf_Runddrehen_Animation_ZeichneFrame(bEinstiegbeiFrame As Boolean, bErmittlungauswahlpunkte As Boolean)

        'für VBO
        Dim Color_A, Color_B, Color_C, Color_D As Byte

        Dim Skalierung_Z, Farbfaktor As Single

        Dim ix, Zeile0_, iA, Zeile1_, iB, iC, iD, No_VerticesWalls, iAnzahlX, iAnzahlY, ixEnd, r, iLinesWallsLength, iQuadsWithOutWalls, ixStart, iy, jEnd, jStart, Frames_yindex, zindex, iOutlines As Integer

        Dim unit_AB_12, fnx_AB_12, fny_AB_12, fnz_AB_12, unit_AB_34, fnx_AB_34, fny_AB_34, fnz_AB_34, n_unit As Single

        Dim nA_A As plfsrf_Normal

        Dim nx, ny, nz As Single

        Dim TBLLength, Laenge_Y_TH, iVBOIndex, Vi As Integer

        Dim Radius_Offset As Single

        Dim dt_Start As System.DateTime = Date.Now()

        r = plfsrf_iFrameNumber

        Laenge_Y_TH = plfsrf_Y_TH.Length

        Dim Vx0, Vy0, Vz0, Vx1, Vy1, Vz1 As Single

        Dim aptA As plfsrf_Vertex

        Dim iCopyLength_Surface, iCopyLength_Walls, iCopyStart_Surface, iCopyStart_Walls, iWallsEnd, iWallsStart As Integer

        Dim pxA, pxB, pxC, pxD As Single

        Dim Part_of_Form_Endindex As Integer

        ' One flag per axial row of plfsrf_X_X, plus one spare entry; a set flag means that row's
        ' quads are rebuilt and uploaded in this call.
        Dim bPart_of_Form(plfsrf_X_X.Length - 1 + 1) As Boolean

        Dim rA() As Boolean

        Dim Part_of_Form_Startindex As Integer

        Dim pyA, pyB, pyC, pyD As Single

        Dim iGrenzwertDrehIndex_1, iGrenzwertDrehIndex_0 As Integer

        Dim pzA, pzB, pzC, pzD As Single

        Dim zyA, zyB, zyC, zyD As Single

        Dim Einstiegssollwert0 As Single

        Dim iFr As Integer

        Dim Einstiegssollwert1 As Single

        Dim iFrame, iWandStart0, iWandStart1, iStartQuad_letzteZeile, iKantenIndex As Integer

        Dim r_Rohteil3D As Single

        Dim bNaechsteZeile As Boolean


        ' Frame 0 resets the whole offset grid to the starting value: 0 for outer turning, 65535
        ' for inner turning.
        If r = 0 Then
            If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
                Einstiegssollwert0 = 0
            End If
            If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
                Einstiegssollwert0 = 65535
            End If
            For ix = 0 To plfsrf_Z_DR.Length - 1
                plfsrf_Z_DR(ix) = Einstiegssollwert0
            Next
        End If

        For ix = 0 To plfsrf_Z_used.Length - 1
            plfsrf_Z_used(ix) = False
        Next

        ' Angle-column range touched by this frame; min starts at the top and max at 0 so the
        ' first entry sets both.
        iGrenzwertDrehIndex_0 = plfsrf_Y_TH.Length - 1
        iGrenzwertDrehIndex_1 = 0

        If Not bEinstiegbeiFrame Then
            ' Applies frames r - plfsrf_iSpeed + 1 through r; for example speed 5 at r = 20
            ' applies frames 16 to 20. Indices outside plfsrf_Frames, such as negative ones near
            ' the start, are skipped.
            For iFr = r - plfsrf_iSpeed + 1 To r
                If iFr >= 0 And iFr <= plfsrf_Frames.Length - 1 Then
                    For ix = plfsrf_Frames(iFr).startindex To plfsrf_Frames(iFr).startindex + plfsrf_Frames(iFr).count - 1
                        Frames_yindex = plfsrf_Frames_yindex(ix)
                        bPart_of_Form(Frames_yindex) = True
                        If plfsrf_Frames_xindex(ix) > iGrenzwertDrehIndex_1 Then
                            iGrenzwertDrehIndex_1 = plfsrf_Frames_xindex(ix)
                        End If
                        If plfsrf_Frames_xindex(ix) < iGrenzwertDrehIndex_0 Then
                            iGrenzwertDrehIndex_0 = plfsrf_Frames_xindex(ix)
                        End If
                        ' The grid is row-major: the angle column comes from plfsrf_Frames_xindex
                        ' and the axial row from plfsrf_Frames_yindex, with plfsrf_Y_TH.Length
                        ' columns per row. With 360 columns, xindex 10 and yindex 3 give cell
                        ' 1090.
                        zindex = plfsrf_Frames_xindex(ix) + Frames_yindex * Laenge_Y_TH
                        plfsrf_Z_DR(zindex) = plfsrf_Frames_zvalue(ix)
                        plfsrf_Z_used(zindex) = True
                    Next
                End If
            Next
        Else
            ' Entering at a frame replays frames 0 to r onto a freshly reset grid, then marks
            ' every row and every cell as used, because the whole mesh must be rebuilt.
            iGrenzwertDrehIndex_0 = 0
            iGrenzwertDrehIndex_1 = plfsrf_Y_TH.Length - 1
            If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
                Einstiegssollwert1 = 0
            End If
            If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
                Einstiegssollwert1 = 65535
            End If
            For ix = 0 To plfsrf_Z_DR.Length - 1
                plfsrf_Z_DR(ix) = Einstiegssollwert1
            Next
            For iFrame = 0 To r
                If iFrame >= 0 And iFrame <= plfsrf_Frames.Length - 1 Then
                    For ix = plfsrf_Frames(iFrame).startindex To plfsrf_Frames(iFrame).startindex + plfsrf_Frames(iFrame).count - 1
                        Frames_yindex = plfsrf_Frames_yindex(ix)
                        bPart_of_Form(Frames_yindex) = True
                        zindex = plfsrf_Frames_xindex(ix) + Frames_yindex * Laenge_Y_TH
                        plfsrf_Z_DR(zindex) = plfsrf_Frames_zvalue(ix)
                        plfsrf_Z_used(zindex) = True
                    Next
                End If
            Next
            For ix = 0 To bPart_of_Form.Length - 1
                bPart_of_Form(ix) = True
            Next
            For ix = 0 To plfsrf_Z_used.Length - 1
                plfsrf_Z_used(ix) = True
            Next
        End If

        ' Widens the marked rows by up to two neighbours on each side into rA, so the normals next
        ' to a changed row are recomputed too. The first two and last two rows are handled apart
        ' so that no index leaves the array.
        ReDim rA(plfsrf_X_X.Length - 1 + 1)

        If bPart_of_Form(0) Then
            rA(1) = True
            rA(2) = True
        End If
        If bPart_of_Form(1) Then
            rA(0) = True
            rA(2) = True
            rA(3) = True
        End If
        If bPart_of_Form(bPart_of_Form.Length - 1) Then
            rA(bPart_of_Form.Length - 2) = True
            rA(bPart_of_Form.Length - 3) = True
        End If
        If bPart_of_Form(bPart_of_Form.Length - 2) Then
            rA(bPart_of_Form.Length - 1) = True
            rA(bPart_of_Form.Length - 3) = True
            rA(bPart_of_Form.Length - 4) = True
        End If
        For ix = 2 To bPart_of_Form.Length - 1 - 2
            If bPart_of_Form(ix) Then
                rA(ix - 2) = True
                rA(ix - 1) = True
                rA(ix + 0) = True
                rA(ix + 1) = True
                rA(ix + 2) = True
            End If
        Next
        For ix = 0 To bPart_of_Form.Length - 1
            bPart_of_Form(ix) = rA(ix)
        Next

        ' The sentinel stays only when no row is marked; the range then falls back to 0..0.
        Part_of_Form_Startindex = 1000000000
        Part_of_Form_Endindex = 0
        For ix = 0 To bPart_of_Form.Length - 1
            If bPart_of_Form(ix) Then
                If ix < Part_of_Form_Startindex Then
                    Part_of_Form_Startindex = ix
                End If
                Part_of_Form_Endindex = ix
            End If
        Next
        If Part_of_Form_Startindex = 1000000000 Then
            Part_of_Form_Startindex = 0
            Part_of_Form_Endindex = 0
        End If
        If Part_of_Form_Startindex < 0 Then
            Part_of_Form_Startindex = 0
        End If
        If Part_of_Form_Endindex > plfsrf_X_X.Length - 1 Then
            Part_of_Form_Endindex = plfsrf_X_X.Length - 1
        End If
        ' Also marks the row just before the first marked row.
        If Part_of_Form_Startindex > 0 Then
            bPart_of_Form(Part_of_Form_Startindex - 1) = True
        End If

        ' At frame 0 every row and cell is rebuilt regardless of what the frame entries touched.
        If r = 0 Then
            For ix = 0 To bPart_of_Form.Length - 1
                bPart_of_Form(ix) = True
            Next
            For ix = 0 To plfsrf_Z_used.Length - 1
                plfsrf_Z_used(ix) = True
            Next
            Part_of_Form_Startindex = 0
            Part_of_Form_Endindex = plfsrf_X_X.Length - 1
        End If

        aptA = New plfsrf_Vertex()
        nA_A = New plfsrf_Normal()

        plfsrf_Drehen_jStart = 0
        plfsrf_Drehen_jEnde = plfsrf_Y_TH.Length

        ' iAnzahlX counts axial segments between rows; iAnzahlY + 1 equals the number of angle
        ' columns.
        iAnzahlX = plfsrf_X_X.Length - 1
        iAnzahlY = plfsrf_Drehen_jEnde - plfsrf_Drehen_jStart - 1

        ' One quad per axial segment and angle column, the closing quad included. For example, 11
        ' rows and 360 angles give 10 * 360 = 3600 quads.
        iQuadsWithOutWalls = (iAnzahlX + 0) * (iAnzahlY + 1)
        plfsrf_iQuadsWithoutWalls = iQuadsWithOutWalls

        ' Four line indices per quad draw its edges v0-v1 and v1-v2.
        ReDim plfsrf_LineIndices(plfsrf_iQuadsWithoutWalls * 4)
        For ix = 0 To plfsrf_iQuadsWithoutWalls - 1
            plfsrf_LineIndices(ix * 4 + 0) = ix * 4 + 0
            plfsrf_LineIndices(ix * 4 + 1) = ix * 4 + 1
            plfsrf_LineIndices(ix * 4 + 2) = ix * 4 + 1
            plfsrf_LineIndices(ix * 4 + 3) = ix * 4 + 2
        Next

        ' Both end walls use one quad per angle column.
        No_VerticesWalls = (iAnzahlY + 1) * 3
        iLinesWallsLength = (iAnzahlY + 1) * 2
        iLinesWallsLength = iLinesWallsLength + (iAnzahlY + 1) * 2

        TBLLength = plfsrf_Y_TH.Length

        ixStart = 0
        ixEnd = plfsrf_X_X.Length - 1 - 1
        jStart = plfsrf_Drehen_jStart
        jEnd = plfsrf_Drehen_jEnde - 1 - 1

        plfsrf_Drehen_Schnittdarstellung = False

        ' Buffers are reallocated only when their length no longer matches
        ' plfsrf_Drehen_VBOLength_notcut; otherwise last frame's data stays, which is why
        ' untouched rows can be skipped.
        If plfsrf_Drehen_VBOLength_notcut <> plfsrf_VBOVertexData.Length Then
            plfsrf_VBOVertexData = New plfsrf_Vertex(4 * (iQuadsWithOutWalls + No_VerticesWalls) - 1 + 1) {}
            plfsrf_VBOVertexData_CopyArray = New plfsrf_Vertex((plfsrf_Y_TH.Length + No_VerticesWalls + 1) * 4) {}
            plfsrf_Normals = New plfsrf_Normal(4 * (iQuadsWithOutWalls + No_VerticesWalls) - 1 + 1) {}
        End If

        ' Converts a raw grid value into a radial offset in drawing units.
        Skalierung_Z = CSng(plfsrf_ZSkalierung / 1000.0F * plfsrf_iDeformationFactor / 65536.0F)
        If Skalierung_Z = 0 Then
            Farbfaktor = 0
        Else
            ' Chosen so that zy * Farbfaktor = raw value * 255 / 65536; for example raw 32768
            ' gives 127.5, which CByte rounds to colour index 128, and raw 65535 gives 255. With
            ' zero scaling every vertex uses colour index 0.
            Farbfaktor = CSng(255 / 65536 / Skalierung_Z)
        End If

        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
            Radius_Offset = 0
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
            ' For inner turning the tool height, scaled like the offsets, is added to every
            ' radius.
            Radius_Offset = CSng(plfsrf_Tool_Height * plfsrf_iDeformationFactor)
        End If

        iVBOIndex = 0
        iOutlines = 0

        ' Widens the angle range by one column each side, clamped to the valid columns, so the
        ' quads that share a corner with a changed cell are rebuilt as well.
        iGrenzwertDrehIndex_0 = iGrenzwertDrehIndex_0 - 1
        If iGrenzwertDrehIndex_0 < 0 Then
            iGrenzwertDrehIndex_0 = 0
        End If
        iGrenzwertDrehIndex_1 = iGrenzwertDrehIndex_1 + 1
        If iGrenzwertDrehIndex_1 > plfsrf_Y_TH.Length - 1 Then
            iGrenzwertDrehIndex_1 = plfsrf_Y_TH.Length - 1
        End If

        ' Quad slots are laid out row by row with plfsrf_Y_TH.Length slots per row, so quad (ix,
        ' iy) always sits at slot ix * plfsrf_Y_TH.Length + iy.
        For ix = ixStart To ixEnd
            If bPart_of_Form(ix) Then
                Zeile0_ = (ix + 0) * plfsrf_Y_TH.Length
                Zeile1_ = (ix + 1) * plfsrf_Y_TH.Length

                For iy = jStart To jEnd
                    If iy >= iGrenzwertDrehIndex_0 And iy <= iGrenzwertDrehIndex_1 Then
                        Vi = iVBOIndex * 4

                        ' Corner values: A at (ix, iy), B at (ix, iy + 1), C at (ix + 1, iy), D at
                        ' (ix + 1, iy + 1). Each is scaled into a radial offset and mapped to a
                        ' colour index.
                        zyA = Skalierung_Z * plfsrf_Z_DR(Zeile0_ + (iy + 0))
                        Color_A = plfsrf_Colors_R(CByte(zyA * Farbfaktor))
                        zyB = Skalierung_Z * plfsrf_Z_DR(Zeile0_ + (iy + 1))
                        Color_B = plfsrf_Colors_R(CByte(zyB * Farbfaktor))
                        zyC = Skalierung_Z * plfsrf_Z_DR(Zeile1_ + (iy + 0))
                        Color_C = plfsrf_Colors_R(CByte(zyC * Farbfaktor))
                        zyD = Skalierung_Z * plfsrf_Z_DR(Zeile1_ + (iy + 1))
                        Color_D = plfsrf_Colors_R(CByte(zyD * Farbfaktor))

                        zyA = Radius_Offset + zyA
                        zyB = Radius_Offset + zyB
                        zyC = Radius_Offset + zyC
                        zyD = Radius_Offset + zyD

                        ' A point on the surface has axial position X_X(row) as z and radius
                        ' ZSoll(row) + offset at angle iy, giving y = radius * cos and x = radius
                        ' * sin. Point C takes zyD and point D takes zyC, so point C lies at (ix +
                        ' 1, iy + 1) and point D at (ix + 1, iy).
                        pzA = plfsrf_X_X(ix + 0)
                        pyA = (plfsrf_ZSoll(ix + 0) + zyA) * plfsrf_COS_TH(iy + 0)
                        pxA = (plfsrf_ZSoll(ix + 0) + zyA) * plfsrf_SIN_TH(iy + 0)

                        pzB = pzA
                        pyB = (plfsrf_ZSoll(ix + 0) + zyB) * plfsrf_COS_TH(iy + 1)
                        pxB = (plfsrf_ZSoll(ix + 0) + zyB) * plfsrf_SIN_TH(iy + 1)

                        pzC = plfsrf_X_X(ix + 1)
                        pyC = (plfsrf_ZSoll(ix + 1) + zyD) * plfsrf_COS_TH(iy + 1)
                        pxC = (plfsrf_ZSoll(ix + 1) + zyD) * plfsrf_SIN_TH(iy + 1)

                        pzD = pzC
                        pyD = (plfsrf_ZSoll(ix + 1) + zyC) * plfsrf_COS_TH(iy + 0)
                        pxD = (plfsrf_ZSoll(ix + 1) + zyC) * plfsrf_SIN_TH(iy + 0)

                        ' The face normal is the mean of two unit cross products, AB x AC and AB x
                        ' AD, renormalised, so a non-planar quad gets one shared normal.
                        Vx0 = pxB - pxA
                        Vy0 = pyB - pyA
                        Vz0 = pzB - pzA
                        Vx1 = pxC - pxA
                        Vy1 = pyC - pyA
                        Vz1 = pzC - pzA
                        fnx_AB_12 = Vy0 * Vz1 - Vz0 * Vy1
                        fny_AB_12 = Vz0 * Vx1 - Vx0 * Vz1
                        fnz_AB_12 = Vx0 * Vy1 - Vy0 * Vx1
                        unit_AB_12 = CSng(Sqrt(fnx_AB_12 * fnx_AB_12 + fny_AB_12 * fny_AB_12 + fnz_AB_12 * fnz_AB_12))

                        Vx0 = pxB - pxA
                        Vy0 = pyB - pyA
                        Vz0 = pzB - pzA
                        Vx1 = pxD - pxA
                        Vy1 = pyD - pyA
                        Vz1 = pzD - pzA
                        fnx_AB_34 = Vy0 * Vz1 - Vz0 * Vy1
                        fny_AB_34 = Vz0 * Vx1 - Vx0 * Vz1
                        fnz_AB_34 = Vx0 * Vy1 - Vy0 * Vx1
                        unit_AB_34 = CSng(Sqrt(fnx_AB_34 * fnx_AB_34 + fny_AB_34 * fny_AB_34 + fnz_AB_34 * fnz_AB_34))

                        nx = (fnx_AB_12 / unit_AB_12 + fnx_AB_34 / unit_AB_34) / 2.0F
                        ny = (fny_AB_12 / unit_AB_12 + fny_AB_34 / unit_AB_34) / 2.0F
                        nz = (fnz_AB_12 / unit_AB_12 + fnz_AB_34 / unit_AB_34) / 2.0F
                        n_unit = CSng(Sqrt(nx * nx + ny * ny + nz * nz))
                        nx /= n_unit
                        ny /= n_unit
                        nz /= n_unit

                        ' Vertices go in the order A, B, C, D around the quad, each with the
                        ' colour of its own corner; all four get the same face normal in
                        ' plfsrf_Normals.
                        plfsrf_VBOVertexData(Vi).x = pxA
                        plfsrf_VBOVertexData(Vi).y = pyA
                        plfsrf_VBOVertexData(Vi).z = pzA
                        plfsrf_VBOVertexData(Vi).col_r = Color_A
                        plfsrf_VBOVertexData(Vi).col_g = Color_A
                        plfsrf_VBOVertexData(Vi).col_b = Color_A
                        plfsrf_Normals(Vi).nx = nx
                        plfsrf_Normals(Vi).ny = ny
                        plfsrf_Normals(Vi).nz = nz
                        Vi += 1

                        plfsrf_VBOVertexData(Vi).x = pxB
                        plfsrf_VBOVertexData(Vi).y = pyB
                        plfsrf_VBOVertexData(Vi).z = pzB
                        plfsrf_VBOVertexData(Vi).col_r = Color_B
                        plfsrf_VBOVertexData(Vi).col_g = Color_B
                        plfsrf_VBOVertexData(Vi).col_b = Color_B
                        plfsrf_Normals(Vi).nx = nx
                        plfsrf_Normals(Vi).ny = ny
                        plfsrf_Normals(Vi).nz = nz
                        Vi += 1

                        plfsrf_VBOVertexData(Vi).x = pxC
                        plfsrf_VBOVertexData(Vi).y = pyC
                        plfsrf_VBOVertexData(Vi).z = pzC
                        plfsrf_VBOVertexData(Vi).col_r = Color_D
                        plfsrf_VBOVertexData(Vi).col_g = Color_D
                        plfsrf_VBOVertexData(Vi).col_b = Color_D
                        plfsrf_Normals(Vi).nx = nx
                        plfsrf_Normals(Vi).ny = ny
                        plfsrf_Normals(Vi).nz = nz
                        Vi += 1

                        plfsrf_VBOVertexData(Vi).x = pxD
                        plfsrf_VBOVertexData(Vi).y = pyD
                        plfsrf_VBOVertexData(Vi).z = pzD
                        plfsrf_VBOVertexData(Vi).col_r = Color_C
                        plfsrf_VBOVertexData(Vi).col_g = Color_C
                        plfsrf_VBOVertexData(Vi).col_b = Color_C
                        plfsrf_Normals(Vi).nx = nx
                        plfsrf_Normals(Vi).ny = ny
                        plfsrf_Normals(Vi).nz = nz

                        iVBOIndex += 1
                    Else
                        ' Slots outside the angle range are skipped but still counted, so later
                        ' slots keep their fixed positions and the skipped ones keep the previous
                        ' frame's data.
                        iVBOIndex += 1
                    End If
                Next

                '------- Schlussviereck zwischen letztem und erstem Winkel -------
                Vi = iVBOIndex * 4

                ' The closing quad joins the last angle column (jEnd + 1) to the first (jStart),
                ' which closes the revolution. It is rebuilt for every marked row, whatever the
                ' angle range.
                zyA = Skalierung_Z * plfsrf_Z_DR(Zeile0_ + jEnd + 1)
                Color_A = plfsrf_Colors_R(CByte(zyA * Farbfaktor))
                zyB = Skalierung_Z * plfsrf_Z_DR(Zeile0_ + jStart)
                Color_B = plfsrf_Colors_R(CByte(zyB * Farbfaktor))
                zyC = Skalierung_Z * plfsrf_Z_DR(Zeile1_ + jEnd + 1)
                Color_C = plfsrf_Colors_R(CByte(zyC * Farbfaktor))
                zyD = Skalierung_Z * plfsrf_Z_DR(Zeile1_ + jStart)
                Color_D = plfsrf_Colors_R(CByte(zyD * Farbfaktor))

                zyA = Radius_Offset + zyA
                zyB = Radius_Offset + zyB
                zyC = Radius_Offset + zyC
                zyD = Radius_Offset + zyD

                pzA = plfsrf_X_X(ix + 0)
                pyA = (plfsrf_ZSoll(ix + 0) + zyA) * plfsrf_COS_TH(jEnd + 1)
                pxA = (plfsrf_ZSoll(ix + 0) + zyA) * plfsrf_SIN_TH(jEnd + 1)

                pzB = pzA
                pyB = (plfsrf_ZSoll(ix + 0) + zyB) * plfsrf_COS_TH(jStart)
                pxB = (plfsrf_ZSoll(ix + 0) + zyB) * plfsrf_SIN_TH(jStart)

                pzC = plfsrf_X_X(ix + 1)
                pyC = (plfsrf_ZSoll(ix + 1) + zyD) * plfsrf_COS_TH(jStart)
                pxC = (plfsrf_ZSoll(ix + 1) + zyD) * plfsrf_SIN_TH(jStart)

                pzD = plfsrf_X_X(ix + 1)
                pyD = (plfsrf_ZSoll(ix + 1) + zyC) * plfsrf_COS_TH(jEnd + 1)
                pxD = (plfsrf_ZSoll(ix + 1) + zyC) * plfsrf_SIN_TH(jEnd + 1)

                Vx0 = pxB - pxA
                Vy0 = pyB - pyA
                Vz0 = pzB - pzA
                Vx1 = pxC - pxA
                Vy1 = pyC - pyA
                Vz1 = pzC - pzA
                fnx_AB_12 = Vy0 * Vz1 - Vz0 * Vy1
                fny_AB_12 = Vz0 * Vx1 - Vx0 * Vz1
                fnz_AB_12 = Vx0 * Vy1 - Vy0 * Vx1
                unit_AB_12 = CSng(Sqrt(fnx_AB_12 * fnx_AB_12 + fny_AB_12 * fny_AB_12 + fnz_AB_12 * fnz_AB_12))

                Vx0 = pxB - pxA
                Vy0 = pyB - pyA
                Vz0 = pzB - pzA
                Vx1 = pxD - pxA
                Vy1 = pyD - pyA
                Vz1 = pzD - pzA
                fnx_AB_34 = Vy0 * Vz1 - Vz0 * Vy1
                fny_AB_34 = Vz0 * Vx1 - Vx0 * Vz1
                fnz_AB_34 = Vx0 * Vy1 - Vy0 * Vx1
                unit_AB_34 = CSng(Sqrt(fnx_AB_34 * fnx_AB_34 + fny_AB_34 * fny_AB_34 + fnz_AB_34 * fnz_AB_34))

                nx = (fnx_AB_12 / unit_AB_12 + fnx_AB_34 / unit_AB_34) / 2.0F
                ny = (fny_AB_12 / unit_AB_12 + fny_AB_34 / unit_AB_34) / 2.0F
                nz = (fnz_AB_12 / unit_AB_12 + fnz_AB_34 / unit_AB_34) / 2.0F
                n_unit = CSng(Sqrt(nx * nx + ny * ny + nz * nz))
                nx /= n_unit
                ny /= n_unit
                nz /= n_unit

                aptA.x = pxA
                aptA.y = pyA
                aptA.z = pzA
                aptA.col_r = Color_A
                aptA.col_g = Color_A
                aptA.col_b = Color_A
                nA_A.nx = nx
                nA_A.ny = ny
                nA_A.nz = nz
                plfsrf_VBOVertexData(Vi) = aptA
                plfsrf_Normals(Vi) = nA_A
                Vi += 1

                aptA.x = pxB
                aptA.y = pyB
                aptA.z = pzB
                aptA.col_r = Color_B
                aptA.col_g = Color_B
                aptA.col_b = Color_B
                plfsrf_VBOVertexData(Vi) = aptA
                plfsrf_Normals(Vi) = nA_A
                Vi += 1

                aptA.x = pxC
                aptA.y = pyC
                aptA.z = pzC
                aptA.col_r = Color_D
                aptA.col_g = Color_D
                aptA.col_b = Color_D
                plfsrf_VBOVertexData(Vi) = aptA
                plfsrf_Normals(Vi) = nA_A
                Vi += 1

                aptA.x = pxD
                aptA.y = pyD
                aptA.z = pzD
                aptA.col_r = Color_C
                aptA.col_g = Color_C
                aptA.col_b = Color_C
                plfsrf_VBOVertexData(Vi) = aptA
                plfsrf_Normals(Vi) = nA_A

                iVBOIndex += 1
            Else
                ' An unmarked row skips all of its slots and keeps last frame's geometry.
                iVBOIndex += (plfsrf_Y_TH.Length - 1 + 1)
            End If
        Next

        '------- Normalen an den gemeinsamen Eckpunkten mitteln -------
        For ix = 0 To iAnzahlX - 1
            ' For each row boundary ix + 1, smooths the normal at every corner from the four quads
            ' that meet there. A boundary is processed when row ix or the next row is marked.
            If ix >= iAnzahlX - 1 OrElse Not bPart_of_Form(ix + 1) Then
                bNaechsteZeile = False
            Else
                bNaechsteZeile = True
            End If

            If bPart_of_Form(ix) Or (Not bPart_of_Form(ix) And bNaechsteZeile) Then
                For iy = 0 To iAnzahlY
                    ' The four slots that hold the shared corner (ix + 1, iy + 1): vertex C of
                    ' quad (ix, iy), D of quad (ix, iy + 1), A of quad (ix + 1, iy + 1) and B of
                    ' quad (ix + 1, iy).
                    iA = ix * (iAnzahlY + 1) * 4 + (iy + 0) * 4 + 2
                    iB = ix * (iAnzahlY + 1) * 4 + (iy + 1) * 4 + 3
                    iC = (ix + 1) * (iAnzahlY + 1) * 4 + (iy + 1) * 4 + 0
                    iD = (ix + 1) * (iAnzahlY + 1) * 4 + (iy + 0) * 4 + 1
                    ' The last column wraps: the shared corner lies at angle 0, so the neighbours
                    ' are quad 0 of each row and the closing quads.
                    If iy = iAnzahlY Then
                        iA = ix * (iAnzahlY + 1) * 4 + (iy + 0) * 4 + 2
                        iB = ix * (iAnzahlY + 1) * 4 + 0 + 3
                        iC = (ix + 1) * (iAnzahlY + 1) * 4 + 0 + 0
                        iD = (ix + 1) * (iAnzahlY + 1) * 4 + (iy + 0) * 4 + 1
                    End If

                    nx = (plfsrf_Normals(iA).nx + plfsrf_Normals(iB).nx + plfsrf_Normals(iC).nx + plfsrf_Normals(iD).nx) / 4.0F
                    ny = (plfsrf_Normals(iA).ny + plfsrf_Normals(iB).ny + plfsrf_Normals(iC).ny + plfsrf_Normals(iD).ny) / 4.0F
                    nz = (plfsrf_Normals(iA).nz + plfsrf_Normals(iB).nz + plfsrf_Normals(iC).nz + plfsrf_Normals(iD).nz) / 4.0F

                    ' The mean of the four face normals from plfsrf_Normals goes into the normal
                    ' fields of the vertex records themselves, so later corners still read the
                    ' unchanged face normals.
                    plfsrf_VBOVertexData(iA).nx = nx
                    plfsrf_VBOVertexData(iA).ny = ny
                    plfsrf_VBOVertexData(iA).nz = nz
                    plfsrf_VBOVertexData(iB).nx = nx
                    plfsrf_VBOVertexData(iB).ny = ny
                    plfsrf_VBOVertexData(iB).nz = nz
                    plfsrf_VBOVertexData(iC).nx = nx
                    plfsrf_VBOVertexData(iC).ny = ny
                    plfsrf_VBOVertexData(iC).nz = nz
                    plfsrf_VBOVertexData(iD).nx = nx
                    plfsrf_VBOVertexData(iD).ny = ny
                    plfsrf_VBOVertexData(iD).nz = nz
                Next
            End If
        Next

        ' The first row's leading edge has no row before it, so A copies D's smoothed normal and B
        ' copies C's.
        For iy = 0 To iAnzahlY
            iA = iy * 4 + 0
            iB = iy * 4 + 1
            iC = iy * 4 + 2
            iD = iy * 4 + 3
            plfsrf_VBOVertexData(iA).nx = plfsrf_VBOVertexData(iD).nx
            plfsrf_VBOVertexData(iA).ny = plfsrf_VBOVertexData(iD).ny
            plfsrf_VBOVertexData(iA).nz = plfsrf_VBOVertexData(iD).nz
            plfsrf_VBOVertexData(iB).nx = plfsrf_VBOVertexData(iC).nx
            plfsrf_VBOVertexData(iB).ny = plfsrf_VBOVertexData(iC).ny
            plfsrf_VBOVertexData(iB).nz = plfsrf_VBOVertexData(iC).nz
        Next

        ' Every row advances iVBOIndex by plfsrf_Y_TH.Length, so the wall quads start right after
        ' all surface quads.
        iWallsStart = iVBOIndex

        '------- Wandflächen an beiden Enden -------
        If bPart_of_Form(0) Or bPart_of_Form(iAnzahlX - 1) Then
            If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
                ' Blank radius for the walls in outer turning: plfsrf_MinimalerRadius + factor *
                ' ZSkalierung / 1000 - plfsrf_MinimalerRadius / 10. For example, 20 + 3 * 500 /
                ' 1000 - 2 = 19.5.
                r_Rohteil3D = CSng(plfsrf_MinimalerRadius - plfsrf_iDeformationFactor * -plfsrf_ZSkalierung / 1000.0F - plfsrf_MinimalerRadius / 10.0F)
                If r_Rohteil3D < 0 Then
                    ' When that radius is negative, the shared deformation factor is lowered by
                    ' one, once, and the radius is recomputed; the lowered factor stays for later
                    ' frames.
                    plfsrf_iDeformationFactor -= 1
                    r_Rohteil3D = CSng(plfsrf_MinimalerRadius - plfsrf_iDeformationFactor * -plfsrf_ZSkalierung / 1000.0F - plfsrf_MinimalerRadius / 10.0F)
                End If
            End If
            If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
                r_Rohteil3D = CSng(plfsrf_MaximalerRadius + plfsrf_iDeformationFactor * -plfsrf_ZSkalierung / 1000.0F + plfsrf_MaximalerRadius / 10.0F)
            End If

            ' Both walls use the fixed normal (0, 0, -1), and every wall vertex lies in one z
            ' plane.
            aptA.nx = 0
            aptA.ny = 0
            aptA.nz = -1
            pzA = plfsrf_VBOVertexData(0).z
            aptA.z = pzA
            pzB = pzA

            iWandStart0 = iVBOIndex
            For iy = 0 To iAnzahlY
                Vi = iVBOIndex * 4
                ' For the last column, C wraps to angle 0 so the wall closes around the axis.
                If iy = iAnzahlY - 0 Then
                    pyC = r_Rohteil3D * plfsrf_COS_TH(0)
                    pxC = r_Rohteil3D * plfsrf_SIN_TH(0)
                    pyD = r_Rohteil3D * plfsrf_COS_TH(iy + jStart + 0)
                    pxD = r_Rohteil3D * plfsrf_SIN_TH(iy + jStart + 0)
                Else
                    pyC = r_Rohteil3D * plfsrf_COS_TH(iy + jStart + 1)
                    pxC = r_Rohteil3D * plfsrf_SIN_TH(iy + jStart + 1)
                    pyD = r_Rohteil3D * plfsrf_COS_TH(iy + jStart + 0)
                    pxD = r_Rohteil3D * plfsrf_SIN_TH(iy + jStart + 0)
                End If

                ' The wall's outer edge is the first row's A-B edge, read back from this or an
                ' earlier frame.
                pyA = plfsrf_VBOVertexData(iy * 4 + 0).y
                pxA = plfsrf_VBOVertexData(iy * 4 + 0).x
                pyB = plfsrf_VBOVertexData(iy * 4 + 1).y
                pxB = plfsrf_VBOVertexData(iy * 4 + 1).x

                ' Each wall edge also goes to plfsrf_VBOOutlines as one segment of six floats, x,
                ' y and z for each end.
                plfsrf_VBOOutlines(iOutlines + 0) = pxA
                plfsrf_VBOOutlines(iOutlines + 1) = pyA
                plfsrf_VBOOutlines(iOutlines + 2) = pzA
                plfsrf_VBOOutlines(iOutlines + 3) = pxB
                plfsrf_VBOOutlines(iOutlines + 4) = pyB
                plfsrf_VBOOutlines(iOutlines + 5) = pzB
                iOutlines += 6

                aptA.y = pyA
                aptA.x = pxA
                ' Surface-edge vertices get plfsrf_MinColor and blank-radius vertices get
                ' plfsrf_MaxColor, so the wall is shaded across its width.
                aptA.col_r = plfsrf_MinColor
                aptA.col_g = plfsrf_MinColor
                aptA.col_b = plfsrf_MinColor
                plfsrf_VBOVertexData(Vi) = aptA
                Vi += 1

                aptA.y = pyB
                aptA.x = pxB
                plfsrf_VBOVertexData(Vi) = aptA
                Vi += 1

                aptA.y = pyC
                aptA.x = pxC
                aptA.col_r = plfsrf_MaxColor
                aptA.col_g = plfsrf_MaxColor
                aptA.col_b = plfsrf_MaxColor
                plfsrf_VBOVertexData(Vi) = aptA
                Vi += 1

                aptA.y = pyD
                aptA.x = pxD
                plfsrf_VBOVertexData(Vi) = aptA

                iVBOIndex += 1
            Next

            aptA.nx = 0
            aptA.ny = 0
            aptA.nz = -1
            ' First quad of the last surface row; its vertex 3 lies on the final axial position,
            ' which gives the z of the far wall.
            iStartQuad_letzteZeile = (iAnzahlX - 1) * (iAnzahlY + 1)
            pzA = plfsrf_VBOVertexData(iStartQuad_letzteZeile * 4 + 3).z
            aptA.z = pzA
            pzB = pzA

            iWandStart1 = iVBOIndex
            For iy = 0 To iAnzahlY
                Vi = iVBOIndex * 4
                If iy = iAnzahlY - 0 Then
                    pyC = r_Rohteil3D * plfsrf_COS_TH(0)
                    pxC = r_Rohteil3D * plfsrf_SIN_TH(0)
                    pyD = r_Rohteil3D * plfsrf_COS_TH(iy + jStart + 0)
                    pxD = r_Rohteil3D * plfsrf_SIN_TH(iy + jStart + 0)
                Else
                    pyC = r_Rohteil3D * plfsrf_COS_TH(iy + jStart + 1)
                    pxC = r_Rohteil3D * plfsrf_SIN_TH(iy + jStart + 1)
                    pyD = r_Rohteil3D * plfsrf_COS_TH(iy + jStart + 0)
                    pxD = r_Rohteil3D * plfsrf_SIN_TH(iy + jStart + 0)
                End If

                ' Uses the last row's far edge: D (index + 1) becomes A and C becomes B, so the
                ' wall edge runs from angle iy to iy + 1 as on the first wall.
                iKantenIndex = (iy + iStartQuad_letzteZeile) * 4 + 2
                pyA = plfsrf_VBOVertexData(iKantenIndex + 1).y
                pxA = plfsrf_VBOVertexData(iKantenIndex + 1).x
                pyB = plfsrf_VBOVertexData(iKantenIndex).y
                pxB = plfsrf_VBOVertexData(iKantenIndex).x

                plfsrf_VBOOutlines(iOutlines + 0) = pxA
                plfsrf_VBOOutlines(iOutlines + 1) = pyA
                plfsrf_VBOOutlines(iOutlines + 2) = pzA
                plfsrf_VBOOutlines(iOutlines + 3) = pxB
                plfsrf_VBOOutlines(iOutlines + 4) = pyB
                plfsrf_VBOOutlines(iOutlines + 5) = pzB
                iOutlines += 6

                aptA.y = pyA
                aptA.x = pxA
                aptA.col_r = plfsrf_MinColor
                aptA.col_g = plfsrf_MinColor
                aptA.col_b = plfsrf_MinColor
                plfsrf_VBOVertexData(Vi) = aptA
                Vi += 1

                aptA.y = pyB
                aptA.x = pxB
                plfsrf_VBOVertexData(Vi) = aptA
                Vi += 1

                aptA.y = pyC
                aptA.x = pxC
                aptA.col_r = plfsrf_MaxColor
                aptA.col_g = plfsrf_MaxColor
                aptA.col_b = plfsrf_MaxColor
                plfsrf_VBOVertexData(Vi) = aptA
                Vi += 1

                aptA.y = pyD
                aptA.x = pxD
                plfsrf_VBOVertexData(Vi) = aptA

                iVBOIndex += 1
            Next

            iWallsEnd = iVBOIndex
        End If

        '------- geänderte Bereiche in den VBO übertragen -------
        iCopyStart_Surface = Part_of_Form_Startindex * (plfsrf_Y_TH.Length - 1 + 1) * 4
        iCopyLength_Surface = (Part_of_Form_Endindex - Part_of_Form_Startindex) * (plfsrf_Y_TH.Length - 1 + 1) * 4
        iCopyStart_Walls = iWallsStart * 4
        iCopyLength_Walls = (iWallsEnd - iWallsStart) * 4

        ' Uploads each marked row as one block of plfsrf_Y_TH.Length quads, four vertices each,
        ' staged in plfsrf_VBOVertexData_CopyArray and sent with the same start and length.
        iCopyLength_Surface = plfsrf_Y_TH.Length * 4
        For ix = 0 To plfsrf_X_X.Length - 1
            If bPart_of_Form(ix) Then
                iCopyStart_Surface = ix * plfsrf_Y_TH.Length * 4
                Array.Copy(plfsrf_VBOVertexData, iCopyStart_Surface, plfsrf_VBOVertexData_CopyArray, 0, iCopyLength_Surface)
                plfsrf_VBO.Assign_New_SubData_Surface(iCopyStart_Surface, iCopyLength_Surface)
            End If
        Next

        ' Walls are uploaded only when they were rebuilt above, under the same condition.
        If bPart_of_Form(0) Or bPart_of_Form(iAnzahlX - 1) Then
            Array.Copy(plfsrf_VBOVertexData, iCopyStart_Walls, plfsrf_Walls_CopyArray, 0, iCopyLength_Walls)
            plfsrf_VBO.Assign_New_SubData_Walls(iCopyStart_Walls, iCopyLength_Walls)
        End If

        ' The frame number is clamped to the recorded frames before it is used to read the tool
        ' centre.
        If r < 0 Then
            r = 0
        End If
        If r > plfsrf_Frames.Length - 1 Then
            r = plfsrf_Frames.Length - 1
        End If

        ' Tool lines and forces are drawn only during animation with at least one cut and one cut
        ' point. Entities 2 and 3 follow the show flags for the undeformed and deformed tool, and
        ' outside this case both are hidden.
        If plfsrf_isAnimation And plfsrf_bAnimationControl And plfsrf_AnzahlSchneiden > 0 And plfsrf_AnzahlSchneidenpunkte > 0 Then
            plfsrf_Linien_und_Kraefte_zeichnen(False)

            If VP.Entities.Count >= 7 Then
                If plfsrf_bAnimationControl Then
                    VP.Entities(6).Visible = True
                Else
                    VP.Entities(6).Visible = False
                End If
            End If

            If plfsrf_ShowUndeformedTool Then
                If VP.Entities.Count >= 4 Then
                    VP.Entities(2).Visible = True
                End If
            Else
                If VP.Entities.Count >= 4 Then
                    VP.Entities(2).Visible = False
                End If
            End If

            If plfsrf_ShowDeformedTool Then
                If VP.Entities.Count >= 4 Then
                    VP.Entities(3).Visible = True
                End If
            Else
                If VP.Entities.Count >= 4 Then
                    VP.Entities(3).Visible = False
                End If
            End If
        Else
            If VP.Entities.Count >= 4 Then
                VP.Entities(2).Visible = False
                VP.Entities(3).Visible = False
            End If
        End If

        ' The tool centre follows the set position stored with frame r.
        plfsrf_Tool_Center_X = plfsrf_Frames(r).tx_Soll
        plfsrf_Tool_Center_Y = plfsrf_Frames(r).ty_Soll
        plfsrf_Tool_Center_Z = plfsrf_Frames(r).tz_Soll

        ' Invalidate makes the viewport repaint with the updated buffers and visibility.
        VP.Invalidate()

    End Sub


End Class
