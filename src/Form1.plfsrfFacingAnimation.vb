' Builds one animation frame of a height surface laid out on a polar grid of radii and angles, and
' pushes the changed parts into the vertex buffer shown in the viewport VP. Frame records from
' plfsrf_Frames and the parallel xindex, yindex and zvalue arrays are replayed into the height
' grid plfsrf_Z_DR. That grid becomes quads with positions, gray levels and normals in
' plfsrf_VBOVertexData and plfsrf_Normals. Normals are then averaged across shared grid points,
' and side walls and outline segments are added at the first and last radius. Only the marked
' columns and the walls are handed to plfsrf_VBO. Because plfsrf_Z_DR keeps its heights between
' calls, frames must arrive in increasing order from 0 unless bEinstiegbeiFrame asks for a full
' replay.
Option Strict Off
Option Explicit On
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "plfsrf_Animationscontrols"


    'START: Animation anzeigen

    Sub plfsrf_Plandrehen_Animation_ZeichneFrame(ByVal bEinstiegbeiFrame As Boolean, ByVal bErmittlungauswahlpunkte As Boolean)

        ' With bEinstiegbeiFrame False, only the records of the last plfsrf_iSpeed frames up to
        ' plfsrf_iFrameNumber are written on top of the heights earlier calls left. With True, the
        ' grid is cleared and every frame from 0 to the current one is replayed, so the result
        ' does not depend on earlier calls. In the replay loops jj holds a column (radius) index
        ' and j a flat grid index.
        Dim i, j, jj As Integer
        Dim zz As Integer

        Dim akt_frame As Integer
        ' The replay loops check each frame index against the frame list themselves; akt_frame is
        ' clamped only near the end, before plfsrf_Frames(akt_frame) is read for the tool center.
        akt_frame = plfsrf_iFrameNumber

        'Die Variablen, welche die aktuellen Werte enthalten
        Dim x1, x2 As Single
        Dim y1, y2 As Single
        Dim z1, z2 As Single

        'Die Normale ist hier eine Knotennormale
        'ABER: die Normale ist für das Schattieren flächennormal

        Dim u1, v1, w1 As Single 'Normated Normal 1
        Dim u2, v2, w2 As Single 'Normated Normal 2
        Dim u4, v4, w4 As Single 'Average Normal
        Dim q1, q2, q3 As Single

        ' These four hold the gray levels of quad corners 1 to 4; each one is written into all
        ' three color channels of its vertex.
        Dim col_r, col_g, col_b, col_rb As Byte

        ' Corners are taken in the order (column j, sample k), (j, k+1), (j+1, k+1), (j+1, k);
        ' xe/ye/ze hold their positions and za the scaled heights.
        Dim xe1 As Single
        Dim ye1 As Single
        Dim ze1 As Single
        Dim za1 As Single

        Dim xe2 As Single
        Dim ye2 As Single
        Dim ze2 As Single
        Dim za2 As Single

        Dim xe3 As Single
        Dim ye3 As Single
        Dim ze3 As Single
        Dim za3 As Single

        Dim xe4 As Single
        Dim ye4 As Single
        Dim ze4 As Single
        Dim za4 As Single

        ' Holds the bottom height of the side walls.
        Dim norm_x1 As Single

        '******************************************************


        Dim jStart, jEnd As Integer
        Dim ij, ij1 As Integer
        Dim anzx, anzy As Integer
        Dim aq, akt_breite As Integer
        Dim akt_j, akt_j1 As Integer
        Dim k_plf As Integer

        ' The upper bound is plfsrf_X_X.Length, one more than the number of radii; a True entry
        ' means the quads of that column are rebuilt and uploaded.
        Dim bSpalte_used(plfsrf_X_X.Length - 1 + 1) As Boolean
        Dim bAenderungsblock() As Boolean

        'Frame "Datenspeicher" löschen:
        If akt_frame = 0 Then
            For i = 0 To UBound(plfsrf_Z_DR)
                plfsrf_Z_DR(i) = 0
            Next
        End If

        ' plfsrf_Z_used is reset on every call and then marks only the cells written by this
        ' call's records.
        For i = 0 To UBound(plfsrf_Z_used)
            plfsrf_Z_used(i) = False
        Next

        Dim ymax, ymin As Integer
        Dim numflaechen, numdrawflaechen As Integer
        Dim numflaechensmall As Integer

        ' numdrawflaechen is the number of angular samples and the stride of one column in
        ' plfsrf_Z_DR, which is stored column by column.
        numdrawflaechen = plfsrf_Y_TH.Length

        ' ymin starts at the largest angular index and ymax at 0, so the first record read sets
        ' both.
        ymin = UBound(plfsrf_Y_TH)
        ymax = 0

        ' ermitteln des ganzen Frames wenn keine letzte Frame, des letzten Frames wenn letzte Frame
        'anzahl der Werte im Frame muss der Anzahl der Nullspalten plus eins der letzten gezeichnete Spalte entsprechen
        If bEinstiegbeiFrame = False Then
            ' For example, at frame 10 with plfsrf_iSpeed 3, frames 8, 9 and 10 are applied in
            ' that order, so a later record for the same cell wins; negative frame numbers from
            ' this range fail the check below and are skipped.
            For frame As Integer = akt_frame - (plfsrf_iSpeed - 1) To akt_frame
                If frame >= 0 And frame <= plfsrf_Frames.Length - 1 Then

                    ' Each frame owns the slice startindex to startindex+count-1 of the three
                    ' parallel record arrays; a count of 0 gives an empty loop.
                    For i = plfsrf_Frames(frame).startindex To plfsrf_Frames(frame).startindex + plfsrf_Frames(frame).count - 1
                        ' yindex selects the column (radius) and xindex the angular sample.
                        jj = plfsrf_Frames_yindex(i)

                        bSpalte_used(jj) = True

                        ' ymin and ymax track the angular span touched by these records, so later
                        ' only quads in that span are rebuilt.
                        If plfsrf_Frames_xindex(i) > ymax Then ymax = plfsrf_Frames_xindex(i)
                        If plfsrf_Frames_xindex(i) < ymin Then ymin = plfsrf_Frames_xindex(i)
                        ' Flat index = angular index + column * samples per column; with 360
                        ' samples, xindex 5 and yindex 2 give 5 + 2*360 = 725.
                        j = plfsrf_Frames_xindex(i) + jj * numdrawflaechen
                        plfsrf_Z_DR(j) = plfsrf_Frames_zvalue(i)
                        plfsrf_Z_used(j) = True
                    Next i
                End If
            Next
        Else
            ' A full replay rebuilds the whole angular range.
            ymin = 0
            ymax = plfsrf_Y_TH.Length - 1
            'alle löschen
            For i = 0 To UBound(plfsrf_Z_DR)
                plfsrf_Z_DR(i) = 0
            Next
            ' Replaying from frame 0 in order leaves the grid as the same sequence of single-frame
            ' calls would have left it.
            For frame As Integer = 0 To akt_frame
                If frame >= 0 And frame <= plfsrf_Frames.Length - 1 Then

                    For i = plfsrf_Frames(frame).startindex To plfsrf_Frames(frame).startindex + plfsrf_Frames(frame).count - 1
                        jj = plfsrf_Frames_yindex(i)
                        bSpalte_used(jj) = True


                        j = plfsrf_Frames_xindex(i) + jj * numdrawflaechen
                        plfsrf_Z_DR(j) = plfsrf_Frames_zvalue(i)
                        plfsrf_Z_used(j) = True
                    Next i
                End If
            Next
            ' After a replay every column and every cell is marked, so the whole surface is
            ' rebuilt and uploaded.
            For i = 0 To bSpalte_used.Length - 1
                bSpalte_used(i) = True
            Next
            For i = 0 To UBound(plfsrf_Z_used)
                plfsrf_Z_used(i) = True
            Next
        End If
        'bis hier ermattelt den bereich

        'erweitern auf zwei gültige nullspalten linke seite
        'erweitern auf zwei gültige nullsplaten rechte seite
        'ausselektieren was raus kann
        ReDim bAenderungsblock(plfsrf_X_X.Length - 1 + 1)


        ' A height change at one radius alters the bands on both sides and, through the normal
        ' averaging below, their neighbours, so marks spread two columns each way. The first two
        ' and the last two columns get their own cases so the offsets stay inside the array.
        If bSpalte_used(0) = True Then
            bAenderungsblock(1) = True
            bAenderungsblock(2) = True
        End If
        If bSpalte_used(1) = True Then
            bAenderungsblock(0) = True
            bAenderungsblock(2) = True
            bAenderungsblock(3) = True
        End If

        ' At the right end only offsets toward lower indices are used.
        If bSpalte_used(bSpalte_used.Length - 1) = True Then
            bAenderungsblock(bSpalte_used.Length - 2) = True
            bAenderungsblock(bSpalte_used.Length - 3) = True
        End If
        If bSpalte_used(bSpalte_used.Length - 2) = True Then
            bAenderungsblock(bSpalte_used.Length - 1) = True
            bAenderungsblock(bSpalte_used.Length - 3) = True
            bAenderungsblock(bSpalte_used.Length - 4) = True
        End If

        ' For example, a changed column 5 marks columns 3 to 7.
        For j = 2 To bSpalte_used.Length - 1 - 2
            If bSpalte_used(j) = True Then
                bAenderungsblock(j - 2) = True
                bAenderungsblock(j - 1) = True
                bAenderungsblock(j + 0) = True
                bAenderungsblock(j + 1) = True
                bAenderungsblock(j + 2) = True
            End If
        Next
        ' The widened marks replace the raw ones from here on.
        For j = 0 To bSpalte_used.Length - 1
            bSpalte_used(j) = bAenderungsblock(j)
        Next

        ' mina and maxe become the first and last marked columns; the sentinel 1000000000 survives
        ' only when nothing is marked, and then both fall back to 0.
        Dim mina, maxe As Integer
        mina = 1000000000
        maxe = 0
        For j = 0 To bSpalte_used.Length - 1
            If bSpalte_used(j) = True Then
                If j < mina Then mina = j
                maxe = j
            End If
        Next
        If mina = 1000000000 Then
            mina = 0
            maxe = 0
        End If
        If mina < 0 Then mina = 0
        If maxe > plfsrf_X_X.Length - 1 Then maxe = plfsrf_X_X.Length - 1
        ' One more column left of the first mark is added, so with marks 3 to 7, column 2 is
        ' rebuilt too.
        If mina > 0 Then
            bSpalte_used(mina - 1) = True
        End If

        ' Frame 0 always rebuilds and uploads the whole surface, whatever the records marked.
        If akt_frame = 0 Then
            For j = 0 To bSpalte_used.Length - 1
                bSpalte_used(j) = True
            Next
            For j = 0 To plfsrf_Z_used.Length - 1
                plfsrf_Z_used(j) = True
            Next
            mina = 0
            maxe = plfsrf_X_X.Length - 1
        End If

        ' myaVertex and nex are scratch records filled for the closing quads and the walls.
        Dim myaVertex As plfsrf_Vertex = New plfsrf_Vertex
        Dim nex As plfsrf_Normal = New plfsrf_Normal

        ' Quads are always built over the full angular range, from sample 0 to the last.
        plfsrf_Drehen_jStart = 0
        plfsrf_Drehen_jEnde = plfsrf_Y_TH.Length

        Dim iQuads_und_mehr, iLines_Split_und_mehr As Integer
        ' anzx (= numflaechen) is the number of bands between consecutive radii, and
        ' numflaechensmall is the last angular index. Each band gets one quad per angular sample,
        ' the last one closing the ring, so 11 radii and 360 samples give 10*360 = 3600 quads.
        anzx = plfsrf_X_X.Length - 1
        anzy = plfsrf_Drehen_jEnde - plfsrf_Drehen_jStart - 1
        numflaechen = anzx - 0
        numflaechensmall = anzy

        iQuads_und_mehr = numflaechen * (numflaechensmall + 1)
        plfsrf_iQuadsWithoutWalls = iQuads_und_mehr
        ' For each quad, two segments are listed over its four vertices: vertex 0 to 1 and vertex
        ' 1 to 2.
        ReDim plfsrf_LineIndices(plfsrf_iQuadsWithoutWalls * 4)
        For i = 0 To plfsrf_iQuadsWithoutWalls - 1
            plfsrf_LineIndices(i * 4 + 0) = i * 4 + 0
            plfsrf_LineIndices(i * 4 + 1) = i * 4 + 1

            plfsrf_LineIndices(i * 4 + 2) = i * 4 + 1
            plfsrf_LineIndices(i * 4 + 3) = i * 4 + 2

        Next i
        ' Room for three more rings of quads past the surface is added to the vertex buffer size;
        ' the walls below fill two of them.
        iLines_Split_und_mehr = (numflaechensmall + 1) * 3

        'Linienfläche Start und Ende
        aq = (numflaechensmall + 1) * 2
        ' The outline array gets aq*3*2 = 24 floats per angular sample: two wall rings, each with
        ' two segments of two points of three coordinates.
        aq = aq + (numflaechensmall + 1) * 2

        ' akt_breite is the column stride in plfsrf_Z_DR, equal to the number of angular samples.
        akt_breite = plfsrf_Y_TH.Length

        ' Bands run from 0 to plfsrf_X_X.Length-2, each joining radius j and j+1. jEnd is the
        ' second-to-last sample because quad k also reads sample k+1.
        ij = 0
        ij1 = plfsrf_X_X.Length - 1 - 1
        jStart = plfsrf_Drehen_jStart
        jEnd = plfsrf_Drehen_jEnde - 1 - 1

        'im plfsrf_VBO sind alle Vertices in der Reihenfolge, in der 
        'sie auf dem Bildschirm gezeichnet werden, eigetragen.
        plfsrf_Drehen_Schnittdarstellung = False

        ' ReDim without Preserve clears the arrays, so it runs only when the length differs from
        ' plfsrf_Drehen_VBOLength_notcut. Otherwise slots skipped below keep their data from
        ' earlier frames. The "- 1 + 1" bounds leave one spare element at the end.
        If plfsrf_Drehen_VBOLength_notcut <> plfsrf_VBOVertexData.Length Then
            ReDim plfsrf_VBOVertexData(((iQuads_und_mehr + iLines_Split_und_mehr) * 4) - 1 + 1)
            ' The staging array holds one column of samples*4 vertices plus spare room.
            ReDim plfsrf_VBOVertexData_CopyArray(((plfsrf_Y_TH.Length + 1) * 4))
            ReDim plfsrf_Normals(((iQuads_und_mehr + iLines_Split_und_mehr) * 4) - 1 + 1)
            ReDim plfsrf_Points(0)
            ReDim plfsrf_Points_XYZR(0)
            ReDim plfsrf_VBOOutlines(aq * 3 * 2 - 1)
        End If

        Dim custfac, factor As Single

        ' custfac maps raw Z values to model heights. factor is the constant divided by custfac,
        ' so za*factor equals Z_DR times that constant, and the color index does not depend on
        ' plfsrf_ZSkalierung or plfsrf_iDeformationFactor. For custfac 0, factor is set to 0 so
        ' there is no division, and every corner takes color entry 0.
        custfac = plfsrf_ZSkalierung / 1000 * plfsrf_iDeformationFactor / 65536
        If custfac = 0 Then
            factor = 0
        Else
            factor = 3.8909912109375E-03 / custfac
        End If


        'ANFANG: alle Vertexe eintragen

        Dim akt_pos, akt_posj As Integer

        aq = 0
        zz = 0
        ' The angular span is widened by one sample each way and clamped to the grid, because quad
        ' k uses samples k and k+1, so quad ymin-1 also touches a changed sample.
        ymin = ymin - 1
        If ymin < 0 Then ymin = 0
        ymax = ymax + 1
        If ymax > plfsrf_Y_TH.Length - 1 Then ymax = plfsrf_Y_TH.Length - 1


        ' Slot numbering keeps slot = column*samples + angular index, four vertices per slot.
        ' Skipped quads and skipped columns still advance aq, so every later slot stays at a fixed
        ' position.
        For j = ij To ij1
            If bSpalte_used(j) = True Then
                'Flächen: x/y-Resulte, rz-Z_Wert: x,y,rz/x+1,y,rz/x,y+1,rz/x+1,y+1,rz

                akt_j = (j + 0) * akt_breite
                akt_j1 = (j + 1) * akt_breite

                For k_plf = jStart To jEnd
                    If k_plf >= ymin And k_plf <= ymax Then
                        ' For example, with 360 samples, column 2 and sample 10 give slot 730,
                        ' vertices 2920 to 2923.
                        akt_posj = aq * 4

                        za1 = custfac * plfsrf_Z_DR(akt_j + (k_plf + 0))
                        ' CByte rounds and raises an overflow error when the product leaves 0 to
                        ' 255, so raw Z values times the scale constant must stay in that range;
                        ' the table entry is one gray level.
                        col_r = plfsrf_Colors_R(CByte(za1 * factor))

                        za2 = custfac * plfsrf_Z_DR(akt_j + (k_plf + 1))
                        col_g = plfsrf_Colors_R(CByte(za2 * factor))

                        za3 = custfac * plfsrf_Z_DR(akt_j1 + (k_plf + 1))
                        col_b = plfsrf_Colors_R(CByte(za3 * factor))

                        za4 = custfac * plfsrf_Z_DR(akt_j1 + (k_plf + 0))
                        col_rb = plfsrf_Colors_R(CByte(za4 * factor))


                        'jetzt die Vertexdaten eintragen mit position und farbe
                        xe1 = plfsrf_X_X(j + 0) * plfsrf_COS_TH(k_plf + 0)
                        ye1 = plfsrf_X_X(j + 0) * plfsrf_SIN_TH(k_plf + 0)
                        ze1 = za1

                        xe2 = plfsrf_X_X(j + 0) * plfsrf_COS_TH(k_plf + 1)
                        ye2 = plfsrf_X_X(j + 0) * plfsrf_SIN_TH(k_plf + 1)
                        ze2 = za2

                        xe3 = plfsrf_X_X(j + 1) * plfsrf_COS_TH(k_plf + 1)
                        ye3 = plfsrf_X_X(j + 1) * plfsrf_SIN_TH(k_plf + 1)
                        ze3 = za3

                        xe4 = plfsrf_X_X(j + 1) * plfsrf_COS_TH(k_plf + 0)
                        ye4 = plfsrf_X_X(j + 1) * plfsrf_SIN_TH(k_plf + 0)
                        ze4 = za4

                        'Normale berechnen:
                        'Flächennormale
                        'PointA
                        x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                        x2 = xe3 - xe1 : y2 = ye3 - ye1 : z2 = ze3 - ze1

                        'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                        u1 = y1 * z2 - z1 * y2
                        v1 = z1 * x2 - x1 * z2
                        w1 = x1 * y2 - y1 * x2
                        ' Math.Sqrt returns a Double; Option Strict Off lets it narrow to Single
                        ' without a cast.
                        q1 = Math.Sqrt(u1 * u1 + v1 * v1 + w1 * w1)

                        'PointC
                        x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                        ' Second triangle normal: edge 1→2 crossed with edge 1→4. Corners 3 and 4
                        ' lie on the same side of edge 1→2, so both normals point the same way.
                        x2 = xe4 - xe1 : y2 = ye4 - ye1 : z2 = ze4 - ze1
                        'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck

                        'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                        u2 = y1 * z2 - z1 * y2
                        v2 = z1 * x2 - x1 * z2
                        w2 = x1 * y2 - y1 * x2
                        q2 = Math.Sqrt(u2 * u2 + v2 * v2 + w2 * w2)
                        ' The two unit normals are averaged and renormalized into one face normal
                        ' for the whole quad.
                        u4 = (u1 / q1 + u2 / q2) / 2
                        v4 = (v1 / q1 + v2 / q2) / 2
                        w4 = (w1 / q1 + w2 / q2) / 2
                        q3 = Math.Sqrt(u4 * u4 + v4 * v4 + w4 * w4)
                        u4 = u4 / q3 ': normiert q3 = 1
                        v4 = v4 / q3 ': normiert q3 = 1
                        w4 = w4 / q3 ': normiert q3 = 1
                        'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck

                        plfsrf_VBOVertexData(akt_posj).x = xe1
                        plfsrf_VBOVertexData(akt_posj).y = ye1
                        plfsrf_VBOVertexData(akt_posj).z = ze1
                        plfsrf_VBOVertexData(akt_posj).col_r = col_r
                        plfsrf_VBOVertexData(akt_posj).col_g = col_r
                        plfsrf_VBOVertexData(akt_posj).col_b = col_r
                        plfsrf_Normals(akt_posj).nx = u4
                        plfsrf_Normals(akt_posj).ny = v4
                        plfsrf_Normals(akt_posj).nz = w4
                        akt_posj = akt_posj + 1

                        plfsrf_VBOVertexData(akt_posj).x = xe2
                        plfsrf_VBOVertexData(akt_posj).y = ye2
                        plfsrf_VBOVertexData(akt_posj).z = ze2
                        plfsrf_VBOVertexData(akt_posj).col_r = col_g
                        plfsrf_VBOVertexData(akt_posj).col_g = col_g
                        plfsrf_VBOVertexData(akt_posj).col_b = col_g
                        plfsrf_Normals(akt_posj).nx = u4
                        plfsrf_Normals(akt_posj).ny = v4
                        plfsrf_Normals(akt_posj).nz = w4
                        akt_posj = akt_posj + 1

                        plfsrf_VBOVertexData(akt_posj).x = xe3
                        plfsrf_VBOVertexData(akt_posj).y = ye3
                        plfsrf_VBOVertexData(akt_posj).z = ze3
                        plfsrf_VBOVertexData(akt_posj).col_r = col_b
                        plfsrf_VBOVertexData(akt_posj).col_g = col_b
                        plfsrf_VBOVertexData(akt_posj).col_b = col_b
                        plfsrf_Normals(akt_posj).nx = u4
                        plfsrf_Normals(akt_posj).ny = v4
                        plfsrf_Normals(akt_posj).nz = w4
                        akt_posj = akt_posj + 1

                        plfsrf_VBOVertexData(akt_posj).x = xe4
                        plfsrf_VBOVertexData(akt_posj).y = ye4
                        plfsrf_VBOVertexData(akt_posj).z = ze4
                        plfsrf_VBOVertexData(akt_posj).col_r = col_rb
                        plfsrf_VBOVertexData(akt_posj).col_g = col_rb
                        plfsrf_VBOVertexData(akt_posj).col_b = col_rb
                        plfsrf_Normals(akt_posj).nx = u4
                        plfsrf_Normals(akt_posj).ny = v4
                        plfsrf_Normals(akt_posj).nz = w4
                        ' aq advances by one per sample whether the quad was rebuilt or not.
                        aq = aq + 1
                    Else
                        aq = aq + 1
                    End If
                Next

                ' This closing quad joins the last sample (jEnd+1) back to sample 0 and fills the
                ' column's last slot. It is rebuilt for every marked column, regardless of ymin
                ' and ymax.
                akt_j = (j + 0) * akt_breite
                akt_j1 = (j + 1) * akt_breite

                akt_posj = aq * 4
                za1 = custfac * plfsrf_Z_DR(akt_j + (jEnd + 1))
                col_r = plfsrf_Colors_R(CByte(za1 * factor))

                za2 = custfac * plfsrf_Z_DR(akt_j + jStart)
                col_g = plfsrf_Colors_R(CByte(za2 * factor))


                za3 = custfac * plfsrf_Z_DR(akt_j1 + jStart)
                col_b = plfsrf_Colors_R(CByte(za3 * factor))


                za4 = custfac * plfsrf_Z_DR(akt_j1 + (jEnd + 1))
                col_rb = plfsrf_Colors_R(CByte(za4 * factor))


                'jetzt die Vertexdaten eintragen mit position und farbe
                xe1 = plfsrf_X_X(j + 0) * plfsrf_COS_TH(jEnd + 1)
                ye1 = plfsrf_X_X(j + 0) * plfsrf_SIN_TH(jEnd + 1)
                ze1 = za1

                xe2 = plfsrf_X_X(j + 0) * plfsrf_COS_TH(jStart)
                ye2 = plfsrf_X_X(j + 0) * plfsrf_SIN_TH(jStart)
                ze2 = za2

                xe3 = plfsrf_X_X(j + 1) * plfsrf_COS_TH(jStart)
                ye3 = plfsrf_X_X(j + 1) * plfsrf_SIN_TH(jStart)
                ze3 = za3

                xe4 = plfsrf_X_X(j + 1) * plfsrf_COS_TH(jEnd + 1)
                ye4 = plfsrf_X_X(j + 1) * plfsrf_SIN_TH(jEnd + 1)
                ze4 = za4

                'Normale berechnen:
                'Flächennormale
                'PointA
                x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                x2 = xe3 - xe1 : y2 = ye3 - ye1 : z2 = ze3 - ze1

                'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                u1 = y1 * z2 - z1 * y2
                v1 = z1 * x2 - x1 * z2
                w1 = x1 * y2 - y1 * x2
                q1 = Math.Sqrt(u1 * u1 + v1 * v1 + w1 * w1)

                'PointC
                x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                x2 = xe4 - xe1 : y2 = ye4 - ye1 : z2 = ze4 - ze1
                'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck

                'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                u2 = y1 * z2 - z1 * y2
                v2 = z1 * x2 - x1 * z2
                w2 = x1 * y2 - y1 * x2
                q2 = Math.Sqrt(u2 * u2 + v2 * v2 + w2 * w2)
                u4 = (u1 / q1 + u2 / q2) / 2
                v4 = (v1 / q1 + v2 / q2) / 2
                w4 = (w1 / q1 + w2 / q2) / 2
                q3 = Math.Sqrt(u4 * u4 + v4 * v4 + w4 * w4)
                u4 = u4 / q3 ': normiert q3 = 1
                v4 = v4 / q3 ': normiert q3 = 1
                w4 = w4 / q3 ': normiert q3 = 1
                'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck

                myaVertex.x = xe1
                myaVertex.y = ye1
                myaVertex.z = ze1
                myaVertex.col_r = col_r
                myaVertex.col_g = col_r
                myaVertex.col_b = col_r
                nex.nx = u4
                nex.ny = v4
                nex.nz = w4

                ' The closing quad's face normal also goes to plfsrf_Normals, so the averaging
                ' step can read it like the others.
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                plfsrf_Normals(akt_posj) = nex

                akt_posj = akt_posj + 1

                myaVertex.x = xe2
                myaVertex.y = ye2
                myaVertex.z = ze2
                myaVertex.col_r = col_g
                myaVertex.col_g = col_g
                myaVertex.col_b = col_g
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                plfsrf_Normals(akt_posj) = nex

                akt_posj = akt_posj + 1

                myaVertex.x = xe3
                myaVertex.y = ye3
                myaVertex.z = ze3
                myaVertex.col_r = col_b
                myaVertex.col_g = col_b
                myaVertex.col_b = col_b
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                plfsrf_Normals(akt_posj) = nex

                akt_posj = akt_posj + 1

                myaVertex.x = xe4
                myaVertex.y = ye4
                myaVertex.z = ze4
                myaVertex.col_r = col_rb
                myaVertex.col_g = col_rb
                myaVertex.col_b = col_rb
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                plfsrf_Normals(akt_posj) = nex

                aq = aq + 1
                ''ENDE: Berechnung aller Punkte vollständig
            Else
                ' An unmarked column skips all its slots, one per angular sample.
                aq = aq + (plfsrf_Y_TH.Length - 1 + 1)
            End If
        Next

        'END: alle Vertexe eintragen

        'ANFANG: alle Normalen sinnvoll mitteln
        'alle Normalen mittelwertmäßig ersetzen
        Dim ind1, ind2, ind3, ind4 As Integer
        ' For band j and sample k, the four vertices meeting at grid point (radius j+1, sample
        ' k+1) are vertex 2 of quad (j,k), vertex 3 of quad (j,k+1), vertex 0 of quad (j+1,k+1)
        ' and vertex 1 of quad (j+1,k). The loop runs for marked bands and for an unmarked band
        ' directly left of a marked one; And binds tighter than Or here.
        For j = 0 To numflaechen - 1
            If bSpalte_used(j) = True Or bSpalte_used(j) = False And (j < numflaechen - 1 AndAlso bSpalte_used(j + 1) = True) Then
                For k_plf = 0 To numflaechensmall
                    ' Example with 360 samples, j = 1 and k = 10: ind1 = 1440+40+2 = 1482, ind2 =
                    ' 1440+44+3 = 1487, ind3 = 2880+44 = 2924, ind4 = 2880+40+1 = 2921.
                    ind1 = ((j + 0) * (numflaechensmall + 1) * 4) + (k_plf + 0) * 4 + 2
                    ind2 = ((j + 0) * (numflaechensmall + 1) * 4) + (k_plf + 1) * 4 + 3
                    ind3 = ((j + 1) * (numflaechensmall + 1) * 4) + (k_plf + 1) * 4 + 0
                    ind4 = ((j + 1) * (numflaechensmall + 1) * 4) + (k_plf + 0) * 4 + 1

                    ' At the last sample, k+1 wraps to 0, so the neighbours come from slot 0 of
                    ' each column.
                    If k_plf = numflaechensmall Then
                        ind1 = ((j + 0) * (numflaechensmall + 1) * 4) + (k_plf + 0) * 4 + 2
                        ind2 = ((j + 0) * (numflaechensmall + 1) * 4) + 0 + 3
                        ind3 = ((j + 1) * (numflaechensmall + 1) * 4) + 0 + 0
                        ind4 = ((j + 1) * (numflaechensmall + 1) * 4) + (k_plf + 0) * 4 + 1
                    End If

                    'durchschnitt der 4 normalen berechnen und an den 4 stellen zuweisen
                    u4 = (plfsrf_Normals(ind1).nx + plfsrf_Normals(ind2).nx + plfsrf_Normals(ind3).nx + plfsrf_Normals(ind4).nx) / 4
                    v4 = (plfsrf_Normals(ind1).ny + plfsrf_Normals(ind2).ny + plfsrf_Normals(ind3).ny + plfsrf_Normals(ind4).ny) / 4
                    w4 = (plfsrf_Normals(ind1).nz + plfsrf_Normals(ind2).nz + plfsrf_Normals(ind3).nz + plfsrf_Normals(ind4).nz) / 4

                    plfsrf_VBOVertexData(ind1).nx = u4
                    plfsrf_VBOVertexData(ind1).ny = v4
                    plfsrf_VBOVertexData(ind1).nz = w4
                    plfsrf_VBOVertexData(ind2).nx = u4
                    plfsrf_VBOVertexData(ind2).ny = v4
                    plfsrf_VBOVertexData(ind2).nz = w4
                    plfsrf_VBOVertexData(ind3).nx = u4
                    plfsrf_VBOVertexData(ind3).ny = v4
                    plfsrf_VBOVertexData(ind3).nz = w4
                    plfsrf_VBOVertexData(ind4).nx = u4
                    plfsrf_VBOVertexData(ind4).ny = v4
                    plfsrf_VBOVertexData(ind4).nz = w4

                Next
            End If
        Next
        ' Vertices 0 and 1 of band 0 lie on the first radius, which has no band on its inner side.
        ' They take the averaged normals of vertices 3 and 2 of the same quad, which lie on the
        ' second radius.
        For k_plf = 0 To numflaechensmall
            ind1 = (k_plf + 0) * 4
            ind2 = (k_plf + 0) * 4 + 1
            ind3 = (k_plf + 0) * 4 + 2
            ind4 = (k_plf + 0) * 4 + 3

            plfsrf_VBOVertexData(ind1).nx = plfsrf_VBOVertexData(ind4).nx
            plfsrf_VBOVertexData(ind1).ny = plfsrf_VBOVertexData(ind4).ny
            plfsrf_VBOVertexData(ind1).nz = plfsrf_VBOVertexData(ind4).nz

            plfsrf_VBOVertexData(ind2).nx = plfsrf_VBOVertexData(ind3).nx
            plfsrf_VBOVertexData(ind2).ny = plfsrf_VBOVertexData(ind3).ny
            plfsrf_VBOVertexData(ind2).nz = plfsrf_VBOVertexData(ind3).nz

        Next
        'ENDE: alle Normalen sinnvoll mitteln
        Dim psz1, psz2 As Integer

        'ANFANG: alle Punkte eintragen
        psz1 = aq
        ' psz1 is the first slot after the surface. Walls are built only when the first or last
        ' band is marked.
        If bSpalte_used(0) Or bSpalte_used(anzx - 1) Then
            ' The wall bottom equals custfac*65536 - 3 in model height.
            norm_x1 = plfsrf_iDeformationFactor * plfsrf_ZSkalierung / 1000 - 3
            col_b = plfsrf_MinColor
            col_rb = plfsrf_MinColor
            ze3 = norm_x1
            ze4 = norm_x1
            'KREIS
            For k_plf = 0 To numflaechensmall
                ' First wall ring: vertices 0 and 1 of each band-0 quad (the edge on the first
                ' radius) form the top. Two copies dropped to norm_x1 with gray plfsrf_MinColor
                ' form the bottom.
                akt_posj = aq * 4

                xe1 = plfsrf_VBOVertexData(k_plf * 4 + 0).x
                ye1 = plfsrf_VBOVertexData(k_plf * 4 + 0).y
                ze1 = plfsrf_VBOVertexData(k_plf * 4 + 0).z
                col_r = plfsrf_VBOVertexData(k_plf * 4 + 0).col_r

                xe2 = plfsrf_VBOVertexData(k_plf * 4 + 1).x
                ye2 = plfsrf_VBOVertexData(k_plf * 4 + 1).y
                ze2 = plfsrf_VBOVertexData(k_plf * 4 + 1).z
                col_g = plfsrf_VBOVertexData(k_plf * 4 + 1).col_r

                ' Bottom corners reuse the top x and y; their z was set to norm_x1 before the
                ' loop.
                xe3 = xe2 : ye3 = ye2
                xe4 = xe1 : ye4 = ye1

                ' The top edge and the bottom edge are each stored as a segment of two 3-float
                ' points, so zz advances 12 per sample.
                plfsrf_VBOOutlines(zz + 0) = xe1
                plfsrf_VBOOutlines(zz + 1) = ye1
                plfsrf_VBOOutlines(zz + 2) = ze1
                plfsrf_VBOOutlines(zz + 3) = xe2
                plfsrf_VBOOutlines(zz + 4) = ye2
                plfsrf_VBOOutlines(zz + 5) = ze2
                zz = zz + 6
                plfsrf_VBOOutlines(zz + 0) = xe3
                plfsrf_VBOOutlines(zz + 1) = ye3
                plfsrf_VBOOutlines(zz + 2) = ze3
                plfsrf_VBOOutlines(zz + 3) = xe4
                plfsrf_VBOOutlines(zz + 4) = ye4
                plfsrf_VBOOutlines(zz + 5) = ze4
                zz = zz + 6


                'Normale berechnen:
                'Flächennormale
                'PointA
                x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                ' Wall normals use the same two-triangle scheme but go straight into the vertex
                ' record, since walls are not averaged.
                x2 = xe3 - xe1 : y2 = ye3 - ye1 : z2 = ze3 - ze1

                'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                u1 = y1 * z2 - z1 * y2
                v1 = z1 * x2 - x1 * z2
                w1 = x1 * y2 - y1 * x2
                q1 = Math.Sqrt(u1 * u1 + v1 * v1 + w1 * w1)

                'PointC
                x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                x2 = xe4 - xe1 : y2 = ye4 - ye1 : z2 = ze4 - ze1
                'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck


                'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                u2 = y1 * z2 - z1 * y2
                v2 = z1 * x2 - x1 * z2
                w2 = x1 * y2 - y1 * x2
                q2 = Math.Sqrt(u2 * u2 + v2 * v2 + w2 * w2)
                u4 = (u1 / q1 + u2 / q2) / 2
                v4 = (v1 / q1 + v2 / q2) / 2
                w4 = (w1 / q1 + w2 / q2) / 2
                q3 = Math.Sqrt(u4 * u4 + v4 * v4 + w4 * w4)
                u4 = u4 / q3
                v4 = v4 / q3
                w4 = w4 / q3 ': normiert q3 = 1
                'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck

                myaVertex.x = xe1
                myaVertex.y = ye1
                myaVertex.z = ze1
                myaVertex.col_r = col_r
                myaVertex.col_g = col_r
                myaVertex.col_b = col_r
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                akt_posj = akt_posj + 1

                myaVertex.x = xe2
                myaVertex.y = ye2
                myaVertex.z = ze2
                myaVertex.col_r = col_g
                myaVertex.col_g = col_g
                myaVertex.col_b = col_g
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                akt_posj = akt_posj + 1

                myaVertex.x = xe3
                myaVertex.y = ye3
                myaVertex.z = ze3
                myaVertex.col_r = col_b
                myaVertex.col_g = col_b
                myaVertex.col_b = col_b
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                akt_posj = akt_posj + 1

                myaVertex.x = xe4
                myaVertex.y = ye4
                myaVertex.z = ze4
                myaVertex.col_r = col_rb
                myaVertex.col_g = col_rb
                myaVertex.col_b = col_rb
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex

                aq = aq + 1

            Next

            ' psz2 here marks the end of the first wall ring.
            psz2 = aq 'Ende eins Kreisrand

            col_b = plfsrf_MinColor
            col_rb = plfsrf_MinColor
            ze3 = norm_x1
            ze4 = norm_x1
            'KREIS
            akt_pos = (anzx - 1) * (numflaechensmall + 1)

            For k_plf = 0 To numflaechensmall
                akt_posj = aq * 4

                xe1 = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 2).x
                ye1 = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 2).y
                ze1 = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 2).z
                col_r = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 2).col_r

                xe2 = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 3).x
                ye2 = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 3).y
                ze2 = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 3).z
                col_g = plfsrf_VBOVertexData((k_plf + akt_pos) * 4 + 3).col_r


                xe3 = xe2 : ye3 = ye2
                xe4 = xe1 : ye4 = ye1

                plfsrf_VBOOutlines(zz + 0) = xe1
                plfsrf_VBOOutlines(zz + 1) = ye1
                plfsrf_VBOOutlines(zz + 2) = ze1
                plfsrf_VBOOutlines(zz + 3) = xe2
                plfsrf_VBOOutlines(zz + 4) = ye2
                plfsrf_VBOOutlines(zz + 5) = ze2
                zz = zz + 6
                plfsrf_VBOOutlines(zz + 0) = xe3
                plfsrf_VBOOutlines(zz + 1) = ye3
                plfsrf_VBOOutlines(zz + 2) = ze3
                plfsrf_VBOOutlines(zz + 3) = xe4
                plfsrf_VBOOutlines(zz + 4) = ye4
                plfsrf_VBOOutlines(zz + 5) = ze4
                zz = zz + 6


                'Normale berechnen:
                'Flächennormale
                'PointA
                x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                x2 = xe3 - xe1 : y2 = ye3 - ye1 : z2 = ze3 - ze1

                'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                u1 = y1 * z2 - z1 * y2
                v1 = z1 * x2 - x1 * z2
                w1 = x1 * y2 - y1 * x2
                q1 = Math.Sqrt(u1 * u1 + v1 * v1 + w1 * w1)

                'PointC
                x1 = xe2 - xe1 : y1 = ye2 - ye1 : z1 = ze2 - ze1
                x2 = xe4 - xe1 : y2 = ye4 - ye1 : z2 = ze4 - ze1
                'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck

                'begin: Normalenberechnung für 1/2 Fläche - linke Dreieck
                u2 = y1 * z2 - z1 * y2
                v2 = z1 * x2 - x1 * z2
                w2 = x1 * y2 - y1 * x2
                q2 = Math.Sqrt(u2 * u2 + v2 * v2 + w2 * w2)
                u4 = (u1 / q1 + u2 / q2) / 2
                v4 = (v1 / q1 + v2 / q2) / 2
                w4 = (w1 / q1 + w2 / q2) / 2
                q3 = Math.Sqrt(u4 * u4 + v4 * v4 + w4 * w4)
                u4 = u4 / q3
                v4 = v4 / q3
                w4 = w4 / q3 ': normiert q3 = 1
                'End: Normalenberechnung für 1/2 Fläche - rechtes Dreieck


                myaVertex.x = xe1
                myaVertex.y = ye1
                myaVertex.z = ze1
                myaVertex.col_r = col_r
                myaVertex.col_g = col_r
                myaVertex.col_b = col_r
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                akt_posj = akt_posj + 1

                myaVertex.x = xe2
                myaVertex.y = ye2
                myaVertex.z = ze2
                myaVertex.col_r = col_g
                myaVertex.col_g = col_g
                myaVertex.col_b = col_g
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                akt_posj = akt_posj + 1

                myaVertex.x = xe3
                myaVertex.y = ye3
                myaVertex.z = ze3
                myaVertex.col_r = col_b
                myaVertex.col_g = col_b
                myaVertex.col_b = col_b
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex
                akt_posj = akt_posj + 1

                myaVertex.x = xe4
                myaVertex.y = ye4
                myaVertex.z = ze4
                myaVertex.col_r = col_rb
                myaVertex.col_g = col_rb
                myaVertex.col_b = col_rb
                myaVertex.nx = u4
                myaVertex.ny = v4
                myaVertex.nz = w4
                plfsrf_VBOVertexData(akt_posj) = myaVertex

                aq = aq + 1

            Next
            ' psz2 ends the walls at psz1 + 2*samples.
            psz2 = aq 'Ende zweiner Kreisrand
        End If
        'ENDE: alle Punkte eintragen

        Dim act_num_1, act_num_2, act_num_8, act_num_9 As Integer

        'Zeichnen

        act_num_1 = mina * (UBound(plfsrf_Y_TH) - 0 + 1) * 4
        act_num_2 = (maxe - (mina)) * (UBound(plfsrf_Y_TH) - 0 + 1) * 4

        ' The wall range starts at vertex psz1*4 and spans two rings, (psz2-psz1)*4 vertices.
        act_num_8 = psz1 * 4
        act_num_9 = (psz2 - psz1) * 4

        ' Each surface upload covers exactly one column of samples*4 vertices.
        act_num_2 = (UBound(plfsrf_Y_TH) + 1) * 4

        '***************************************************** ANFANG: Animations-Frames transferieren

        'von maxe bis mina zeichnen
        For aq = 0 To plfsrf_X_X.Length - 1
            ' aq is reused as the column counter. For example, column 3 with 360 samples gives
            ' offset 4320 and count 1440. The staging array holds only the current column and is
            ' refilled before each Assign call.
            If bSpalte_used(aq) = True Then
                act_num_1 = aq * (UBound(plfsrf_Y_TH) + 1) * 4
                System.Array.Copy(plfsrf_VBOVertexData, act_num_1, plfsrf_VBOVertexData_CopyArray, 0, act_num_2)
                plfsrf_VBO.Assign_New_SubData_Surface(act_num_1, act_num_2)
            End If
        Next
        ' Walls are uploaded under the same condition they were built, so psz1 and psz2 are set.
        If bSpalte_used(0) = True Or bSpalte_used(anzx - 1) = True Then
            System.Array.Copy(plfsrf_VBOVertexData, act_num_8, plfsrf_Walls_CopyArray, 0, act_num_9)
            plfsrf_VBO.Assign_New_SubData_Walls(act_num_8, act_num_9)
        End If

        '***************************************************** ENDE: Animations-Frames transferieren

        If akt_frame < 0 Then akt_frame = 0
        If akt_frame > plfsrf_Frames.Length - 1 Then akt_frame = plfsrf_Frames.Length - 1

        ' Lines and forces are drawn only during an active, controlled animation with at least one
        ' cut that has points.
        If plfsrf_isAnimation And plfsrf_bAnimationControl And plfsrf_AnzahlSchneiden > 0 And plfsrf_AnzahlSchneidenpunkte > 0 Then
            'Linien und Kraefte zeichnen.
            plfsrf_Linien_und_Kraefte_zeichnen(False)
            ' The count check guards index 6. Inside this branch plfsrf_bAnimationControl is
            ' already True, so entity 6 ends up visible.
            If VP.Entities.Count >= 7 Then
                If plfsrf_bAnimationControl = True Then
                    VP.Entities(6).Visible = True
                Else
                    VP.Entities(6).Visible = False
                End If
            End If
            If plfsrf_ShowUndeformedTool = True Then
                ' Entities 2 and 3 follow the undeformed and deformed tool flags; the count of at
                ' least 4 guards both indices.
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = False
            End If
            If plfsrf_ShowDeformedTool = True Then
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = False
            End If
        Else
            ' Outside that case both tool entities are hidden.
            If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = False
            If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = False
        End If

        ' The tool center comes from the current frame's target coordinates.
        plfsrf_Tool_Center_X = plfsrf_Frames(akt_frame).tx_Soll
        plfsrf_Tool_Center_Y = plfsrf_Frames(akt_frame).ty_Soll
        plfsrf_Tool_Center_Z = plfsrf_Frames(akt_frame).tz_Soll

        ' Invalidate requests a repaint of the viewport with the new buffers and visibility.
        VP.Invalidate()

    End Sub


    'Ende: zeichne Animationsframe



#End Region


End Class
