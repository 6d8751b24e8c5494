' Builds the vertex data for the cutting-force lines of one recorded frame. It also handles the
' context-menu toggles that switch display options in the different display modes. The force-line
' method fills plfsrf_VBOForces with line segments and plfsrf_VBOForcePoints with end points, and
' it records start and end counts so each of the three line groups can be found in the flat point
' list. The menu handlers share plfall_CMSisLoading: while plfall_Init_CMS copies the option flags
' into the checked states, the handlers return without acting. Most handlers flip a flag, mirror
' it to its checked state and redraw. When no animation is running, the redraw resets
' plfall_iFrameNumber through plfmod_GetInitialFrame before calling plfmod_ShowResults_perFrame.
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the force data of frame iFrame into three groups of line segments, one segment per
    ''' cutting edge in each group. All three groups start at the same edge point and end at a
    ''' different point of that edge. Pass bCompletelyNew = True whenever plfsrf_AnzahlSchneiden has
    ''' changed, so the segment array is resized; otherwise the existing array is reused and must
    ''' already be large enough.
    ''' </summary>
    Sub plfsrf_Runddrehen_Create_ForceLines(ByVal bCompletelyNew As Boolean, ByVal iFrame As Integer)

        'VBO Arrays
        ' Frist Line: Von Spitze Vorschubeinheit zu den Messpunkten
        plfsrf_VBOForcePoints_Start1 = 0
        ' The start and end markers are reset before the zero-edge exit, so a frame without edges
        ' leaves all three ranges empty (start = end = 0).
        plfsrf_VBOForcePoints_Start2 = 0
        plfsrf_VBOForcePoints_Start3 = 0
        plfsrf_VBOForcePoints_Ende1 = 0
        plfsrf_VBOForcePoints_Ende2 = 0
        plfsrf_VBOForcePoints_Ende3 = 0
        If (plfsrf_AnzahlSchneiden = 0) Then Exit Sub
        ' The array holds n*72 Singles. Each group writes 6 values per edge, and i1 keeps running
        ' across all three loops, so 18*n entries are filled. For example, n = 2 gives indices
        ' 0..143, of which 0..35 are written.
        If bCompletelyNew Then ReDim plfsrf_VBOForces(plfsrf_AnzahlSchneiden * 4 * 3 * 6 - 1)
        ' The point list is rebuilt from scratch on each call, so the start and end counts below
        ' always refer to this frame only.
        plfsrf_VBOForcePoints.Clear()

        'Rotationsmatrix
        Dim dx1d As Double = plfsrf_iDeformationFactor / (-1.0F * plfsrf_ZSkalierung / 1000.0F)
        ' Protokolldatum einlesen
        Dim m11, m12, m13, m21, m22, m23, m31, m32, m33 As Double
        Dim i1 As Integer
        Dim ref As New List(Of Single)
        ' ref is the frame's flat force list. It is replaced by the frame's list here rather than
        ' filled.
        ref = plfsrf_Frames(iFrame).Kraefte
        ' m11..m33 form the 3x3 matrix of the frame's actual orientation. The matrix rotates each
        ' edge point, and the plfsrf_t*_ist values then translate it.
        m11 = plfsrf_Frames(iFrame).d11_Ist
        m12 = plfsrf_Frames(iFrame).d12_Ist
        m13 = plfsrf_Frames(iFrame).d13_Ist
        m21 = plfsrf_Frames(iFrame).d21_Ist
        m22 = plfsrf_Frames(iFrame).d22_Ist
        m23 = plfsrf_Frames(iFrame).d23_Ist
        m31 = plfsrf_Frames(iFrame).d31_Ist
        m32 = plfsrf_Frames(iFrame).d32_Ist
        m33 = plfsrf_Frames(iFrame).d33_Ist

        ' Kraefte:
        ' Leitspindel
        ' Abstand Messpunkt von Spitze Vorschubeinheit ist variabel
        ' Z-Richtung: Messpunkt 0.02 sonst 0.01 größer/kleiner als TCP (abhaengig von Leitspindelposition)
        '     Zweite Linie = Zeile-1 Der Text im Processmode TDA
        i1 = 0
        ' The first 6 Singles of Kraefte are skipped. From offset 6 on, each edge occupies 12
        ' Singles: a base point at +0..+2 and three target points at +3..+5, +6..+8 and +9..+11.
        Dim iIndex As Integer = 1 * 6
        ' lastlr is set once from plfsrf_ZSoll(0) and is not updated inside the loops. Every edge
        ' in every group is therefore deformed relative to the same reference radius.
        Dim lastlr As Double
        'First z-coordinate (including Deformationfactor and without angle-offset)
        lastlr = plfsrf_ZSoll(0)

        ' Start and end values are counts of Singles in plfsrf_VBOForcePoints, three per stored
        ' point.
        plfsrf_VBOForcePoints_Start1 = plfsrf_VBOForcePoints.Count

        For c As Integer = 0 To plfsrf_AnzahlSchneiden - 1
            If plfsrf_CuttingForcesOnEdges Then
                Dim x1, y1, z1, x2, y2, z2, lr, rr, fi, fx, fy, fz, dx, dy, dz As Double
                x1 = ref(iIndex + 0)
                y1 = ref(iIndex + 1)
                z1 = ref(iIndex + 2)
                ' The base point is rotated and then translated into the actual tool position.
                dx = m11 * x1 + m12 * y1 + m13 * z1 + plfsrf_tx_ist
                dy = m21 * x1 + m22 * y1 + m23 * z1 + plfsrf_ty_ist
                dz = m31 * x1 + m32 * y1 + m33 * z1 + plfsrf_tz_ist

                'deformation error 2.7.2024
                lr = lastlr + (Sqrt(dy * dy + dz * dz) - lastlr) * plfsrf_iDeformationFactor
                fi = Atan2(dz, dy)
                dy = lr * Cos(fi)
                dz = lr * Sin(fi)

                ' Coordinates are stored in reverse order: z at +0, y at +1, x at +2. Each
                ' 6-Single block is therefore two vertices in (z, y, x) order, a start and an end.
                plfsrf_VBOForces(i1 + 2) = CSng(dx)
                plfsrf_VBOForces(i1 + 1) = CSng(dy)
                plfsrf_VBOForces(i1 + 0) = CSng(dz)

                ' Zweiter Punkt
                ' X-Richtung: Sinkende Kraft nach rechts
                ' Y-Richtung: Positive Kraft schleift in Richtung Schnittplatte
                '            Negative Kraft schleift nach oben
                x2 = ref(iIndex + 3) - ref(iIndex + 0)
                y2 = ref(iIndex + 4) - ref(iIndex + 1)
                z2 = ref(iIndex + 5) - ref(iIndex + 2)
                fx = m11 * x2 + m12 * y2 + m13 * z2
                fy = m21 * x2 + m22 * y2 + m23 * z2
                fz = m31 * x2 + m32 * y2 + m33 * z2


                'deformation force lines 2.7.2024
                rr = lastlr + (Sqrt(fy * fy + fz * fz) - lastlr)
                fi = Atan2(fz, fy)
                fy = rr * Cos(fi)
                fz = rr * Sin(fi)

                plfsrf_VBOForces(i1 + 5) = CSng(dx + fx)
                plfsrf_VBOForces(i1 + 4) = CSng(dy + fy)
                plfsrf_VBOForces(i1 + 3) = CSng(dz + fz)

                ' The end point is listed only when some raw component of the force differs by
                ' more than 0.01. A zero-length force still fills its segment but adds no point
                ' marker. Because Or evaluates all three comparisons, all three are computed every
                ' time.
                If Abs(ref(iIndex + 3) - ref(iIndex + 0)) > 0.01 Or Abs(ref(iIndex + 4) - ref(iIndex + 1)) > 0.01 Or Abs(ref(iIndex + 5) - ref(iIndex + 2)) > 0.01 Then
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 5))
                End If
            Else
                ' With edge forces switched off, the block is zeroed so segments left from an
                ' earlier frame are not drawn. No points are added.
                plfsrf_VBOForces(i1 + 0) = 0
                plfsrf_VBOForces(i1 + 1) = 0
                plfsrf_VBOForces(i1 + 2) = 0
                plfsrf_VBOForces(i1 + 3) = 0
                plfsrf_VBOForces(i1 + 4) = 0
                plfsrf_VBOForces(i1 + 5) = 0
            End If

            ' Naechster Kraftvektor
            i1 = i1 + 1 * 3 * 2
            iIndex = iIndex + 1 * 3 * 4
        Next c
        plfsrf_VBOForcePoints_Ende1 = plfsrf_VBOForcePoints.Count

        ' Zweite Linie:  Zeile-1 Der Text im Processmode TDA
        plfsrf_VBOForcePoints_Start2 = plfsrf_VBOForcePoints.Count
        ' iIndex restarts at the first edge record, but i1 keeps counting, so the second group
        ' follows the first in plfsrf_VBOForces.
        iIndex = 1 * 6
        For i As Integer = 0 To plfsrf_AnzahlSchneiden - 1
            If plfsrf_CuttingForcesOnEdges Then
                Dim x1, y1, z1, x2, y2, z2, lr, rr, fi, fx, fy, fz, dx, dy, dz As Double
                x1 = ref(iIndex + 0)
                y1 = ref(iIndex + 1)
                z1 = ref(iIndex + 2)
                dx = m11 * x1 + m12 * y1 + m13 * z1 + plfsrf_tx_ist
                dy = m21 * x1 + m22 * y1 + m23 * z1 + plfsrf_ty_ist
                dz = m31 * x1 + m32 * y1 + m33 * z1 + plfsrf_tz_ist

                'deformation error 2.7.2024
                lr = lastlr + (Sqrt(dy * dy + dz * dz) - lastlr) * plfsrf_iDeformationFactor
                fi = Atan2(dz, dy)
                dy = lr * Cos(fi)
                dz = lr * Sin(fi)

                plfsrf_VBOForces(i1 + 2) = CSng(dx)
                plfsrf_VBOForces(i1 + 1) = CSng(dy)
                plfsrf_VBOForces(i1 + 0) = CSng(dz)

                ' Zweiter Punkt
                x2 = ref(iIndex + 6) - ref(iIndex + 0)
                y2 = ref(iIndex + 7) - ref(iIndex + 1)
                z2 = ref(iIndex + 8) - ref(iIndex + 2)
                fx = m11 * x2 + m12 * y2 + m13 * z2
                fy = m21 * x2 + m22 * y2 + m23 * z2
                fz = m31 * x2 + m32 * y2 + m33 * z2

                'dér deformation 2.7.2024
                rr = lastlr + (Sqrt(fy * fy + fz * fz) - lastlr)
                fi = Atan2(fz, fy)
                fy = rr * Cos(fi)
                fz = rr * Sin(fi)

                plfsrf_VBOForces(i1 + 5) = CSng(dx + fx)
                plfsrf_VBOForces(i1 + 4) = CSng(dy + fy)
                plfsrf_VBOForces(i1 + 3) = CSng(dz + fz)

                If Abs(ref(iIndex + 6) - ref(iIndex + 0)) > 0.01 Or Abs(ref(iIndex + 7) - ref(iIndex + 1)) > 0.01 Or Abs(ref(iIndex + 8) - ref(iIndex + 2)) > 0.01 Then
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 5))
                End If
            Else
                plfsrf_VBOForces(i1 + 0) = 0
                plfsrf_VBOForces(i1 + 1) = 0
                plfsrf_VBOForces(i1 + 2) = 0
                plfsrf_VBOForces(i1 + 3) = 0
                plfsrf_VBOForces(i1 + 4) = 0
                plfsrf_VBOForces(i1 + 5) = 0
            End If

            ' Naechster Kraftvektor
            i1 = i1 + 1 * 3 * 2
            iIndex = iIndex + 1 * 3 * 4
        Next i
        plfsrf_VBOForcePoints_Ende2 = plfsrf_VBOForcePoints.Count

        ' Dritte Linie 
        ' 3. Linie: Von Messpunkt nach oben
        '      X-Koordinate wie Eckpunkt oben, Z-Koordinate gleich
        plfsrf_VBOForcePoints_Start3 = plfsrf_VBOForcePoints.Count
        ' The third group starts again at the first edge record and appends its segments after the
        ' second group.
        iIndex = 1 * 6
        For i As Integer = 0 To plfsrf_AnzahlSchneiden - 1
            If plfsrf_CuttingForcesOnEdges Then
                Dim x1, y1, z1, x2, y2, z2, lr, rr, fi, fx, fy, fz, dx, dy, dz As Double
                x1 = ref(iIndex + 0)
                y1 = ref(iIndex + 1)
                z1 = ref(iIndex + 2)
                dx = m11 * x1 + m12 * y1 + m13 * z1 + plfsrf_tx_ist
                dy = m21 * x1 + m22 * y1 + m23 * z1 + plfsrf_ty_ist
                dz = m31 * x1 + m32 * y1 + m33 * z1 + plfsrf_tz_ist

                'deformation error 2.7.2024
                lr = lastlr + (Sqrt(dy * dy + dz * dz) - lastlr) * plfsrf_iDeformationFactor
                fi = Atan2(dz, dy)
                dy = lr * Cos(fi)
                dz = lr * Sin(fi)

                plfsrf_VBOForces(i1 + 2) = CSng(dx)
                plfsrf_VBOForces(i1 + 1) = CSng(dy)
                plfsrf_VBOForces(i1 + 0) = CSng(dz)

                ' Zweiter Punkt
                x2 = ref(iIndex + 9) - ref(iIndex + 0)
                y2 = ref(iIndex + 10) - ref(iIndex + 1)
                z2 = ref(iIndex + 11) - ref(iIndex + 2)
                fx = m11 * x2 + m12 * y2 + m13 * z2
                fy = m21 * x2 + m22 * y2 + m23 * z2
                fz = m31 * x2 + m32 * y2 + m33 * z2

                'deformation 2.7.2024
                rr = lastlr + (Sqrt(fy * fy + fz * fz) - lastlr)
                fi = Atan2(fz, fy)
                fy = rr * Cos(fi)
                fz = rr * Sin(fi)

                plfsrf_VBOForces(i1 + 5) = CSng(dx + fx)
                plfsrf_VBOForces(i1 + 4) = CSng(dy + fy)
                plfsrf_VBOForces(i1 + 3) = CSng(dz + fz)

                If Abs(ref(iIndex + 9) - ref(iIndex + 0)) > 0.01 Or Abs(ref(iIndex + 10) - ref(iIndex + 1)) > 0.01 Or Abs(ref(iIndex + 11) - ref(iIndex + 2)) > 0.01 Then
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 3))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 4))
                    plfsrf_VBOForcePoints.Add(plfsrf_VBOForces(i1 + 5))
                End If
            Else
                plfsrf_VBOForces(i1 + 0) = 0
                plfsrf_VBOForces(i1 + 1) = 0
                plfsrf_VBOForces(i1 + 2) = 0
                plfsrf_VBOForces(i1 + 3) = 0
                plfsrf_VBOForces(i1 + 4) = 0
                plfsrf_VBOForces(i1 + 5) = 0
            End If

            ' Naechster Kraftvektor
            i1 = i1 + 1 * 3 * 2
            iIndex = iIndex + 1 * 3 * 4
        Next i
        ' After this, each of the three ranges [Start, Ende) in plfsrf_VBOForcePoints holds only
        ' the end points that passed the 0.01 test for its group.
        plfsrf_VBOForcePoints_Ende3 = plfsrf_VBOForcePoints.Count
    End Sub

    ''' <summary>
    ''' Blocks closing by the user while an action is in progress. Any other close, including a
    ''' non-user close during an action, writes the settings.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If Me.plfsim_ActionMode <> eActionMode.None AndAlso e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = True
        Else
            Call Write_MySettings()
        End If

    End Sub ' PLF-MOD-Anzeigeoptionen

    ''' <summary>
    ''' Ignored while plfall_Init_CMS is syncing the checked states. plfmod_SetLabels runs before
    ''' the flag is flipped.
    ''' </summary>
    Private Sub MeasuringPointsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfmod_MeasuringPoints.Click
        If plfall_CMSisLoading Then Exit Sub
        ' Changing this bool var will show or hide vertices
        Call plfmod_SetLabels()

        If plfmod_bShowVertices Then
            plfmod_bShowVertices = False
            TSM_plfmod_MeasuringPointsChecked = False
        Else
            plfmod_bShowVertices = True
            TSM_plfmod_MeasuringPointsChecked = True
        End If
        ' The view is rebuilt only in the process-model and triangle-displacement modes, and only
        ' when no animation is running. During an animation this handler only changes the flag.
        If (plfall_iDisplayMode = eDisplaymode.plfmod) Or (plfall_iDisplayMode = Form1.eDisplaymode.plftda) Then
            If plfall_AnimationRunning = False Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips the vertex-label flag and its checked state, then refreshes the labels and the view.
    ''' </summary>
    Private Sub MeasuringPointLabelsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfmod_MeasuringPointLabels.Click
        If plfall_CMSisLoading Then Exit Sub
        ' Changing this bool var will show or hide Label of Vertices
        If plfmod_bShowVertexLabels Then
            plfmod_bShowVertexLabels = False
            TSM_plfmod_MeasuringPointLabelsChecked = False
        Else
            plfmod_bShowVertexLabels = True
            TSM_plfmod_MeasuringPointLabelsChecked = True
        End If

        Call plfmod_SetLabels()
        If (plfall_iDisplayMode = eDisplaymode.plfmod) Or (plfall_iDisplayMode = Form1.eDisplaymode.plftda) Then
            If plfall_AnimationRunning = False Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            End If
            ' Labels stay on as long as either vertex labels or vertex coordinates are shown.
            ' Turning off one of them keeps VP.ShowLabels on if the other is still active.
            If plfmod_bShowVertexLabels Or plfmod_bShowVertexCoordinates Then
                VP.ShowLabels = True
            Else
                VP.ShowLabels = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the vertex handlers, this one refreshes the frame whatever the display mode is, as
    ''' long as no animation runs. It then always reapplies the line colours.
    ''' </summary>
    Private Sub FacesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfmod_Faces.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfmod_bShowFaces Then
            plfmod_bShowFaces = False
            TSM_plfmod_FacesChecked = False
        Else
            plfmod_bShowFaces = True
            TSM_plfmod_FacesChecked = True
        End If

        If plfall_AnimationRunning = False Then
            plfall_iFrameNumber = plfmod_GetInitialFrame()
            plfmod_ShowResults_perFrame()
        End If
        plfmod_Setze_Linienfarben()
    End Sub

    ''' <summary>
    ''' Switches faces to opaque in whichever of the two modes is active. Only one branch can run,
    ''' because the display mode does not change in between.
    ''' </summary>
    Sub plfmod_NoTranparency()
        ' Graphik neu zeichnen
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            ' Each mode keeps its own transparency setting: plfmod_iTransparentFaces here,
            ' plftda_iTransparentFaces below.
            plfmod_iTransparentFaces = eTransparentFaces._0_No_Transparency
            ' Neue Einstellung
            plfall_CMSisLoading = True
            plfall_CMSisLoading = False
            VP.AccurateTransparency = False
            ' With opaque faces, shadows follow the global plfall_bShadows setting. The
            ' accurate-transparency option turns them off.
            If plfall_bShadows Then
                DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.ShadowMap
            Else
                DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
            End If
            ' The frame is reset to the initial one only when the animation is stopped. A running
            ' animation is redrawn at its current frame.
            If (plfall_AnimationRunning = False) Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                If plfall_iDisplayMode = eDisplaymode.plfmod Then plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            Else
                plfmod_ShowResults_perFrame()
            End If
        End If

        ' Same steps for the triangle-displacement view, but they update plftda_iTransparentFaces
        ' instead.
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            plftda_iTransparentFaces = eTransparentFaces._0_No_Transparency
            ' Neue Einstellung
            plfall_CMSisLoading = True
            plfall_CMSisLoading = False
            VP.AccurateTransparency = False
            If plfall_bShadows Then
                DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.ShadowMap
            Else
                DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
            End If
            If (plfall_AnimationRunning = False) Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            Else
                plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects coloured faces, acting only in the process-model mode. In any other mode the call
    ''' changes nothing.
    ''' </summary>
    Sub plfmod_Colors()
        ' Graphik neu zeichnen
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            plfmod_iTransparentFaces = eTransparentFaces._1_Colors
            ' Neue Einstellung
            plfall_CMSisLoading = True
            plfall_CMSisLoading = False
            VP.AccurateTransparency = False
            If plfall_bShadows Then
                DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.ShadowMap
            Else
                DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
            End If
            If plfall_AnimationRunning = False Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                If plfall_iDisplayMode = eDisplaymode.plfmod Then plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            Else
                plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches to accurate transparency. Shadows are turned off in every case, whatever
    ''' plfall_bShadows says.
    ''' </summary>
    Sub plfmod_AccurateTransparency()

        If plfall_iDisplayMode = eDisplaymode.plfmod Then

            ' Neue Einstellung
            plfall_CMSisLoading = True
            plfall_CMSisLoading = False
            VP.AccurateTransparency = True

            DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
            ' Every plfmod_VBOData entry has its x, y and z set to zero, and the view is repainted
            ' before the transparency mode is stored and the frame is rebuilt.
            For i = 0 To plfmod_VBOData.Length - 1 '23.6.v14
                plfmod_VBOData(i).x = 0 : plfmod_VBOData(i).y = 0 : plfmod_VBOData(i).z = 0
            Next
            VP.Invalidate()

            plfmod_iTransparentFaces = eTransparentFaces._2_Transparency
            If (plfall_AnimationRunning = False) Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                If plfall_iDisplayMode = eDisplaymode.plfmod Then plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            Else
                plfmod_ShowResults_perFrame()
            End If
        End If

        ' The triangle-displacement branch also clears plfmod_VBOData, not a separate plftda
        ' buffer, before it sets plftda_iTransparentFaces.
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            ' Neue Einstellung
            plfall_CMSisLoading = True
            plfall_CMSisLoading = False
            VP.AccurateTransparency = True

            DirectCast(VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
            For i = 0 To plfmod_VBOData.Length - 1 '23.6.v14
                plfmod_VBOData(i).x = 0 : plfmod_VBOData(i).y = 0 : plfmod_VBOData(i).z = 0
            Next
            VP.Invalidate()

            plftda_iTransparentFaces = eTransparentFaces._2_Transparency
            If (plfall_AnimationRunning = False) Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            Else
                plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub


    ' Krafaetze

    Private Sub RulersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfsrf_Rulers.Click
        ' Flips the ruler flag and its checked state. The viewport is only updated in the
        ' cutting-force mode.
        If plfall_CMSisLoading Then Exit Sub
        If plfsrf_ShowRulers = True Then
            plfsrf_ShowRulers = False
            TSM_plfsrf_RulersChecked = False
        Else
            plfsrf_ShowRulers = True
            TSM_plfsrf_RulersChecked = True
        End If
        ' Display
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' The visibility argument is the inverse of plfsrf_bAnimationControl. With animation
            ' control active, rulers are hidden even if the flag is on.
            If plfsrf_bAnimationControl Then
                plfsrf_Visibility_Rulers(False)
            Else
                plfsrf_Visibility_Rulers(True)
            End If
            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Flips the nominal-tool flag. In the cutting-force mode it then reapplies the visibility of
    ''' both tool entities.
    ''' </summary>
    Private Sub NominalToolPositionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfsrf_NominalToolPosition.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfsrf_ShowUndeformedTool = True Then
            plfsrf_ShowUndeformedTool = False
            TSM_plfsrf_NominalToolPositionChecked = False
        Else
            plfsrf_ShowUndeformedTool = True
            TSM_plfsrf_NominalToolPositionChecked = True
        End If
        ' Display
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            If plfsrf_ShowUndeformedTool Then
                ' Entities 2 and 3 are the undeformed and the deformed tool, as selected by the
                ' two flags. They are only touched when at least 4 entities exist, so an unbuilt
                ' scene is left unchanged.
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = False
            End If
            If plfsrf_ShowDeformedTool Then
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = False
            End If
            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Same as the nominal-tool handler but flips plfsrf_ShowDeformedTool. Both entity visibilities
    ''' are reapplied so they match the two flags.
    ''' </summary>
    Private Sub ActualToolPositionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfsrf_ActualToolPosition.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfsrf_ShowDeformedTool = True Then
            plfsrf_ShowDeformedTool = False
            TSM_plfsrf_ActualToolPositionChecked = False
        Else
            plfsrf_ShowDeformedTool = True
            TSM_plfsrf_ActualToolPositionChecked = True
        End If
        ' Display
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            If plfsrf_ShowUndeformedTool Then
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = False
            End If
            If plfsrf_ShowDeformedTool Then
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = False
            End If

            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Forces and moments on the tool cannot both be on. Turning forces on clears moments, and
    ''' turning forces off leaves both off.
    ''' </summary>
    Private Sub CuttingForcesOnToolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfsrf_CuttingForcesOnTool.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfsrf_CuttingForcesOnTool Then
            plfsrf_CuttingForcesOnTool = False
        Else
            plfsrf_CuttingForcesOnTool = True
            plfsrf_CuttingMomentsOnTool = False
        End If
        ' Both checked states are rewritten, because a click here can also clear the moments
        ' option.
        TSM_plfsrf_CuttingForcesOnToolChecked = plfsrf_CuttingForcesOnTool
        TSM_plfsrf_CuttingMomentsOnToolChecked = plfsrf_CuttingMomentsOnTool

        ' The lines and forces are redrawn whatever the display mode is, and the viewport is
        ' repainted.
        plfsrf_Linien_und_Kraefte_zeichnen(False)
        VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Mirror of the forces handler: turning moments on clears forces, and turning moments off
    ''' leaves both off.
    ''' </summary>
    Private Sub CuttingMomentsOnToolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfsrf_CuttingMomentsOnTool.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfsrf_CuttingMomentsOnTool Then
            plfsrf_CuttingMomentsOnTool = False
        Else
            plfsrf_CuttingForcesOnTool = False
            plfsrf_CuttingMomentsOnTool = True
        End If
        ' The forces checked state has to be synced here too, because this click may have cleared
        ' plfsrf_CuttingForcesOnTool.
        TSM_plfsrf_CuttingForcesOnToolChecked = plfsrf_CuttingForcesOnTool 'This is not a Mistake
        TSM_plfsrf_CuttingMomentsOnToolChecked = plfsrf_CuttingMomentsOnTool

        plfsrf_Linien_und_Kraefte_zeichnen(False)
        VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Flips plfsrf_CuttingForcesOnEdges. The force-line method reads this flag, and with it off,
    ''' that method zeros every segment block and lists no points.
    ''' </summary>
    Private Sub CuttingForcesOnEdgesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfsrf_CuttingForcesOnEdges.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfsrf_CuttingForcesOnEdges Then
            plfsrf_CuttingForcesOnEdges = False
            TSM_plfsrf_CuttingForcesOnEdgesChecked = False
        Else
            plfsrf_CuttingForcesOnEdges = True
            TSM_plfsrf_CuttingForcesOnEdgesChecked = True

        End If

        plfsrf_Linien_und_Kraefte_zeichnen(False)
        VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies the option flags of the current display mode into the checked states and attaches
    ''' that mode's context menu to VP. Each known mode clears plfall_CMSisLoading before it
    ''' returns. For any other mode the method ends with the flag still True, and the guarded
    ''' handlers keep returning at once until it is cleared.
    ''' </summary>
    Public Sub plfall_Init_CMS()

        ' Alle Kontextmenüs bedienen

        plfall_CMSisLoading = True

        ' Structural analysis
        If plfall_iDisplayMode = eDisplaymode.plfsim Then
            ' Plain flags map straight onto their checked states.
            TSM_plfsim_FEMeshChecked = plfsim_FEMesh
            TSM_plfsim_UndeformedStructureChecked = plfsim_EdgesUndeformedStructure
            TSM_plfsim_DeformedStructureChecked = plfsim_EdgesDeformedStructure
            TSM_plfsim_ShowEdgesofHiddenPartsChecked = plfsim_bShowEdgesofHiddenParts
            ' Exactly one of the three colour entries ends up checked. Off when FE colours are
            ' disabled; otherwise stress if plfsim_bShowStress is set, else displacement.
            If plfsim_FEColors Then
                TSM_plfsim_FiniteElementColorsOffChecked = False
                If plfsim_bShowStress = False Then
                    TSM_plfsim_FiniteElementColorsDisplacementChecked = True
                    TSM_plfsim_FiniteElementColorsStressChecked = False
                Else
                    TSM_plfsim_FiniteElementColorsDisplacementChecked = False
                    TSM_plfsim_FiniteElementColorsStressChecked = True
                End If
            Else
                TSM_plfsim_FiniteElementColorsOffChecked = True
                TSM_plfsim_FiniteElementColorsDisplacementChecked = False
                TSM_plfsim_FiniteElementColorsStressChecked = False
            End If
            VP.ContextMenuStrip = CMS_plfsim
            plfall_CMSisLoading = False
            Exit Sub
        End If

        ' Processmodel
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            ' The process model has five checked states: structure, points, labels, coordinates
            ' and faces.
            TSM_plfmod_UndeformedStructureChecked = plfmod_bShowUndeformedStructure
            TSM_plfmod_MeasuringPointsChecked = plfmod_bShowVertices
            TSM_plfmod_MeasuringPointLabelsChecked = plfmod_bShowVertexLabels
            TSM_plfmod_MeasuringPointCoordinatesChecked = plfmod_bShowVertexCoordinates
            TSM_plfmod_FacesChecked = plfmod_bShowFaces
            VP.ContextMenuStrip = Me.CMS_plfmod
            plfall_CMSisLoading = False
            Exit Sub
        End If

        ' Triangle displacement analysis
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            TSM_plftda_FacesChecked = plftda_bShowFaces
            TSM_plftda_DisplacementPointChecked = plftda_bDisplacementPoint
            TSM_plftda_ConnectingLinesChecked = plftda_bConnectingLines
            VP.ContextMenuStrip = CMS_plftda
            plfall_CMSisLoading = False
            Exit Sub
        End If

        ' Temperature measurement
        If plfall_iDisplayMode = eDisplaymode.plftmp Then
            ' The temperature mode has no checked states to sync. It only attaches its menu.
            VP.ContextMenuStrip = CMS_plftmp
            plfall_CMSisLoading = False
            Exit Sub
        End If

        ' Cutting forces
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' Mirrors the six cutting-force options that the click handlers above toggle.
            TSM_plfsrf_RulersChecked = plfsrf_ShowRulers
            TSM_plfsrf_NominalToolPositionChecked = plfsrf_ShowUndeformedTool
            TSM_plfsrf_ActualToolPositionChecked = plfsrf_ShowDeformedTool
            TSM_plfsrf_CuttingForcesOnToolChecked = plfsrf_CuttingForcesOnTool
            TSM_plfsrf_CuttingMomentsOnToolChecked = plfsrf_CuttingMomentsOnTool
            TSM_plfsrf_CuttingForcesOnEdgesChecked = plfsrf_CuttingForcesOnEdges

            VP.ContextMenuStrip = CMS_plfsrf
            plfall_CMSisLoading = False
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Flips the vertex-coordinate flag. Unlike the label handler, it refreshes only in the
    ''' process-model mode, not in the triangle-displacement mode.
    ''' </summary>
    Private Sub MeasuringPointCoordinatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_plfmod_MeasuringPointCoordinates.Click
        If plfall_CMSisLoading Then Exit Sub
        ' Changing this bool var will show or hide Coordinates of Vertices
        If plfmod_bShowVertexCoordinates Then
            plfmod_bShowVertexCoordinates = False
            TSM_plfmod_MeasuringPointCoordinatesChecked = False
        Else
            plfmod_bShowVertexCoordinates = True
            TSM_plfmod_MeasuringPointCoordinatesChecked = True
        End If

        Call plfmod_SetLabels()
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            If plfall_AnimationRunning = False Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                plfmod_ShowResults_perFrame()
            End If
            ' Labels stay on while either labels or coordinates are requested.
            If plfmod_bShowVertexLabels Or plfmod_bShowVertexCoordinates Then
                VP.ShowLabels = True
            Else
                VP.ShowLabels = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The flag is set before plfsim_Set_Undeformed_Structure is called, so that routine sees the
    ''' new value. The repaint is left out while an animation is running.
    ''' </summary>
    Private Sub TSM_plfsim_UndeformedStructure_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_UndeformedStructure.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfsim_EdgesUndeformedStructure Then
            plfsim_EdgesUndeformedStructure = False
            ' Changing this bool var
            Call plfsim_Set_Undeformed_Structure()
            TSM_plfsim_UndeformedStructureChecked = False
            If plfall_AnimationRunning = False Then VP.Invalidate()
        Else
            plfsim_EdgesUndeformedStructure = True
            Call plfsim_Set_Undeformed_Structure()
            TSM_plfsim_UndeformedStructureChecked = True
            If plfall_AnimationRunning = False Then VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same rebuild routine as the undeformed-structure option. The hidden-edge flag has
    ''' to change before the call so the rebuild picks it up.
    ''' </summary>
    Private Sub TSM_plfsim_ShowEdgesofHiddenParts_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_ShowEdgesofHiddenParts.Click
        If plfall_CMSisLoading Then Exit Sub
        If plfsim_bShowEdgesofHiddenParts Then
            plfsim_bShowEdgesofHiddenParts = False
            ' Changing this bool var
            Call plfsim_Set_Undeformed_Structure()
            TSM_plfsim_ShowEdgesofHiddenPartsChecked = False
            If plfall_AnimationRunning = False Then VP.Invalidate()
        Else
            plfsim_bShowEdgesofHiddenParts = True
            Call plfsim_Set_Undeformed_Structure()
            TSM_plfsim_ShowEdgesofHiddenPartsChecked = True
            If plfall_AnimationRunning = False Then VP.Invalidate()
        End If
    End Sub

End Class
