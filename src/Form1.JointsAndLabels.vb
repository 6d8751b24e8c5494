' Draws and annotates the 3D viewport VP for the plfsrf and plfmod/plftda display paths, using
' Form1 fields as shared state. plfsrf_Zeichnen_Joints trims the viewport back to its first seven
' entities and writes the values of one point to StatusText. plfmod_ShowResults_FirstTime builds
' plfmod_Entities from plfmod_Knoten, plfmod_Linien and plfmod_Bauteile, recording per-component
' index ranges, and calls plfmod_SetLabels for the matching viewport labels. It then fills the
' grids, sets render options, appends the VBO entities, copies everything into VP and hands over
' to plfmod_ShowResults_perFrame. Phase_im_Intervall_2PI wraps an angle into one turn.
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports System.Math
Imports devDept.Serialization
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Control
Imports synoBex.Module3
Imports devDept.Data.Jt
Imports devDept.Eyeshot.Translators
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Trims the viewport and reports one point in StatusText; the point is picked by
    ''' plfsrf_ipt_minabstand, and nothing is reported while plfsrf_ifixed1 or plfsrf_ifixed2 is
    ''' set.
    ''' </summary>
    Public Sub plfsrf_Zeichnen_Joints()

        Dim iCountEntity As Integer
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim dR As Double

        ' For the four listed procedures only the first seven entities are kept, e.g. 12 entities
        ' gives RemoveRange(7, 5).
        If (plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen) AndAlso Me.VP.Entities.Count > 7 Then
            Me.VP.Entities.RemoveRange(7, Me.VP.Entities.Count - 7)
        End If
        Me.VP.Invalidate()

        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then

            ' -1 means no point is picked; returning here also skips the Invalidate at the end of
            ' the method.
            If plfsrf_ipt_minabstand = -1 Then Return

            ' plfsrf_ipt_minabstand counts three values per point, while plfsrf_Points_XYZR holds
            ' four per point; integer division finds the point and *4 its first slot, e.g. 10 \ 3
            ' = 3 gives slots 12 (X), 13 (Y), 14 (Z) and 15 (R).
            iCountEntity = (plfsrf_ipt_minabstand \ 3) * 4

            If plfsrf_ifixed1 = -1 And plfsrf_ifixed2 = -1 And plfsrf_ipt_minabstand > -1 Then

                dX = plfsrf_Points_XYZR(iCountEntity + 0)
                dY = plfsrf_Points_XYZR(iCountEntity + 1)
                dZ = plfsrf_Points_XYZR(iCountEntity + 2)
                dR = plfsrf_Points_XYZR(iCountEntity + 3)

                ' In flattened mode X is divided by plfsrf_FlattenedRadiusFactor and shown in
                ' degrees; Z is shown in µm in both branches, X and Y in mm, and the R value is
                ' read but not shown.
                If Not plfsrf_bFlattenSurface Then
                    StatusText = "X = " & Format(dX, "0.000") & " mm   Y = " & Format(dY, "0.000") & " mm   Z = " & Format(dZ, "0.000") & " µm"
                Else
                    StatusText = "α = " & Format(dX / plfsrf_FlattenedRadiusFactor, "0.000") & " °   dY = " & Format(dY, "0.000") & " mm   dZ = " & Format(dZ, "0.000") & " µm"
                End If

            End If

        End If


        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then


            If plfsrf_ipt_minabstand = -1 Then Return

            ' Same index conversion as for the plan procedures above.
            iCountEntity = (plfsrf_ipt_minabstand \ 3) * 4

            If plfsrf_ifixed1 = -1 And plfsrf_ifixed2 = -1 And plfsrf_ipt_minabstand > -1 Then

                dX = plfsrf_Points_XYZR(iCountEntity + 0)
                dY = plfsrf_Points_XYZR(iCountEntity + 1)
                dZ = plfsrf_Points_XYZR(iCountEntity + 2)
                dR = plfsrf_Points_XYZR(iCountEntity + 3)

                ' For these two procedures Z is in mm and the R value is shown as dR in µm.
                StatusText = "X = " & Format(dX, "0.000") & " mm   Y = " & Format(dY, "0.000") & " mm   Z = " & Format(dZ, "0.000") & " mm   dR = " & Format(dR, "0.000") & " µm"

            End If

        End If

        Me.VP.Invalidate()

    End Sub

    ''' <summary>
    ''' Rebuilds the vertex labels; for every node whose Bauteil matches a component's Kurzname it
    ''' fills the last slot of plfmod_Labels and adds a tab-separated row to plfmod_LabelData, and
    ''' only in plfmod or plftda display mode also a viewport label.
    ''' </summary>
    Public Sub plfmod_SetLabels()

        Dim iBauteil As Integer
        Dim iStripString As String = ""
        Dim i As Integer

        ' The array restarts with one empty slot; the last slot is always the one being filled.
        ReDim plfmod_Labels(0)
        Me.plfmod_LabelData.Clear()

        Me.VP.Labels.Clear()

        For iBauteil = 0 To UBound(plfmod_Bauteile)

            ' Start is the label count before this component's labels; Ende is overwritten for
            ' each matching node with the index its label will get, so three nodes from count 0
            ' give Start 0, Ende 2. A component without nodes keeps its previous Ende.
            plfmod_Bauteile(iBauteil).Entities_Labels_Start = Me.VP.Labels.Count

            For i = 0 To UBound(plfmod_Knoten)
                If plfmod_Bauteile(iBauteil).Kurzname = plfmod_Knoten(i).Bauteil Then
                    plfmod_Bauteile(iBauteil).Entities_Labels_Ende = Me.VP.Labels.Count
                    plfmod_Labels(UBound(plfmod_Labels)).Nummer = plfmod_Knoten(i).Nummer
                    ' Coordinates use one decimal in the label text but two in the LabelData row.
                    plfmod_Labels(UBound(plfmod_Labels)).Koordinate = Format(plfmod_Knoten(i).x, "0.0") & "/" & Format(plfmod_Knoten(i).y, "0.0") & "/" & Format(plfmod_Knoten(i).z, "0.0")
                    plfmod_Labels(UBound(plfmod_Labels)).Nummer_Koordinate = plfmod_Labels(UBound(plfmod_Labels)).Nummer & " (" & plfmod_Labels(UBound(plfmod_Labels)).Koordinate & ")"
                    Me.plfmod_LabelData.Add(plfmod_Knoten(i).Bauteil & vbTab & plfmod_Knoten(i).Nummer & vbTab & Format(plfmod_Knoten(i).x, "0.00") & vbTab & Format(plfmod_Knoten(i).y, "0.00") & vbTab & Format(plfmod_Knoten(i).z, "0.00"))
                    If plfall_iDisplayMode = eDisplaymode.plfmod Then
                        ' The text is the number, the coordinates or both, depending on the two
                        ' flags; the leading space keeps the text clear of the point, since it is
                        ' anchored MiddleLeft.
                        If plfmod_bShowVertexLabels = True And plfmod_bShowVertexCoordinates = False Then iStripString = plfmod_Labels(UBound(plfmod_Labels)).Nummer
                        If plfmod_bShowVertexLabels = False And plfmod_bShowVertexCoordinates = True Then iStripString = plfmod_Labels(UBound(plfmod_Labels)).Koordinate
                        If plfmod_bShowVertexLabels = True And plfmod_bShowVertexCoordinates = True Then iStripString = plfmod_Labels(UBound(plfmod_Labels)).Nummer_Koordinate
                        iStripString = " " & iStripString

                        ' Growing the array after filling the slot leaves a spare trailing slot
                        ' for the next node; in any other display mode the array is not grown and
                        ' the same slot is overwritten.
                        ReDim Preserve plfmod_Labels(UBound(plfmod_Labels) + 1)

                        Me.VP.Labels.Add(New TextOnly(plfmod_Knoten(i).x, plfmod_Knoten(i).y, plfmod_Knoten(i).z, iStripString, New Font("Tahoma", 8.25), Color.Black, ContentAlignment.MiddleLeft))
                        ' Labels can be picked only while coordinates are displayed.
                        If plfmod_bShowVertexCoordinates Then
                            Me.VP.Labels.Item(Me.VP.Labels.Count - 1).Selectable = True
                        Else
                            Me.VP.Labels.Item(Me.VP.Labels.Count - 1).Selectable = False
                        End If
                    End If
                    If plfall_iDisplayMode = eDisplaymode.plftda Then
                        ' plftda mode always shows only the node number, whatever the label flags
                        ' say.
                        iStripString = plfmod_Labels(UBound(plfmod_Labels)).Nummer
                        ReDim Preserve plfmod_Labels(UBound(plfmod_Labels) + 1)
                        Me.VP.Labels.Add(New TextOnly(plfmod_Knoten(i).x, plfmod_Knoten(i).y, plfmod_Knoten(i).z, iStripString, New Font("Tahoma", 8.25), Color.Black, ContentAlignment.MiddleLeft))
                        If plfmod_bShowVertexCoordinates Then
                            Me.VP.Labels.Item(Me.VP.Labels.Count - 1).Selectable = True
                        Else
                            Me.VP.Labels.Item(Me.VP.Labels.Count - 1).Selectable = False
                        End If
                    End If
                End If
            Next

        Next

        ReDim Preserve plfmod_Labels(UBound(plfmod_Labels))

    End Sub

    ''' <summary>
    ''' Builds the first display of the results; entities are added in the order points, undeformed
    ''' lines, lines, VBO mesh and, in plftda mode, VBO lines, and each component records where its
    ''' groups sit in that order.
    ''' </summary>
    Public Sub plfmod_ShowResults_FirstTime()

        Dim ipc As devDept.Eyeshot.Entities.Point
        Dim iCountBauteile As Integer
        Dim iCountKnoten As Integer
        Dim ic As System.Drawing.Color
        Dim iCountLinieUndeformiert As Integer
        Dim iCountLinie As Integer


        Me.plfmod_Entities.Clear()
        Me.VP.Entities.Clear()


        '# Aktuelle Frequenz
        plfmod_iFrequenz = plfmod_Results(0).iResonanzstelle

        '# Vektor zur Zeichnung generieren
        '# Punkte
        For iCountBauteile = 0 To UBound(plfmod_Bauteile)
            ' Each Start/Ende pair records the index range of a component's points in
            ' plfmod_Entities, with Ende inclusive; both line groups below use the same pattern.
            plfmod_Bauteile(iCountBauteile).Entities_Punkte_Start = Me.plfmod_Entities.Count
            For iCountKnoten = 0 To UBound(plfmod_Knoten)
                If plfmod_Bauteile(iCountBauteile).Kurzname = plfmod_Knoten(iCountKnoten).Bauteil Then
                    plfmod_Bauteile(iCountBauteile).Entities_Punkte_Ende = Me.plfmod_Entities.Count
                    ipc = New devDept.Eyeshot.Entities.Point(plfmod_Knoten(iCountKnoten).x, plfmod_Knoten(iCountKnoten).y, plfmod_Knoten(iCountKnoten).z, 6)
                    ipc.Selectable = True
                    ipc.Color = Color.Black
                    ipc.ColorMethod = colorMethodType.byEntity
                    Me.plfmod_Entities.Add(ipc)
                    ' plfmod_Entity_Vertex_Mapping gets one node number per point but two per
                    ' line, so its positions stop matching entity indices once lines are added.
                    Me.plfmod_Entity_Vertex_Mapping.Add(plfmod_Knoten(iCountKnoten).Nummer)
                End If
            Next
        Next

        ' Labels are built after the points, but their index ranges count viewport labels, not
        ' entities.
        plfmod_SetLabels()

        For iCountBauteile = 0 To UBound(plfmod_Bauteile)
            plfmod_Bauteile(iCountBauteile).Entities_Linien_Undeformiert_Start = Me.plfmod_Entities.Count
            For iCountLinieUndeformiert = 0 To UBound(plfmod_Linien)
                If plfmod_Bauteile(iCountBauteile).Kurzname = plfmod_Linien(iCountLinieUndeformiert).Bauteil Then
                    plfmod_Bauteile(iCountBauteile).Entities_Linien_Undeformiert_Ende = Me.plfmod_Entities.Count
                    ' Line ends are stored as node numbers and are turned into plfmod_Knoten
                    ' indices through plfmod_Knoten_Mapping before coordinates are read.
                    Dim ilu As Line = New Line(plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinieUndeformiert).Startknoten)).x, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinieUndeformiert).Startknoten)).y, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinieUndeformiert).Startknoten)).z, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinieUndeformiert).Endknoten)).x, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinieUndeformiert).Endknoten)).y, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinieUndeformiert).Endknoten)).z)
                    ilu.LineWeight = 1
                    ilu.LineWeightMethod = colorMethodType.byEntity
                    ilu.Selectable = False
                    ilu.Color = Color.Black
                    ilu.ColorMethod = colorMethodType.byEntity
                    Me.plfmod_Entities.Add(ilu)
                    Me.plfmod_Entity_Vertex_Mapping.Add(plfmod_Linien(iCountLinieUndeformiert).Startknoten)
                    Me.plfmod_Entity_Vertex_Mapping.Add(plfmod_Linien(iCountLinieUndeformiert).Endknoten)
                End If
            Next
        Next

        For iCountBauteile = 0 To UBound(plfmod_Bauteile)
            plfmod_Bauteile(iCountBauteile).Entities_Linien_Start = Me.plfmod_Entities.Count
            '# Linien
            For iCountLinie = 0 To UBound(plfmod_Linien)
                If plfmod_Bauteile(iCountBauteile).Kurzname = plfmod_Linien(iCountLinie).Bauteil Then
                    plfmod_Bauteile(iCountBauteile).Entities_Linien_Ende = Me.plfmod_Entities.Count
                    ' This second set starts with the same geometry as the undeformed lines; it is
                    ' weight 2 black for components with triangles, otherwise weight 4 in the
                    ' component's RGB colour in plfmod mode or black in plftda mode.
                    Dim il As Line = New Line(plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinie).Startknoten)).x, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinie).Startknoten)).y, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinie).Startknoten)).z, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinie).Endknoten)).x, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinie).Endknoten)).y, plfmod_Knoten(plfmod_Knoten_Mapping(plfmod_Linien(iCountLinie).Endknoten)).z)
                    il.Selectable = False
                    If plfmod_Bauteile(iCountBauteile).bHasTriangles Then
                        il.LineWeight = 2
                        il.LineWeightMethod = colorMethodType.byEntity
                        il.Selectable = False
                        il.Color = Color.Black
                        il.ColorMethod = colorMethodType.byEntity
                        Me.plfmod_Entities.Add(il)
                    Else
                        If plfall_iDisplayMode = eDisplaymode.plfmod Then ic = Color.FromArgb(255, plfmod_Bauteile(iCountBauteile).colR, plfmod_Bauteile(iCountBauteile).ColG, plfmod_Bauteile(iCountBauteile).colB)
                        If plfall_iDisplayMode = eDisplaymode.plftda Then ic = Color.Black
                        il.LineWeight = 4
                        il.LineWeightMethod = colorMethodType.byEntity
                        il.Selectable = False
                        il.Color = ic
                        il.ColorMethod = colorMethodType.byEntity
                        Me.plfmod_Entities.Add(il)
                    End If
                    Me.plfmod_Entity_Vertex_Mapping.Add(plfmod_Linien(iCountLinie).Startknoten)
                    Me.plfmod_Entity_Vertex_Mapping.Add(plfmod_Linien(iCountLinie).Endknoten)
                End If
            Next
        Next

        ' One slot per node, matching the bounds of plfmod_Knoten.
        ReDim plfmod_Knoten_Point3D(UBound(plfmod_Knoten))

        VP.AccurateTransparency = True


        Me.VP.Rendered.ShowEdges = False

        Me.VP.Entities.MaxCandidates = 2

        plfall_bFileIsRead = True

        If Not bkundenversion Then
            TSMSide_Save.Visible = True
            TSMSide_SaveAs.Visible = True
            TSMSide_Settings.Visible = True
            TSM_ImportMOD.Visible = True
        End If

        ' Result 0 is selected as the starting result, and the current frequency is taken from it.
        plfmod_iresult = 0

        plfmod_iFrequenz = plfmod_Results(plfmod_iresult).iResonanzstelle

        plfmod_FillDatagrids()

        ' Line colours are set only when faces are hidden in the active display mode.
        If (plfall_iDisplayMode = eDisplaymode.plfmod And Not plfmod_bShowFaces) Or (plfall_iDisplayMode = eDisplaymode.plftda And Not plftda_bShowFaces) Then
            plfmod_Setze_Linienfarben()
        End If

        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            If plfmod_bShowVertexLabels = True Or plfmod_bShowVertexCoordinates = True Then
                Me.VP.ShowLabels = True
            Else
                Me.VP.ShowLabels = False
            End If
        End If


        If plfall_iDisplayMode = eDisplaymode.plftda Then
            Me.VP.ShowLabels = False
        End If

        ' With no transparency, accurate transparency is switched off and shadows follow
        ' plfall_bShadows; with _2 it is on, shadows are off and plfmod_VBOData is zeroed; any
        ' other value leaves AccurateTransparency True from above and the shadow mode unchanged.
        If (Me.plfmod_iTransparentFaces = eTransparentFaces._0_No_Transparency And Me.plfall_iDisplayMode = eDisplaymode.plfmod) Or (Me.plftda_iTransparentFaces = eTransparentFaces._0_No_Transparency And Me.plfall_iDisplayMode = eDisplaymode.plftda) Then
            Me.VP.AccurateTransparency = False

            If plfall_bShadows Then
                CType(Me.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.Realistic
            Else
                CType(Me.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
            End If

        End If
        If (Me.plfmod_iTransparentFaces = eTransparentFaces._2_Transparency And Me.plfall_iDisplayMode = eDisplaymode.plfmod) Or (Me.plftda_iTransparentFaces = eTransparentFaces._2_Transparency And Me.plfall_iDisplayMode = eDisplaymode.plftda) Then
            Me.VP.AccurateTransparency = True
            CType(Me.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
            Array.Clear(Me.plfmod_VBOData, 0, Me.plfmod_VBOData.Length)
        End If

        ' The VBO mesh is added after all points and lines, so its index equals the number of
        ' those entities.
        Me.plfmod_vboMesh.UpdateBoundingBox(Nothing)
        Me.plfmod_vboMesh.RegenMode = regenType.None
        Me.plfmod_vboMesh.LightWeight = True
        Me.plfmod_vboMesh.Selectable = False
        Me.plfmod_vboMesh.Color = Color.White
        Me.plfmod_vboMesh.ColorMethod = colorMethodType.byEntity

        Me.plfmod_Entities.Add(Me.plfmod_vboMesh)

        If plfall_iDisplayMode = eDisplaymode.plftda Then
            ' Sizes scale with the number of measuring points, 6 values per slot for lines and 4
            ' per slot for colours; e.g. 10 points give 15360 and 10240 elements.
            ReDim Me.plftda_Lines(plftda_Result.iAnzahl_Messpunkte * 256 * 6 - 1)
            ReDim plftda_LineColors(plftda_Result.iAnzahl_Messpunkte * 256 * 4 - 1)
            Me.plftda_vboLines.UpdateBoundingBox(Nothing)
            Me.plftda_vboLines.Selectable = False
            Me.plftda_vboLines.ColorMethod = colorMethodType.byEntity
            Me.plfmod_Entities.Add(Me.plftda_vboLines)
        End If

        ' Holds the entity count after the VBO entities were added, i.e. one past the last of
        ' them.
        plfmod_iVBOEntity = Me.plfmod_Entities.Count

        ' The initial frame is set only in plfmod mode, and before plfmod_ShowResults_perFrame
        ' runs.
        If plfall_iDisplayMode = eDisplaymode.plfmod Then plfall_iFrameNumber = plfmod_GetInitialFrame()
        ' Entities reach the viewport only here, after the whole list is built, so per-frame
        ' drawing starts on the complete set.
        Me.VP.Entities.AddRange(Me.plfmod_Entities)

        plfmod_ShowResults_perFrame()

        Set_Standard_View(False)

    End Sub

    ''' <summary>
    ''' Wraps an angle into [0, 2π) by adding or subtracting 2π until it fits, so exactly 2π becomes
    ''' 0; e.g. -1 gives 5.283, 7 gives 0.717 and 13 gives 0.434 after two subtractions. NaN fails
    ''' both tests and is returned unchanged, and the number of steps grows with the magnitude.
    ''' </summary>
    Public Function Phase_im_Intervall_2PI(ByVal p As Double) As Double

        'Berechnet die Phase im Intervall [0;2*Pi]

        While p < 0.0
            p = p + 2.0 * Pi
        End While

        While p >= 2.0 * Pi
            p = p - 2.0 * Pi
        End While

        Return p

    End Function

End Class
