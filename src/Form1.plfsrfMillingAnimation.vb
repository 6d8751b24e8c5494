' Renders one frame of a milling animation by updating a height grid and rebuilding the vertex
' buffer data shown in the Eyeshot viewport VP. plfsrf_Planfraesen_Animation_ZeichneFrame writes
' the recorded frame values (plfsrf_Frames with its parallel index and z arrays) into the height
' grid plfsrf_Z_DR and marks the grid columns they touch. It widens those marks to neighbouring
' columns, recomputes z, grey shade and face normals only for quads in marked columns, and then
' smooths the normals at shared grid points. It builds edge contours and side walls from the
' surface border, uploads the changed vertex ranges through plfsrf_VBO, sets tool visibility and
' the tool centre for the frame, and invalidates the viewport. All state lives in plfsrf_ fields
' sized to match plfsrf_X_X and plfsrf_Y_TH, and the incremental path relies on plfsrf_Z_DR still
' holding the grid left by the previous call.
Option Strict Off
Option Explicit On
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports devDept.Eyeshot.Translators

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' With bEinstiegbeiFrame False, only the last plfsrf_iSpeed frames up to plfsrf_iFrameNumber
    ''' are applied on top of the existing grid; with True, the grid is rebuilt from frame 0.
    ''' bErmittlungauswahlpunkte additionally fills plfsrf_Points with the surface edge points.
    ''' </summary>
    Public Sub plfsrf_Planfraesen_Animation_ZeichneFrame(ByVal bEinstiegbeiFrame As Boolean, ByVal bErmittlungauswahlpunkte As Boolean)
        Dim Ist_zeit As Date
        Ist_zeit = Now
        Dim i As Integer, j As Integer, k As Integer
        Dim iiii As Integer

        Dim startindex As Integer, endindex As Integer, frameindex As Integer, yy As Integer, xx As Integer
        Dim yy2 As Integer
        Dim fx1 As Single, fy1 As Single, fx2 As Single, fy2 As Single
        Dim i_ausfuehrung As Integer
        Dim r As Byte, r1 As Byte, r2 As Byte, r3 As Byte

        ' iiii may lie outside the range of plfsrf_Frames; the loops below bounds-check each
        ' frame, and iiii itself is clamped only just before plfsrf_Frames(iiii) is read at the
        ' end.
        iiii = plfsrf_iFrameNumber

        If iiii = 0 Then
            ' ReDim without Preserve allocates a new zero-filled array of the same length, so
            ' frame 0 always starts from an all-zero height grid.
            ReDim plfsrf_Z_DR(plfsrf_Z_DR.Length - 1)
        End If

        ' Row count per grid column, used as the stride: the cell in column c and row r sits at c
        ' * Y_TH.Length + r. Frame records supply the column through Frames_yindex and the row
        ' through Frames_xindex.
        i_ausfuehrung = plfsrf_Y_TH.Length

        'Z_used in jedem Frame auf false setzen
        Dim x_kontrolle(plfsrf_X_X.Length - 1 + 1) As Boolean
        ' x_kontrolle holds one flag per grid column plus a spare entry and marks the columns
        ' whose quads must be rebuilt. Z_used is cleared here so that only cells written during
        ' this call count as changed.
        For frameindex = 0 To plfsrf_Z_used.Length - 1
            plfsrf_Z_used(frameindex) = False
        Next

        If bEinstiegbeiFrame = False Then
            'Einstieg bei Animation normal mit Bewegung

            For frameindex = iiii - plfsrf_iSpeed + 1 To iiii
                ' For example, with plfsrf_iSpeed 3 and frame 10, frames 8, 9 and 10 are applied;
                ' at frame 1 the index -1 is skipped. Each frame's entries occupy count
                ' consecutive slots starting at startindex in the parallel Frames_ arrays.
                If frameindex >= 0 And frameindex <= plfsrf_Frames.Length - 1 Then
                    startindex = plfsrf_Frames(frameindex).startindex
                    endindex = plfsrf_Frames(frameindex).startindex + plfsrf_Frames(frameindex).count - 1

                    For i = startindex To endindex
                        yy = plfsrf_Frames_yindex(i)
                        x_kontrolle(yy) = True

                        xx = plfsrf_Frames_xindex(i) + yy * i_ausfuehrung
                        ' The stored value is the cell's new height, not a delta, so a later frame
                        ' overwrites an earlier one for the same cell, and reapplying a frame
                        ' gives the same grid.
                        plfsrf_Z_DR(xx) = plfsrf_Frames_zvalue(i)
                        plfsrf_Z_used(xx) = True
                    Next
                End If
            Next
        Else
            'BEGIN---------Alle Frames löschen
            Array.Clear(plfsrf_Z_DR, 0, plfsrf_Z_DR.Length)
            ' Replaying every frame from 0 to iiii on a cleared grid makes plfsrf_Z_DR match the
            ' state at frame iiii regardless of what was shown before, as needed when jumping to a
            ' frame.
            For frameindex = 0 To iiii
                If frameindex >= 0 And frameindex <= plfsrf_Frames.Length - 1 Then
                    startindex = plfsrf_Frames(frameindex).startindex
                    endindex = plfsrf_Frames(frameindex).startindex + plfsrf_Frames(frameindex).count - 1

                    For i = startindex To endindex
                        yy = plfsrf_Frames_yindex(i)
                        x_kontrolle(yy) = True

                        xx = plfsrf_Frames_xindex(i) + yy * i_ausfuehrung
                        plfsrf_Z_DR(xx) = plfsrf_Frames_zvalue(i)
                        plfsrf_Z_used(xx) = True
                    Next
                End If
            Next
            ' After a replay the whole surface may differ from the buffer, so every column and
            ' every cell is marked.
            For i = 0 To x_kontrolle.Length - 1
                x_kontrolle(i) = True
            Next

            'ENDE---------Alle Frames löschen

            For i = 0 To plfsrf_Z_used.Length - 1
                plfsrf_Z_used(i) = True
            Next

        End If

        'Block von links oder von rechts über 1. Punkt in den Kontrollsektor
        Dim bloecke_oder_kansten(plfsrf_X_X.Length - 1 + 1) As Boolean
        ' A height change in a grid column alters the quads on both sides of it and the normals
        ' averaged one column further, so marks spread up to two columns each way. The first two
        ' and last two columns use their own neighbour sets so indexes stay inside the array.
        If x_kontrolle(0) = True Then
            bloecke_oder_kansten(1) = True      'bQuads(0) - von bQuads(2)    (1. Punkt von links oder rechts)
            bloecke_oder_kansten(2) = True      'bQuads(1) - von bQuads(3)
        End If
        If x_kontrolle(1) = True Then
            bloecke_oder_kansten(0) = True      'bQuads(-1) = (bQuads(1) - bQuads(3))  '1. Punkt von links in den Kontrollsektor
            bloecke_oder_kansten(2) = True      'bQuads(1) - von bQuads(3)
            bloecke_oder_kansten(3) = True      'bQuads(2) - von bQuads(4)
        End If

        If x_kontrolle(x_kontrolle.Length - 1) = True Then
            bloecke_oder_kansten(x_kontrolle.Length - 2) = True
            bloecke_oder_kansten(x_kontrolle.Length - 3) = True
        End If
        If x_kontrolle(x_kontrolle.Length - 2) = True Then
            bloecke_oder_kansten(x_kontrolle.Length - 1) = True
            bloecke_oder_kansten(x_kontrolle.Length - 3) = True
            bloecke_oder_kansten(x_kontrolle.Length - 4) = True
        End If

        ' Example: a mark on column 5 sets columns 3 to 7.
        For j = 2 To x_kontrolle.Length - 1 - 2
            If x_kontrolle(j) = True Then
                bloecke_oder_kansten(j - 2) = True
                bloecke_oder_kansten(j - 1) = True
                bloecke_oder_kansten(j + 0) = True
                bloecke_oder_kansten(j + 1) = True
                bloecke_oder_kansten(j + 2) = True
            End If
        Next
        ' The spread is collected in a separate array and copied back only afterwards; spreading
        ' in place would let new marks trigger further spreading and flood the whole row.
        For j = 0 To x_kontrolle.Length - 1
            x_kontrolle(j) = bloecke_oder_kansten(j)
        Next


        'Bereich für x_kontrolle ermitteln
        'Bereich für zeichnung ermitteln
        Dim zeichenbereich_xmin As Integer = 1000000000
        Dim zeichenbereich_xmax As Integer = 0
        ' Finds the first and last marked column; 1000000000 is a sentinel meaning nothing was
        ' marked.
        For xx = 0 To x_kontrolle.Length - 1
            If x_kontrolle(xx) = True Then
                If xx < zeichenbereich_xmin Then zeichenbereich_xmin = xx
                zeichenbereich_xmax = xx
            End If
        Next

        ' If no column was marked the range collapses to 0..0; xmax is clamped because x_kontrolle
        ' has one more entry than plfsrf_X_X.
        If zeichenbereich_xmin = 1000000000 Then
            zeichenbereich_xmin = 0
            zeichenbereich_xmax = 0
        End If
        If zeichenbereich_xmin < 0 Then zeichenbereich_xmin = 0
        If zeichenbereich_xmax > plfsrf_X_X.Length - 1 Then zeichenbereich_xmax = plfsrf_X_X.Length - 1

        ' Frame 0 always redraws the whole surface, so the zero-filled grid from the ReDim above
        ' reaches the buffer completely.
        If iiii = 0 Then
            'ganze Fläche zeichnen
            For i = 0 To x_kontrolle.Length - 1
                x_kontrolle(i) = True
            Next

            For i = 0 To plfsrf_Z_used.Length - 1
                plfsrf_Z_used(i) = True
            Next

            zeichenbereich_xmin = 0
            zeichenbereich_xmax = plfsrf_X_X.Length - 1
        End If


        Dim beginofquadsbyframe As Integer
        Dim u As Integer
        Dim p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer
        Dim p12 As Integer, p22 As Integer, p32 As Integer, p42 As Integer
        Dim ii As Integer
        Dim quadindex As Integer = 0

        Dim faktor As Single
        ' faktor turns stored heights into display z. With plfsrf_iDeformationFactor 65535 it is
        ' -1, so a height of 1000 becomes z -1000. A factor of 0 is replaced by a small nonzero
        ' constant, so the division below never divides by zero.
        If plfsrf_iDeformationFactor = 0 Then
            faktor = -1.5259022E-08!
        Else
            faktor = -1 * plfsrf_iDeformationFactor / 65535.0!
        End If
        Dim korrekturfaktor As Single
        If faktor = 0 Then
            korrekturfaktor = 0.0!
        Else
            ' Because z = faktor * Z_DR, z * korrekturfaktor equals Z_DR * 0.0038909912109375, so
            ' the shade chosen below depends on the stored height alone and not on the deformation
            ' factor.
            korrekturfaktor = 0.0038909912109375# / faktor
        End If
        Dim z1_, z2_, z3_, z4_ As Single

        'Speicher für Normalenermittlung
        Dim dx1, dy1, dz1, d_norm1, dx2, dy2, dz2, d_norm2, nx, ny, nz, d_norm As Single
        Dim d_y1, d_z1, d_x2, d_z2 As Single

        ' Quad (j, i) spans grid columns j and j+1 and rows i and i+1. It is recomputed only in
        ' marked columns and only if at least one of its four corners changed in this call.
        For j = 0 To plfsrf_X_X.Length - 1 - 1
            If x_kontrolle(j) = True Then
                beginofquadsbyframe = (j + 0) * plfsrf_Y_TH.Length
                u = (j + 1) * plfsrf_Y_TH.Length
                For i = 0 To plfsrf_Y_TH.Length - 1 - 1
                    If plfsrf_Z_used(beginofquadsbyframe + i + 0) = True OrElse plfsrf_Z_used(beginofquadsbyframe + i + 1) = True OrElse plfsrf_Z_used(u + i + 0) = True OrElse plfsrf_Z_used(u + i + 1) = True Then
                        'Verarbeitung:Vogelperspektive/Blick von oben
                        ' 4--3            
                        ' |  |            
                        ' 1--2

                        fx1 = plfsrf_X_X(j + 0)
                        fy1 = plfsrf_Y_TH(i + 0)
                        fx2 = plfsrf_X_X(j + 1)
                        fy2 = plfsrf_Y_TH(i + 1)


                        z1_ = faktor * plfsrf_Z_DR(beginofquadsbyframe + i + 0)
                        ' Example: Z_DR 1000 gives 1000 * 0.0038909912109375 = 3.89, which CByte
                        ' rounds to 4, so the shade is plfsrf_Colors_R(4). The product must fit a
                        ' Byte (0 to 255) for the conversion to succeed.
                        r = plfsrf_Colors_R(CByte(z1_ * korrekturfaktor))
                        z2_ = faktor * plfsrf_Z_DR(beginofquadsbyframe + i + 1)
                        r1 = plfsrf_Colors_R(CByte(z2_ * korrekturfaktor))
                        z3_ = faktor * plfsrf_Z_DR(u + i + 0)
                        r2 = plfsrf_Colors_R(CByte(z3_ * korrekturfaktor))
                        z4_ = faktor * plfsrf_Z_DR(u + i + 1)
                        r3 = plfsrf_Colors_R(CByte(z4_ * korrekturfaktor))

                        'Jan 2014 Neu
                        'Vorbereitung der Normalen Ermittlung
                        '1. Schritt
                        ii = quadindex * 4

                        ' Each quad owns four consecutive vertex slots starting at quadindex * 4,
                        ' so ii addresses them directly.
                        z1_ = faktor * plfsrf_Z_DR(beginofquadsbyframe + i + 0)
                        z2_ = faktor * plfsrf_Z_DR(beginofquadsbyframe + i + 1)
                        z3_ = faktor * plfsrf_Z_DR(u + i + 0)
                        z4_ = faktor * plfsrf_Z_DR(u + i + 1)


                        'Ersetzt die Vektorrechnung im Unterprogramm der Eyeshot-Wireframe Ermittlung
                        d_y1 = fy2 - fy1
                        ' Normal of the triangle at corner (j, i): cross product of the edge along
                        ' the rows, (0, d_y1, d_z1), and the edge along the columns, (d_x2, 0,
                        ' d_z2). For a flat quad with spacing 1 this gives (0, 0, -1).
                        d_z1 = z2_ - z1_
                        d_x2 = fx2 - fx1
                        d_z2 = z3_ - z1_
                        dx1 = d_y1 * d_z2
                        dy1 = d_z1 * d_x2
                        dz1 = -d_y1 * d_x2

                        d_norm1 = Math.Sqrt(dx1 * dx1 + dy1 * dy1 + dz1 * dz1)
                        '2. Fläche ermitteln
                        d_y1 = fy1 - fy2
                        ' Second triangle at the opposite corner (j+1, i+1) with both edges
                        ' reversed, which keeps the same orientation; a flat quad again gives (0,
                        ' 0, -1). Adjacent X_X and Y_TH values must differ, or a length below
                        ' becomes zero and the normal turns into NaN.
                        d_z1 = z3_ - z4_
                        d_x2 = fx1 - fx2
                        d_z2 = z2_ - z4_
                        dx2 = d_y1 * d_z2
                        dy2 = d_z1 * d_x2
                        dz2 = -d_y1 * d_x2

                        d_norm2 = Math.Sqrt(dx2 * dx2 + dy2 * dy2 + dz2 * dz2)

                        ' The two unit normals are averaged and the result normalised again,
                        ' giving one face normal per quad.
                        nx = (dx1 / d_norm1 + dx2 / d_norm2) / 2
                        ny = (dy1 / d_norm1 + dy2 / d_norm2) / 2
                        nz = (dz1 / d_norm1 + dz2 / d_norm2) / 2

                        d_norm = Math.Sqrt(nx * nx + ny * ny + nz * nz)
                        nx = nx / d_norm
                        ny = ny / d_norm
                        nz = nz / d_norm
                        '------------------------------

                        'Threading
                        plfsrf_VBOVertexData(ii).z = z1_
                        ' Vertices are stored in the order (j,i), (j,i+1), (j+1,i+1), (j+1,i); the
                        ' smoothing offsets and the contour indexes below depend on this order.
                        ' Only z, colour and normal are written; x and y stay as they are, and the
                        ' contour code reads them. Equal R, G and B give a grey shade.
                        plfsrf_VBOVertexData(ii).col_r = r
                        plfsrf_VBOVertexData(ii).col_g = r
                        plfsrf_VBOVertexData(ii).col_b = r
                        'Threading
                        plfsrf_Normals(ii).nx = nx
                        plfsrf_Normals(ii).ny = ny
                        plfsrf_Normals(ii).nz = nz
                        ii = ii + 1

                        plfsrf_VBOVertexData(ii).z = z2_
                        plfsrf_VBOVertexData(ii).col_r = r1
                        plfsrf_VBOVertexData(ii).col_g = r1
                        plfsrf_VBOVertexData(ii).col_b = r1
                        'Threading
                        plfsrf_Normals(ii).nx = nx
                        plfsrf_Normals(ii).ny = ny
                        plfsrf_Normals(ii).nz = nz

                        ii = ii + 1
                        plfsrf_VBOVertexData(ii).z = z4_
                        plfsrf_VBOVertexData(ii).col_r = r3
                        plfsrf_VBOVertexData(ii).col_g = r3
                        plfsrf_VBOVertexData(ii).col_b = r3
                        'Threading
                        plfsrf_Normals(ii).nx = nx
                        plfsrf_Normals(ii).ny = ny
                        plfsrf_Normals(ii).nz = nz

                        ii = ii + 1

                        plfsrf_VBOVertexData(ii).z = z3_
                        plfsrf_VBOVertexData(ii).col_r = r2
                        plfsrf_VBOVertexData(ii).col_g = r2
                        plfsrf_VBOVertexData(ii).col_b = r2
                        'Threading
                        plfsrf_Normals(ii).nx = nx
                        plfsrf_Normals(ii).ny = ny
                        plfsrf_Normals(ii).nz = nz
                    End If
                    ' quadindex advances for every quad, changed or not, and skipped columns add
                    ' the same count, so quad (j, i) always sits at j * (Y_TH.Length - 1) + i.
                    ' After the loop it equals (X_X.Length - 1) * (Y_TH.Length - 1), the first
                    ' slot after the surface.
                    quadindex = quadindex + 1
                Next
            Else
                'Es werden die X-Quads nicht geändert dafür werden die Y-Quads um die Anzahl -1 versetzt
                quadindex = quadindex + plfsrf_Y_TH.Length - 1
            End If
        Next

        ' Smoothing pass: every grid point in a column next to a marked column gets the mean of
        ' the face normals of the up to four quads that share it.
        For j = 0 To plfsrf_X_X.Length - 1 - 1
            If x_kontrolle(j) = True OrElse x_kontrolle(j + 1) = True Then
                ' p12 is the first vertex of quad column j and p22 that of column j-1; for j = 0
                ' the column's own quads stand in for the missing left neighbour.
                p12 = 4 * (j + 0) * (plfsrf_Y_TH.Length - 1)
                p22 = 4 * (j - 1) * (plfsrf_Y_TH.Length - 1)
                If j = 0 Then
                    p22 = 4 * (j + 0) * (plfsrf_Y_TH.Length - 1)
                End If
                beginofquadsbyframe = (j + 0) * plfsrf_Y_TH.Length
                u = (j + 1) * plfsrf_Y_TH.Length

                For i = 1 To plfsrf_Y_TH.Length - 1
                    p32 = 4 * (i + 0)
                    p42 = 4 * (i - 1)

                    'Indizes berechnen
                    p1 = p12 + p32
                    ' Example with Y_TH.Length 5, j 2, i 3: p1 = 44 (quad 11, vertex 0), p2 = 41
                    ' (quad 10, vertex 1), p3 = 26 (quad 6, vertex 2), p4 = 31 (quad 7, vertex 3);
                    ' all four are grid point (2, 3).
                    p2 = p12 + p42 + 1
                    p3 = p22 + p42 + 2
                    p4 = p22 + p32 + 3

                    ''Werte Normale
                    '----------------------
                    nx = (plfsrf_Normals(p1).nx + plfsrf_Normals(p2).nx + plfsrf_Normals(p3).nx + plfsrf_Normals(p4).nx) / 4
                    ny = (plfsrf_Normals(p1).ny + plfsrf_Normals(p2).ny + plfsrf_Normals(p3).ny + plfsrf_Normals(p4).ny) / 4
                    nz = (plfsrf_Normals(p1).nz + plfsrf_Normals(p2).nz + plfsrf_Normals(p3).nz + plfsrf_Normals(p4).nz) / 4


                    'Threading
                    'Jan 2014
                    plfsrf_VBOVertexData(p1).nx = nx
                    ' The mean reads only plfsrf_Normals, and the results go into
                    ' plfsrf_VBOVertexData, so the order in which grid points are processed does
                    ' not change the result.
                    plfsrf_VBOVertexData(p1).ny = ny
                    plfsrf_VBOVertexData(p1).nz = nz
                    plfsrf_VBOVertexData(p2).nx = nx
                    plfsrf_VBOVertexData(p2).ny = ny
                    plfsrf_VBOVertexData(p2).nz = nz
                    plfsrf_VBOVertexData(p3).nx = nx
                    plfsrf_VBOVertexData(p3).ny = ny
                    plfsrf_VBOVertexData(p3).nz = nz
                    plfsrf_VBOVertexData(p4).nx = nx
                    plfsrf_VBOVertexData(p4).ny = ny
                    plfsrf_VBOVertexData(p4).nz = nz

                Next
            End If
        Next
        '----------------------------------------------------------------------------------



        ' ---------------------------------------------------------------------------------
        ' --- Begin: Linien zeichnen 23.4.2014
        '----------------------------------------------------------------------------------'

        'VBOOutLines() Für Konturlinien erforderlich
        xx = plfsrf_X_X.Length - 1                   'Anzahl_x_Punkte - 1
        ' xx is the number of quad columns and j the number of quads per column; the contour
        ' indexes below are built from these two counts.
        j = plfsrf_Y_TH.Length - 1 'Anzahl_y_Punkte - 1

        ' Each edge contour holds Length + 3 points: a point at base height, every surface point
        ' along the edge, then the base points under the last and the first surface point, which
        ' closes it into a loop.
        Dim Kontur_Punkt_HR1(plfsrf_Y_TH.Length + 2) As devDept.Geometry.Point3D 'Quads("HR1D").P1.Z
        Dim Kontur_Punkt_HR2(plfsrf_Y_TH.Length + 2) As devDept.Geometry.Point3D 'Quads("HR2D").P4.Z
        Dim Kontur_Punkt_VR1(plfsrf_X_X.Length + 2) As devDept.Geometry.Point3D  'Quads("VR1").P2.Z
        Dim Kontur_Punkt_VR2(plfsrf_X_X.Length + 2) As devDept.Geometry.Point3D  'Quads("VR2").P2.Z
        Dim Kontur_Punkt_VL1(4) As devDept.Geometry.Point3D  'Quads("VL1").P1.Z

        Dim k_abstand As Double
        ' Base height of the walls and contour bottoms, two units below
        ' -plfsrf_iDeformationFactor; for example, factor 100 gives -102.
        k_abstand = -plfsrf_iDeformationFactor - 2

        'Konturpunkte werden für Linie nach x+ mit Höhe der Frontlinie +1mm ermittelt
        'Es werden die Ecken des Wafers mitermittelt.

        'Von links unten
        yy2 = 0

        'Egal welches HR1D, Linie nach x+ mit Höhe der Frontlinie +1mm  Es werden die Ecken des Wafers mitermittelt.
        k = 0
        ' HR1 runs along grid column 0: vertex 0 of each quad in quad column 0 gives rows 0 to
        ' j-1, and vertex 1 of its last quad gives the last row.
        Kontur_Punkt_HR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2 + 0).x, plfsrf_VBOVertexData(yy2 + 0).y, k_abstand)
        For i = 0 To j - 1
            ii = i * 4 + 0
            k = k + 1
            Kontur_Punkt_HR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)
        Next
        ii = (j - 1) * 4 + 1
        k = k + 1
        Kontur_Punkt_HR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)

        k = k + 1
        Kontur_Punkt_HR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, k_abstand)
        k = k + 1
        Kontur_Punkt_HR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2 + 0).x, plfsrf_VBOVertexData(yy2 + 0).y, k_abstand)


        'Von rechts unten
        yy2 = (xx - 1) * j * 4 + 0 + 3
        ' HR2 runs along the last grid column through vertex 3, and for the last row vertex 2, of
        ' quad column xx-1. Example with 4 by 5 grid points: yy2 = 2*4*4+3 = 35, vertex 3 of quad
        ' 8, grid point (3, 0).
        k = 0
        Kontur_Punkt_HR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2 + 0).x, plfsrf_VBOVertexData(yy2 + 0).y, k_abstand)
        For i = 0 To j - 1
            ii = (xx - 1) * j * 4 + i * 4 + 3
            k = k + 1
            Kontur_Punkt_HR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)
        Next
        ii = (xx - 1) * j * 4 + (j - 1) * 4 + 2
        k = k + 1
        Kontur_Punkt_HR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)

        k = k + 1
        Kontur_Punkt_HR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, k_abstand)
        k = k + 1
        Kontur_Punkt_HR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2 + 0).x, plfsrf_VBOVertexData(yy2 + 0).y, k_abstand)


        'Von links oben
        yy2 = 0 * (j - 1) * 4 + 0
        k = 0
        ' VR1 runs along row 0 across the columns: i*(j-1)*4 + i*4 simplifies to 4*i*j, vertex 0
        ' of quad (i, 0); the last column's point is vertex 3 of quad (xx-1, 0).
        Kontur_Punkt_VR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2 + 0).x, plfsrf_VBOVertexData(yy2 + 0).y, k_abstand)
        For i = 0 To xx - 1
            ii = i * (j - 1) * 4 + i * 4 + 0
            k = k + 1
            Kontur_Punkt_VR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)
        Next
        ii = (xx - 1) * (j - 1) * 4 + (xx - 1) * 4 + 3
        k = k + 1
        Kontur_Punkt_VR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)

        k = k + 1
        Kontur_Punkt_VR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, k_abstand)
        k = k + 1
        Kontur_Punkt_VR1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2 + 0).x, plfsrf_VBOVertexData(yy2 + 0).y, k_abstand)

        'Von rechts oben
        yy2 = (j - 1) * 4 + 1
        k = 0
        ' VR2 runs along the last row: (i+1)*(j-1)*4 + i*4 + 1 equals 4*(i*j + j - 1) + 1, vertex
        ' 1 of quad (i, j-1). Example: j 4, i 0 gives 13, vertex 1 of quad 3.
        Kontur_Punkt_VR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2).x, plfsrf_VBOVertexData(yy2).y, k_abstand)
        For i = 0 To xx - 1
            ii = (i + 1) * (j - 1) * 4 + i * 4 + 1
            k = k + 1
            Kontur_Punkt_VR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)
        Next
        ii = (xx - 1 + 1) * (j - 1) * 4 + (xx - 1) * 4 + 2
        k = k + 1
        Kontur_Punkt_VR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, plfsrf_VBOVertexData(ii).z)

        k = k + 1
        Kontur_Punkt_VR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(ii).x, plfsrf_VBOVertexData(ii).y, k_abstand)
        k = k + 1
        Kontur_Punkt_VR2(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2).x, plfsrf_VBOVertexData(yy2).y, k_abstand)

        'Von links seite
        yy2 = 0
        k = 0
        ' VL1 walks the four surface corners at base height and returns to the first, forming a
        ' closed rectangle.
        Kontur_Punkt_VL1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2).x, plfsrf_VBOVertexData(yy2).y, k_abstand)
        yy2 = (j - 1) * 4 + 1
        k = k + 1
        Kontur_Punkt_VL1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2).x, plfsrf_VBOVertexData(yy2).y, k_abstand)
        'VOn rechts unten
        yy2 = (xx - 1 + 1) * (j - 1) * 4 + (xx - 1) * 4 + 2
        k = k + 1
        Kontur_Punkt_VL1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2).x, plfsrf_VBOVertexData(yy2).y, k_abstand)
        'Von links unten
        yy2 = (xx - 1) * j * 4 + 0 + 3
        k = k + 1
        Kontur_Punkt_VL1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2).x, plfsrf_VBOVertexData(yy2).y, k_abstand)
        'Wieder die erste
        yy2 = 0
        k = k + 1
        Kontur_Punkt_VL1(k) = New devDept.Geometry.Point3D(plfsrf_VBOVertexData(yy2).x, plfsrf_VBOVertexData(yy2).y, k_abstand)

        Dim ip As Integer
        ip = 0
        ' Each consecutive pair of contour points becomes one line segment of six floats, so
        ' plfsrf_VBOOutlines must hold 6 * (2 * (Y_TH.Length + 2) + 2 * (X_X.Length + 2)) values.
        For i = 0 To Kontur_Punkt_HR1.Length - 1 - 1
            plfsrf_VBOOutlines(ip + 0) = Kontur_Punkt_HR1(i).X
            plfsrf_VBOOutlines(ip + 1) = Kontur_Punkt_HR1(i).Y
            plfsrf_VBOOutlines(ip + 2) = Kontur_Punkt_HR1(i).Z
            plfsrf_VBOOutlines(ip + 3) = Kontur_Punkt_HR1(i + 1).X
            plfsrf_VBOOutlines(ip + 4) = Kontur_Punkt_HR1(i + 1).Y
            plfsrf_VBOOutlines(ip + 5) = Kontur_Punkt_HR1(i + 1).Z
            ip = ip + 6
        Next
        For i = 0 To Kontur_Punkt_HR2.Length - 1 - 1
            plfsrf_VBOOutlines(ip + 0) = Kontur_Punkt_HR2(i).X
            plfsrf_VBOOutlines(ip + 1) = Kontur_Punkt_HR2(i).Y
            plfsrf_VBOOutlines(ip + 2) = Kontur_Punkt_HR2(i).Z
            plfsrf_VBOOutlines(ip + 3) = Kontur_Punkt_HR2(i + 1).X
            plfsrf_VBOOutlines(ip + 4) = Kontur_Punkt_HR2(i + 1).Y
            plfsrf_VBOOutlines(ip + 5) = Kontur_Punkt_HR2(i + 1).Z
            ip = ip + 6
        Next
        For i = 0 To Kontur_Punkt_VR1.Length - 1 - 1
            plfsrf_VBOOutlines(ip + 0) = Kontur_Punkt_VR1(i).X
            plfsrf_VBOOutlines(ip + 1) = Kontur_Punkt_VR1(i).Y
            plfsrf_VBOOutlines(ip + 2) = Kontur_Punkt_VR1(i).Z
            plfsrf_VBOOutlines(ip + 3) = Kontur_Punkt_VR1(i + 1).X
            plfsrf_VBOOutlines(ip + 4) = Kontur_Punkt_VR1(i + 1).Y
            plfsrf_VBOOutlines(ip + 5) = Kontur_Punkt_VR1(i + 1).Z
            ip = ip + 6
        Next
        For i = 0 To Kontur_Punkt_VR2.Length - 1 - 1
            plfsrf_VBOOutlines(ip + 0) = Kontur_Punkt_VR2(i).X
            plfsrf_VBOOutlines(ip + 1) = Kontur_Punkt_VR2(i).Y
            plfsrf_VBOOutlines(ip + 2) = Kontur_Punkt_VR2(i).Z
            plfsrf_VBOOutlines(ip + 3) = Kontur_Punkt_VR2(i + 1).X
            plfsrf_VBOOutlines(ip + 4) = Kontur_Punkt_VR2(i + 1).Y
            plfsrf_VBOOutlines(ip + 5) = Kontur_Punkt_VR2(i + 1).Z
            ip = ip + 6
        Next


        'Pointauswahl erzeugen
        Dim pieces As Integer
        If bErmittlungauswahlpunkte = True Then
            pieces = 0
            ' Indexes 1 to Length - 3 skip the three base-height points, so only surface edge
            ' points are stored, three floats each.
            For i = 1 To Kontur_Punkt_HR1.Length - 3
                plfsrf_Points(pieces) = Kontur_Punkt_HR1(i).X
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_HR1(i).Y
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_HR1(i).Z
                pieces = pieces + 1
            Next
            For i = 1 To Kontur_Punkt_HR2.Length - 3
                plfsrf_Points(pieces) = Kontur_Punkt_HR2(i).X
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_HR2(i).Y
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_HR2(i).Z
                pieces = pieces + 1
            Next
            For i = 1 To Kontur_Punkt_VR1.Length - 3
                plfsrf_Points(pieces) = Kontur_Punkt_VR1(i).X
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_VR1(i).Y
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_VR1(i).Z
                pieces = pieces + 1
            Next
            For i = 1 To Kontur_Punkt_VR2.Length - 3
                plfsrf_Points(pieces) = Kontur_Punkt_VR2(i).X
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_VR2(i).Y
                pieces = pieces + 1
                plfsrf_Points(pieces) = Kontur_Punkt_VR2(i).Z
                pieces = pieces + 1
            Next
        End If

        Dim nextVBOOFF As Integer
        ' nextVBOOFF keeps the first quad slot after the surface. The four wall calls take each
        ' contour, an axis-aligned normal (x-, x+, y-, y+) and the base height; the uploaded wall
        ' range below is quadindex minus this start.
        nextVBOOFF = quadindex
        Quads_fuer_Waende_Animation(quadindex, Kontur_Punkt_HR1, 4, -1.0!, 0.0!, 0.0!, k_abstand)
        Quads_fuer_Waende_Animation(quadindex, Kontur_Punkt_HR2, 4, 1.0!, 0.0!, 0.0!, k_abstand)
        Quads_fuer_Waende_Animation(quadindex, Kontur_Punkt_VR1, 4, 0.0!, -1.0!, 0.0!, k_abstand)
        Quads_fuer_Waende_Animation(quadindex, Kontur_Punkt_VR2, 4, 0.0!, 1.0!, 0.0!, k_abstand)

        Dim VBOSUB_cursorstart_index, VBOSUB_GeBlocks, VBOSUB_index As Integer
        '---------------------------------------------------------------------------------------


        ' --- Ende: Linien zeichnen 23.4.2014
        '----------------------------------------------------------------------------------'

        ' ---------------------------------------------------------------------------------
        ' --- Begin: VBO für neue Applikation 17.12.2013
        '----------------------------------------------------------------------------------'

        VBOSUB_index = quadindex
        VBOSUB_cursorstart_index = zeichenbereich_xmin * (plfsrf_Y_TH.Length - 1) * 4
        VBOSUB_GeBlocks = (zeichenbereich_xmax - zeichenbereich_xmin) * (plfsrf_Y_TH.Length - 1) * 4

        ' Offsets and lengths passed to plfsrf_VBO are counted in vertices, four per quad.
        Dim SinglevarVBOSubDataSize As Integer = nextVBOOFF * 4
        Dim VBOSub_cursorlength As Integer = (VBOSUB_index - nextVBOOFF) * 4

        ' The wall vertices are copied into the staging array right before the upload call that
        ' receives the same offset and length.
        Array.Copy(plfsrf_VBOVertexData, SinglevarVBOSubDataSize, plfsrf_Walls_CopyArray, 0, VBOSub_cursorlength)
        'VBO configurieren
        plfsrf_VBO.Assign_New_SubData_Walls(SinglevarVBOSubDataSize, VBOSub_cursorlength)


        '17.12.2013------------------------------------------------------------------------

        '07.02.2014------------------------------------------------------------------------

        VBOSub_cursorlength = (plfsrf_Y_TH.Length - 1) * 4


        ' Each marked column uploads only its own (Y_TH.Length - 1) * 4 vertices; for example,
        ' Y_TH.Length 5 and column 2 give start 32 and length 16. Unmarked columns keep what the
        ' buffer already holds.
        For i = 0 To plfsrf_X_X.Length - 1

            If x_kontrolle(i) = True Then

                VBOSUB_cursorstart_index = i * (plfsrf_Y_TH.Length - 1) * 4
                Array.Copy(plfsrf_VBOVertexData, VBOSUB_cursorstart_index, plfsrf_VBOVertexData_CopyArray, 0, VBOSub_cursorlength)

                'VBO configurieren
                plfsrf_VBO.Assign_New_SubData_Surface(VBOSUB_cursorstart_index, VBOSub_cursorlength)


            End If

        Next

        '----------------------------------------------------------------------------------
        ' --- Ende: Zeichnung des Arrays VBO für neue Applikation
        '----------------------------------------------------------------------------------

        ' --- Fehler vermeiden ---------------------------------------'
        If iiii < 0 Then iiii = 0
        ' iiii is clamped here so that plfsrf_Frames(iiii) below stays in range.
        If iiii > plfsrf_Frames.Length - 1 Then iiii = plfsrf_Frames.Length - 1
        '------------------------------------------------------------'

        If plfsrf_isAnimation = True And plfsrf_bAnimationControl = True And plfsrf_AnzahlSchneiden > 0 And plfsrf_AnzahlSchneidenpunkte > 0 Then
            ' Lines and forces are drawn only during an active, controlled animation that has cuts
            ' and cut points.
            plfsrf_Linien_und_Kraefte_zeichnen(False)
            'Animations Control ausschalten
            If VP.Entities.Count >= 7 Then
                ' Inside this branch plfsrf_bAnimationControl is already True, so entity 6 ends up
                ' visible whenever it exists.
                If plfsrf_bAnimationControl = True Then
                    VP.Entities(6).Visible = True
                Else
                    VP.Entities(6).Visible = False
                End If
            End If
            ' Entity 2 follows plfsrf_ShowUndeformedTool and entity 3 follows
            ' plfsrf_ShowDeformedTool; the count checks keep the indexes in range.
            If plfsrf_ShowUndeformedTool Then
                If VP.Entities.Count >= 2 + 2 Then VP.Entities(2).Visible = True
            Else
                If VP.Entities.Count >= 2 + 2 Then VP.Entities(2).Visible = False
            End If

            If plfsrf_ShowDeformedTool = True Then
                If VP.Entities.Count >= 2 + 2 Then VP.Entities(3).Visible = True
            Else
                If VP.Entities.Count >= 2 + 2 Then VP.Entities(3).Visible = False
            End If
        Else
            ' Outside a controlled animation both tool entities are hidden.
            If VP.Entities.Count >= 4 Then
                VP.Entities(2).Visible = False
                VP.Entities(3).Visible = False
            End If
        End If

        ' The tool centre takes the target coordinates stored with the frame, and Invalidate makes
        ' the viewport repaint with the updated buffers.
        plfsrf_Tool_Center_X = plfsrf_Frames(iiii).tx_Soll
        plfsrf_Tool_Center_Y = plfsrf_Frames(iiii).ty_Soll
        plfsrf_Tool_Center_Z = plfsrf_Frames(iiii).tz_Soll
        VP.Invalidate()


    End Sub


End Class
