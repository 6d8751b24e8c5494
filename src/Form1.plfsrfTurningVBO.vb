' Builds the drawable mesh of a body of revolution from a grid of deviation samples, sweeping
' axial positions, nominal radii and an angle table into quads whose radius is the nominal radius
' plus a scaled sample, each corner greyed by a colour lookup on that sample. One function does
' the work in a fixed order: bounding values and angular range, buffer sizing, the surface quads
' with flat and then averaged normals, end faces out to a reference radius, the band along that
' radius, and, for a partial angle range, two planar cut faces. Quads go four vertices at a time
' into plfsrf_VBOVertexData at a running count, and later stages find earlier quads through the
' row stride of (iNumAnz_Stege + 1) quads per axial step, so the stages must keep their order.
' Outline segments go into plfsrf_VBOOutlines as six floats each, and the cut profiles into
' plfsrf_Points and plfsrf_Points_XYZR. Finally the entity list is rebuilt and the overlays are
' shown or hidden by their position in it.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Math
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits Form


#Region " VBO - Vertex Buffer Objects"

    ''' <summary>
    ''' Returns False only from the allocation Catch, after the user has been told, and True
    ''' otherwise. Reads shared arrays that must agree in size: plfsrf_Z_DR holds plfsrf_X_X.Length
    ''' rows of plfsrf_Y_TH.Length samples, plfsrf_ZSoll has one radius per axial position, and
    ''' plfsrf_COS_TH and plfsrf_SIN_TH cover every angle index up to plfsrf_Drehen_jEnde - 1.
    ''' </summary>
    Function plfsrf_CreateVBO_Runddrehen() As Boolean

        ' The progress bar enters at 80; the surface loop below moves it toward 92, and the normal
        ' smoothing sets it to 100.
        If plfall_bShowProgress Then
            plfall_Progressbar.Value = 80
            VP.Invalidate()
            Refresh()
        End If

        ' r, g, r_FB and g_FB hold the grey levels of the four corners of the current quad, in the
        ' order (iX, iY), (iX, iY+1), (iX+1, iY), (iX+1, iY+1).
        Dim r, g, r_FB, g_FB As Byte
        Dim z_min, z_max As Double
        Dim iX, iY As Integer

        ' The extreme start values make the first element replace both minimum and maximum.
        z_min = 1.0E+20
        z_max = -1.0E+20

        For iX = 0 To plfsrf_X_X.Length - 1
            If plfsrf_X_X(iX) > z_max Then z_max = plfsrf_X_X(iX)
            If plfsrf_X_X(iX) < z_min Then z_min = plfsrf_X_X(iX)
        Next

        ' The box widens the axial range by half its length on each side: positions 10 to 110 give
        ' a length of 100, a box Z from -40 to 160, and plfsrf_Runddrehen_Hoehe = 100.
        plfsrf_BoundingBox_min.Z = z_min - Abs(z_max - z_min) / 2
        plfsrf_BoundingBox_max.Z = z_max + Abs(z_max - z_min) / 2

        plfsrf_Runddrehen_Hoehe = z_max - z_min

        ' The same search over the nominal radii follows; the diameters are twice the extremes, so
        ' radii from 20 to 35 give an outer diameter of 70 and an inner diameter of 40.
        z_max = -1.0E+20
        z_min = 1.0E+20

        For iY = 0 To plfsrf_ZSoll.Length - 1
            If plfsrf_ZSoll(iY) > z_max Then z_max = plfsrf_ZSoll(iY)
            If plfsrf_ZSoll(iY) < z_min Then z_min = plfsrf_ZSoll(iY)
        Next

        plfsrf_Runddrehen_Durchmesser = z_max * 2
        plfsrf_Aussendurchmesser = z_max * 2
        plfsrf_Innendurchmesser = z_min * 2

        ' The cross-section of the box is a square centred on the axis, with half-width equal to
        ' the largest radius times plfsrf_BoundingBoxFactor, because X and Y carry the sine and
        ' cosine components.
        plfsrf_BoundingBox_min.Y = -z_max * plfsrf_BoundingBoxFactor
        plfsrf_BoundingBox_max.Y = z_max * plfsrf_BoundingBoxFactor
        plfsrf_BoundingBox_min.X = -z_max * plfsrf_BoundingBoxFactor
        plfsrf_BoundingBox_max.X = z_max * plfsrf_BoundingBoxFactor

        'Anfang und Ende des Winkelbereichs bestimmen:
        Select Case plfsrf_Drehen_Winkeldarstellung
            ' plfsrf_Drehen_jEnde is exclusive, because each quad also reads angle index iY + 1.
            ' With 360 angles, case 1 uses indices 181 to 359, case 2 uses indices 90 to 270, and
            ' any other value uses all of 0 to 359.
            Case 1
                plfsrf_Drehen_jStart = plfsrf_Y_TH.Length \ 2 + 1
                plfsrf_Drehen_jEnde = plfsrf_Y_TH.Length
            Case 2
                plfsrf_Drehen_jStart = 1 * (plfsrf_Y_TH.Length \ 4)
                plfsrf_Drehen_jEnde = 3 * (plfsrf_Y_TH.Length \ 4) + 1
            Case Else
                plfsrf_Drehen_jStart = 0
                plfsrf_Drehen_jEnde = plfsrf_Y_TH.Length
        End Select

        'Variablen deklarieren /////////////////////////////////
        Dim Vertex_V As plfsrf_Vertex
        Dim Normal As plfsrf_Normal
        Dim iNumNAN_Stege As Integer
        Dim iNumAnz_Oberflaechen, iNumAnz_Stege As Integer
        Dim iNumVertices_Oberflaechen As Integer
        Dim iIndex_Stege, iIndex_Stege_V As Integer
        Dim iX_0, iX_1, iX_Beginn, iX_Ende, iY_Beginn, iY_Ende, iLen_TH As Integer
        Dim iNumAnz_Massive, iIndex_Massive As Integer
        Dim iIndex_N1, iIndex_N2, iIndex_N3, iIndex_N4 As Integer
        Dim iX_0_Kante, iX_1_Kante, im As Integer
        Dim iIndex_Kante_links, iIndex_Kante_rechts, iKante_Start, iKante_Ende As Integer
        Dim iIndex_Kreis_max, iK_6_2set0, iK_2, iK_3, iStart, iY_Vertex As Integer
        Dim X_1, Y_1, Z_1, X_2, Y_2, Z_2 As Single
        Dim X_3, Y_3, Z_3, X_4, Y_4, Z_4 As Single
        Dim Z_DR_1, Z_DR_2, Z_DR_3, Z_DR_4 As Single
        Dim N1x, N1y, N1z, N2x, N2y, N2z, N3x, N3y, N3z As Single
        Dim N4x, N4y, N4z As Single
        Dim L1, L2 As Single
        Dim nx, ny, nz, L_n As Single
        ' d, ColorFactor, H_Nullpunkt and Z_Verschiebung are set once below and used by every
        ' stage. H_Nullpunkt stays 0 when plfsrf_Verfahren is neither of the two turning kinds
        ' tested below.
        Dim d, ColorFactor, H_Nullpunkt, Z_Verschiebung As Single
        Dim Y_Kante, Z_Kante As Single
        Dim sMeldung As String
        '/////////////////////////////////////////////////////////

        iNumAnz_Oberflaechen = plfsrf_X_X.Length - 1

        ' This is the number of quads between consecutive angle indices of one ring: 359 for a
        ' full set of 360 angles and 178 for case 1. Each ring gets one more slot below, either a
        ' seam quad or a placeholder.
        iNumAnz_Stege = plfsrf_Drehen_jEnde - plfsrf_Drehen_jStart - 1

        ' The surface quad count is the number of strips times (iNumAnz_Stege + 1) slots, so 101
        ' positions and 360 angles give 100 * 360 = 36000 quads.
        iNumVertices_Oberflaechen = (iNumAnz_Oberflaechen + 0) * (iNumAnz_Stege + 1)

        ' The surface quad count is kept in a shared field, and it also sizes the line index
        ' array.
        plfsrf_iQuadsWithoutWalls = iNumVertices_Oberflaechen

        'Array LinienIndex-Data generieren/füllen //////////////
        ReDim plfsrf_LineIndices(plfsrf_iQuadsWithoutWalls * 4)

        ' ReDim takes an upper bound, so the array holds 4 * quads + 1 entries. Quad q contributes
        ' two segments: 4q to 4q+1 (its angular edge) and 4q+1 to 4q+2 (its axial edge). The other
        ' two sides of each quad are drawn by its neighbours.
        For iIndex_Stege = 0 To plfsrf_iQuadsWithoutWalls - 1
            'Außen
            plfsrf_LineIndices((iIndex_Stege * 4) + 0) = (iIndex_Stege * 4) + 0
            plfsrf_LineIndices((iIndex_Stege * 4) + 1) = (iIndex_Stege * 4) + 1
            'HOR
            plfsrf_LineIndices((iIndex_Stege * 4) + 2) = (iIndex_Stege * 4) + 1
            plfsrf_LineIndices((iIndex_Stege * 4) + 3) = (iIndex_Stege * 4) + 2
        Next
        '//////////////////////////////////////////////////////

        'Anzahl Stirnflächen:
        If plfsrf_Drehen_jStart = 0 And plfsrf_Drehen_jEnde = plfsrf_Y_TH.Length Then
            ' For the full circle there are no cut faces. Each ring slot needs three extra quads:
            ' the left end, the right end and the band at the reference radius. iStart = 0 lets
            ' the end loops also fill the slot that closes the seam.
            plfsrf_Drehen_Schnittdarstellung = False
            iNumNAN_Stege = (iNumAnz_Stege + 1) * 3
            iStart = 0
        Else
            ' For a partial range, space for two cut faces of iNumAnz_Oberflaechen + 1 quads each
            ' is added. iStart = 1 stops the end loops one slot earlier, because that slot holds
            ' no seam.
            plfsrf_Drehen_Schnittdarstellung = True
            iNumNAN_Stege = (iNumAnz_Stege + 1) * 3 + (iNumAnz_Oberflaechen + 1) * 2
            iStart = 1
        End If

        Try
            ' The three buffers are reallocated only when the needed upper bound changes;
            ' otherwise the existing ones are reused. ReDim without Preserve drops the old
            ' contents. The copy buffer is kept the same size as the vertex buffer. With four
            ' vertices per quad, 36000 surface quads plus 1080 end quads need an upper bound of 4
            ' * 37080 = 148320.
            If UBound(plfsrf_VBOVertexData) <> 4 * (iNumVertices_Oberflaechen + iNumNAN_Stege) Then
                ReDim plfsrf_VBOVertexData(4 * (iNumVertices_Oberflaechen + iNumNAN_Stege))
                ReDim plfsrf_VBOVertexData_CopyArray(4 * (iNumVertices_Oberflaechen + iNumNAN_Stege))
                ReDim plfsrf_Normals(4 * (iNumVertices_Oberflaechen + iNumNAN_Stege))
            End If
        Catch ex As Exception
            ' When allocation throws, the vertex buffer shrinks to one element, a hint in the
            ' chosen language is shown, the progress bar is hidden, and False tells the caller
            ' that nothing was built.
            ReDim plfsrf_VBOVertexData(0)
            'out Of memory
            If plfall_iLanguage = eLanguage.Deutsch Then
                sMeldung = "Der vorhandene Speicher reicht zum Öffnen der Datei nicht aus." & vbNewLine _
                       & vbNewLine & "Die Datei kann eventuell mit verringerter Auflösung erfolgreich" _
                       & vbNewLine & "angezeigt werden. Öffnen > Dateityp: " _
                       & vbNewLine & vbNewLine & Chr(34) & "renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/2 Auflösung" & Chr(34) & " oder" _
                       & vbNewLine & Chr(34) & "renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/4 Auflösung" & Chr(34) _
                       & vbNewLine
            Else
                sMeldung = "Insufficient memory to open the file." & vbNewLine _
                       & vbNewLine & "The file may successfully be opened with a reduced resolution." _
                       & vbNewLine & "Open > File Type: " _
                       & vbNewLine & vbNewLine & Chr(34) & "renlania/VIEW Machining Simulation (*.plfsrf) with 1/2 resolution" & Chr(34) & " or" _
                       & vbNewLine & Chr(34) & "renlania/VIEW Machining Simulation (*.plfsrf) with 1/4 resolution" & Chr(34) _
                       & vbNewLine
            End If
            MsgBox(sMeldung, MsgBoxStyle.Exclamation, Me.synoBex)
            plfall_Progressbar.Visible = False
            Return False
        End Try

        ' For outside work the reference radius for the end faces lies a tenth below the smallest
        ' radius, shifted by the deformation factor times the scaling. Radius 20, factor 10 and
        ' scaling 100 give 20 - 10 * (-100) / 1000 - 2 = 19.
        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
            H_Nullpunkt = plfsrf_MinimalerRadius - plfsrf_iDeformationFactor * (-plfsrf_ZSkalierung) / 1000 - plfsrf_MinimalerRadius / 10
            ' If the radius comes out negative, the shared deformation factor is lowered by one
            ' and the radius is computed again, once only. The lowered factor also feeds d and
            ' Z_Verschiebung below, and it stays lowered for later calls.
            If H_Nullpunkt < 0 Then
                plfsrf_iDeformationFactor = plfsrf_iDeformationFactor - 1
                H_Nullpunkt = plfsrf_MinimalerRadius - plfsrf_iDeformationFactor * (-plfsrf_ZSkalierung) / 1000 - plfsrf_MinimalerRadius / 10
            End If
        End If

        ' For inside work the reference radius lies a tenth beyond the largest radius. Radius 50,
        ' factor 10 and scaling 100 give 50 + 10 * (-100) / 1000 + 5 = 54.
        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then H_Nullpunkt = plfsrf_MaximalerRadius + plfsrf_iDeformationFactor * (-plfsrf_ZSkalierung) / 1000 + plfsrf_MaximalerRadius / 10

        'ColorArray füllen:
        d = plfsrf_ZSkalierung / 1000 * plfsrf_iDeformationFactor / 65536

        ' d turns a raw sample into a length that includes the deformation factor. ColorFactor
        ' cancels d and maps raw 0 to 65535 onto 0 to about 255, so the colour index depends only
        ' on the raw sample: 32768 gives 127.5, which CByte rounds to 128. The product must stay
        ' within 0 to 255, or CByte throws. With d = 0 every corner takes table entry 0.
        If d = 0 Then ColorFactor = 0 Else ColorFactor = (255 / 65536) / d

        'Stege--------------------------------------------------------------------------------------------
        iIndex_Stege_V = (iNumAnz_Stege + 1) * 2

        'unverformte Geometrie:
        iIndex_Stege_V = iIndex_Stege_V + (iNumAnz_Stege + 1) * 2

        ' iIndex_Stege_V counts outline segments: two per ring slot for the end rings and two for
        ' the band edges. A partial range adds six fixed frame segments and two rows of
        ' iNumAnz_Oberflaechen + 1 profile segments.
        If plfsrf_Drehen_Schnittdarstellung = True Then

            'Zusätzliche Linien für Schnittdarstellung:
            iIndex_Stege_V = iIndex_Stege_V + 6
            iIndex_Stege_V = iIndex_Stege_V + (iNumAnz_Oberflaechen + 1) * 2

            ' Two profiles (start cut and end cut) of iNumAnz_Oberflaechen + 1 points each are
            ' stored, at three floats per point here and four in plfsrf_Points_XYZR. The - 1 turns
            ' the count into an upper bound.
            ReDim plfsrf_Points(((iNumAnz_Oberflaechen + 1) * 3) * 2 - 1)

            ReDim plfsrf_Points_XYZR(((iNumAnz_Oberflaechen + 1) * 4) * 2 - 1)

        Else
            ' The full circle has no cut profiles, so both arrays get one-element placeholders.
            ReDim plfsrf_Points(0)
            ReDim plfsrf_Points_XYZR(0)
        End If

        ' Each segment takes six floats, two points of three coordinates, and the - 1 turns the
        ' float count into an upper bound.
        ReDim plfsrf_VBOOutlines(iIndex_Stege_V * 6 - 1)

        ' iY_Ende sits two below jEnde, because each quad also reads angle iY + 1, so the highest
        ' angle read is jEnde - 1. iX_Ende stops one before the last axial position for the same
        ' reason.
        iLen_TH = plfsrf_Y_TH.Length
        iY_Beginn = plfsrf_Drehen_jStart
        iY_Ende = plfsrf_Drehen_jEnde - 1 - 1
        iX_Beginn = 0
        iX_Ende = plfsrf_X_X.Length - 1 - 1
        iNumAnz_Massive = 0
        iK_6_2set0 = 0

        ' For outside work the surface sits at nominal radius plus deviation. For inside work
        ' every radius is raised by plfsrf_Tool_Height times the deformation factor.
        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then Z_Verschiebung = 0
        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then Z_Verschiebung = plfsrf_Tool_Height * plfsrf_iDeformationFactor

        iY_Vertex = 0

        '//////////////////////////////////////////////////////////////////////////////////////////////////
        'Stege und Konturen (plfsrf_VBO und plfsrf_VBOOutlines):
        '//////////////////////////////////////////////////////////////////////////////////////////////////

        '1. Schritt: alle Koordinaten berechnen und addieren: plfsrf_VBO
        'Normalen berechnen --> für Beleuchtung

        For iX = iX_Beginn To iX_Ende

            ' These are the flat offsets of rows iX and iX + 1 in plfsrf_Z_DR, which is stored row
            ' by row. With 360 angles, sample (2, 5) sits at 2 * 360 + 5 = 725.
            iX_0 = (iX + 0) * iLen_TH
            iX_1 = (iX + 1) * iLen_TH

            For iY = iY_Beginn To iY_Ende

                ' A quad's four vertices start at 4 times the running quad count. The end, band
                ' and cut loops continue the same count, so all quads sit in one contiguous
                ' buffer.
                iIndex_Massive = iNumAnz_Massive * 4

                ' The grey level is taken from the scaled sample before the tool-height shift is
                ' added, so only the deviation drives the shading.
                Z_DR_1 = d * plfsrf_Z_DR(iX_0 + (iY + 0))
                r = plfsrf_Colors_R(CByte(Z_DR_1 * ColorFactor))
                Z_DR_2 = d * plfsrf_Z_DR(iX_0 + (iY + 1))
                g = plfsrf_Colors_R(CByte(Z_DR_2 * ColorFactor))

                Z_DR_3 = d * plfsrf_Z_DR(iX_1 + (iY + 0))
                r_FB = plfsrf_Colors_R(CByte(Z_DR_3 * ColorFactor))
                Z_DR_4 = d * plfsrf_Z_DR(iX_1 + (iY + 1))
                g_FB = plfsrf_Colors_R(CByte(Z_DR_4 * ColorFactor))

                Z_DR_1 = Z_Verschiebung + Z_DR_1
                Z_DR_2 = Z_Verschiebung + Z_DR_2
                Z_DR_3 = Z_Verschiebung + Z_DR_3
                Z_DR_4 = Z_Verschiebung + Z_DR_4

                X_1 = plfsrf_X_X(iX + 0)
                ' The corners are 1 = (iX, iY), 2 = (iX, iY+1), the one named 4 = (iX+1, iY+1) and
                ' the one named 3 = (iX+1, iY). Radius times cosine gives Y, radius times sine
                ' gives Z, and the axial position gives X.
                Y_1 = (plfsrf_ZSoll(iX + 0) + Z_DR_1) * plfsrf_COS_TH(iY + 0)
                Z_1 = (plfsrf_ZSoll(iX + 0) + Z_DR_1) * plfsrf_SIN_TH(iY + 0)

                X_2 = X_1
                Y_2 = (plfsrf_ZSoll(iX + 0) + Z_DR_2) * plfsrf_COS_TH(iY + 1)
                Z_2 = (plfsrf_ZSoll(iX + 0) + Z_DR_2) * plfsrf_SIN_TH(iY + 1)

                X_3 = plfsrf_X_X(iX + 1)
                Y_4 = (plfsrf_ZSoll(iX + 1) + Z_DR_4) * plfsrf_COS_TH(iY + 1)
                Z_4 = (plfsrf_ZSoll(iX + 1) + Z_DR_4) * plfsrf_SIN_TH(iY + 1)

                X_4 = X_3
                Y_3 = (plfsrf_ZSoll(iX + 1) + Z_DR_3) * plfsrf_COS_TH(iY + 0)
                Z_3 = (plfsrf_ZSoll(iX + 1) + Z_DR_3) * plfsrf_SIN_TH(iY + 0)

                'Normale N
                'N3 berechnen
                '---------------------------------------------
                N1x = (Z_2 - Z_1)
                ' The vectors are built in stored order (Z, Y, X), matching the vertex x, y and z
                ' fields below. N3 is the cross product of edge 1→2 with the diagonal from 1 to
                ' (iX+1, iY+1).
                N1y = (Y_2 - Y_1)
                N1z = (X_2 - X_1)
                N2x = (Z_4 - Z_1)
                N2y = (Y_4 - Y_1)
                N2z = (X_3 - X_1)

                N3x = N1y * N2z - N1z * N2y
                N3y = N1z * N2x - N1x * N2z
                N3z = N1x * N2y - N1y * N2x

                L1 = Sqrt(N3x * N3x + N3y * N3y + N3z * N3z)

                'N4 berechnen
                '---------------------------------------------
                N1x = (Z_2 - Z_1)
                ' N4 crosses edge 1→2 with edge 1→(iX+1, iY). Averaging the two unit normals and
                ' normalising again gives one normal for a quad whose corners need not be
                ' coplanar. Both cross products need non-collinear corners, since a zero length
                ' makes the division non-finite.
                N1y = (Y_2 - Y_1)
                N1z = (X_2 - X_1)
                N2x = (Z_3 - Z_1)
                N2y = (Y_3 - Y_1)
                N2z = (X_4 - X_1)

                N4x = N1y * N2z - N1z * N2y
                N4y = N1z * N2x - N1x * N2z
                N4z = N1x * N2y - N1y * N2x

                L2 = Sqrt(N4x * N4x + N4y * N4y + N4z * N4z)

                nx = (N3x / L1 + N4x / L2) / 2
                ny = (N3y / L1 + N4y / L2) / 2
                nz = (N3z / L1 + N4z / L2) / 2

                L_n = Sqrt(nx * nx + ny * ny + nz * nz)

                nx = nx / L_n
                ny = ny / L_n
                nz = nz / L_n

                ' The axes are swapped when stored: vertex x takes the sine component, y the
                ' cosine component and z the axial position. The axis of revolution is therefore
                ' vertex z, which matches the bounding box built above.
                plfsrf_VBOVertexData((iIndex_Massive + 0)).x = Z_1
                plfsrf_VBOVertexData((iIndex_Massive + 0)).y = Y_1
                plfsrf_VBOVertexData((iIndex_Massive + 0)).z = X_1

                ' The same table entry fills red, green and blue, so every corner is a shade of
                ' grey.
                plfsrf_VBOVertexData((iIndex_Massive + 0)).col_r = r
                plfsrf_VBOVertexData((iIndex_Massive + 0)).col_g = r
                plfsrf_VBOVertexData((iIndex_Massive + 0)).col_b = r

                ' plfsrf_Normals keeps the flat normal of the quad for all four corners. The
                ' smoothing pass reads only this array and writes its averages into the vertex
                ' records.
                plfsrf_Normals((iIndex_Massive + 0)).nx = nx
                plfsrf_Normals((iIndex_Massive + 0)).ny = ny
                plfsrf_Normals((iIndex_Massive + 0)).nz = nz

                plfsrf_VBOVertexData((iIndex_Massive + 1)).x = Z_2
                plfsrf_VBOVertexData((iIndex_Massive + 1)).y = Y_2
                plfsrf_VBOVertexData((iIndex_Massive + 1)).z = X_2

                plfsrf_VBOVertexData((iIndex_Massive + 1)).col_r = g
                plfsrf_VBOVertexData((iIndex_Massive + 1)).col_g = g
                plfsrf_VBOVertexData((iIndex_Massive + 1)).col_b = g

                plfsrf_Normals((iIndex_Massive + 1)).nx = nx
                plfsrf_Normals((iIndex_Massive + 1)).ny = ny
                plfsrf_Normals((iIndex_Massive + 1)).nz = nz

                ' The corner order 1, 2, (iX+1, iY+1), (iX+1, iY) runs around the quad. The line
                ' indices (4q→4q+1→4q+2) and the smoothing offsets below depend on this order.
                plfsrf_VBOVertexData((iIndex_Massive + 2)).x = Z_4
                plfsrf_VBOVertexData((iIndex_Massive + 2)).y = Y_4
                plfsrf_VBOVertexData((iIndex_Massive + 2)).z = X_3

                plfsrf_VBOVertexData((iIndex_Massive + 2)).col_r = g_FB
                plfsrf_VBOVertexData((iIndex_Massive + 2)).col_g = g_FB
                plfsrf_VBOVertexData((iIndex_Massive + 2)).col_b = g_FB

                plfsrf_Normals((iIndex_Massive + 2)).nx = nx
                plfsrf_Normals((iIndex_Massive + 2)).ny = ny
                plfsrf_Normals((iIndex_Massive + 2)).nz = nz

                plfsrf_VBOVertexData((iIndex_Massive + 3)).x = Z_3
                plfsrf_VBOVertexData((iIndex_Massive + 3)).y = Y_3
                plfsrf_VBOVertexData((iIndex_Massive + 3)).z = X_4

                plfsrf_VBOVertexData((iIndex_Massive + 3)).col_r = r_FB
                plfsrf_VBOVertexData((iIndex_Massive + 3)).col_g = r_FB
                plfsrf_VBOVertexData((iIndex_Massive + 3)).col_b = r_FB

                plfsrf_Normals((iIndex_Massive + 3)).nx = nx
                plfsrf_Normals((iIndex_Massive + 3)).ny = ny
                plfsrf_Normals((iIndex_Massive + 3)).nz = nz

                iNumAnz_Massive = iNumAnz_Massive + 1

            Next

            ' For the full circle, one more quad per row closes the seam between the last angle
            ' used (iY_Ende + 1) and the first (iY_Beginn). It keeps the same corner order, with
            ' the last angle in the role of iY and the first in the role of iY + 1.
            If plfsrf_Drehen_Schnittdarstellung = False Then

                iX_0 = (iX + 0) * iLen_TH
                iX_1 = (iX + 1) * iLen_TH

                iIndex_Massive = iNumAnz_Massive * 4

                Z_DR_1 = d * plfsrf_Z_DR(iX_0 + iY_Ende + 1)
                r = plfsrf_Colors_R(CByte(Z_DR_1 * ColorFactor))
                Z_DR_2 = d * plfsrf_Z_DR(iX_0 + iY_Beginn)
                g = plfsrf_Colors_R(CByte(Z_DR_2 * ColorFactor))

                Z_DR_3 = d * plfsrf_Z_DR(iX_1 + iY_Ende + 1)
                r_FB = plfsrf_Colors_R(CByte(Z_DR_3 * ColorFactor))
                Z_DR_4 = d * plfsrf_Z_DR(iX_1 + iY_Beginn)
                g_FB = plfsrf_Colors_R(CByte(Z_DR_4 * ColorFactor))

                Z_DR_1 = Z_Verschiebung + Z_DR_1
                Z_DR_2 = Z_Verschiebung + Z_DR_2
                Z_DR_3 = Z_Verschiebung + Z_DR_3
                Z_DR_4 = Z_Verschiebung + Z_DR_4

                X_1 = plfsrf_X_X(iX + 0)
                Y_1 = (plfsrf_ZSoll(iX + 0) + Z_DR_1) * plfsrf_COS_TH(iY_Ende + 1)
                Z_1 = (plfsrf_ZSoll(iX + 0) + Z_DR_1) * plfsrf_SIN_TH(iY_Ende + 1)

                X_2 = X_1
                Y_2 = (plfsrf_ZSoll(iX + 0) + Z_DR_2) * plfsrf_COS_TH(iY_Beginn)
                Z_2 = (plfsrf_ZSoll(iX + 0) + Z_DR_2) * plfsrf_SIN_TH(iY_Beginn)

                X_3 = plfsrf_X_X(iX + 1)
                Y_4 = (plfsrf_ZSoll(iX + 1) + Z_DR_4) * plfsrf_COS_TH(iY_Beginn)
                Z_4 = (plfsrf_ZSoll(iX + 1) + Z_DR_4) * plfsrf_SIN_TH(iY_Beginn)

                X_4 = plfsrf_X_X(iX + 1)
                Y_3 = (plfsrf_ZSoll(iX + 1) + Z_DR_3) * plfsrf_COS_TH(iY_Ende + 1)
                Z_3 = (plfsrf_ZSoll(iX + 1) + Z_DR_3) * plfsrf_SIN_TH(iY_Ende + 1)

                'Normale N
                'N3 berechnen
                '---------------------------------------------
                N1x = (Z_2 - Z_1)
                N1y = (Y_2 - Y_1)
                N1z = (X_2 - X_1)
                N2x = (Z_4 - Z_1)
                N2y = (Y_4 - Y_1)
                N2z = (X_3 - X_1)

                N3x = N1y * N2z - N1z * N2y
                N3y = N1z * N2x - N1x * N2z
                N3z = N1x * N2y - N1y * N2x

                L1 = Sqrt(N3x * N3x + N3y * N3y + N3z * N3z)

                'N4 berechnen
                '---------------------------------------------
                N1x = (Z_2 - Z_1)
                N1y = (Y_2 - Y_1)
                N1z = (X_2 - X_1)
                N2x = (Z_3 - Z_1)
                N2y = (Y_3 - Y_1)
                N2z = (X_4 - X_1)

                N4x = N1y * N2z - N1z * N2y
                N4y = N1z * N2x - N1x * N2z
                N4z = N1x * N2y - N1y * N2x

                L2 = Sqrt(N4x * N4x + N4y * N4y + N4z * N4z)

                nx = (N3x / L1 + N4x / L2) / 2
                ny = (N3y / L1 + N4y / L2) / 2
                nz = (N3z / L1 + N4z / L2) / 2

                L_n = Sqrt(nx * nx + ny * ny + nz * nz)

                nx = nx / L_n
                ny = ny / L_n
                nz = nz / L_n

                ' This branch fills one struct and copies it whole into each slot. Only position
                ' and colour change between corners; the normal is shared.
                Vertex_V.x = Z_1
                Vertex_V.y = Y_1
                Vertex_V.z = X_1

                Vertex_V.col_r = r
                Vertex_V.col_g = r
                Vertex_V.col_b = r

                Normal.nx = nx
                Normal.ny = ny
                Normal.nz = nz

                plfsrf_VBOVertexData((iIndex_Massive + 0)) = Vertex_V
                plfsrf_Normals((iIndex_Massive + 0)) = Normal

                Vertex_V.x = Z_2
                Vertex_V.y = Y_2
                Vertex_V.z = X_2

                Vertex_V.col_r = g
                Vertex_V.col_g = g
                Vertex_V.col_b = g

                plfsrf_VBOVertexData((iIndex_Massive + 1)) = Vertex_V
                plfsrf_Normals((iIndex_Massive + 1)) = Normal

                Vertex_V.x = Z_4
                Vertex_V.y = Y_4
                Vertex_V.z = X_3

                Vertex_V.col_r = g_FB
                Vertex_V.col_g = g_FB
                Vertex_V.col_b = g_FB

                plfsrf_VBOVertexData((iIndex_Massive + 2)) = Vertex_V
                plfsrf_Normals((iIndex_Massive + 2)) = Normal

                Vertex_V.x = Z_3
                Vertex_V.y = Y_3
                Vertex_V.z = X_4

                Vertex_V.col_r = r_FB
                Vertex_V.col_g = r_FB
                Vertex_V.col_b = r_FB

                plfsrf_VBOVertexData((iIndex_Massive + 3)) = Vertex_V
                plfsrf_Normals((iIndex_Massive + 3)) = Normal

                iNumAnz_Massive = iNumAnz_Massive + 1

            Else
                ' For a partial range the seam slot is still filled, here with four vertices at
                ' the origin. This keeps every row at exactly iNumAnz_Stege + 1 quads, so the
                ' stride arithmetic further down holds.
                iIndex_Massive = iNumAnz_Massive * 4
                Vertex_V.x = 0
                Vertex_V.y = 0
                Vertex_V.z = 0
                plfsrf_VBOVertexData((iIndex_Massive + 0)) = Vertex_V
                plfsrf_VBOVertexData((iIndex_Massive + 1)) = Vertex_V
                plfsrf_VBOVertexData((iIndex_Massive + 2)) = Vertex_V
                plfsrf_VBOVertexData((iIndex_Massive + 3)) = Vertex_V
                iNumAnz_Massive = iNumAnz_Massive + 1

            End If

            'geänderte Schrittweite
            If plfall_bShowProgress Then
                ' Progress advances every hundredth row from 80 toward 92; row 100 of 0 to 199
                ' gives 80 + CInt(1200 / 199) = 86.
                If iX Mod 100 = 0 Then
                    plfall_Progressbar.Value = 80 + CInt((12 * (iX - iX_Beginn)) / (iX_Ende - iX_Beginn))
                    VP.Invalidate()
                    Refresh()
                End If
            End If

        Next

        'Normalen von unteren und oberen Linien anpassen ---------------------------------------------------------------

        For iX = 0 To iNumAnz_Oberflaechen - 1

            For iY = 0 To iNumAnz_Stege

                ' The four quads that meet at grid point (iX+1, iY+1) each hold a copy of it:
                ' corner 2 of (iX, iY), corner 3 of (iX, iY+1), corner 0 of (iX+1, iY+1) and
                ' corner 1 of (iX+1, iY). Rows lie (iNumAnz_Stege + 1) * 4 vertices apart, so with
                ' 360 slots quad (1, 2) starts at vertex 1448.
                iIndex_N1 = (iX * (iNumAnz_Stege + 1) * 4) + ((iY + 0) * 4) + 2
                iIndex_N2 = (iX * (iNumAnz_Stege + 1) * 4) + ((iY + 1) * 4) + 3
                iIndex_N3 = ((iX + 1) * (iNumAnz_Stege + 1) * 4) + ((iY + 1) * 4) + 0
                iIndex_N4 = ((iX + 1) * (iNumAnz_Stege + 1) * 4) + ((iY + 0) * 4) + 1

                ' At the last slot of a row, the neighbour in angle is slot 0 of the same row, so
                ' the average wraps across the seam or placeholder.
                If iY = iNumAnz_Stege Then
                    iIndex_N1 = (iX * (iNumAnz_Stege + 1) * 4) + ((iY + 0) * 4) + 2
                    iIndex_N2 = (iX * (iNumAnz_Stege + 1) * 4) + 0 + 3
                    iIndex_N3 = ((iX + 1) * (iNumAnz_Stege + 1) * 4) + 0 + 0
                    iIndex_N4 = ((iX + 1) * (iNumAnz_Stege + 1) * 4) + ((iY + 0) * 4) + 1
                End If

                'Vertex 1
                nx = (plfsrf_Normals(iIndex_N1).nx + plfsrf_Normals(iIndex_N2).nx + plfsrf_Normals(iIndex_N3).nx + plfsrf_Normals(iIndex_N4).nx) / 4
                ny = (plfsrf_Normals(iIndex_N1).ny + plfsrf_Normals(iIndex_N2).ny + plfsrf_Normals(iIndex_N3).ny + plfsrf_Normals(iIndex_N4).ny) / 4
                nz = (plfsrf_Normals(iIndex_N1).nz + plfsrf_Normals(iIndex_N2).nz + plfsrf_Normals(iIndex_N3).nz + plfsrf_Normals(iIndex_N4).nz) / 4

                plfsrf_VBOVertexData(iIndex_N1).nx = nx
                plfsrf_VBOVertexData(iIndex_N1).ny = ny
                plfsrf_VBOVertexData(iIndex_N1).nz = nz

                plfsrf_VBOVertexData(iIndex_N2).nx = nx
                plfsrf_VBOVertexData(iIndex_N2).ny = ny
                plfsrf_VBOVertexData(iIndex_N2).nz = nz

                plfsrf_VBOVertexData(iIndex_N3).nx = nx
                plfsrf_VBOVertexData(iIndex_N3).ny = ny
                plfsrf_VBOVertexData(iIndex_N3).nz = nz

                plfsrf_VBOVertexData(iIndex_N4).nx = nx
                plfsrf_VBOVertexData(iIndex_N4).ny = ny
                plfsrf_VBOVertexData(iIndex_N4).nz = nz

            Next

        Next

        If plfall_bShowProgress Then
            ' The progress bar reaches 100 once the averaged normals are written.
            plfall_Progressbar.Value = 100
            VP.Invalidate()
            Refresh()
        End If

        'Normalen von seitlichen Kantenlinien anpassen ---------------------------------------------------------------

        For iY = 0 To iNumAnz_Stege

            ' The first axial ring (corners 0 and 1 of row 0) has no quad before it. Its corners
            ' copy the averaged normals of corners 3 and 2 of the same quad, which belong to the
            ' next ring.
            iIndex_N1 = iY * 4 + 0
            iIndex_N2 = iY * 4 + 1
            iIndex_N3 = iY * 4 + 2
            iIndex_N4 = iY * 4 + 3

            plfsrf_VBOVertexData(iIndex_N1).nx = plfsrf_VBOVertexData(iIndex_N4).nx
            plfsrf_VBOVertexData(iIndex_N1).ny = plfsrf_VBOVertexData(iIndex_N4).ny
            plfsrf_VBOVertexData(iIndex_N1).nz = plfsrf_VBOVertexData(iIndex_N4).nz

            plfsrf_VBOVertexData(iIndex_N2).nx = plfsrf_VBOVertexData(iIndex_N3).nx
            plfsrf_VBOVertexData(iIndex_N2).ny = plfsrf_VBOVertexData(iIndex_N3).ny
            plfsrf_VBOVertexData(iIndex_N2).nz = plfsrf_VBOVertexData(iIndex_N3).nz

        Next


        '//////////////////////////////////////////////////////////////////////////////////////////////////
        'Konturen:
        '//////////////////////////////////////////////////////////////////////////////////////////////////

        '-------- linke und rechte Kante außen --------

        Vertex_V.nx = 0
        ' The end-face quads share a fixed normal along negative vertex z, the axial direction.
        ' Their axial position is read back from vertex 0, the first ring.
        Vertex_V.ny = 0
        Vertex_V.nz = -1

        X_1 = plfsrf_VBOVertexData(0).z

        Vertex_V.z = X_1
        X_2 = X_1
        ' This records where the left end quads begin, so the band loop can find their corners on
        ' the reference radius.
        iX_0_Kante = iNumAnz_Massive

        'Kante 1 / links ................................................................

        'Kante 1 in plfsrf_VBO "kreieren"
        For iY = 0 To iNumAnz_Stege - iStart

            ' Each ring slot gets one quad from the surface edge at the first axial position down
            ' to the reference radius. In the full circle the last slot would reach angle index
            ' iNumAnz_Stege + 1, equal to the table length, so it wraps to index 0.
            iIndex_Massive = iNumAnz_Massive * 4

            'Y_4/Z_4 und Y_3/Z_3 berechnen
            If iY = iNumAnz_Stege - 0 Then
                Y_4 = H_Nullpunkt * plfsrf_COS_TH(0)
                Z_4 = H_Nullpunkt * plfsrf_SIN_TH(0)
                Y_3 = H_Nullpunkt * plfsrf_COS_TH(iY + iY_Beginn + 0)
                Z_3 = H_Nullpunkt * plfsrf_SIN_TH(iY + iY_Beginn + 0)
            Else
                Y_4 = H_Nullpunkt * plfsrf_COS_TH(iY + iY_Beginn + 1)
                Z_4 = H_Nullpunkt * plfsrf_SIN_TH(iY + iY_Beginn + 1)
                Y_3 = H_Nullpunkt * plfsrf_COS_TH(iY + iY_Beginn + 0)
                Z_3 = H_Nullpunkt * plfsrf_SIN_TH(iY + iY_Beginn + 0)
            End If

            'Offset für plfsrf_VBO berechnen
            Y_1 = plfsrf_VBOVertexData((iY * 4 + 0)).y
            ' The surface points are corners 0 and 1 of quad (0, iY), which are the first ring at
            ' angles iY and iY + 1. They also make up the outline segment for this slot.
            Z_1 = plfsrf_VBOVertexData((iY * 4 + 0)).x

            Y_2 = plfsrf_VBOVertexData((iY * 4 + 1)).y
            Z_2 = plfsrf_VBOVertexData((iY * 4 + 1)).x

            ' Outline points use the same swapped order as the vertices: sine component, cosine
            ' component, axial.
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = Z_1 'Linie 1
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = Y_1
            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = X_1

            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = Z_2 'Linie 1
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = Y_2
            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = X_2

            iK_6_2set0 = iK_6_2set0 + 6

            Vertex_V.y = Y_1
            Vertex_V.x = Z_1

            ' Surface corners get plfsrf_MinColor and reference-radius corners get
            ' plfsrf_MaxColor, so each end quad runs from one colour to the other in the radial
            ' direction.
            Vertex_V.col_r = plfsrf_MinColor
            Vertex_V.col_g = plfsrf_MinColor
            Vertex_V.col_b = plfsrf_MinColor

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.y = Y_2
            Vertex_V.x = Z_2

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V
            plfsrf_Normals(iIndex_Massive) = Normal

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.y = Y_4
            Vertex_V.x = Z_4

            Vertex_V.col_r = plfsrf_MaxColor
            Vertex_V.col_g = plfsrf_MaxColor
            Vertex_V.col_b = plfsrf_MaxColor

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V
            plfsrf_Normals(iIndex_Massive) = Normal

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.y = Y_3
            Vertex_V.x = Z_3

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V
            plfsrf_Normals(iIndex_Massive) = Normal

            iNumAnz_Massive = iNumAnz_Massive + 1

        Next

        'Kante 2 rechts -------------------------------------------------------------------

        Vertex_V.nx = 0
        Vertex_V.ny = 0
        Vertex_V.nz = -1

        ' iX is reused as the number of the first quad in the last surface row. Corner 3 of that
        ' quad holds the axial position of the last ring.
        iX = (iNumAnz_Oberflaechen - 1) * (iNumAnz_Stege + 1)
        X_1 = plfsrf_VBOVertexData(iX * 4 + 3).z

        Vertex_V.z = X_1
        X_2 = X_1
        ' This records where the right end quads begin, for the band loop.
        iX_1_Kante = iNumAnz_Massive

        For iY = 0 To iNumAnz_Stege - iStart

            iIndex_Massive = iNumAnz_Massive * 4

            'Y_4/Z_4 und Y_3/Z_3 berechnen
            If iY = iNumAnz_Stege - 0 Then
                Y_4 = H_Nullpunkt * plfsrf_COS_TH(0)
                Z_4 = H_Nullpunkt * plfsrf_SIN_TH(0)
                Y_3 = H_Nullpunkt * plfsrf_COS_TH(iY + iY_Beginn + 0)
                Z_3 = H_Nullpunkt * plfsrf_SIN_TH(iY + iY_Beginn + 0)
            Else
                Y_4 = H_Nullpunkt * plfsrf_COS_TH(iY + iY_Beginn + 1)
                Z_4 = H_Nullpunkt * plfsrf_SIN_TH(iY + iY_Beginn + 1)
                Y_3 = H_Nullpunkt * plfsrf_COS_TH(iY + iY_Beginn + 0)
                Z_3 = H_Nullpunkt * plfsrf_SIN_TH(iY + iY_Beginn + 0)
            End If

            'Offset für plfsrf_VBO berechnen
            im = (iY + iX) * 4 + 2
            Y_1 = plfsrf_VBOVertexData(im + 1).y
            Z_1 = plfsrf_VBOVertexData(im + 1).x

            Y_2 = plfsrf_VBOVertexData(im).y
            Z_2 = plfsrf_VBOVertexData(im).x

            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = Z_1 'Linie 2
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = Y_1
            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = X_1

            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = Z_2 'Linie 2
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = Y_2
            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = X_2

            iK_6_2set0 = iK_6_2set0 + 6

            Vertex_V.y = Y_1
            Vertex_V.x = Z_1

            Vertex_V.col_r = plfsrf_MinColor
            Vertex_V.col_g = plfsrf_MinColor
            Vertex_V.col_b = plfsrf_MinColor

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.y = Y_2
            Vertex_V.x = Z_2

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.y = Y_4
            Vertex_V.x = Z_4

            Vertex_V.col_r = plfsrf_MaxColor
            Vertex_V.col_g = plfsrf_MaxColor
            Vertex_V.col_b = plfsrf_MaxColor

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.y = Y_3
            Vertex_V.x = Z_3

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iNumAnz_Massive = iNumAnz_Massive + 1

        Next


        '-------- bei Schnittdarstellung richtige Kanten festlegen --------
        Vertex_V.col_r = plfsrf_MaxColor
        Vertex_V.col_g = plfsrf_MaxColor
        Vertex_V.col_b = plfsrf_MaxColor

        ' The band along the reference radius joins the two end faces with one quad per ring slot,
        ' for both full and partial ranges. Its corners are the reference-radius corners of the
        ' matching left and right end quads.
        For iY = 0 To iNumAnz_Stege

            If iY = 0 Then
                iKante_Start = iNumAnz_Massive
            End If

            If iY = iNumAnz_Stege Then
                iKante_Ende = iNumAnz_Massive
            End If

            iIndex_Massive = iNumAnz_Massive * 4

            ' Corner 2 of an end quad lies at angle iY + 1 and corner 3 at angle iY, both on the
            ' reference radius. If the left quads start at quad 36000, slot 5 has its corner 2 at
            ' vertex 36005 * 4 + 2 = 144022.
            iIndex_Kante_links = (iX_0_Kante + iY) * 4 + 2
            iIndex_Kante_rechts = (iX_1_Kante + iY) * 4 + 2

            '-------------------------------------------------
            'Punkte
            Z_1 = plfsrf_VBOVertexData(iIndex_Kante_links + 1).x
            Y_1 = plfsrf_VBOVertexData(iIndex_Kante_links + 1).y
            X_1 = plfsrf_VBOVertexData(iIndex_Kante_links + 1).z

            Z_2 = plfsrf_VBOVertexData(iIndex_Kante_links).x
            Y_2 = plfsrf_VBOVertexData(iIndex_Kante_links).y
            X_2 = plfsrf_VBOVertexData(iIndex_Kante_links).z

            Z_4 = plfsrf_VBOVertexData(iIndex_Kante_rechts).x
            Y_4 = plfsrf_VBOVertexData(iIndex_Kante_rechts).y
            X_3 = plfsrf_VBOVertexData(iIndex_Kante_rechts).z

            Z_3 = plfsrf_VBOVertexData(iIndex_Kante_rechts + 1).x
            Y_3 = plfsrf_VBOVertexData(iIndex_Kante_rechts + 1).y
            X_4 = plfsrf_VBOVertexData(iIndex_Kante_rechts + 1).z

            ' Each slot adds two outline segments, tracing the reference circle at both axial
            ' ends.
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = Z_1 'Linie 5
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = Y_1
            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = X_1

            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = Z_2 'Linie 5
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = Y_2
            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = X_2

            iK_6_2set0 = iK_6_2set0 + 6

            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = Z_4 'Linie 6
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = Y_4
            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = X_3

            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = Z_3 'Linie 6
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = Y_3
            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = X_4

            iK_6_2set0 = iK_6_2set0 + 6

            '-------------------------------------------------

            N1x = (Z_2 - Z_1)
            ' One cross product is enough here. The band corners are two points at equal radius
            ' and opposite angles at each of two axial positions, so the quad is a planar
            ' rectangle.
            N1y = (Y_2 - Y_1)
            N1z = (X_2 - X_1)
            N2x = (Z_4 - Z_1)
            N2y = (Y_4 - Y_1)
            N2z = (X_3 - X_1)

            N3x = N1y * N2z - N1z * N2y
            N3y = N1z * N2x - N1x * N2z
            N3z = N1x * N2y - N1y * N2x

            L1 = Sqrt(N3x * N3x + N3y * N3y + N3z * N3z)

            Vertex_V.nx = N3x / L1
            Vertex_V.ny = N3y / L1
            Vertex_V.nz = N3z / L1

            Vertex_V.x = Z_1
            Vertex_V.y = Y_1
            Vertex_V.z = X_1

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.x = Z_2
            Vertex_V.y = Y_2
            Vertex_V.z = X_2

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.x = Z_4
            Vertex_V.y = Y_4
            Vertex_V.z = X_3

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iIndex_Massive = iIndex_Massive + 1

            Vertex_V.x = Z_3
            Vertex_V.y = Y_3
            Vertex_V.z = X_4

            plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

            iNumAnz_Massive = iNumAnz_Massive + 1

        Next

        '//////////////////////////////////////////////////////////////////////////////////////////////////
        'Schnittdarstellung
        '//////////////////////////////////////////////////////////////////////////////////////////////////

        If plfsrf_Drehen_Schnittdarstellung = True Then

            ' Six fixed segments frame the cut faces. At each end ring there is a radial line from
            ' the surface to the reference radius at the start angle and one at the end angle. Two
            ' more run axially along the reference radius at both angles. The surface points use
            ' the quad formula: nominal + shift + d * sample.
            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = plfsrf_X_X(0)
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = (plfsrf_ZSoll(0) + Z_Verschiebung + d * plfsrf_Z_DR(0 * iLen_TH + iY_Beginn)) * plfsrf_COS_TH(iY_Beginn)
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = (plfsrf_ZSoll(0) + Z_Verschiebung + d * plfsrf_Z_DR(0 * iLen_TH + iY_Beginn)) * plfsrf_SIN_TH(iY_Beginn)

            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = plfsrf_X_X(0)
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = H_Nullpunkt * plfsrf_COS_TH(iY_Beginn)
            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Beginn)

            iK_6_2set0 = iK_6_2set0 + 6

            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = plfsrf_X_X(0)
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = (plfsrf_ZSoll(0) + Z_Verschiebung + d * plfsrf_Z_DR(0 * iLen_TH + iY_Ende + 1)) * plfsrf_COS_TH(iY_Ende + 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = (plfsrf_ZSoll(0) + Z_Verschiebung + d * plfsrf_Z_DR(0 * iLen_TH + iY_Ende + 1)) * plfsrf_SIN_TH(iY_Ende + 1)

            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = plfsrf_X_X(0)
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = H_Nullpunkt * plfsrf_COS_TH(iY_Ende + 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Ende + 1)

            iK_6_2set0 = iK_6_2set0 + 6

            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = plfsrf_X_X(plfsrf_X_X.Length - 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = (plfsrf_ZSoll(iNumAnz_Oberflaechen) + Z_Verschiebung + d * plfsrf_Z_DR(iNumAnz_Oberflaechen * iLen_TH + iY_Beginn)) * plfsrf_COS_TH(iY_Beginn)
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = (plfsrf_ZSoll(iNumAnz_Oberflaechen) + Z_Verschiebung + d * plfsrf_Z_DR(iNumAnz_Oberflaechen * iLen_TH + iY_Beginn)) * plfsrf_SIN_TH(iY_Beginn)

            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = plfsrf_X_X(plfsrf_X_X.Length - 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = H_Nullpunkt * plfsrf_COS_TH(iY_Beginn)
            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Beginn)

            iK_6_2set0 = iK_6_2set0 + 6

            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = plfsrf_X_X(plfsrf_X_X.Length - 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = (plfsrf_ZSoll(iNumAnz_Oberflaechen) + Z_Verschiebung + d * plfsrf_Z_DR(iNumAnz_Oberflaechen * iLen_TH + iY_Ende + 1)) * plfsrf_COS_TH(iY_Ende + 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = (plfsrf_ZSoll(iNumAnz_Oberflaechen) + Z_Verschiebung + d * plfsrf_Z_DR(iNumAnz_Oberflaechen * iLen_TH + iY_Ende + 1)) * plfsrf_SIN_TH(iY_Ende + 1)

            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = plfsrf_X_X(plfsrf_X_X.Length - 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = H_Nullpunkt * plfsrf_COS_TH(iY_Ende + 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Ende + 1)

            iK_6_2set0 = iK_6_2set0 + 6

            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = plfsrf_X_X(0)
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = H_Nullpunkt * plfsrf_COS_TH(iY_Beginn)
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Beginn)

            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = plfsrf_X_X(plfsrf_X_X.Length - 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = H_Nullpunkt * plfsrf_COS_TH(iY_Beginn)
            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Beginn)

            iK_6_2set0 = iK_6_2set0 + 6

            plfsrf_VBOOutlines((iK_6_2set0 + 2)) = plfsrf_X_X(0)
            plfsrf_VBOOutlines((iK_6_2set0 + 1)) = H_Nullpunkt * plfsrf_COS_TH(iY_Ende + 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 0)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Ende + 1)

            plfsrf_VBOOutlines((iK_6_2set0 + 5)) = plfsrf_X_X(plfsrf_X_X.Length - 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 4)) = H_Nullpunkt * plfsrf_COS_TH(iY_Ende + 1)
            plfsrf_VBOOutlines((iK_6_2set0 + 3)) = H_Nullpunkt * plfsrf_SIN_TH(iY_Ende + 1)

            iK_6_2set0 = iK_6_2set0 + 6

            'Stege erzeugen:
            iIndex_Kreis_max = (iY_Ende - iY_Beginn + 2) * 4

            ' iIndex_Kreis_max is the vertex stride of one surface row. iY_Ende - iY_Beginn + 2
            ' equals iNumAnz_Stege + 1 slots, so 180 regular quads plus the placeholder give 181 *
            ' 4 = 724. iK_2 and iK_3 are write positions shared by both cut faces, so the end
            ' profile follows the start profile.
            iK_2 = 0
            iK_3 = 0

            'Set0
            Y_Kante = H_Nullpunkt * plfsrf_COS_TH(iY_Beginn)
            Z_Kante = H_Nullpunkt * plfsrf_SIN_TH(iY_Beginn)

            For iX = 0 To iNumAnz_Oberflaechen - 1

                iIndex_Massive = iNumAnz_Massive * 4

                '1. --- linker Punkt -------------------------

                Z_1 = plfsrf_VBOVertexData(iX * iIndex_Kreis_max + 0).x
                Y_1 = plfsrf_VBOVertexData(iX * iIndex_Kreis_max + 0).y
                X_1 = plfsrf_VBOVertexData(iX * iIndex_Kreis_max + 0).z

                '2. --- rechter Punkt -------------------------

                Z_2 = plfsrf_VBOVertexData(iX * iIndex_Kreis_max + 3).x
                Y_2 = plfsrf_VBOVertexData(iX * iIndex_Kreis_max + 3).y
                X_2 = plfsrf_VBOVertexData(iX * iIndex_Kreis_max + 3).z

                '3. --------- Punkte -----------------

                plfsrf_Points(iK_2 + 0) = Z_1
                plfsrf_Points(iK_2 + 1) = Y_1
                plfsrf_Points(iK_2 + 2) = X_1

                iK_2 = iK_2 + 3

                iX_0 = (iX + iX_Beginn + 0) * iLen_TH

                iY = iY_Beginn
                plfsrf_Points_XYZR(iK_3 + 2) = plfsrf_X_X(iX + iX_Beginn)
                ' These positions leave out d, the deformation factor and the tool-height shift.
                ' The sample is scaled by plfsrf_ZSkalierung / 65535 and offset by
                ' plfsrf_ZSkalierung_MaxZ. That value divided by 1000 is added to the nominal
                ' radius, and the undivided value is kept as the fourth entry. Sample 65535,
                ' scaling 100 and offset -50 give 50, a radius of nominal + 0.05, and a fourth
                ' entry of 50.
                plfsrf_Points_XYZR(iK_3 + 1) = (plfsrf_ZSoll(iX + iX_Beginn) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_COS_TH(iY)
                plfsrf_Points_XYZR(iK_3 + 0) = (plfsrf_ZSoll(iX + iX_Beginn) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_SIN_TH(iY)
                plfsrf_Points_XYZR(iK_3 + 3) = (plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ
                iK_3 = iK_3 + 4

                If iX = iNumAnz_Oberflaechen - 1 Then
                    plfsrf_Points(iK_2 + 0) = Z_2
                    plfsrf_Points(iK_2 + 1) = Y_2
                    plfsrf_Points(iK_2 + 2) = X_2

                    iK_2 = iK_2 + 3

                    iX_0 = (iX + 1) * iLen_TH

                    iY = iY_Beginn
                    plfsrf_Points_XYZR(iK_3 + 2) = plfsrf_X_X(iX + 1 + iX_Beginn)
                    plfsrf_Points_XYZR(iK_3 + 1) = (plfsrf_ZSoll(iX + iX_Beginn + 1) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_COS_TH(iY)
                    plfsrf_Points_XYZR(iK_3 + 0) = (plfsrf_ZSoll(iX + iX_Beginn + 1) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_SIN_TH(iY)
                    plfsrf_Points_XYZR(iK_3 + 3) = (plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ
                    iK_3 = iK_3 + 4

                End If


                ' The outline segment follows the drawn surface profile along the cut.
                plfsrf_VBOOutlines((iK_6_2set0 + 0)) = Z_1
                plfsrf_VBOOutlines((iK_6_2set0 + 1)) = Y_1
                plfsrf_VBOOutlines((iK_6_2set0 + 2)) = X_1

                plfsrf_VBOOutlines((iK_6_2set0 + 3)) = Z_2
                plfsrf_VBOOutlines((iK_6_2set0 + 4)) = Y_2
                plfsrf_VBOOutlines((iK_6_2set0 + 5)) = X_2

                iK_6_2set0 = iK_6_2set0 + 6

                ' The two inner corners take the reference point at the axial positions of the two
                ' surface points. This makes the quad a strip of the cut face from the surface
                ' down to the reference radius.
                X_3 = X_2
                Y_4 = Y_Kante
                Z_4 = Z_Kante
                X_4 = X_1
                Y_3 = Y_Kante
                Z_3 = Z_Kante

                ' Every corner of this face lies in the plane through the axis at the start angle.
                ' The normal is therefore computed once, for row 0, and stays in Vertex_V for the
                ' other rows, replacing the band normal it held before.
                If iX = 0 Then

                    N1x = (Z_2 - Z_1)
                    N1y = (Y_2 - Y_1)
                    N1z = (X_2 - X_1)
                    N2x = (Z_4 - Z_1)
                    N2y = (Y_4 - Y_1)
                    N2z = (X_3 - X_1)

                    N3x = N1y * N2z - N1z * N2y
                    N3y = N1z * N2x - N1x * N2z
                    N3z = N1x * N2y - N1y * N2x

                    L1 = Sqrt(N3x * N3x + N3y * N3y + N3z * N3z)

                    'N4 berechnen
                    '---------------------------------------------

                    N1x = (Z_2 - Z_1)
                    N1y = (Y_2 - Y_1)
                    N1z = (X_2 - X_1)
                    N2x = (Z_3 - Z_1)
                    N2y = (Y_3 - Y_1)
                    N2z = (X_4 - X_1)

                    N4x = N1y * N2z - N1z * N2y
                    N4y = N1z * N2x - N1x * N2z
                    N4z = N1x * N2y - N1y * N2x

                    L2 = Sqrt(N4x * N4x + N4y * N4y + N4z * N4z)

                    nx = (N3x / L1 + N4x / L2) / 2
                    ny = (N3y / L1 + N4y / L2) / 2
                    nz = (N3z / L1 + N4z / L2) / 2

                    L_n = Sqrt(nx * nx + ny * ny + nz * nz)

                    nx = nx / L_n
                    ny = ny / L_n
                    nz = nz / L_n

                    Vertex_V.nx = nx
                    Vertex_V.ny = ny
                    Vertex_V.nz = nz

                End If

                Vertex_V.x = Z_1
                Vertex_V.y = Y_1
                Vertex_V.z = X_1

                ' Surface corners get plfsrf_MinColor and the reference corners get
                ' plfsrf_MaxColor, as on the end faces.
                Vertex_V.col_r = plfsrf_MinColor
                Vertex_V.col_g = plfsrf_MinColor
                Vertex_V.col_b = plfsrf_MinColor

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

                iIndex_Massive = iIndex_Massive + 1

                Vertex_V.x = Z_2
                Vertex_V.y = Y_2
                Vertex_V.z = X_2

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

                iIndex_Massive = iIndex_Massive + 1

                Vertex_V.x = Z_4
                Vertex_V.y = Y_4
                Vertex_V.z = X_3

                Vertex_V.col_r = plfsrf_MaxColor
                Vertex_V.col_g = plfsrf_MaxColor
                Vertex_V.col_b = plfsrf_MaxColor

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

                iIndex_Massive = iIndex_Massive + 1

                Vertex_V.x = Z_3
                Vertex_V.y = Y_3
                Vertex_V.z = X_4

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

                iNumAnz_Massive = iNumAnz_Massive + 1

            Next

            'Set1
            Y_Kante = H_Nullpunkt * plfsrf_COS_TH(iY_Ende + 1)
            ' The end cut face uses the same construction at the last angle used, iY_Ende + 1, and
            ' its points continue after the start profile in both arrays.
            Z_Kante = H_Nullpunkt * plfsrf_SIN_TH(iY_Ende + 1)

            For iX = 0 To iNumAnz_Oberflaechen - 1

                iIndex_Massive = iNumAnz_Massive * 4

                '1. --- linker Punkt -------------------------

                Z_1 = plfsrf_VBOVertexData((iX + 1) * iIndex_Kreis_max - 8 + 1).x
                ' (iX + 1) * stride - 8 is where the second-last slot of row iX starts, the last
                ' regular quad before the placeholder. Its corners 1 and 2 are the surface points
                ' at the end angle for axial positions iX and iX + 1. With a stride of 724, row 0
                ' reads vertices 717 and 718.
                Y_1 = plfsrf_VBOVertexData((iX + 1) * iIndex_Kreis_max - 8 + 1).y
                X_1 = plfsrf_VBOVertexData((iX + 1) * iIndex_Kreis_max - 8 + 1).z

                '2. --- rechter Punkt -------------------------

                Z_2 = plfsrf_VBOVertexData((iX + 1) * iIndex_Kreis_max - 8 + 2).x
                Y_2 = plfsrf_VBOVertexData((iX + 1) * iIndex_Kreis_max - 8 + 2).y
                X_2 = plfsrf_VBOVertexData((iX + 1) * iIndex_Kreis_max - 8 + 2).z

                '3. --------- Punkte -----------------

                plfsrf_Points(iK_2 + 0) = Z_1
                plfsrf_Points(iK_2 + 1) = Y_1
                plfsrf_Points(iK_2 + 2) = X_1

                iK_2 = iK_2 + 3

                iX_0 = (iX + iX_Beginn + 0) * iLen_TH

                iY = iY_Ende + 1
                plfsrf_Points_XYZR(iK_3 + 2) = plfsrf_X_X(iX + iX_Beginn)
                plfsrf_Points_XYZR(iK_3 + 1) = (plfsrf_ZSoll(iX + iX_Beginn) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_COS_TH(iY)
                plfsrf_Points_XYZR(iK_3 + 0) = (plfsrf_ZSoll(iX + iX_Beginn) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_SIN_TH(iY)
                plfsrf_Points_XYZR(iK_3 + 3) = (plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ
                iK_3 = iK_3 + 4

                If iX = iNumAnz_Oberflaechen - 1 Then
                    plfsrf_Points(iK_2 + 0) = Z_2
                    plfsrf_Points(iK_2 + 1) = Y_2
                    plfsrf_Points(iK_2 + 2) = X_2

                    iK_2 = iK_2 + 3

                    iX_0 = (iX + 1) * iLen_TH

                    iY = iY_Ende + 1
                    plfsrf_Points_XYZR(iK_3 + 2) = plfsrf_X_X(iX + 1 + iX_Beginn)
                    plfsrf_Points_XYZR(iK_3 + 1) = (plfsrf_ZSoll(iX + iX_Beginn + 1) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_COS_TH(iY)
                    plfsrf_Points_XYZR(iK_3 + 0) = (plfsrf_ZSoll(iX + iX_Beginn + 1) + ((plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ) / 1000) * plfsrf_SIN_TH(iY)
                    plfsrf_Points_XYZR(iK_3 + 3) = (plfsrf_Z_DR(iX_0 + iY) / 65535 * plfsrf_ZSkalierung) + plfsrf_ZSkalierung_MaxZ
                    iK_3 = iK_3 + 4

                End If


                plfsrf_VBOOutlines((iK_6_2set0 + 0)) = Z_1
                plfsrf_VBOOutlines((iK_6_2set0 + 1)) = Y_1
                plfsrf_VBOOutlines((iK_6_2set0 + 2)) = X_1

                plfsrf_VBOOutlines((iK_6_2set0 + 3)) = Z_2
                plfsrf_VBOOutlines((iK_6_2set0 + 4)) = Y_2
                plfsrf_VBOOutlines((iK_6_2set0 + 5)) = X_2

                iK_6_2set0 = iK_6_2set0 + 6

                X_3 = X_2
                Y_4 = Y_Kante
                Z_4 = Z_Kante
                X_4 = X_1
                Y_3 = Y_Kante
                Z_3 = Z_Kante

                ' This face is planar as well, so its normal is computed only for row 0.
                If iX = 0 Then

                    N1x = (Z_2 - Z_1)
                    N1y = (Y_2 - Y_1)
                    N1z = (X_2 - X_1)
                    N2x = (Z_4 - Z_1)
                    N2y = (Y_4 - Y_1)
                    N2z = (X_3 - X_1)

                    N3x = N1y * N2z - N1z * N2y
                    N3y = N1z * N2x - N1x * N2z
                    N3z = N1x * N2y - N1y * N2x

                    L1 = Sqrt(N3x * N3x + N3y * N3y + N3z * N3z)

                    'N4 berechnen
                    '---------------------------------------------

                    N1x = (Z_2 - Z_1)
                    N1y = (Y_2 - Y_1)
                    N1z = (X_2 - X_1)
                    N2x = (Z_3 - Z_1)
                    N2y = (Y_3 - Y_1)
                    N2z = (X_4 - X_1)

                    N4x = N1y * N2z - N1z * N2y
                    N4y = N1z * N2x - N1x * N2z
                    N4z = N1x * N2y - N1y * N2x

                    L2 = Sqrt(N4x * N4x + N4y * N4y + N4z * N4z)

                    nx = (N3x / L1 + N4x / L2) / 2
                    ny = (N3y / L1 + N4y / L2) / 2
                    nz = (N3z / L1 + N4z / L2) / 2

                    L_n = Sqrt(nx * nx + ny * ny + nz * nz)

                    nx = nx / L_n
                    ny = ny / L_n
                    nz = nz / L_n

                    Vertex_V.nx = nx
                    Vertex_V.ny = ny
                    Vertex_V.nz = nz

                End If

                Vertex_V.x = Z_1
                Vertex_V.y = Y_1
                Vertex_V.z = X_1

                Vertex_V.col_r = plfsrf_MinColor
                Vertex_V.col_g = plfsrf_MinColor
                Vertex_V.col_b = plfsrf_MinColor

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V
                iIndex_Massive = iIndex_Massive + 1

                Vertex_V.x = Z_2
                Vertex_V.y = Y_2
                Vertex_V.z = X_2

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V
                iIndex_Massive = iIndex_Massive + 1

                Vertex_V.x = Z_4
                Vertex_V.y = Y_4
                Vertex_V.z = X_3

                Vertex_V.col_r = plfsrf_MaxColor
                Vertex_V.col_g = plfsrf_MaxColor
                Vertex_V.col_b = plfsrf_MaxColor

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V
                iIndex_Massive = iIndex_Massive + 1

                Vertex_V.x = Z_3
                Vertex_V.y = Y_3
                Vertex_V.z = X_4

                plfsrf_VBOVertexData(iIndex_Massive) = Vertex_V

                iNumAnz_Massive = iNumAnz_Massive + 1

            Next

        End If

        'Animation: Spanngröße und Biegelinie aktualisieren ----------------------------------------------

        If plfsrf_isAnimation = True And plfsrf_bAnimationControl = True Then
            ' This runs only with animation and animation control both on, and with at least one
            ' cutting edge that has points. plfsrf_Linien_und_Kraefte_zeichnen runs first, then
            ' the tool centre is taken from tx_Soll, ty_Soll and tz_Soll of frame
            ' plfsrf_iFrameNumber.
            If plfsrf_AnzahlSchneiden > 0 And plfsrf_AnzahlSchneidenpunkte > 0 Then
                '-------------------------
                Call plfsrf_Linien_und_Kraefte_zeichnen(True)
                plfsrf_Tool_Center_X = plfsrf_Frames(plfsrf_iFrameNumber).tx_Soll
                plfsrf_Tool_Center_Y = plfsrf_Frames(plfsrf_iFrameNumber).ty_Soll
                plfsrf_Tool_Center_Z = plfsrf_Frames(plfsrf_iFrameNumber).tz_Soll
            End If
        End If

        'Visualisierung:

        'Eyeshot:
        VP.Clear()

        ' The entity list is cleared and refilled on every call. plfsrf_VBO gets a fresh bounding
        ' box and is marked for no regeneration, lightweight drawing and no selection.
        plfsrf_VBO.UpdateBoundingBox(Nothing)

        plfsrf_VBO.RegenMode = regenType.None

        plfsrf_VBO.LightWeight = True
        plfsrf_VBO.Selectable = False

        ' New overlay entities are created on each call, and only Forces can be selected.
        Dim Outline As New SRFOutlines
        Dim UndeformedOutline As New SRFUndeformedLines
        Dim DeformedOutline As New SRFDeformedLines
        Dim XScaleSRF As New SRFScaleX
        Dim YScaleSRF As New SRFScaleY
        Dim Forces As New SRFForces

        Outline.Selectable = False
        UndeformedOutline.Selectable = False
        DeformedOutline.Selectable = False
        XScaleSRF.Selectable = False
        YScaleSRF.Selectable = False
        Forces.Selectable = True

        ' The order of these adds fixes the positions the visibility code uses: 0 plfsrf_VBO, 1
        ' Outline, 2 UndeformedOutline, 3 DeformedOutline, 4 XScaleSRF, 5 YScaleSRF, 6 Forces.
        ' Reordering them would toggle the wrong entities.
        VP.Entities.Add(plfsrf_VBO, Color.White)
        VP.Entities.Add(Outline, Color.White)
        VP.Entities.Add(UndeformedOutline, Color.White)
        VP.Entities.Add(DeformedOutline, Color.White)
        VP.Entities.Add(XScaleSRF, Color.White)
        VP.Entities.Add(YScaleSRF, Color.White)
        VP.Entities.Add(Forces, Color.White)

        'Entities-Visible neu einstellen:

        If plfsrf_isAnimation = True And plfsrf_bAnimationControl = True Then

            ' During animation, position 2 follows plfsrf_ShowUndeformedTool, position 3 follows
            ' plfsrf_ShowDeformedTool, and position 6 is shown. Seven entities were just added, so
            ' the Count guards are met.
            If plfsrf_ShowUndeformedTool = True Then
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = False
            End If

            If plfsrf_ShowDeformedTool = True Then
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = False
            End If

            If VP.Entities.Count >= 7 Then VP.Entities(6).Visible = True
        Else

            ' Without animation control, positions 2, 3 and 6 are hidden.
            If VP.Entities.Count >= 4 Then
                VP.Entities(2).Visible = False
                VP.Entities(3).Visible = False
            End If
            If VP.Entities.Count >= 7 Then VP.Entities(6).Visible = False

        End If

        ' The rulers are shown only when animation control is off.
        If plfsrf_bAnimationControl = True Then
            plfsrf_Visibility_Rulers(False)
        Else
            plfsrf_Visibility_Rulers(True)
        End If

        Return True

    End Function 'vbo create


#End Region

End Class
