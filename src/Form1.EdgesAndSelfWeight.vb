' Turns raw edge lists, temperature frames and self-weight load-case frames into state for the 3D
' viewport (VP). pla_Customize_Edges rewrites the shared flat array pla_arrEdges and rebuilds each
' non-beam group's EdgeStart/EdgeEnde range to match. The self-weight routines share the fields
' plfsim_iSelfWeightFrameNumber, plfsim_iSelfWeightInterpolationNumber and
' plfsim_iSelfWeightFrameDirection. They blend two neighbouring entries of
' plfsim_SelfWeightLoadCase and hand the blend factor to plfsim_CreateVBOResults_SelfWeight. The
' automatic animation step and the manual Next/Prev steps move the same cursor, so either can take
' over where the other stopped.
Partial Public Class Form1
    Inherits Form
    'SelfWeight-Verformung

    '''''''''''''''''''''''''''''''''''''''''
    'plf_Allgemeine Funktionen
    ''' <summary>
    ''' Abstand Punkt zu Gerade
    ''' </summary>
    ''' <param name="p1x">Gerade Anfangspunkt x</param>
    ''' <param name="p1y">Gerade Anfangspunkt y</param>
    ''' <param name="p1z">Gerade Anfangspunkt z</param>
    ''' <param name="p2x">Gerade Endpunkt x</param>
    ''' <param name="p2y">Gerade Endpunkt y</param>
    ''' <param name="p2z">Gerade Endpunkt z</param>
    ''' <param name="ax">Punkt</param>
    ''' <param name="ay">Punkt</param>
    ''' <param name="az">Punkt</param>
    Public Function Abstand_Punkt_Gerade(ByVal p1x As Double,
                                               ByVal p1y As Double,
                                               ByVal p1z As Double,
                                               ByVal p2x As Double,
                                               ByVal p2y As Double,
                                               ByVal p2z As Double,
                                               ByVal ax As Double,
                                               ByVal ay As Double,
                                               ByVal az As Double) As Double
        ' Returns the distance from point a to the infinite line through p1 and p2, not to the
        ' segment, so points beyond either end still get their perpendicular distance.
        Abstand_Punkt_Gerade = 0.0#
        Dim ex, ey, ez As Double        'Temporäre Berechnungsvariablen
        Dim exx, exy, exz As Double        'Temporäre Berechnungsvariablen
        Dim d As Double

        ' e points from the tested point to the line start, and the second vector is the line
        ' direction; only these two differences enter the cross product.
        ex = p1x - ax
        ey = p1y - ay
        ez = p1z - az
        exx = p2x - p1x
        exy = p2y - p1y
        exz = p2z - p1z
        d = Math.Sqrt(exx * exx + exy * exy + exz * exz)
        ' When p1 and p2 coincide there is no direction to divide by, so a huge value is returned
        ' instead of a division by zero; any comparison against a tolerance then treats the point
        ' as far away.
        If d = 0.0# Then
            Return (1.0E+20)
        Else
            Dim x1, y1, z1 As Double
            ' |e × dir| is the area of the parallelogram spanned by the two vectors, and dividing
            ' by |dir| leaves its height, which is the distance. Example: p1=(0,0,0), p2=(2,0,0),
            ' a=(1,3,0) gives e=(-1,-3,0) and the cross product (0,0,6), so 6/2 = 3.
            x1 = ey * exz - ez * exy
            y1 = ez * exx - ex * exz
            z1 = ex * exy - ey * exx
            Abstand_Punkt_Gerade = Math.Sqrt(x1 * x1 + y1 * y1 + z1 * z1) / d
        End If
    End Function
    ''' <summary>
    ''' Abstand Punkt zu Punkt
    ''' </summary>
    Public Function Abstand_Punkt_Punkt(ByVal p0x As Double,
                                               ByVal p0y As Double,
                                               ByVal p0z As Double,
                                               ByVal p1x As Double,
                                               ByVal p1y As Double,
                                               ByVal p1z As Double) As Double
        Dim ex, ey, ez As Double        'Temporäre Berechnungsvariablen
        Dim d As Double
        ' Plain Euclidean distance between the two points; identical points give 0 and need no
        ' special case.
        ex = p1x - p0x
        ey = p1y - p0y
        ez = p1z - p0z
        d = Math.Sqrt(ex * ex + ey * ey + ez * ez)
        Return (d)
    End Function
    '''''''''''''''''''''''''''''''''''''''''
    'plf_Geometrie

    Public Sub pla_Customize_Edges()
        ' The array is read as consecutive index pairs (start, end). A single trailing 0 left over
        ' from multiplying the polygons is dropped once here, so that the last real pair is not
        ' mismatched; a second trailing 0 would stay.
        If pla_arrEdges(UBound(pla_arrEdges)) = 0 Then ReDim Preserve pla_arrEdges(UBound(pla_arrEdges) - 1) 'Sicherung, damit die letzte zahl nicht 0 ist. Das kann passieren bei der Multiplikation der Epolygons. Es kommt vor, dass die Kante am Schluss eine 0 ist.

        ' Holds one entry per array slot, not per pair, so both slots of a pair carry the same
        ' group index. A value of -1 marks edges that belong to no non-beam group, such as beam
        ' edges.
        Dim pla_arrEdges_ID_Group(UBound(pla_arrEdges)) As Int32 'erstellt ein Array, welches die Gruppenzugehörigkeit je Kante enthält. Das ist wichtig weil danach sortiert wird.
        For i = 0 To UBound(pla_arrEdges_ID_Group)
            pla_arrEdges_ID_Group(i) = -1
        Next

        ' Only the ranges of non-beam groups are marked. Each group claims the pairs from
        ' EdgeStart to EdgeEnde inclusive, where EdgeEnde is the first slot of its last pair,
        ' which is why e+1 is written as well.
        For i = 0 To UBound(pla_arrGroups)
            If pla_arrGroups(i).isBeams = False Then
                For e = pla_arrGroups(i).EdgeStart To pla_arrGroups(i).EdgeEnde Step 2 'Länge nicht prüfen, weil sowieso immer alle vom selben Typ (Beam oder alle SWKs)
                    pla_arrEdges_ID_Group(e) = i
                    pla_arrEdges_ID_Group(e + 1) = i
                Next e
            End If
        Next

        'Kantenrichtung in selber Richtung sortieren, d.h. kleinere zahl immer zuerst x0,y0, danach x1,y1. Anschließend kopie sortieren.
        Dim ep0() As Int32
        ' Each pair is reordered so that the smaller point index comes first, e.g. (7,3) becomes
        ' (3,7). Without this an edge stored in both directions would not be found as a duplicate
        ' below.
        For i = 0 To UBound(pla_arrEdges) - 1 Step 2
            Dim e0, e1 As Int32
            e0 = pla_arrEdges(i)
            e1 = pla_arrEdges(i + 1)
            If e0 > e1 Then
                pla_arrEdges(i) = e1
                pla_arrEdges(i + 1) = e0
            End If
        Next
        'Punktepaar sortieren und leere paare löschen
        ReDim ep0(UBound(pla_arrEdges))
        Array.Copy(pla_arrEdges, ep0, pla_arrEdges.Length)
        Dim ep1() As Int32
        ReDim ep1(UBound(pla_arrEdges))
        Array.Copy(pla_arrEdges_ID_Group, ep1, pla_arrEdges_ID_Group.Length)

        'doppelte Kantenzeilen löschen. Neu: gleiche Kanten aus verschiedenen Gruppen sollen nicht gelöscht werden
        For a = 0 To UBound(ep0) - 1 Step 2
            For ai = 0 To UBound(ep0) - 1 Step 2
                If Not (a = ai) Then
                    If ep0(a) = ep0(ai) And ep1(a) = ep1(ai) Then
                        If ep0(a + 1) = ep0(ai + 1) And ep1(a + 1) = ep1(ai + 1) Then
                            ep0(ai) = -1
                            ep0(ai + 1) = -1
                            ep1(ai) = -1
                            ep1(ai + 1) = -1
                        End If
                    End If
                End If
            Next
        Next

        ' Compacts the survivors to the front of both arrays in their original order; new_i ends
        ' as the number of slots kept, always even because pairs are copied together.
        Dim new_i As Int32 = 0
        For a = 0 To UBound(ep0) - 1 Step 2
            If ep0(a) > -1 And ep0(a + 1) > -1 Then
                pla_arrEdges(new_i) = ep0(a)
                pla_arrEdges(new_i + 1) = ep0(a + 1)
                pla_arrEdges_ID_Group(new_i) = ep1(a)
                pla_arrEdges_ID_Group(new_i + 1) = ep1(a + 1)
                new_i += 2
            End If
        Next
        ' Trims both arrays to the kept length; from here on pla_arrEdges and
        ' pla_arrEdges_ID_Group have equal length again.
        ReDim Preserve pla_arrEdges(new_i - 1)
        ReDim Preserve pla_arrEdges_ID_Group(new_i - 1)

        ' The copies are reallocated at the new length and refilled by the grouping pass below.
        ReDim ep0(UBound(pla_arrEdges))
        ReDim ep1(UBound(pla_arrEdges)) 'alte fehlerhafte kopie vorerst löschen

        new_i = 0
        ' Stable bucket sort by group: ungrouped (-1) entries come first, then group 0, 1 and so
        ' on, each keeping its previous order. Both slots of a pair share a group value and sit
        ' next to each other, so pairs stay intact. Example: groups [1,1,-1,-1,0,0] become
        ' [-1,-1,0,0,1,1].
        For i = -1 To UBound(pla_arrGroups)  'Neu sortieren nach pla_arrEdges_ID_Group und beim Sortieren die GruppenID merken.
            For ed = 0 To UBound(pla_arrEdges)
                If pla_arrEdges_ID_Group(ed) = i Then
                    ep0(new_i) = pla_arrEdges(ed)
                    ep1(new_i) = i
                    new_i = new_i + 1
                End If
            Next
        Next
        'Berechnung nach Kopie neu zuordnen.
        Array.Copy(ep0, pla_arrEdges, pla_arrEdges.Length)
        Array.Copy(ep1, pla_arrEdges_ID_Group, pla_arrEdges_ID_Group.Length)

        'Schleife über alle Gruppen um EdgeStart und EdgeEnde zu definieren.
        Dim neu As Boolean, EdgeStart, EdgeEnde As Integer
        ' Recomputes each non-beam group's range from the sorted array by scanning first slots
        ' only: EdgeStart is the first pair with that group and EdgeEnde the last one. Example:
        ' groups [-1,-1,0,0,0,0,1,1] give group 0 the range 2..4 and group 1 the range 6..6.
        For i = 0 To UBound(pla_arrGroups)
            If pla_arrGroups(i).isBeams = False Then
                EdgeStart = 0
                EdgeEnde = 0
                neu = False
                For e = 0 To UBound(pla_arrEdges_ID_Group) - 1 Step 2
                    If pla_arrEdges_ID_Group(e) = i And neu = False Then
                        EdgeStart = e
                        neu = True
                    End If
                    If pla_arrEdges_ID_Group(e) = i And neu = True Then
                        EdgeEnde = e
                    End If
                Next
                ' A non-beam group with no edges left ends with EdgeStart = EdgeEnde = 0. Beam
                ' groups keep their earlier values, because they are skipped here.
                pla_arrGroups(i).EdgeStart = EdgeStart
                pla_arrGroups(i).EdgeEnde = EdgeEnde
            End If
        Next
    End Sub
    '''''''''''''''''''''''''''''''''''''''''
    'plf_Temperaturen
    Public Sub plftemp_ShowTemperaturesPerFrame()
        ' Moves the time bar on the temperature form to the current time offset before the
        ' viewport geometry is recoloured for that time.
        Form_Temperatures.plftemp_Zeit_Balken_gesetzt = plftemp_dAddSeconds
        Form_Temperatures.plftemp_SetzeZeitbalken_nachZeit(Form_Temperatures.plftemp_Zeit_Balken_gesetzt)

        ' Pushes the cross-section temperatures for the chosen time into the viewport geometry.
        plftemp_SetCrossTemperaturesInVPGeo()

        ' Redraws the sensors with the flag set to True, so leftover texture layers from the
        ' previous frame are removed.
        plftemp_AddSensorsToVPGeo(True) 'Sensoren neu zeichnen, um noch vorhandene Texture Layer zu löschen

        ' Requests a repaint so the changed geometry becomes visible.
        VP.Invalidate()
    End Sub
    '''''''''''''''''''''''''''''''''''''''''
    'plf_Verformung

    Public Sub plfsim_ShowSelfWeightFrame(ByVal bNextFrame As Boolean, ByVal bSaveAnimation As Boolean)

        ' Number of stored load-case frames; the cursor fields index frames by their iframe value,
        ' which runs from 0 to N_frames-1.
        Dim N_frames As Integer = plfsim_SelfWeightLoadCase.Count
        ' Maps the desired frame count to the number of in-between steps per gap: up to 8 gives 1,
        ' 9..16 gives 2, and so on in steps of 8 up to 48 gives 6, 49..64 gives 8, and above 64
        ' the value is taken from plfsrf_Punktgroesse.
        Dim number_interpolation_cycles As Integer = 0
        'festlegen dieser Zahl, muss durch Erfahrungen gelernt werden (bei langsam : 1 ist sehr langsam, 2 ist langsam, 9 und mehr ist schnell)
        If plfall_iDesiredFrames <= 8 Then number_interpolation_cycles = 1
        If plfall_iDesiredFrames > 8 AndAlso plfall_iDesiredFrames <= 16 Then number_interpolation_cycles = 2
        If plfall_iDesiredFrames > 16 AndAlso plfall_iDesiredFrames <= 24 Then number_interpolation_cycles = 3
        If plfall_iDesiredFrames > 24 AndAlso plfall_iDesiredFrames <= 32 Then number_interpolation_cycles = 4
        If plfall_iDesiredFrames > 32 AndAlso plfall_iDesiredFrames <= 40 Then number_interpolation_cycles = 5
        If plfall_iDesiredFrames > 40 AndAlso plfall_iDesiredFrames <= 48 Then number_interpolation_cycles = 6
        If plfall_iDesiredFrames > 48 AndAlso plfall_iDesiredFrames <= 64 Then number_interpolation_cycles = 8
        If plfall_iDesiredFrames > 64 Then number_interpolation_cycles = plfsrf_Punktgroesse

        ' Throttles live playback so that one full pass lasts about plfall_CycleTime ms. Example:
        ' 5 frames, 2 cycles and CycleTime 2600 give 5 + 2·4 = 13 steps, so a new step is drawn
        ' only after 200 ms. Saving an animation skips the throttle so that every call yields a
        ' frame.
        If Not bSaveAnimation Then
            If CInt(System.DateTime.Now.Subtract(plfall_time1).TotalMilliseconds) < plfall_CycleTime / (N_frames + number_interpolation_cycles * (N_frames - 1)) Then
                Return
            End If
            plfall_time1 = System.DateTime.Now
        End If

        ' A call with bNextFrame False redraws the current blend without advancing, e.g. after
        ' display settings change.
        If bNextFrame = True Then
            plfsim_iSelfWeightInterpolationNumber = plfsim_iSelfWeightInterpolationNumber + 1
        End If

        ' Once the in-between steps of a gap are used up, the cursor moves one frame in the
        ' current direction and bounces at both ends. Example with 3 frames: 0→1→2, direction
        ' flips to -1, then 1→0, and it flips back to +1.
        If plfsim_iSelfWeightInterpolationNumber >= number_interpolation_cycles Then
            plfsim_iSelfWeightFrameNumber = plfsim_iSelfWeightFrameNumber + plfsim_iSelfWeightFrameDirection
            plfsim_iSelfWeightInterpolationNumber = 0
            If plfsim_iSelfWeightFrameNumber = plfsim_SelfWeightLoadCase.Count - 1 Then
                plfsim_iSelfWeightFrameDirection = -1
            End If
            If plfsim_iSelfWeightFrameNumber = 0 Then
                plfsim_iSelfWeightFrameDirection = 1
            End If
        End If


        'Die frames immer korrekt aufspielen
        For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
            ' Looks up list positions by iframe value, not by list index, so the list order does
            ' not matter. If no entry matches, the previous plfsim_iresult or plfsim_iresult2
            ' value stays in place; with duplicates the last match wins.
            If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber Then
                plfsim_iresult = i
            End If
            If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber + plfsim_iSelfWeightFrameDirection Then
                plfsim_iresult2 = i
            End If
        Next


        'Die Werte werden vom nächsten LC in den vorherigen LC eingeblendet
        If number_interpolation_cycles > 0 Then
            ' Linear blend from the current frame (iresult) toward the next one in the playing
            ' direction (iresult2) with t = interpolation number / cycles. Example: cycles 4, step
            ' 1, DX 0.0 → 2.0 gives t = 0.25 and DX = 0.5. The result is narrowed to Single.
            plfsim_SelfWeight_dX = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DX - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DX) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DX)
            plfsim_SelfWeight_dY = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DY - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DY) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DY)
            plfsim_SelfWeight_dZ = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DZ - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DZ) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DZ)

            plfsim_SelfWeight_X0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).X0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X0)
            plfsim_SelfWeight_Y0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Y0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y0)
            plfsim_SelfWeight_Z0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Z0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z0)

            plfsim_SelfWeight_X1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).X1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X1)
            plfsim_SelfWeight_Y1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Y1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y1)
            plfsim_SelfWeight_Z1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Z1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z1)

            plfsim_SelfWeight_DA = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DA - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DA) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DA)

            ' The same factor t goes to the vertex-buffer builder, so the mesh deformation matches
            ' the blended scalar values above.
            plfsim_CreateVBOResults_SelfWeight(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles)

            plfsim_Set_Undeformed_Structure_SelfWeight()
        Else
            'Den Load Case aufspielen, der beschrieben ist.
            plfsim_SelfWeight_dX = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DX
            ' Runs only when the cycle count is 0; the current frame is shown unblended and the
            ' buffer builder gets t = 0.
            plfsim_SelfWeight_dY = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DY
            plfsim_SelfWeight_dZ = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DZ
            plfsim_SelfWeight_X0 = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X0
            plfsim_SelfWeight_Y0 = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y0
            plfsim_SelfWeight_Z0 = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z0
            plfsim_SelfWeight_X1 = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X1
            plfsim_SelfWeight_Y1 = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y1
            plfsim_SelfWeight_Z1 = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z1
            plfsim_SelfWeight_DA = plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DA
            plfsim_CreateVBOResults_SelfWeight(0)
            plfsim_Set_Undeformed_Structure_SelfWeight()
        End If
        ' Clearing this flag forces texture coordinates to be rebuilt for the new deformation
        ' before the colours are applied.
        plfsim_bTextureCoordsAreSet = False

        ' Unlike the manual step methods below, this method requests no repaint itself.
        plfsim_SetDeformColors_SelfWeight()

    End Sub
    '''
    Public Sub plfsim_SelfWeightNextRes()

        ' Stepping forward on the last frame does not draw anything. It turns the direction
        ' backwards, resets the interpolation and points iresult2 at the frame before, so the next
        ' animation step moves toward frame 0.
        If plfsim_iSelfWeightFrameNumber = plfsim_SelfWeightLoadCase.Count - 1 Then
            'die nächste Sequenz abspielen. Interpolationsnummer und Richtung ändert sich. Richtung geht jetzt rückwärts.
            plfsim_iSelfWeightFrameDirection = -1
            plfsim_iSelfWeightInterpolationNumber = 0

            'Die frames immer korrekt aufspielen
            For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
                If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber Then
                    plfsim_iresult = i
                End If
            Next
            ' iresult2 starts equal to iresult, so a missing neighbour frame blends a frame with
            ' itself (t has no effect) instead of reading a stale index.
            plfsim_iresult2 = plfsim_iresult

            For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
                If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber + plfsim_iSelfWeightFrameDirection Then
                    plfsim_iresult2 = i
                End If
            Next

            Return
        End If

        ' Starts at 1 instead of 0, so the divisions below never divide by zero through the
        ' buckets; only a zero plfsrf_Punktgroesse could still give 0.
        Dim number_interpolation_cycles As Integer = 1
        'festlegen dieser Zahl, muss durch Erfahrungen gelernt werden (bei langsam : 1 ist sehr langsam, 2 ist langsam, 9 und mehr ist schnell)
        If plfall_iDesiredFrames <= 8 Then number_interpolation_cycles = 1
        If plfall_iDesiredFrames > 8 AndAlso plfall_iDesiredFrames <= 16 Then number_interpolation_cycles = 2
        If plfall_iDesiredFrames > 16 AndAlso plfall_iDesiredFrames <= 24 Then number_interpolation_cycles = 3
        If plfall_iDesiredFrames > 24 AndAlso plfall_iDesiredFrames <= 32 Then number_interpolation_cycles = 4
        If plfall_iDesiredFrames > 32 AndAlso plfall_iDesiredFrames <= 40 Then number_interpolation_cycles = 5
        If plfall_iDesiredFrames > 40 AndAlso plfall_iDesiredFrames <= 48 Then number_interpolation_cycles = 6
        If plfall_iDesiredFrames > 48 AndAlso plfall_iDesiredFrames <= 64 Then number_interpolation_cycles = 8
        If plfall_iDesiredFrames > 64 Then number_interpolation_cycles = plfsrf_Punktgroesse

        ' When reversing from backward play, the cursor is mirrored so that the shown shape does
        ' not jump. Step k of c between frame f and f-1 lies at the same place as step c-k between
        ' f-1 and f. Example: c = 4, f = 3, k = 1 is position 2.75, which becomes f = 2, k = 3.
        If plfsim_iSelfWeightFrameDirection = -1 Then
            'die vorherige Sequenz abspielen. Interpolationsnummer und Richtung ändert sich. Richtung geht jetzt vorwärts.
            If plfsim_iSelfWeightInterpolationNumber > 0 Then
                plfsim_iSelfWeightInterpolationNumber = number_interpolation_cycles - plfsim_iSelfWeightInterpolationNumber
                plfsim_iSelfWeightFrameNumber = plfsim_iSelfWeightFrameNumber - 1
            End If
            plfsim_iSelfWeightFrameDirection = 1
        End If
        ' Keeps the frame number within 0..Count-1 after the mirroring before it is advanced.
        If plfsim_iSelfWeightFrameNumber < 0 Then
            plfsim_iSelfWeightFrameNumber = 0
        End If
        If plfsim_iSelfWeightFrameNumber > plfsim_SelfWeightLoadCase.Count - 1 Then
            plfsim_iSelfWeightFrameNumber = plfsim_SelfWeightLoadCase.Count - 1
        End If
        ' Advances one in-between step; the check after it rolls over into the next frame when the
        ' gap is used up.
        plfsim_iSelfWeightInterpolationNumber = plfsim_iSelfWeightInterpolationNumber + 1

        If plfsim_iSelfWeightInterpolationNumber < 0 Then
            plfsim_iSelfWeightInterpolationNumber = 0
        End If

        ' Rollover: the step count returns to 0 and the frame moves up by one; the clamp that
        ' follows stops it at the last frame.
        If plfsim_iSelfWeightInterpolationNumber >= number_interpolation_cycles Then
            plfsim_iSelfWeightFrameNumber = plfsim_iSelfWeightFrameNumber + 1
            plfsim_iSelfWeightInterpolationNumber = 0
        End If
        If plfsim_iSelfWeightFrameNumber < 0 Then
            plfsim_iSelfWeightFrameNumber = 0
        End If
        If plfsim_iSelfWeightFrameNumber > plfsim_SelfWeightLoadCase.Count - 1 Then
            plfsim_iSelfWeightFrameNumber = plfsim_SelfWeightLoadCase.Count - 1
        End If

        'Die frames immer korrekt aufspielen
        For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
            ' Forward stepping blends toward frame+1 directly, because the direction was set to +1
            ' above.
            If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber Then
                plfsim_iresult = i
            End If
        Next
        ' On the last frame no frame+1 exists, so iresult2 stays equal to iresult and the shown
        ' shape is that frame unblended.
        plfsim_iresult2 = plfsim_iresult
        For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
            If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber + 1 Then
                plfsim_iresult2 = i
            End If
        Next


        ' Same linear blend as in the animation step, here from the current frame toward the
        ' following one.
        plfsim_SelfWeight_dX = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DX - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DX) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DX)
        plfsim_SelfWeight_dY = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DY - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DY) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DY)
        plfsim_SelfWeight_dZ = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DZ - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DZ) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DZ)

        plfsim_SelfWeight_X0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).X0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X0)
        plfsim_SelfWeight_Y0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Y0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y0)
        plfsim_SelfWeight_Z0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Z0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z0)

        plfsim_SelfWeight_X1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).X1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X1)
        plfsim_SelfWeight_Y1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Y1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y1)
        plfsim_SelfWeight_Z1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Z1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z1)

        plfsim_SelfWeight_DA = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DA - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DA) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DA)

        plfsim_CreateVBOResults_SelfWeight(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles)
        plfsim_Set_Undeformed_Structure_SelfWeight()
        plfsim_bTextureCoordsAreSet = False
        plfsim_SetDeformColors_SelfWeight()


        ' Manual steps request their own repaint so that a single key or button press updates the
        ' view at once.
        VP.Invalidate()
    End Sub
    ''' <summary>
    ''' Mirror image of plfsim_SelfWeightNextRes: it moves the shared cursor one in-between step
    ''' toward frame 0, and on frame 0 it only turns the direction forward.
    ''' </summary>
    Public Sub plfsim_SelfWeightPrevRes()
        ' On frame 0 the direction is set forward with iresult2 on frame 1 and nothing is redrawn,
        ' like the end case of the forward step.
        If plfsim_iSelfWeightFrameNumber = 0 Then
            plfsim_iSelfWeightFrameDirection = 1
            plfsim_iSelfWeightInterpolationNumber = 0

            'Die frames immer korrekt aufspielen
            For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
                If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber Then
                    plfsim_iresult = i
                End If
            Next
            plfsim_iresult2 = plfsim_iresult

            For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
                If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber + plfsim_iSelfWeightFrameDirection Then
                    plfsim_iresult2 = i
                End If
            Next
            Return
        End If
        ' The same bucket mapping as above, with 1 as the fallback so that the blend factor is
        ' defined.
        Dim number_interpolation_cycles As Integer = 1
        'festlegen dieser Zahl, muss durch Erfahrungen gelernt werden (bei langsam : 1 ist sehr langsam, 2 ist langsam, 9 und mehr ist schnell)
        If plfall_iDesiredFrames <= 8 Then number_interpolation_cycles = 1
        If plfall_iDesiredFrames > 8 AndAlso plfall_iDesiredFrames <= 16 Then number_interpolation_cycles = 2
        If plfall_iDesiredFrames > 16 AndAlso plfall_iDesiredFrames <= 24 Then number_interpolation_cycles = 3
        If plfall_iDesiredFrames > 24 AndAlso plfall_iDesiredFrames <= 32 Then number_interpolation_cycles = 4
        If plfall_iDesiredFrames > 32 AndAlso plfall_iDesiredFrames <= 40 Then number_interpolation_cycles = 5
        If plfall_iDesiredFrames > 40 AndAlso plfall_iDesiredFrames <= 48 Then number_interpolation_cycles = 6
        If plfall_iDesiredFrames > 48 AndAlso plfall_iDesiredFrames <= 64 Then number_interpolation_cycles = 8
        If plfall_iDesiredFrames > 64 Then number_interpolation_cycles = plfsrf_Punktgroesse

        ' Reversing from forward play mirrors the cursor onto the next frame. Example: c = 4, f =
        ' 2, k = 1 is position 2.25, which becomes f = 3, k = 3, i.e. 3 - 3/4.
        If plfsim_iSelfWeightFrameDirection = 1 Then
            'die vorherige Sequenz abspielen. Interpolationsnummer und Richtung ändert sich. Richtung geht jetzt rückwärts.
            If plfsim_iSelfWeightInterpolationNumber > 0 Then
                plfsim_iSelfWeightInterpolationNumber = number_interpolation_cycles - plfsim_iSelfWeightInterpolationNumber
                plfsim_iSelfWeightFrameNumber = plfsim_iSelfWeightFrameNumber + 1
            End If
            plfsim_iSelfWeightFrameDirection = -1
        End If
        If plfsim_iSelfWeightFrameNumber < 0 Then
            plfsim_iSelfWeightFrameNumber = 0
        End If
        If plfsim_iSelfWeightFrameNumber > plfsim_SelfWeightLoadCase.Count - 1 Then
            plfsim_iSelfWeightFrameNumber = plfsim_SelfWeightLoadCase.Count - 1
        End If
        ' Adds one step of movement toward the lower frame; the rollover below lowers the frame
        ' when the gap is used up.
        plfsim_iSelfWeightInterpolationNumber = plfsim_iSelfWeightInterpolationNumber + 1

        If plfsim_iSelfWeightInterpolationNumber < 0 Then
            plfsim_iSelfWeightInterpolationNumber = 0
        End If

        ' Rollover for backward play: the frame moves down by one and the step count returns to 0;
        ' the clamps keep the frame at 0 or above.
        If plfsim_iSelfWeightInterpolationNumber >= number_interpolation_cycles Then
            plfsim_iSelfWeightFrameNumber = plfsim_iSelfWeightFrameNumber - 1
            plfsim_iSelfWeightInterpolationNumber = 0
        End If
        If plfsim_iSelfWeightFrameNumber < 0 Then
            plfsim_iSelfWeightFrameNumber = 0
        End If
        If plfsim_iSelfWeightFrameNumber > plfsim_SelfWeightLoadCase.Count - 1 Then
            plfsim_iSelfWeightFrameNumber = plfsim_SelfWeightLoadCase.Count - 1
        End If

        'Die frames immer korrekt aufspielen
        For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
            If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber Then
                plfsim_iresult = i
            End If
        Next
        ' On frame 0 no frame-1 exists, so iresult2 falls back to iresult and the blend shows
        ' frame 0 as it is.
        plfsim_iresult2 = plfsim_iresult
        For i = 0 To plfsim_SelfWeightLoadCase.Count - 1
            If plfsim_SelfWeightLoadCase(i).iframe = plfsim_iSelfWeightFrameNumber - 1 Then
                plfsim_iresult2 = i
            End If
        Next


        ' Blends from the current frame toward the previous one, so a growing step count moves the
        ' shape toward lower frames.
        plfsim_SelfWeight_dX = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DX - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DX) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DX)
        plfsim_SelfWeight_dY = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DY - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DY) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DY)
        plfsim_SelfWeight_dZ = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DZ - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DZ) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DZ)

        plfsim_SelfWeight_X0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).X0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X0)
        plfsim_SelfWeight_Y0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Y0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y0)
        plfsim_SelfWeight_Z0 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Z0 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z0) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z0)

        plfsim_SelfWeight_X1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).X1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).X1)
        plfsim_SelfWeight_Y1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Y1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Y1)
        plfsim_SelfWeight_Z1 = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).Z1 - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z1) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).Z1)

        plfsim_SelfWeight_DA = CSng(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles * (plfsim_SelfWeightLoadCase.Item(plfsim_iresult2).DA - plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DA) + plfsim_SelfWeightLoadCase.Item(plfsim_iresult).DA)

        plfsim_CreateVBOResults_SelfWeight(plfsim_iSelfWeightInterpolationNumber / number_interpolation_cycles)
        plfsim_Set_Undeformed_Structure_SelfWeight()
        plfsim_bTextureCoordsAreSet = False
        plfsim_SetDeformColors_SelfWeight()


        ' Repaints at once, as the forward step does.
        VP.Invalidate()
    End Sub
End Class
