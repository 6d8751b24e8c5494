' Builds line-segment geometry that shows cutting forces and moments for one animation frame of a
' face-milling or facing simulation. Per-edge data from a frame's Kraefte list is rotated with
' that frame's rotation matrix, shifted by the shared plfsrf_tx_ist/ty_ist/tz_ist offsets, and
' written as start/end coordinates into the shared plfsrf_VBOForces array. The end point of each
' drawn segment is also appended to plfsrf_VBOForcePoints, and the Start/Ende markers record where
' each of the three blocks begins and ends in that list. plfsrf_Linien_und_Kraefte_zeichnen
' chooses the builders for the active process and calls a force builder only when plfsrf_isForces
' is set. The array is reallocated only when bCompletelyNew is True, so a reuse call depends on an
' earlier allocation for the same edge count.
Imports System.Runtime.InteropServices
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Headless
Imports devDept.Eyeshot.Model
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms

Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports devDept.Serialization
Imports devDept.Graphics.Objects

Partial Public Class Form1
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Fills three consecutive blocks of plfsrf_VBOForces, six floats per segment (start xyz, end
    ''' xyz), each block holding one tool segment and then one segment per cutting edge. The
    ''' indexing implies this ForcesList layout: six tool values first (indexes 0 to 2 for forces, 3
    ''' to 5 for moments), then twelve values per edge, namely a base point followed by three end
    ''' triples, one per block.
    ''' </summary>
    Public Sub plfsrf_Planfraesen_Create_ForceLines(bCompletelyNew As Boolean, ByVal iFrame As Integer)

        ' An out-of-range frame exits before the reset below, so markers, buffer and point list
        ' all keep their previous contents.
        If iFrame < 0 Or iFrame > plfsrf_Frames.Length - 1 Then
            Exit Sub
        End If


        ' The markers are zeroed before the edge-count check, so with no cutting edges all three
        ' ranges read 0 to 0, while the point list is left as the previous call filled it.
        plfsrf_VBOForcePoints_Start1 = 0
        plfsrf_VBOForcePoints_Start2 = 0
        plfsrf_VBOForcePoints_Start3 = 0
        plfsrf_VBOForcePoints_Ende1 = 0
        plfsrf_VBOForcePoints_Ende2 = 0
        plfsrf_VBOForcePoints_Ende3 = 0

        If plfsrf_AnzahlSchneiden = 0 Then Exit Sub ' wegen Rohteile

        'ist immer gleich bleibend, benötigt für jedes Faserelement 6 Werte: 3x für Element begin und end
        '3-Fach für Vorschub, Schnitttiefe, Zustelltiefe
        If bCompletelyNew = True Then
            ' Holds (6 + 12N) * 6 floats, e.g. 180 for N = 2, while the three blocks below write 3
            ' * (6 + 6N) = 54, so every write fits; with bCompletelyNew False the old array is
            ' reused and must already be sized for this N.
            ReDim plfsrf_VBOForces((6 + plfsrf_AnzahlSchneiden * 4 * 3) * 6 - 1)
        End If
        ' Cleared on each call, so the list holds only this frame's end points; its Count is in
        ' floats, three per point, and that is the unit the Start/Ende markers store.
        plfsrf_VBOForcePoints.Clear()

        Dim d11 As Double ' Drehmatrix aktuell
        Dim d12 As Double
        Dim d13 As Double
        Dim d21 As Double
        Dim d22 As Double
        Dim d23 As Double
        Dim d31 As Double
        Dim d32 As Double
        Dim d33 As Double

        Dim DeformationFaktor_mm As Double = plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000) 'wenn 0, dann Verformungen werden nicht berücksichtigt

        Dim k As Integer

        Dim ForcesList As New List(Of Single)
        ' The frame's own list replaces the new one, so reads below hit frame data directly; it
        ' must hold at least 6 + 12 * plfsrf_AnzahlSchneiden values or an edge loop throws.
        ForcesList = plfsrf_Frames(iFrame).Kraefte

        Dim iListe As Integer


        ' hier Drehmatrix laden
        Dim tx_akt = plfsrf_Frames(iFrame).tx_Ist
        Dim ty_akt = plfsrf_Frames(iFrame).ty_Ist
        Dim tz_akt = plfsrf_Frames(iFrame).tz_Ist

        ' The nine d values are the frame's rotation matrix, applied row by row: x' = d11*x +
        ' d12*y + d13*z, y' = d21*x + ..., z' = d31*x + ....
        d11 = plfsrf_Frames(iFrame).d11_Ist
        d12 = plfsrf_Frames(iFrame).d12_Ist
        d13 = plfsrf_Frames(iFrame).d13_Ist
        d21 = plfsrf_Frames(iFrame).d21_Ist
        d22 = plfsrf_Frames(iFrame).d22_Ist
        d23 = plfsrf_Frames(iFrame).d23_Ist
        d31 = plfsrf_Frames(iFrame).d31_Ist
        d32 = plfsrf_Frames(iFrame).d32_Ist
        d33 = plfsrf_Frames(iFrame).d33_Ist

        k = 0 'Schleifenzähler über Vektorelemente
        iListe = 0 'Schleifenzähler über Anzahl Listelemente

        Dim ax, ay, az As Double
        Dim bx, by, bz As Double
        Dim cx, cy, cz As Double
        ' dzA lifts the tool anchor by one hundredth of the z range divided by 1000; with MaxZ =
        ' 3000 and MinZ = -2000 that is 0.01 * 5000 / 1000 = 0.05.
        Dim dzA = 0.0 + 0.01 * (Math.Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ) / 1000)

        ' ax and ay still hold their default 0, so b is the rotated point (0, 0, dzA) plus the
        ' shared offsets: the common start of the tool segment.
        bx = d11 * ax + d12 * ay + d13 * dzA + plfsrf_tx_ist
        by = d21 * ax + d22 * ay + d23 * dzA + plfsrf_ty_ist
        ' Only z then gets the display scaling plfsrf_iDeformationFactor / (-plfsrf_ZSkalierung /
        ' 1000); a factor of 2 with ZSkalierung = -1000 gives a divisor of 1 and doubles z, a
        ' factor of 0 puts z at 0, and ZSkalierung must be nonzero to keep z finite.
        bz = d31 * ax + d32 * ay + d33 * dzA + plfsrf_tz_ist

        'Messwert
        bz = CSng(bz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000))


        'für die Linie Vorschubskraft Schnittkraft Zustellkraft
        '************************************************************
        plfsrf_VBOForcePoints_Start1 = plfsrf_VBOForcePoints.Count ' der Startpunkt von diesem VBO Block

        ' das ist für das Werkzeug
        If plfsrf_CuttingForcesOnTool = True Then
            ' The first tool value is added along the world x axis without the rotation used for
            ' edge vectors, so the tool segment in this block is axis-aligned.
            plfsrf_VBOForces(k + 0) = bx
            plfsrf_VBOForces(k + 1) = by
            plfsrf_VBOForces(k + 2) = bz
            plfsrf_VBOForces(k + 3) = bx + ForcesList(iListe + 0)
            plfsrf_VBOForces(k + 4) = by
            plfsrf_VBOForces(k + 5) = bz

        End If

        ' With both tool flags set this branch runs second and overwrites the force segment, so
        ' the moment value (index 3) is what ends up drawn.
        If plfsrf_CuttingMomentsOnTool = True Then
            plfsrf_VBOForces(k + 0) = bx
            plfsrf_VBOForces(k + 1) = by
            plfsrf_VBOForces(k + 2) = bz
            plfsrf_VBOForces(k + 3) = bx + ForcesList(iListe + 0 + 3) ' Momente
            plfsrf_VBOForces(k + 4) = by
            plfsrf_VBOForces(k + 5) = bz

        End If


        ' With neither flag the slot is zeroed, not skipped, so every later segment keeps its
        ' fixed offset k; only drawn segments contribute a point to the list.
        If plfsrf_CuttingForcesOnTool = False And plfsrf_CuttingMomentsOnTool = False Then
            plfsrf_VBOForces(k + 0) = 0
            plfsrf_VBOForces(k + 1) = 0
            plfsrf_VBOForces(k + 2) = 0
            plfsrf_VBOForces(k + 3) = 0
            plfsrf_VBOForces(k + 4) = 0
            plfsrf_VBOForces(k + 5) = 0
        Else
            ' Only the end triple (k+3 to k+5) is listed, never the start.
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
        End If


        ' k moves to the next six-float slot, and iListe steps over the six tool values to the
        ' first edge record.
        k += 6
        iListe += 6

        ' Each pass reads one twelve-value edge record starting at iListe and writes one segment
        ' at k.
        For e = 0 To plfsrf_AnzahlSchneiden - 1 ' Schleife über die Index Punkte 

            If plfsrf_CuttingForcesOnEdges = True Then

                ' The record's first triple is the edge base point; it is rotated and shifted like
                ' the anchor to give the segment start c.
                ax = ForcesList(iListe + 0)
                ay = ForcesList(iListe + 1)
                az = ForcesList(iListe + 2)
                cx = d11 * ax + d12 * ay + d13 * az + plfsrf_tx_ist
                cy = d21 * ax + d22 * ay + d23 * az + plfsrf_ty_ist
                ' cz gets the same z scaling as the tool anchor, and this happens before the
                ' vector is added.
                cz = d31 * ax + d32 * ay + d33 * az + plfsrf_tz_ist
                'Messwert
                cz = cz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

                plfsrf_VBOForces(k + 0) = cx
                plfsrf_VBOForces(k + 1) = cy
                plfsrf_VBOForces(k + 2) = cz

                ' The first block's vector is the second triple minus the base, e.g. base (1, 2,
                ' 0) and triple (4, 2, 0) give (3, 0, 0).
                ax = ForcesList(iListe + 0 + 3) - ForcesList(iListe + 0)
                ay = ForcesList(iListe + 1 + 3) - ForcesList(iListe + 1)
                az = ForcesList(iListe + 2 + 3) - ForcesList(iListe + 2)
                'für die kompelette Drehmatrix ? und 8 weitere multiplikationen
                bx = d11 * ax + d12 * ay + d13 * az
                ' The vector is only rotated: no offset is added and its z part is not scaled, so
                ' only the start point carries the deformation scaling.
                by = d21 * ax + d22 * ay + d23 * az
                bz = d31 * ax + d32 * ay + d33 * az

                ' End point = scaled start c + rotated vector b.
                plfsrf_VBOForces(k + 3) = cx + bx
                plfsrf_VBOForces(k + 4) = cy + by
                plfsrf_VBOForces(k + 5) = cz + bz

                ' The end point is listed only if some component of the unrotated difference
                ' exceeds 0.01; (3, 0, 0) is listed, (0.005, 0, 0) is not, while the segment stays
                ' in plfsrf_VBOForces either way.
                If Math.Abs(ForcesList(iListe + 0 + 3) - ForcesList(iListe + 0)) > 0.01 Or Math.Abs(ForcesList(iListe + 1 + 3) - ForcesList(iListe + 1)) > 0.01 Or Math.Abs(ForcesList(iListe + 2 + 3) - ForcesList(iListe + 2)) > 0.01 Then

                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
                End If
            Else

                ' Edge slots are zeroed when edge forces are off, again so that slot positions
                ' stay fixed.
                plfsrf_VBOForces(k + 0) = 0
                plfsrf_VBOForces(k + 1) = 0
                plfsrf_VBOForces(k + 2) = 0
                plfsrf_VBOForces(k + 3) = 0
                plfsrf_VBOForces(k + 4) = 0
                plfsrf_VBOForces(k + 5) = 0
            End If

            k += 6
            ' Edge records are twelve values wide, so iListe advances by 12 while k advances by
            ' only 6.
            iListe += 12

        Next ' nächste Schneide
        ' Ende1 and the Start2 below take the same Count, so the blocks sit back to back in the
        ' point list.
        plfsrf_VBOForcePoints_Ende1 = plfsrf_VBOForcePoints.Count 'Endpunkt von diesem VBO Block



        plfsrf_VBOForcePoints_Start2 = plfsrf_VBOForcePoints.Count 'Startpunkt von dem VBO Block

        '************************************************************
        'für die Linie Vorschubskraft Schnittkraft Zustellkraft

        iListe = 0 'Schleifenzähler DataList Anzahl Listelemente
        ' The second block repeats the anchor computation with iListe reset; k is not reset, so
        ' this block follows the first at offset 6 + 6N.
        ax = 0.0
        ay = 0.0
        dzA = 0.0 + 0.01 * (Math.Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ) / 1000)

        bx = d11 * ax + d12 * ay + d13 * dzA + plfsrf_tx_ist
        by = d21 * ax + d22 * ay + d23 * dzA + plfsrf_ty_ist
        bz = d31 * ax + d32 * ay + d33 * dzA + plfsrf_tz_ist

        'Messwert
        bz = CSng(bz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000))

        If plfsrf_CuttingForcesOnTool = True Then
            plfsrf_VBOForces(k + 0) = bx
            plfsrf_VBOForces(k + 1) = by
            plfsrf_VBOForces(k + 2) = bz
            plfsrf_VBOForces(k + 3) = bx
            ' Here tool value 1 is added along world y; the start is the same anchor b.
            plfsrf_VBOForces(k + 4) = by + ForcesList(iListe + 1)    ' zeigt eine Kraft Richtung Schnitt positiv
            plfsrf_VBOForces(k + 5) = bz

        End If

        If plfsrf_CuttingMomentsOnTool = True Then

            plfsrf_VBOForces(k + 0) = bx
            plfsrf_VBOForces(k + 1) = by
            plfsrf_VBOForces(k + 2) = bz
            plfsrf_VBOForces(k + 3) = bx
            ' Tool moment 4 replaces the y force segment when both flags are set.
            plfsrf_VBOForces(k + 4) = by + ForcesList(iListe + 1 + 3)    ' zeigt eine Moment
            plfsrf_VBOForces(k + 5) = bz

        End If


        If plfsrf_CuttingForcesOnTool = False And plfsrf_CuttingMomentsOnTool = False Then
            plfsrf_VBOForces(k + 0) = 0
            plfsrf_VBOForces(k + 1) = 0
            plfsrf_VBOForces(k + 2) = 0
            plfsrf_VBOForces(k + 3) = 0
            plfsrf_VBOForces(k + 4) = 0
            plfsrf_VBOForces(k + 5) = 0
        Else
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
        End If

        k += 6
        iListe += 6

        For e = 0 To plfsrf_AnzahlSchneiden - 1 ' Schleife über die Index Punkte 

            If plfsrf_CuttingForcesOnEdges = True Then

                ax = ForcesList(iListe + 0)
                ay = ForcesList(iListe + 1)
                az = ForcesList(iListe + 2)
                cx = d11 * ax + d12 * ay + d13 * az + plfsrf_tx_ist
                cy = d21 * ax + d22 * ay + d23 * az + plfsrf_ty_ist
                cz = d31 * ax + d32 * ay + d33 * az + plfsrf_tz_ist
                'Messwert
                cz = cz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

                plfsrf_VBOForces(k + 0) = cx
                plfsrf_VBOForces(k + 1) = cy
                plfsrf_VBOForces(k + 2) = cz

                ' The second block's vector uses the record's third triple (offset 6) against the
                ' same base point.
                ax = ForcesList(iListe + 0 + 6) - ForcesList(iListe + 0)
                ay = ForcesList(iListe + 1 + 6) - ForcesList(iListe + 1)
                az = ForcesList(iListe + 2 + 6) - ForcesList(iListe + 2)
                'für die kompelette Drehmatrix ? und 8 weitere multiplikationen
                bx = d11 * ax + d12 * ay + d13 * az
                by = d21 * ax + d22 * ay + d23 * az
                bz = d31 * ax + d32 * ay + d33 * az

                plfsrf_VBOForces(k + 3) = cx + bx
                plfsrf_VBOForces(k + 4) = cy + by
                plfsrf_VBOForces(k + 5) = cz + bz

                ' Same 0.01 listing test, now applied to the offset-6 difference.
                If Math.Abs(ForcesList(iListe + 0 + 6) - ForcesList(iListe + 0)) > 0.01 Or Math.Abs(ForcesList(iListe + 1 + 6) - ForcesList(iListe + 1)) > 0.01 Or Math.Abs(ForcesList(iListe + 2 + 6) - ForcesList(iListe + 2)) > 0.01 Then

                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
                End If
            Else

                plfsrf_VBOForces(k + 0) = 0
                plfsrf_VBOForces(k + 1) = 0
                plfsrf_VBOForces(k + 2) = 0
                plfsrf_VBOForces(k + 3) = 0
                plfsrf_VBOForces(k + 4) = 0
                plfsrf_VBOForces(k + 5) = 0
            End If

            k += 6
            iListe += 12

        Next ' nächste Schneide

        ' Closes the second range; a block with no listed points has Start equal to Ende.
        plfsrf_VBOForcePoints_Ende2 = plfsrf_VBOForcePoints.Count 'Endpunkt von dem VBO Block


        plfsrf_VBOForcePoints_Start3 = plfsrf_VBOForcePoints.Count 'Startpunkt von dem VBO Block

        '************************************************************
        'für die Linie Vorschubskraft Schnittkraft Zustellkraft

        iListe = 0 'Schleifenzähler DataList Anzahl Listelemente
        ' Third block: k continues from 2 * (6 + 6N), e.g. 36 for N = 2, and the anchor is
        ' recomputed as before.
        ax = 0.0
        ay = 0.0
        dzA = 0.0 + 0.01 * (Math.Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ) / 1000)

        bx = d11 * ax + d12 * ay + d13 * dzA + plfsrf_tx_ist
        by = d21 * ax + d22 * ay + d23 * dzA + plfsrf_ty_ist
        bz = d31 * ax + d32 * ay + d33 * dzA + plfsrf_tz_ist

        'Messwert
        bz = CSng(bz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000))

        If plfsrf_CuttingForcesOnTool = True Then

            plfsrf_VBOForces(k + 0) = bx
            plfsrf_VBOForces(k + 1) = by
            plfsrf_VBOForces(k + 2) = bz
            plfsrf_VBOForces(k + 3) = bx
            plfsrf_VBOForces(k + 4) = by
            ' Tool value 2 is added to bz after bz was scaled, so the tool's own z value is drawn
            ' unscaled.
            plfsrf_VBOForces(k + 5) = bz + ForcesList(iListe + 2)    ' zeigt eine Kraft Richtung Schnitt positiv

        End If


        If plfsrf_CuttingMomentsOnTool = True Then
            plfsrf_VBOForces(k + 0) = bx
            plfsrf_VBOForces(k + 1) = by
            plfsrf_VBOForces(k + 2) = bz
            plfsrf_VBOForces(k + 3) = bx
            plfsrf_VBOForces(k + 4) = by
            ' Tool moment 5 replaces the z force segment when both flags are set.
            plfsrf_VBOForces(k + 5) = bz + ForcesList(iListe + 2 + 3) ' zeigt eine Moment

        End If


        If plfsrf_CuttingForcesOnTool = False And plfsrf_CuttingMomentsOnTool = False Then
            plfsrf_VBOForces(k + 0) = 0
            plfsrf_VBOForces(k + 1) = 0
            plfsrf_VBOForces(k + 2) = 0
            plfsrf_VBOForces(k + 3) = 0
            plfsrf_VBOForces(k + 4) = 0
            plfsrf_VBOForces(k + 5) = 0
        Else
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
            plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
        End If

        k += 6
        iListe += 6

        For e = 0 To plfsrf_AnzahlSchneiden - 1 ' Schleife über die Index Punkte 

            If plfsrf_CuttingForcesOnEdges = True Then

                ax = ForcesList(iListe + 0)
                ay = ForcesList(iListe + 1)
                az = ForcesList(iListe + 2)
                cx = d11 * ax + d12 * ay + d13 * az + plfsrf_tx_ist
                cy = d21 * ax + d22 * ay + d23 * az + plfsrf_ty_ist
                cz = d31 * ax + d32 * ay + d33 * az + plfsrf_tz_ist
                'Messwert
                cz = cz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

                plfsrf_VBOForces(k + 0) = cx
                plfsrf_VBOForces(k + 1) = cy
                plfsrf_VBOForces(k + 2) = cz

                ' The third block uses the fourth triple (offset 9), so the last value read per
                ' record is iListe + 11, the end of its twelve.
                ax = ForcesList(iListe + 0 + 9) - ForcesList(iListe + 0)
                ay = ForcesList(iListe + 1 + 9) - ForcesList(iListe + 1)
                az = ForcesList(iListe + 2 + 9) - ForcesList(iListe + 2)
                'für die kompelette Drehmatrix ? und 8 weitere multiplikationen
                bx = d11 * ax + d12 * ay + d13 * az
                by = d21 * ax + d22 * ay + d23 * az
                bz = d31 * ax + d32 * ay + d33 * az

                plfsrf_VBOForces(k + 3) = cx + bx
                plfsrf_VBOForces(k + 4) = cy + by
                plfsrf_VBOForces(k + 5) = cz + bz

                If Math.Abs(ForcesList(iListe + 0 + 9) - ForcesList(iListe + 0)) > 0.01 Or Math.Abs(ForcesList(iListe + 1 + 9) - ForcesList(iListe + 1)) > 0.01 Or Math.Abs(ForcesList(iListe + 2 + 9) - ForcesList(iListe + 2)) > 0.01 Then

                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
                End If
            Else

                plfsrf_VBOForces(k + 0) = 0
                plfsrf_VBOForces(k + 1) = 0
                plfsrf_VBOForces(k + 2) = 0
                plfsrf_VBOForces(k + 3) = 0
                plfsrf_VBOForces(k + 4) = 0
                plfsrf_VBOForces(k + 5) = 0
            End If

            k += 6
            iListe += 12

        Next ' nächste Schneide

        ' Start1..Ende1, Start2..Ende2 and Start3..Ende3 now split plfsrf_VBOForcePoints into the
        ' three blocks in write order.
        plfsrf_VBOForcePoints_Ende3 = plfsrf_VBOForcePoints.Count 'Endpunkt von dem VBO Block


    End Sub 'plfsrf_Planfraesen_Create_ForceLines


    ''' <summary>
    ''' Rebuilds geometry for frame plfsrf_iFrameNumber according to plfsrf_Verfahren: undeformed
    ''' lines, then deformed lines, then force lines only when plfsrf_isForces is set. A Verfahren
    ''' value matching none of the four cases builds nothing.
    ''' </summary>
    Public Sub plfsrf_Linien_und_Kraefte_zeichnen(bcompletelynew As Boolean)

        'hier je nach Verfahren die vorgesehenen Linien neu erzeugen
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then
            ' bcompletelynew is passed unchanged to each builder, so they all share one
            ' allocate-or-reuse decision.
            plfsrf_Planfraesen_Create_UndeformedLines(bcompletelynew, plfsrf_iFrameNumber)
            plfsrf_Planfraesen_Create_DeformedLines(bcompletelynew, plfsrf_iFrameNumber)

            If plfsrf_isForces Then
                plfsrf_Planfraesen_Create_ForceLines(bcompletelynew, plfsrf_iFrameNumber)
            End If
        End If


        If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
            plfsrf_Plandrehen_Create_UndeformedLines(bcompletelynew, plfsrf_iFrameNumber)
            plfsrf_Plandrehen_Create_DeformedLines(bcompletelynew, plfsrf_iFrameNumber)

            If plfsrf_isForces Then
                plfsrf_Plandrehen_Create_ForceLines(bcompletelynew, plfsrf_iFrameNumber)
            End If
        End If

        ' Outer and inner turning call the same three Runddrehen builders.
        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
            plfsrf_Runddrehen_Create_UndeformedLines(bcompletelynew, plfsrf_iFrameNumber)
            plfsrf_Runddrehen_Create_DeformedLines(bcompletelynew, plfsrf_iFrameNumber)
            If plfsrf_isForces Then
                plfsrf_Runddrehen_Create_ForceLines(bcompletelynew, plfsrf_iFrameNumber)
            End If
        End If

        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
            plfsrf_Runddrehen_Create_UndeformedLines(bcompletelynew, plfsrf_iFrameNumber)
            plfsrf_Runddrehen_Create_DeformedLines(bcompletelynew, plfsrf_iFrameNumber)
            If plfsrf_isForces Then
                plfsrf_Runddrehen_Create_ForceLines(bcompletelynew, plfsrf_iFrameNumber)
            End If
        End If

    End Sub 'plfsrf_Linien_und_Kraefte_zeichnen

    ''' <summary>
    ''' Enables toolbar buttons by fixed position: the seven parameters map in order to VP.ToolBar
    ''' buttons 4 to 10, and buttons 0 to 3 are not touched. Inserting or reordering buttons in that
    ''' toolbar shifts this mapping.
    ''' </summary>
    Public Sub plfall_Activate_UserButtons(bPREV As Boolean, bPLAY As Boolean, bNEXT As Boolean, bMOSTEPS As Boolean, bFESTEPS As Boolean, bMODEFOR As Boolean, bLEDEFOR As Boolean)


        VP.ToolBar.Buttons(4).Enabled = bPREV
        VP.ToolBar.Buttons(5).Enabled = bPLAY
        VP.ToolBar.Buttons(6).Enabled = bNEXT
        VP.ToolBar.Buttons(7).Enabled = bMOSTEPS
        VP.ToolBar.Buttons(8).Enabled = bFESTEPS
        VP.ToolBar.Buttons(9).Enabled = bMODEFOR

        VP.ToolBar.Buttons(10).Enabled = bLEDEFOR


    End Sub 'Activate_UserButtons


    ''' <summary>
    ''' Facing variant with the same ForcesList edge layout and the same three-block order, but with
    ''' no tool segment, so each block holds only N edge segments. iFrame is not range-checked here,
    ''' so it must be a valid index into plfsrf_Frames.
    ''' </summary>
    Public Sub plfsrf_Plandrehen_Create_ForceLines(bCompletelyNew As Boolean, ByVal iFrame As Integer)
        plfsrf_VBOForcePoints_Start1 = 0
        plfsrf_VBOForcePoints_Start2 = 0
        plfsrf_VBOForcePoints_Start3 = 0
        plfsrf_VBOForcePoints_Ende1 = 0
        plfsrf_VBOForcePoints_Ende2 = 0
        plfsrf_VBOForcePoints_Ende3 = 0

        If plfsrf_AnzahlSchneiden = 0 Then Exit Sub ' wegen Rohteile

        'ist immer gleich bleibend, benötigt für jedes Faserelement 6 Werte: 3x für Element begin und end
        '3-Fach für Vorschub, Schnitttiefe, Zustelltiefe
        If bCompletelyNew = True Then
            ' Holds N * 72 floats, e.g. 216 for N = 3, while the three blocks write 3 * 6N = 54;
            ' with bCompletelyNew False the existing array must already fit this N.
            ReDim plfsrf_VBOForces(plfsrf_AnzahlSchneiden * 4 * 3 * 6 - 1)
        End If
        plfsrf_VBOForcePoints.Clear()


        Dim d11 As Double ' Drehmatrix aktuell
        Dim d12 As Double
        Dim d13 As Double
        Dim d21 As Double
        Dim d22 As Double
        Dim d23 As Double
        Dim d31 As Double
        Dim d32 As Double
        Dim d33 As Double

        Dim DeformationFaktor_mm As Double = plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000) 'wenn 0, dann Verformungen werden nicht berücksichtigt
        Dim k As Integer ' Zähler für das Force Feld

        Dim ForcesList As New List(Of Single)
        ' Must hold at least 6 + 12N values; the six leading tool values are never read here.
        ForcesList = plfsrf_Frames(iFrame).Kraefte

        ' Only the frame's rotation is loaded; positions below are shifted by the shared
        ' plfsrf_tx_ist/ty_ist/tz_ist offsets.
        d11 = plfsrf_Frames(iFrame).d11_Ist
        d12 = plfsrf_Frames(iFrame).d12_Ist
        d13 = plfsrf_Frames(iFrame).d13_Ist
        d21 = plfsrf_Frames(iFrame).d21_Ist
        d22 = plfsrf_Frames(iFrame).d22_Ist
        d23 = plfsrf_Frames(iFrame).d23_Ist
        d31 = plfsrf_Frames(iFrame).d31_Ist
        d32 = plfsrf_Frames(iFrame).d32_Ist
        d33 = plfsrf_Frames(iFrame).d33_Ist

        k = 0 'Schleifenzähle Darstellungsfeld
        ' Starting at 6 lines up the edge records with those the milling builder reads after its
        ' tool values.
        Dim iListBuildIndex As Integer = 6 ' aufbau List überspringe Schnittkräfte Drehfähigkeit

        'für die Linie Vorschubskraft Schnittkraft Zustellkraft
        '*****************************************************************************************************************
        plfsrf_VBOForcePoints_Start1 = plfsrf_VBOForcePoints.Count ' der Startpunkt von diesem VBO Block

        Dim x1, y1, z1, x2, y2, z2, bx, by, bz As Double
        ' Each pass reads one record: base at +0 and, for this first block, the end triple at +3.
        For e = 0 To plfsrf_AnzahlSchneiden - 1 ' Schleife über die Index Punkte 

            If plfsrf_CuttingForcesOnEdges = True Then

                x1 = ForcesList(iListBuildIndex + 0)
                y1 = ForcesList(iListBuildIndex + 1)
                z1 = ForcesList(iListBuildIndex + 2)

                x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_ist
                y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_ist
                ' The start point gets the same z-only deformation scaling as in milling, before
                ' the vector is added.
                z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_ist

                'Messwert
                'die Verschiebung
                z2 = z2 * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

                'Kopie kraefte label in Vektorfeld immer Start Ende Punkt
                plfsrf_VBOForces(k + 0) = x2
                plfsrf_VBOForces(k + 1) = y2
                plfsrf_VBOForces(k + 2) = z2

                'die Kraft 
                x1 = ForcesList(iListBuildIndex + 0 + 3) - ForcesList(iListBuildIndex + 0)
                y1 = ForcesList(iListBuildIndex + 1 + 3) - ForcesList(iListBuildIndex + 1)
                z1 = ForcesList(iListBuildIndex + 2 + 3) - ForcesList(iListBuildIndex + 2)

                'für die kompelette Drehmatrix ? und 8 weitere multiplikationen
                bx = d11 * x1 + d12 * y1 + d13 * z1
                by = d21 * x1 + d22 * y1 + d23 * z1
                ' The difference vector is rotated but neither offset nor scaled, so only the
                ' start carries the scaling.
                bz = d31 * x1 + d32 * y1 + d33 * z1

                plfsrf_VBOForces(k + 3) = x2 + bx
                plfsrf_VBOForces(k + 4) = y2 + by
                plfsrf_VBOForces(k + 5) = z2 + bz

                ' Listed only when some unrotated component differs by more than 0.01; the slot in
                ' plfsrf_VBOForces is written either way.
                If Math.Abs(ForcesList(iListBuildIndex + 0 + 3) - ForcesList(iListBuildIndex + 0)) > 0.01 Or Math.Abs(ForcesList(iListBuildIndex + 1 + 3) - ForcesList(iListBuildIndex + 1)) > 0.01 Or Math.Abs(ForcesList(iListBuildIndex + 2 + 3) - ForcesList(iListBuildIndex + 2)) > 0.01 Then

                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
                End If
            Else

                ' Zeroed slots keep every segment at offset k = 6 * edge index within its block.
                plfsrf_VBOForces(k + 0) = 0
                plfsrf_VBOForces(k + 1) = 0
                plfsrf_VBOForces(k + 2) = 0
                plfsrf_VBOForces(k + 3) = 0
                plfsrf_VBOForces(k + 4) = 0
                plfsrf_VBOForces(k + 5) = 0
            End If

            k += 6

            ' k grows by 6 per edge and the list index by 12, since each record holds four
            ' triples.
            iListBuildIndex += 12 ' skip 6 value = 12 data in the draw list for next point index
        Next ' nächste Schneide
        ' Ende1 and Start2 share one Count, so the blocks are contiguous in the point list.
        plfsrf_VBOForcePoints_Ende1 = plfsrf_VBOForcePoints.Count 'Endpunkt von diesem VBO Block

        'für die Linie Vorschubskraft Schnittkraft Zustellkraft
        '*****************************************************************************************************************
        plfsrf_VBOForcePoints_Start2 = plfsrf_VBOForcePoints.Count 'Startpunkt von dem VBO Block

        ' Reset to the first record; k keeps running, so the second block starts at offset 6N.
        iListBuildIndex = 6 'Schleifenzähler DataList Ausgangsindex ist immer ein Punkt vorher

        For e = 0 To plfsrf_AnzahlSchneiden - 1 ' Schleife über die Index Punkte 
            If plfsrf_CuttingForcesOnEdges = True Then

                x1 = ForcesList(iListBuildIndex + 0)
                y1 = ForcesList(iListBuildIndex + 1)
                z1 = ForcesList(iListBuildIndex + 2)

                x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_ist
                y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_ist
                z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_ist

                'Messwert
                'die Verschiebung
                z2 = z2 * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

                'Kopie kraefte label in Vektorfeld immer Start Ende Punkt
                plfsrf_VBOForces(k + 0) = x2
                plfsrf_VBOForces(k + 1) = y2
                plfsrf_VBOForces(k + 2) = z2

                'die Kraft 
                x1 = ForcesList(iListBuildIndex + 0 + 6) - ForcesList(iListBuildIndex + 0)
                ' The second block's vector uses the third triple of each record (offset 6).
                y1 = ForcesList(iListBuildIndex + 1 + 6) - ForcesList(iListBuildIndex + 1)
                z1 = ForcesList(iListBuildIndex + 2 + 6) - ForcesList(iListBuildIndex + 2)

                'für die kompelette Drehmatrix ? und 8 weitere multiplikationen

                bx = d11 * x1 + d12 * y1 + d13 * z1
                by = d21 * x1 + d22 * y1 + d23 * z1
                bz = d31 * x1 + d32 * y1 + d33 * z1

                plfsrf_VBOForces(k + 3) = x2 + bx
                plfsrf_VBOForces(k + 4) = y2 + by
                plfsrf_VBOForces(k + 5) = z2 + bz

                ' Same 0.01 test as the first block, now against the offset-6 triple.
                If Math.Abs(ForcesList(iListBuildIndex + 0 + 6) - ForcesList(iListBuildIndex + 0)) > 0.01 Or Math.Abs(ForcesList(iListBuildIndex + 1 + 6) - ForcesList(iListBuildIndex + 1)) > 0.01 Or Math.Abs(ForcesList(iListBuildIndex + 2 + 6) - ForcesList(iListBuildIndex + 2)) > 0.01 Then

                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
                End If
            Else

                plfsrf_VBOForces(k + 0) = 0
                plfsrf_VBOForces(k + 1) = 0
                plfsrf_VBOForces(k + 2) = 0
                plfsrf_VBOForces(k + 3) = 0
                plfsrf_VBOForces(k + 4) = 0
                plfsrf_VBOForces(k + 5) = 0
            End If

            k += 6

            iListBuildIndex += 12 ' skip 6 value = 12 data in the draw list for next point index
        Next ' nächste Schneide
        plfsrf_VBOForcePoints_Ende2 = plfsrf_VBOForcePoints.Count 'Endpunkt von dem VBO Block

        'für die Linie Vorschubskraft Schnittkraft Zustellkraft
        '*****************************************************************************************************************
        plfsrf_VBOForcePoints_Start3 = plfsrf_VBOForcePoints.Count 'Startpunkt von dem VBO Block

        ' Third block: k now starts at 12N, e.g. 36 for N = 3.
        iListBuildIndex = 6 'Schleifenzähler DataList Ausgangsindex ist immer ein Punkt vorher

        For e = 0 To plfsrf_AnzahlSchneiden - 1 ' Schleife über die Index Punkte 

            If plfsrf_CuttingForcesOnEdges = True Then

                x1 = ForcesList(iListBuildIndex + 0)
                y1 = ForcesList(iListBuildIndex + 1)
                z1 = ForcesList(iListBuildIndex + 2)

                x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_ist
                y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_ist
                z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_ist

                'Messwert
                'die Verschiebung
                z2 = z2 * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

                'Kopie kraefte label in Vektorfeld immer Start Ende Punkt
                plfsrf_VBOForces(k + 0) = x2
                plfsrf_VBOForces(k + 1) = y2
                plfsrf_VBOForces(k + 2) = z2

                'die Kraft 
                x1 = ForcesList(iListBuildIndex + 0 + 9) - ForcesList(iListBuildIndex + 0)
                ' The third block uses the fourth triple (offset 9), the last three values of each
                ' record.
                y1 = ForcesList(iListBuildIndex + 1 + 9) - ForcesList(iListBuildIndex + 1)
                z1 = ForcesList(iListBuildIndex + 2 + 9) - ForcesList(iListBuildIndex + 2)

                'für die kompelette Drehmatrix ? und 8 weitere multiplikationen

                bx = d11 * x1 + d12 * y1 + d13 * z1
                by = d21 * x1 + d22 * y1 + d23 * z1
                bz = d31 * x1 + d32 * y1 + d33 * z1

                plfsrf_VBOForces(k + 3) = x2 + bx
                plfsrf_VBOForces(k + 4) = y2 + by
                plfsrf_VBOForces(k + 5) = z2 + bz

                ' Same 0.01 test against the offset-9 triple.
                If Math.Abs(ForcesList(iListBuildIndex + 0 + 9) - ForcesList(iListBuildIndex + 0)) > 0.01 Or Math.Abs(ForcesList(iListBuildIndex + 1 + 9) - ForcesList(iListBuildIndex + 1)) > 0.01 Or Math.Abs(ForcesList(iListBuildIndex + 2 + 9) - ForcesList(iListBuildIndex + 2)) > 0.01 Then

                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(k + 5))
                End If
            Else

                plfsrf_VBOForces(k + 0) = 0
                plfsrf_VBOForces(k + 1) = 0
                plfsrf_VBOForces(k + 2) = 0
                plfsrf_VBOForces(k + 3) = 0
                plfsrf_VBOForces(k + 4) = 0
                plfsrf_VBOForces(k + 5) = 0
            End If

            k += 6

            iListBuildIndex += 12 ' skip 6 value = 12 data in the draw list for next point index
        Next ' nächste Schneide
        ' The three marker ranges now cover the listed end points in block order.
        plfsrf_VBOForcePoints_Ende3 = plfsrf_VBOForcePoints.Count 'Endpunkt von dem VBO Block

    End Sub 'plfsrf_Plandrehen_Create_ForceLines

End Class
