' Handles mouse movement over the viewport VP, throttled to at most one processed event per 25 ms,
' and then runs a separate block for each display mode and tool. These blocks do hover selection
' of vertices, entities and labels, place an orange marker on the nearest vertex for distance
' measuring, drag the two scale handles in surface mode, and move or resize the screenshot frame.
' Each block writes its result into form-level fields such as the selected IDs, the scale
' positions and the frame borders, and then invalidates VP so it is redrawn. Dragging depends on
' the drag ID, button-down flag and last mouse position having already been set by other handlers
' before the move arrives. plfsrf_GetScaleUnderMouse does the handle hit test for the drag block.
' plfsrf_CreateScales builds the scale pair that suits the current method.
Option Explicit On
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Management

Imports devDept.Graphics
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Translators

Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The sections are separate If blocks, not ElseIf, so one event runs every block whose
    ''' conditions hold. In modify mode, for example, the label highlight and the vertex selection
    ''' can both run.
    ''' </summary>
    Private Sub VP_MouseMove(sender As Object, e As MouseEventArgs) Handles VP.MouseMove

        ' Middle-button moves leave before the throttle timestamp is touched, so they do not
        ' restart the 25 ms window.
        If e.Button = Windows.Forms.MouseButtons.Middle Then Exit Sub
        ' The timestamp only advances on events that are processed. With the last processed event
        ' at 0 ms, a move at 10 ms is dropped and a move at 30 ms is processed and becomes the new
        ' start.
        If (Date.Now - plfall_MouseMoveStartzeit).TotalMilliseconds < 25 Then
            Exit Sub
        Else
            plfall_MouseMoveStartzeit = Date.Now
        End If

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Simulation - Linien anlegen
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_ActionMode = eActionMode.Addlines Then
            ' The selection is cleared first so that at most the entity under the cursor stays
            ' selected. When the cursor is over empty space, nothing stays selected.
            VP.Entities.ClearSelection()

            Dim iVertexID As Integer = VP.GetEntityUnderMouseCursor(e.Location, True)
            ' The result is stored even when it is -1, so anything reading plfall_SelectedVertexID
            ' sees -1 when nothing is under the cursor.
            plfall_SelectedVertexID = iVertexID
            If iVertexID <> -1 Then
                Dim item As Entities.Entity = VP.Entities(iVertexID)
                item.Selected = True
            End If
            VP.Invalidate()
        End If

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Simulation - Abstand messen
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_ActionMode = eActionMode.MeasureDistance Then
            ' pla_arrVertices is a flat x,y,z array, so vertex i uses elements 3i to 3i+2 (vertex
            ' 2 uses 6, 7 and 8). The strict less-than keeps the first vertex on a tie. An empty
            ' array leaves the ID at -1.
            Dim dmindist As Double = Double.MaxValue
            plfsim_iMeasureDistance_HighlightedID = -1

            For i = 0 To (pla_arrVertices.Length \ 3) - 1
                ' The mouse Y is flipped with VP.Height - e.Y so it uses the same bottom-up origin
                ' as the WorldToScreen result.
                Dim pt_tmp As Point2D = VP.WorldToScreen(pla_arrVertices(3 * i + 0), pla_arrVertices(3 * i + 1), pla_arrVertices(3 * i + 2))
                If pt_tmp.DistanceTo(New Point2D(e.X, VP.Height - e.Y)) < dmindist Then
                    dmindist = pt_tmp.DistanceTo(New Point2D(e.X, VP.Height - e.Y))
                    plfsim_iMeasureDistance_HighlightedID = i
                End If
            Next

            ' Old markers are removed by walking backwards, so RemoveAt does not shift indices the
            ' loop has not reached yet. Every Point entity coloured orange is treated as a marker,
            ' so orange must stay reserved for this marker.
            For i = VP.Entities.Count - 1 To 0 Step -1
                If TypeOf VP.Entities(i) Is devDept.Eyeshot.Entities.Point Then
                    If VP.Entities(i).Color = Color.Orange Then
                        VP.Entities.RemoveAt(i)
                    End If
                End If
            Next

            ' The upper bound check keeps the 3i+2 index inside pla_arrVertices.
            If plfsim_iMeasureDistance_HighlightedID > -1 And plfsim_iMeasureDistance_HighlightedID <= (pla_arrVertices.Length \ 3) - 1 Then
                ' The marker is a point of size 16 at the vertex's world coordinates. Its orange
                ' colour is what lets the next event's cleanup loop find and remove it.
                Dim pt_tmp_highlight As devDept.Eyeshot.Entities.Point = New devDept.Eyeshot.Entities.Point(pla_arrVertices(plfsim_iMeasureDistance_HighlightedID * 3 + 0), pla_arrVertices(plfsim_iMeasureDistance_HighlightedID * 3 + 1), pla_arrVertices(plfsim_iMeasureDistance_HighlightedID * 3 + 2), 16)
                pt_tmp_highlight.Color = System.Drawing.Color.Orange
                VP.Entities.Add(pt_tmp_highlight, Color.Orange)
                VP.Invalidate()
            End If
        End If

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Modifizieren
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_bShowVertexCoordinates And Not plfall_AnimationRunning Then

            ' This holds the index of the label under the cursor, or -1 when there is none. The
            ' value is kept in a field, not a local.
            plfmod_iVertexLabelCoordinates = VP.GetLabelUnderMouseCursor(e.Location, True)

            ' Colors of all labels are reset before the label under the cursor is highlighted.
            If VP.Labels.Count > 0 Then
                For i = 0 To VP.Labels.Count - 1
                    VP.Labels(i).Color = System.Drawing.Color.Black
                Next
            End If

            If plfmod_iVertexLabelCoordinates <> -1 Then
                ' This runs only after the reset loop, so exactly one label, or none, keeps the
                ' highlight colour.
                VP.Labels(plfmod_iVertexLabelCoordinates).Color = System.Drawing.Color.FromArgb(255, 153, 0)
            End If
            VP.Invalidate()
        End If

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Planung NC Programm - Verfahrweg - Ermitteln der Vertices
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_bVertexSelection Then
            ' This follows the same hover-select pattern as the simulation block, but the result
            ' goes into plfmod_SelectedVertexID.
            VP.Entities.ClearSelection()

            Dim iVertexID As Integer = VP.GetEntityUnderMouseCursor(e.Location, True)
            plfmod_SelectedVertexID = iVertexID
            If iVertexID <> -1 Then
                Dim item As Entities.Entity = VP.Entities(iVertexID)
                item.Selected = True
            End If
            VP.Invalidate()
        End If
        '#########################################################################################################################################################################################################################################################
        'Zusatzannahmen Planfräsen und Überprüfungen
        '#########################################################################################################################################################################################################################################################
        If plfall_iDisplayMode = eDisplaymode.plfsrf And Not plfsrf_bAnimationControl Then
            ' The hit test returns 1 or 2 for a scale handle within 8 px, and -1 otherwise. The
            ' tooltip appears only while hovering a handle and no drag is in progress.
            plfsrf_SelectedEntityID = plfsrf_GetScaleUnderMouse(e.X, e.Y)
            If plfsrf_SelectedEntityID <> -1 And plfsrf_DragID = -1 Then
                If plfall_iLanguage = eLanguage.Deutsch Then
                    ToolTip1.SetToolTip(VP, "Verschieben des Maßstabs mit gedrückter linker Maustaste")
                Else
                    ToolTip1.SetToolTip(VP, "Move Scale with Pressed Left Mouse Button")
                End If
            Else
                ' An empty tooltip text clears the hint while away from the handles or while a
                ' drag is running.
                ToolTip1.SetToolTip(VP, "")
            End If
            VP.Invalidate()

            ' plfsrf_DragID is set outside this handler. The handle only moves while the left
            ' button is held.
            If plfsrf_DragID <> -1 Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If plfsrf_DragID = 1 Or plfsrf_DragID = 2 Then
                        ' The cursor is projected onto the XY and ZX planes. Subtracting the
                        ' previous projections gives the world movement since the last processed
                        ' event. A failed projection, or a missing previous point, falls back to
                        ' the origin, so the first delta is measured from (0,0,0).
                        Dim pXY As Point3D = New Point3D(0, 0, 0)
                        Dim pXZ As Point3D = New Point3D(0, 0, 0)
                        VP.ScreenToPlane(e.Location, Plane.XY, pXY)
                        If pXY Is Nothing Then pXY = New Point3D(0, 0, 0)

                        If plfsrf_MouseMoveFromXY Is Nothing Then
                            plfsrf_MouseMoveFromXY = New Point3D(0, 0, 0)
                        End If

                        Dim pMouseDiffXY As Vector3D = Vector3D.Subtract(pXY, plfsrf_MouseMoveFromXY)

                        VP.ScreenToPlane(e.Location, Plane.ZX, pXZ)
                        If pXZ Is Nothing Then pXZ = New Point3D(0, 0, 0)

                        If plfsrf_MouseMoveFromXZ Is Nothing Then
                            plfsrf_MouseMoveFromXZ = New Point3D(0, 0, 0)
                        End If
                        Dim pMouseDiffXZ As Vector3D = Vector3D.Subtract(pXZ, plfsrf_MouseMoveFromXZ)

                        ' For face milling, handle 1 moves only in Y and handle 2 moves only in X.
                        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then
                            If plfsrf_DragID = 1 Then
                                plfsrf_Scale1Pos.Y = plfsrf_Scale1Pos.Y + pMouseDiffXY.Y
                                plfsrf_Visibility_Rulers(True)
                            End If
                            If plfsrf_DragID = 2 Then
                                plfsrf_Scale2Pos.X = plfsrf_Scale2Pos.X + pMouseDiffXY.X
                                plfsrf_Visibility_Rulers(True)
                            End If
                        End If

                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
                            ' Handle 1 is kept on a circle of radius diameter/2. The delta is
                            ' added, the angle is taken with Atan2, and the point is put back on
                            ' the circle. With diameter 100, position (50,0) and a delta Y of 10,
                            ' the angle is about 0.197 rad, giving (49.03, 9.81).
                            If plfsrf_DragID = 1 Then
                                Dim dang As Double = Math.Atan2(plfsrf_Scale1Pos.Y + pMouseDiffXY.Y, plfsrf_Scale1Pos.X + pMouseDiffXY.X)
                                plfsrf_Scale1Pos.X = Math.Cos(dang) * plfsrf_Runddrehen_Durchmesser / 2
                                plfsrf_Scale1Pos.Y = Math.Sin(dang) * plfsrf_Runddrehen_Durchmesser / 2
                                plfsrf_Visibility_Rulers(True)
                            End If

                            ' Handle 2 moves along Z, using the delta from the ZX-plane
                            ' projection.
                            If plfsrf_DragID = 2 Then
                                plfsrf_Scale2Pos.Z = plfsrf_Scale2Pos.Z + pMouseDiffXZ.Z
                                plfsrf_Visibility_Rulers(True)
                            End If
                        End If
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                        If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
                            If plfsrf_DragID = 1 Then
                                ' This is the same circular constraint, but with radius diameter/2
                                ' + 5. Diameter 100 therefore puts the handle at radius 55.
                                Dim dang As Double = Math.Atan2(plfsrf_Scale1Pos.Y + pMouseDiffXY.Y, plfsrf_Scale1Pos.X + pMouseDiffXY.X)
                                plfsrf_Scale1Pos.X = Math.Cos(dang) * (plfsrf_Runddrehen_Durchmesser / 2 + 5)
                                plfsrf_Scale1Pos.Y = Math.Sin(dang) * (plfsrf_Runddrehen_Durchmesser / 2 + 5)
                                plfsrf_Visibility_Rulers(True)
                            End If
                            If plfsrf_DragID = 2 Then
                                plfsrf_Scale2Pos.X = plfsrf_Scale2Pos.X + pMouseDiffXY.X
                                plfsrf_Visibility_Rulers(True)
                            End If
                        End If

                        ' The current projections are stored after the positions are updated, so
                        ' the next event's delta is incremental, not measured from the start of
                        ' the drag.
                        plfsrf_MouseMoveFromXY = pXY
                        plfsrf_MouseMoveFromXZ = pXZ
                    End If

                    VP.Invalidate()
                End If
            Else
                ' Hover picking runs for face milling in every case, but for the three turning
                ' methods only when plfsrf_Drehen_Schnittdarstellung is set.
                If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or (plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen And plfsrf_Drehen_Schnittdarstellung) Or
                   (plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen And plfsrf_Drehen_Schnittdarstellung) Or (plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen And plfsrf_Drehen_Schnittdarstellung) Then
                    '########### Überprüfen, ob sich das Mouse Move Event auf einem Vertex befindet
                    ' Hover picking runs only with no button pressed, so it does not compete with
                    ' rotating, panning or dragging.
                    If Not plfall_AnimationRunning And Not plfsrf_bAnimationControl And Not (e.Button = Windows.Forms.MouseButtons.Middle Or e.Button = Windows.Forms.MouseButtons.Left Or e.Button = Windows.Forms.MouseButtons.Right) Then
                        Dim ix As Integer = e.X
                        Dim iy As Integer = VP.Height - e.Y 'Die Y-Koordinaten haben im Viewport einen anderen Nullpunkt als das Koordinaten-System der Maus
                        Dim pt_tmp As Point3D
                        Dim dist As Double
                        ' Only vertices whose projection falls strictly inside a ±8 px box around
                        ' the cursor are candidates. The nearest by Euclidean distance wins, and
                        ' -1 remains when the box is empty.
                        Dim dmin As Double = 1.0E+20
                        plfsrf_ipt_minabstand = -1
                        If plfsrf_Points.Length >= 3 Then
                            pt_tmp = VP.WorldToScreen(plfsrf_Points(0), plfsrf_Points(1), plfsrf_Points(2))
                            ' i is an array offset in steps of three, not a vertex number. Vertex
                            ' 4 is stored as i = 12. Trailing values that do not make up a full
                            ' triple are skipped.
                            For i = 0 To plfsrf_Points.Length - 3 Step 3
                                pt_tmp = VP.WorldToScreen(plfsrf_Points(i + 0), plfsrf_Points(i + 1), plfsrf_Points(i + 2))
                                If Math.Abs(pt_tmp.X - ix) < 8 Then
                                    If Math.Abs(pt_tmp.Y - iy) < 8 Then
                                        'in diesem Bereich wird das minimal entfernte Vertex ermittelt
                                        dist = Math.Sqrt(((pt_tmp.X - ix)) ^ 2 + (pt_tmp.Y - iy) ^ 2)
                                        If dist < dmin Then
                                            dmin = dist
                                            plfsrf_ipt_minabstand = i
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' The joint drawing is rebuilt after every hover pick, whether or not a
                        ' vertex was found.
                        plfsrf_Zeichnen_Joints()
                    End If
                End If
            End If
        End If

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Drehteilparameter - Radienabfrage
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If plfall_iDisplayMode = eDisplaymode.plftda And plftda_bVertexSelection Then
            ' This follows the same hover-select pattern again, with the result kept in
            ' plftda_SelectedVertexID.
            VP.Entities.ClearSelection()

            Dim iVertexID As Integer = VP.GetEntityUnderMouseCursor(e.Location, True)
            plftda_SelectedVertexID = iVertexID
            If iVertexID <> -1 Then
                Dim item As Entities.Entity = VP.Entities(iVertexID)
                item.Selected = True
            End If
            VP.Invalidate()
        End If
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++



        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Screenshot-Area verändern
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If view_bShowScreenshotArea Then
            ' Hit testing runs only while the button is up. This keeps the edge that is being
            ' dragged fixed even when the cursor leaves its 64 px band.
            If Not view_bMouseDown Then
                view_iLineUnderMouse = -1

                Dim cBottom As Boolean = False
                Dim cRight As Boolean = False
                Dim cTop As Boolean = False
                Dim cLeft As Boolean = False

                ' In mouse coordinates the bottom line lies at y = BorderBottom and the top line
                ' at y = VP.Height - BorderTop. The left line lies at x = BorderLeft and the right
                ' line at x = VP.Width - BorderRight. Being within 64 px of a line counts as a
                ' hit.
                If Math.Abs(e.Y - view_iScreenshot_BorderBottom) <= 64 Then cBottom = True
                If Math.Abs(e.X - (VP.Width - view_iScreenshot_BorderRight)) <= 64 Then cRight = True
                If Math.Abs(e.Y - (VP.Height - view_iScreenshot_BorderTop)) <= 64 Then cTop = True
                If Math.Abs(e.X - view_iScreenshot_BorderLeft) <= 64 Then cLeft = True
                '---------------------------------------------------------
                If cBottom Then
                    ' Each later assignment overwrites earlier ones, so the four edges take codes
                    ' 0 to 3 in order, and the corner checks that follow take priority over single
                    ' edges.
                    view_iLineUnderMouse = 0
                End If

                If cRight Then
                    view_iLineUnderMouse = 1
                End If

                If cTop Then
                    view_iLineUnderMouse = 2
                End If

                If cLeft Then
                    view_iLineUnderMouse = 3
                End If

                ' The corners are 4 for bottom+left, 5 for bottom+right, 6 for right+top and 7 for
                ' top+left. If three flags hold, for example bottom, top and left in a small
                ' frame, the last matching corner (7) wins.
                If cBottom Then
                    If cLeft Then
                        view_iLineUnderMouse = 4
                    End If
                End If

                If cBottom Then
                    If cRight Then
                        view_iLineUnderMouse = 5
                    End If
                End If

                If cRight Then
                    If cTop Then
                        view_iLineUnderMouse = 6
                    End If
                End If

                If cTop Then
                    If cLeft Then
                        view_iLineUnderMouse = 7
                    End If
                End If

            End If

            Dim step_pixels As Integer = 30

            ' Deltas are measured from view_MouseDownLocation, which is reset after each step.
            ' Bottom and Left add the delta, while Right and Top subtract it because their lines
            ' are measured from the far edge. Moving right by 10 px on the right edge lowers
            ' BorderRight by 10.
            If view_bMouseDown Then
                If view_iLineUnderMouse > -1 Then
                    Dim idiffy As Integer = 0
                    Select Case view_iLineUnderMouse
                        Case 0
                            idiffy = e.Y - view_MouseDownLocation.Y
                            view_iScreenshot_BorderBottom = view_iScreenshot_BorderBottom + idiffy
                            ' The pair clamps keep BorderBottom + BorderTop ≤ VP.Height - 16 and
                            ' BorderLeft + BorderRight ≤ VP.Width - 16. With a height of 600 and
                            ' BorderTop 100, dragging BorderBottom to 500 clamps it to 484.
                            If VP.Height - view_iScreenshot_BorderBottom < view_iScreenshot_BorderTop + 16 Then view_iScreenshot_BorderBottom = VP.Height - view_iScreenshot_BorderTop - 16
                        Case 1
                            idiffy = e.X - view_MouseDownLocation.X
                            view_iScreenshot_BorderRight = view_iScreenshot_BorderRight - idiffy
                            If VP.Width - view_iScreenshot_BorderRight < view_iScreenshot_BorderLeft + 16 Then view_iScreenshot_BorderRight = VP.Width - view_iScreenshot_BorderLeft - 16
                        Case 2
                            idiffy = e.Y - view_MouseDownLocation.Y
                            view_iScreenshot_BorderTop = view_iScreenshot_BorderTop - idiffy
                            If view_iScreenshot_BorderTop > VP.Height - view_iScreenshot_BorderBottom - 16 Then view_iScreenshot_BorderTop = VP.Height - view_iScreenshot_BorderBottom - 16
                        Case 3
                            idiffy = e.X - view_MouseDownLocation.X
                            view_iScreenshot_BorderLeft = view_iScreenshot_BorderLeft + idiffy
                            If view_iScreenshot_BorderLeft > VP.Width - view_iScreenshot_BorderRight - 16 Then view_iScreenshot_BorderLeft = VP.Width - view_iScreenshot_BorderRight - 16
                        Case 4
                            ' The corner cases apply the vertical edge step and then the
                            ' horizontal one, each with its own pair clamp.
                            idiffy = e.Y - view_MouseDownLocation.Y
                            view_iScreenshot_BorderBottom = view_iScreenshot_BorderBottom + idiffy
                            If VP.Height - view_iScreenshot_BorderBottom < view_iScreenshot_BorderTop + 16 Then view_iScreenshot_BorderBottom = VP.Height - view_iScreenshot_BorderTop - 16
                            idiffy = e.X - view_MouseDownLocation.X
                            view_iScreenshot_BorderLeft = view_iScreenshot_BorderLeft + idiffy
                            If view_iScreenshot_BorderLeft > VP.Width - view_iScreenshot_BorderRight - 16 Then view_iScreenshot_BorderLeft = VP.Width - view_iScreenshot_BorderRight - 16
                        Case 5
                            idiffy = e.Y - view_MouseDownLocation.Y
                            view_iScreenshot_BorderBottom = view_iScreenshot_BorderBottom + idiffy
                            If VP.Height - view_iScreenshot_BorderBottom < view_iScreenshot_BorderTop + 16 Then view_iScreenshot_BorderBottom = VP.Height - view_iScreenshot_BorderTop - 16
                            idiffy = e.X - view_MouseDownLocation.X
                            view_iScreenshot_BorderRight = view_iScreenshot_BorderRight - idiffy
                            If VP.Width - view_iScreenshot_BorderRight < view_iScreenshot_BorderLeft + 16 Then view_iScreenshot_BorderRight = VP.Width - view_iScreenshot_BorderLeft - 16
                        Case 6
                            idiffy = e.X - view_MouseDownLocation.X
                            view_iScreenshot_BorderRight = view_iScreenshot_BorderRight - idiffy
                            If VP.Width - view_iScreenshot_BorderRight < view_iScreenshot_BorderLeft + 16 Then view_iScreenshot_BorderRight = VP.Width - view_iScreenshot_BorderLeft - 16
                            idiffy = e.Y - view_MouseDownLocation.Y
                            view_iScreenshot_BorderTop = view_iScreenshot_BorderTop - idiffy
                            If view_iScreenshot_BorderTop > VP.Height - view_iScreenshot_BorderBottom - 16 Then view_iScreenshot_BorderTop = VP.Height - view_iScreenshot_BorderBottom - 16
                        Case 7
                            idiffy = e.Y - view_MouseDownLocation.Y
                            view_iScreenshot_BorderTop = view_iScreenshot_BorderTop - idiffy
                            If view_iScreenshot_BorderTop > VP.Height - view_iScreenshot_BorderBottom - 16 Then view_iScreenshot_BorderTop = VP.Height - view_iScreenshot_BorderBottom - 16
                            idiffy = e.X - view_MouseDownLocation.X
                            view_iScreenshot_BorderLeft = view_iScreenshot_BorderLeft + idiffy
                            If view_iScreenshot_BorderLeft > VP.Width - view_iScreenshot_BorderRight - 16 Then view_iScreenshot_BorderLeft = VP.Width - view_iScreenshot_BorderRight - 16
                    End Select
                    view_MouseDownLocation = e.Location
                    ' After the pair clamps, each border is also forced into the range 4 to size-4
                    ' pixels.
                    view_CheckScreenshotBorder()
                End If
            End If
            VP.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' Each border is limited to [4, VP.Height - 4] or [4, VP.Width - 4], and only while the frame
    ''' is shown. With a width of 800, BorderLeft -3 becomes 4 and BorderRight 900 becomes 796.
    ''' </summary>
    Private Sub view_CheckScreenshotBorder()
        If view_bShowScreenshotArea Then
            If view_iScreenshot_BorderBottom < 4 Then view_iScreenshot_BorderBottom = 4
            If view_iScreenshot_BorderBottom > VP.Height - 4 Then view_iScreenshot_BorderBottom = VP.Height - 4
            If view_iScreenshot_BorderTop < 4 Then view_iScreenshot_BorderTop = 4
            If view_iScreenshot_BorderTop > VP.Height - 4 Then view_iScreenshot_BorderTop = VP.Height - 4
            If view_iScreenshot_BorderLeft < 4 Then view_iScreenshot_BorderLeft = 4
            If view_iScreenshot_BorderLeft > VP.Width - 4 Then view_iScreenshot_BorderLeft = VP.Width - 4
            If view_iScreenshot_BorderRight < 4 Then view_iScreenshot_BorderRight = 4
            If view_iScreenshot_BorderRight > VP.Width - 4 Then view_iScreenshot_BorderRight = VP.Width - 4
        End If
    End Sub

    ''' <summary>
    ''' The first three values of each scale array are projected to screen coordinates, and the
    ''' mouse Y is flipped to the same bottom-up origin. The function returns the nearer handle if
    ''' either is within 8 px inclusive. On a tie it returns 2. With d1 = 5 and d2 = 12 the result
    ''' is 1. With both over 8 it is -1.
    ''' </summary>
    Public Function plfsrf_GetScaleUnderMouse(ex As Integer, ey As Integer) As Integer
        Dim mx As Integer = ex
        Dim my As Integer = VP.Height - ey
        Dim dmind1 As Double
        Dim dmind2 As Double

        Dim ptscale1 As Point3D = VP.WorldToScreen(plfsrf_VBOScale1(0), plfsrf_VBOScale1(1), plfsrf_VBOScale1(2))
        Dim ptscale2 As Point3D = VP.WorldToScreen(plfsrf_VBOScale2(0), plfsrf_VBOScale2(1), plfsrf_VBOScale2(2))

        dmind1 = Math.Sqrt((ptscale1.X - mx) ^ 2 + (ptscale1.Y - my) ^ 2)
        dmind2 = Math.Sqrt((ptscale2.X - mx) ^ 2 + (ptscale2.Y - my) ^ 2)
        If dmind1 <= 8 Or dmind2 <= 8 Then
            If dmind1 < dmind2 Then
                Return 1
            Else
                Return 2
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Each of the four methods builds one X scale plus a second scale (Y for face milling, radial
    ''' for turning), passing bShowDragpoints through. Any other method value builds no scales.
    ''' </summary>
    Public Sub plfsrf_CreateScales(bShowDragpoints As Boolean)
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then
            Me.plfsrf_Planfraesen_CreateScaleX(bShowDragpoints)
            Me.plfsrf_Planfraesen_CreateScaleY(bShowDragpoints)
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
            Me.plfsrf_Aussendrehen_CreateScaleX(bShowDragpoints)
            Me.plfsrf_Aussendrehen_CreateScaleRad(bShowDragpoints)
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
            Me.plfsrf_Innendrehen_CreateScaleX(bShowDragpoints)
            Me.plfsrf_Innendrehen_CreateScaleRad(bShowDragpoints)
        End If
        If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
            Me.plfsrf_Plandrehen_CreateScaleX(bShowDragpoints)
            Me.plfsrf_Plandrehen_CreateScaleRad(bShowDragpoints)
        End If
    End Sub
End Class
