' Handles clicks on the VP viewport and chooses what to do from the current display mode and
' action mode held in form fields. In the simulation view, one branch measures the distance
' between two picked vertices of pla_arrVertices. Another branch builds manual lines between
' picked vertex entities and records them in plfsim_arrManuelleLinien, or with Shift traces a ring
' of edges lying on the circle through three picks. In the other views a click copies a vertex
' label to the clipboard, ends a vertex pick on a companion form, or measures between two surface
' points. Picks carry over between clicks in form fields (point IDs, pla_iLine1/2/3,
' plfsrf_ifixed1/2), where -1 or 0 means "not set", so each click moves one step through a small
' sequence.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports devDept.Graphics
Imports devDept.CommandsInteraction
Imports devDept.Eyeshot.Translators
Imports synoBex.FormConfigManager
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic.FileIO
Imports synoBex.FormNCdaten
Imports System.Management
Imports devDept.Eyeshot.Control
Partial Public Class Form1

	Inherits System.Windows.Forms.Form

	Private Sub VP_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles VP.MouseClick

		Dim dist_Total As Double
		Dim dist_X As Double
		Dim dist_Y As Double
		Dim dist_Z As Double
		Dim testtextSim As String

		If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_ActionMode = eActionMode.MeasureDistance Then
			If e.Button = MouseButtons.Left Then
				testtextSim = ""
				If plfsim_iMeasureDistance_HighlightedID <> -1 Then
					' And binds tighter than Or, so a click starts a new measurement when no point
					' is set yet or when a full pair is already done.
					If plfsim_iMeasureDistance_Point1ID = -1 And plfsim_iMeasureDistance_Point2ID = -1 Or plfsim_iMeasureDistance_Point1ID <> -1 And plfsim_iMeasureDistance_Point2ID <> -1 Then
						'delete blue point and line on screen
						For i = VP.Entities.Count - 1 To 0 Step -1
							If TypeOf (VP.Entities.Item(i)) Is devDept.Eyeshot.Entities.Point Or TypeOf (VP.Entities.Item(i)) Is devDept.Eyeshot.Entities.Line Then
								' Only points and lines in the measurement colour are removed, so
								' the model's own points and lines stay.
								If VP.Entities.Item(i).Color = Color.FromArgb(0, 60, 160) Then
									VP.Entities.RemoveAt(i)		'verbessert gegen Absturz
								End If
							End If
						Next
						'set point 1
						plfsim_iMeasureDistance_Point1ID = plfsim_iMeasureDistance_HighlightedID
						plfsim_iMeasureDistance_Point2ID = -1
						' Vertices are stored flat as x,y,z triples: vertex 5 uses elements 15, 16
						' and 17.
						dist_X = pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 0)
						dist_Y = pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 1)
						dist_Z = pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 2)
						testtextSim = "X = " & Format(dist_X, "0.000") & " / Y = " & Format(dist_Y, "0.000") & " / Z = " & Format(dist_Z, "0.000")
						Dim point_1 As New devDept.Eyeshot.Entities.Point(pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 0), pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 1), pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 2), 12)
						VP.Entities.Add(point_1, Color.FromArgb(0, 60, 160))
						VP.Invalidate()
					ElseIf plfsim_iMeasureDistance_Point1ID <> -1 And plfsim_iMeasureDistance_Point2ID = -1 Then
						'set point 2 and calculate dist
						plfsim_iMeasureDistance_Point2ID = plfsim_iMeasureDistance_HighlightedID
						' The differences run from point 1 to point 2, so their signs show
						' direction.
						dist_X = pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 0) - pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 0)
						dist_Y = pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 1) - pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 1)
						dist_Z = pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 2) - pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 2)
						' Straight-line length: dX = 3, dY = 4, dZ = 0 gives d = 5.000.
						dist_Total = Sqrt((dist_X * dist_X) + (dist_Y * dist_Y) + (dist_Z * dist_Z))
						testtextSim = "d = " & Format(dist_Total, "0.000") & " / dX = " & Format(dist_X, "0.000") & " / dY = " & Format(dist_Y, "0.000") & " / dZ = " & Format(dist_Z, "0.000")
						Dim point_2 As New devDept.Eyeshot.Entities.Point(pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 0), pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 1), pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 2), 12)
						VP.Entities.Add(point_2, Color.FromArgb(0, 60, 160))

						'add line
						Dim line1_1 As New devDept.Eyeshot.Entities.Line(pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 0), pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 1), pla_arrVertices(3 * plfsim_iMeasureDistance_Point2ID + 2),
																		pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 0), pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 1), pla_arrVertices(3 * plfsim_iMeasureDistance_Point1ID + 2))
						' byEntity makes the line use its own weight of 4 rather than a layer
						' setting.
						line1_1.LineWeight = 4
						line1_1.LineWeightMethod = colorMethodType.byEntity
						VP.Entities.Add(line1_1, Color.FromArgb(0, 60, 160))


						VP.Invalidate()
					End If
				End If

				' The exit hint is appended on every left click, so the status shows only the hint
				' when no vertex is highlighted.
				Select Case plfall_iLanguage
					Case eLanguage.Deutsch
						testtextSim = testtextSim & " (ESC/RMB beendet den Messmodus)"
					Case Else
						testtextSim = testtextSim & " (Press ESC/RMB to end measurement mode)"
				End Select

				StatusText = testtextSim
			End If
		End If

		If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_ActionMode = eActionMode.Addlines Then
			If e.Button = MouseButtons.Left Or e.Button = MouseButtons.Right Then

				'wenn zwei vertices ausgewählt sind und left oder rightmousebutton geklickt wurde
				'wenn erster Vertex und zweiter Vertex gleich sind, wird nichts angetan
				'wenn left button geklickt wird, soll die Linie hinzugefügt werden
				'wenn right button geklickt wird, soll die Linie gelöscht werden

				'gucken welche Gruppe aktiv ist und die Gruppennummer für die Linie zurückgeben
				Dim iGroupID As Integer = 0
				' The line goes to the first group whose bShow is set, and to group 0 if none is
				' shown.
				For i = 0 To pla_arrGroups.Length - 1
					If pla_arrGroups(i).bShow Then
						iGroupID = i
						Exit For
					End If
				Next

				'adde Linie
				If plfall_SelectedVertexID <> -1 Then
					' A value of 0 means no first vertex has been picked yet.
					If pla_iLine1 = 0 Then
						'add first selected vertex-ID to pla_iLine1
						'Version 5.3.2 add CTRL Punktangabe
						If My.Computer.Keyboard.CtrlKeyDown Then
							If plfall_OldSelectedVertexId > -1 Then
								pla_iLine1 = plfall_OldSelectedVertexId
								pla_iLine2 = plfall_SelectedVertexId
								plfall_OldSelectedVertexId = plfall_SelectedVertexId

								' Vertex IDs here are indices into VP.Entities, and each endpoint
								' is the first vertex of that entity.
								Dim line1_1 As New devDept.Eyeshot.Entities.Line(VP.Entities.Item(pla_iLine1).Vertices(0).X, VP.Entities.Item(pla_iLine1).Vertices(0).Y, VP.Entities.Item(pla_iLine1).Vertices(0).Z, VP.Entities.Item(pla_iLine2).Vertices(0).X, VP.Entities.Item(pla_iLine2).Vertices(0).Y, VP.Entities.Item(pla_iLine2).Vertices(0).Z)

								line1_1.LineWeightMethod = colorMethodType.byEntity
								line1_1.LineWeight = 10
								' A left click draws the line green as an addition and a right
								' click draws it red as a deletion; neither can be picked
								' afterwards.
								If e.Button = MouseButtons.Left Then
									VP.Entities.Add(line1_1, Color.LightGreen)
									VP.Entities(VP.Entities.Count - 1).Selectable = False
								ElseIf e.Button = MouseButtons.Right Then
									VP.Entities.Add(line1_1, Color.Red)
									VP.Entities(VP.Entities.Count - 1).Selectable = False
								End If
								VP.Invalidate()

								' The record keeps the button as bLoeschen (True for a right
								' click) and the active group.
								Dim sim_ManuelleLinie As New plfsim_ManuelleLinie
								If e.Button = MouseButtons.Left Then
									sim_ManuelleLinie.bLoeschen = False
								ElseIf e.Button = MouseButtons.Right Then
									sim_ManuelleLinie.bLoeschen = True
								End If
								sim_ManuelleLinie.iGRP = iGroupID
								' Entity indices are turned into vertex numbers by subtracting
								' plfsim_iAddLines_StartEntity: with a start of 10, entity 15 is
								' stored as 5.
								sim_ManuelleLinie.iVertex1 = pla_iLine1 - plfsim_iAddLines_StartEntity
								sim_ManuelleLinie.iVertex2 = pla_iLine2 - plfsim_iAddLines_StartEntity
								plfsim_arrManuelleLinien.Add(sim_ManuelleLinie)
								' Both ends are reset so the next click starts a new line.
								pla_iLine1 = 0
								pla_iLine2 = 0

								StatusText = ""
							End If

						Else
							' A plain click (no Ctrl) only stores the first vertex and asks for
							' the second.
							pla_iLine1 = plfall_SelectedVertexID
							pla_iLine2 = 0
							'Version 5.3.2
							Select Case plfall_iLanguage
								Case eLanguage.Deutsch
									StatusText = "Punkt 1 = " & plfall_SelectedVertexID & ". Bitte Punkt 2 wählen!"
								Case Else
									StatusText = "Vertex 1 = " & plfall_SelectedVertexID & ". Please Select Vertex 2!"
							End Select
						End If

					ElseIf pla_iLine1 <> plfall_SelectedVertexID Then
						'add second selected vertex-ID to pla_iLine2 and draw line
						If My.Computer.Keyboard.ShiftKeyDown Then
							' With Shift the picks collect three vertices: the first comes from an
							' earlier plain click, a Shift click stores the second, and the next
							' Shift click on a different vertex becomes the third and starts the
							' ring trace.
							If pla_iLine1 > 0 Then
								If pla_iLine2 > 0 Then

									'neu ab Version 2.23
									pla_iline3 = plfall_SelectedVertexID
									Dim point1 As New devDept.Geometry.Point3D(VP.Entities.Item(pla_iLine1).Vertices(0).X, VP.Entities.Item(pla_iLine1).Vertices(0).Y, VP.Entities.Item(pla_iLine1).Vertices(0).Z)
									Dim point2 As New devDept.Geometry.Point3D(VP.Entities.Item(pla_iLine2).Vertices(0).X, VP.Entities.Item(pla_iLine2).Vertices(0).Y, VP.Entities.Item(pla_iLine2).Vertices(0).Z)
									Dim point3 As New devDept.Geometry.Point3D(VP.Entities.Item(pla_iline3).Vertices(0).X, VP.Entities.Item(pla_iline3).Vertices(0).Y, VP.Entities.Item(pla_iline3).Vertices(0).Z)
									' The plane and the circle through the three picks are both
									' used as tests for which neighbouring vertices lie on the
									' ring.
									Dim srfPlane As New devDept.Geometry.Plane(point1, point2, point3)

									Dim srfCircle As New devDept.Eyeshot.Entities.Circle(point1, point2, point3)
									Dim iPoint As Integer
									' This looks for the vertex whose coordinates exactly equal
									' the first pick. If none matches, iPoint stays 0 and the
									' trace starts at vertex 0.
									For i = 0 To pla_arrVertices.Length - 1 Step 3
										If point1.X = pla_arrVertices(i + 0) AndAlso point1.Y = pla_arrVertices(i + 1) AndAlso point1.Z = pla_arrVertices(i + 2) Then
											' The flat index is converted to a vertex number: i =
											' 21 gives vertex 7.
											iPoint = i \ 3
											Exit For
										End If
									Next
									Dim bCalculateCircle As Boolean = True
									' The tolerance scales with the circle: a radius of 50 gives
									' 0.05 for both the plane and the radius test.
									Dim dRadiusTolerance As Double = srfCircle.Radius / 1000
									' The walk goes from vertex to neighbour along
									' pla_EdgesToVertices. It keeps going only while some
									' neighbour of the current vertex lies on both the plane and
									' the circle, and it stops when a vertex has no neighbours or
									' none of them qualify.
									While bCalculateCircle = True
										Dim oVertex_ausgewaehlt As New devDept.Geometry.Point3D(pla_arrVertices(iPoint * 3 + 0), pla_arrVertices(iPoint * 3 + 1), pla_arrVertices(iPoint * 3 + 2))
										If pla_EdgesToVertices(iPoint).Count > 0 Then
											For j = 0 To pla_EdgesToVertices(iPoint).Count - 1
												' The flag is cleared before each neighbour is
												' tested, so only a matching neighbour keeps the
												' walk alive.
												bCalculateCircle = False
												Dim iPoint_weiter As Integer
												iPoint_weiter = pla_EdgesToVertices(iPoint).Item(j)
												If iPoint <> iPoint_weiter Then
													Dim oVertex_weiter As New devDept.Geometry.Point3D(pla_arrVertices(iPoint_weiter * 3 + 0), pla_arrVertices(iPoint_weiter * 3 + 1), pla_arrVertices(iPoint_weiter * 3 + 2))

													If Math.Abs(oVertex_weiter.DistanceTo(srfPlane)) <= dRadiusTolerance Then
														If Math.Abs(oVertex_weiter.DistanceTo(srfCircle.Center) - srfCircle.Radius) <= dRadiusTolerance Then
															bCalculateCircle = True
															' Each accepted edge is removed from both vertices'
															' lists, so the walk can't go back along it. These
															' lists stay changed after the trace.
															pla_EdgesToVertices(iPoint).Remove(iPoint_weiter)
															pla_EdgesToVertices(iPoint_weiter).Remove(iPoint)
															If iPoint <> iPoint_weiter Then
																' A neighbour within tolerance of the current vertex
																' counts as the same spot. Its edge is dropped but
																' no segment is stored, and the walk stays on the
																' current vertex.
																If oVertex_ausgewaehlt.DistanceTo(oVertex_weiter) > dRadiusTolerance Then
																	' Each segment is stored as a triple: start vertex,
																	' end vertex, group.
																	pla_arrRingLinien.Add(iPoint)
																	pla_arrRingLinien.Add(iPoint_weiter)
																	pla_arrRingLinien.Add(iGroupID)
																	iPoint = iPoint_weiter
																	Exit For
																Else
																	Exit For
																End If
															End If
														End If
													End If

												End If
											Next
										Else
											bCalculateCircle = False
										End If
									End While

									' Every triple now in pla_arrRingLinien is drawn as a thick
									' green line that can't be picked; the vertex numbers are
									' multiplied by 3 to index the flat coordinate array.
									If pla_arrRingLinien.Count > 0 Then
										For i = 0 To (pla_arrRingLinien.Count \ 3) - 1
											Dim myLine3 = New devDept.Eyeshot.Entities.Line(pla_arrVertices(pla_arrRingLinien(3 * i + 0) * 3 + 0), pla_arrVertices(pla_arrRingLinien(3 * i + 0) * 3 + 1), pla_arrVertices(pla_arrRingLinien(3 * i + 0) * 3 + 2), pla_arrVertices(pla_arrRingLinien(3 * i + 1) * 3 + 0), pla_arrVertices(pla_arrRingLinien(3 * i + 1) * 3 + 1), pla_arrVertices(pla_arrRingLinien(3 * i + 1) * 3 + 2))
											myLine3.LineWeightMethod = colorMethodType.byEntity
											myLine3.LineWeight = 10
											VP.Entities.Add(myLine3, Color.LightGreen)
											VP.Entities(VP.Entities.Count - 1).Selectable = False

										Next

										VP.Invalidate()
									End If
									'bis hier neu ab Version 2.23

									pla_iLine1 = 0
									pla_iLine2 = 0
									pla_iline3 = 0

									StatusText = ""

								Else
									'neu ab Version 2.23
									pla_iLine2 = plfall_SelectedVertexID
									'Version 2.24
								End If
							End If

						Else

							'Version 2.23

							'erst wird eine Verbindungslinie von Punkt 1 zu Punkt 2 gezeichnet
							pla_iLine2 = plfall_SelectedVertexID
							' The second vertex is remembered so that a later Ctrl click can
							' continue from it.
							plfall_OldSelectedVertexId = plfall_SelectedVertexID
							' This builds the same entity-based line as the Ctrl branch, but
							' between the stored first pick and the current one.
							Dim line1_1 As New devDept.Eyeshot.Entities.Line(VP.Entities.Item(pla_iLine1).Vertices(0).X, VP.Entities.Item(pla_iLine1).Vertices(0).Y, VP.Entities.Item(pla_iLine1).Vertices(0).Z, VP.Entities.Item(pla_iLine2).Vertices(0).X, VP.Entities.Item(pla_iLine2).Vertices(0).Y, VP.Entities.Item(pla_iLine2).Vertices(0).Z)

							line1_1.LineWeightMethod = colorMethodType.byEntity
							line1_1.LineWeight = 10
							If e.Button = MouseButtons.Left Then
								VP.Entities.Add(line1_1, Color.LightGreen)
								VP.Entities(VP.Entities.Count - 1).Selectable = False
							ElseIf e.Button = MouseButtons.Right Then
								VP.Entities.Add(line1_1, Color.Red)
								VP.Entities(VP.Entities.Count - 1).Selectable = False
							End If
							VP.Invalidate()

							Dim sim_ManuelleLinie As New plfsim_ManuelleLinie
							If e.Button = MouseButtons.Left Then
								sim_ManuelleLinie.bLoeschen = False
							ElseIf e.Button = MouseButtons.Right Then
								sim_ManuelleLinie.bLoeschen = True
							End If
							sim_ManuelleLinie.iGRP = iGroupID
							' Vertex numbers are stored relative to plfsim_iAddLines_StartEntity,
							' as in the Ctrl branch.
							sim_ManuelleLinie.iVertex1 = pla_iLine1 - plfsim_iAddLines_StartEntity
							sim_ManuelleLinie.iVertex2 = pla_iLine2 - plfsim_iAddLines_StartEntity
							plfsim_arrManuelleLinien.Add(sim_ManuelleLinie)
							pla_iLine1 = 0
							pla_iLine2 = 0

							StatusText = ""
						End If
					End If

				End If
			End If
		End If

		' In the modal view with coordinates shown, a click copies the text of the label under
		' focus. The index is checked against the label count first.
		If plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_bShowVertexCoordinates = True And plfmod_iVertexLabelCoordinates <> -1 Then
			If plfmod_iVertexLabelCoordinates <= plfmod_LabelData.Count - 1 Then
				Clipboard.SetText(plfmod_LabelData.Item(plfmod_iVertexLabelCoordinates))
			End If
		End If

		' A left click ends a pending vertex pick on the form that started it, one form for each
		' display mode.
		If e.Button = MouseButtons.Left And plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_bVertexSelection = True Then
			FormFRF.plfmod_VertexPick_End()
		End If
		If e.Button = MouseButtons.Left And plfall_iDisplayMode = eDisplaymode.plftda And plftda_bVertexSelection = True Then
			FormVibration.plftda_VertexPick_End()
		End If

		If e.Button = MouseButtons.Left And plfall_iDisplayMode = eDisplaymode.plftmp And plftemp_bVertexSelection Then
			' The label under the cursor is stored before the temperature form is told that the
			' pick has ended.
			plftemp_SelectedLabel = VP.GetLabelUnderMouseCursor(e.Location, True)
			Form_Temperatures.plftemp_VertexPick_End()
		End If

		If e.Button = MouseButtons.Left And plfall_iDisplayMode = eDisplaymode.plfsrf Then
			' And binds tighter than Or, so face milling always qualifies, while the three turning
			' modes qualify only when the section view is on.
			If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen And plfsrf_Drehen_Schnittdarstellung Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen And plfsrf_Drehen_Schnittdarstellung Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen And plfsrf_Drehen_Schnittdarstellung Then
				' A click counts only when a nearest point has been found.
				If plfsrf_ipt_minabstand > -1 Then
					' After a completed pair, both points are cleared; the ElseIf below then sets
					' a new first point in the same click.
					If plfsrf_ifixed1 > -1 And plfsrf_ifixed2 > -1 Then
						'the two points were already selected
						plfsrf_ifixed1 = -1
						plfsrf_ifixed2 = -1
					End If
					If plfsrf_ifixed1 > -1 And plfsrf_ifixed2 = -1 Then
						'second point is searched and calculated as nearest point
						plfsrf_ifixed2 = plfsrf_ipt_minabstand
						plfsrf_Zeichnen_Joints()
						Dim iX1 As Integer
						Dim iX2 As Integer
						Dim dX_Espace As Double
						Dim dY_Espace As Double
						Dim dZ_Espace As Double
						Dim dR_Espace As Double
						' plfsrf_ifixed values step by 3 per point, while plfsrf_Points_XYZR holds
						' 4 values per point: fixed index 12 is point 4, whose X is at offset 16.
						iX1 = (plfsrf_ifixed1 \ 3) * 4
						iX2 = (plfsrf_ifixed2 \ 3) * 4
						dX_Espace = plfsrf_Points_XYZR(iX2 + 0) - plfsrf_Points_XYZR(iX1 + 0)
						dY_Espace = plfsrf_Points_XYZR(iX2 + 1) - plfsrf_Points_XYZR(iX1 + 1)
						dZ_Espace = plfsrf_Points_XYZR(iX2 + 2) - plfsrf_Points_XYZR(iX1 + 2)
						dR_Espace = plfsrf_Points_XYZR(iX2 + 3) - plfsrf_Points_XYZR(iX1 + 3)
						' For facing, X and Y are shown in mm and Z in µm; with a flattened
						' surface the X value is shown as an angle in degrees.
						If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
							If Not plfsrf_bFlattenSurface Then
								StatusText = "dX = " & Format(dX_Espace, "0.000") & " mm" & "   dY = " & Format(dY_Espace, "0.000") & " mm" & "   dZ = " & Format(dZ_Espace, "0.000") & " µm"
							Else
								StatusText = "dα = " & Format(dX_Espace, "0.000") & " °" & "   dY = " & Format(dY_Espace, "0.000") & " mm" & "   dZ = " & Format(dZ_Espace, "0.000") & " µm"
							End If
							Select Case plfall_iLanguage
								Case eLanguage.Deutsch
									StatusText = StatusText & " (Escape beendet den Messmodus)"
								Case Else
									StatusText = StatusText & " (Press Escape to Exit Measuring Mode"
							End Select
						End If
						' For outer and inner turning, the radius difference is added in µm next
						' to the X, Y and Z differences.
						If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
							StatusText = "dX = " & Format(dX_Espace, "0.000") & " mm" & "   dY = " & Format(dY_Espace, "0.000") & " mm" & "   dZ = " & Format(dZ_Espace, "0.000") & " mm" & "   ddR = " & Format(dR_Espace, "0.000") & " µm"
							Select Case plfall_iLanguage
								Case eLanguage.Deutsch
									StatusText = StatusText & " (Escape beendet den Messmodus)"
								Case Else
									StatusText = StatusText & " (Press Escape to Exit Measuring Mode"
							End Select
						End If
					ElseIf plfsrf_ifixed1 = -1 And plfsrf_ifixed2 = -1 Then
						'first point ist set
						plfsrf_ifixed1 = plfsrf_ipt_minabstand
						' The joints are redrawn so the new first point is shown.
						plfsrf_Zeichnen_Joints()
						Dim iX1 As Integer
						Dim dX_Espace As Double
						Dim dY_Espace As Double
						Dim dZ_Espace As Double
						Dim dR_Espace As Double
						iX1 = (plfsrf_ifixed1 \ 3) * 4
						' With only one point, its absolute values are shown instead of
						' differences.
						dX_Espace = plfsrf_Points_XYZR(iX1 + 0)
						dY_Espace = plfsrf_Points_XYZR(iX1 + 1)
						dZ_Espace = plfsrf_Points_XYZR(iX1 + 2)
						dR_Espace = plfsrf_Points_XYZR(iX1 + 3)
						If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
							If Not plfsrf_bFlattenSurface Then
								StatusText = "X0 = " & Format(dX_Espace, "0.000") & " mm" & "   Y0 = " & Format(dY_Espace, "0.000") & " mm" & "   Z0 = " & Format(dZ_Espace, "0.000") & " µm"
							Else
								StatusText = "α0 = " & Format(dX_Espace, "0.000") & " °" & "   Y0 = " & Format(dY_Espace, "0.000") & " mm" & "   Z0 = " & Format(dZ_Espace, "0.000") & " µm"
							End If
							Select Case plfall_iLanguage
								Case eLanguage.Deutsch
									StatusText = StatusText & " (Escape beendet den Messmodus)"
								Case Else
									StatusText = StatusText & " (Press Escape to Exit Measuring Mode"
							End Select
						End If
						If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
							StatusText = "X0 = " & Format(dX_Espace, "0.000") & " mm" & "   Y0 = " & Format(dY_Espace, "0.000") & " mm" & "   Z0 = " & Format(dZ_Espace, "0.000") & " mm" & "   dR = " & Format(dR_Espace, "0.000") & " µm"
							Select Case plfall_iLanguage
								Case eLanguage.Deutsch
									StatusText = StatusText & " (Escape beendet den Messmodus)"
								Case Else
									StatusText = StatusText & " (Press Escape to Exit Measuring Mode"
							End Select
						End If
					End If
				End If
			End If

		End If
	End Sub

End Class
