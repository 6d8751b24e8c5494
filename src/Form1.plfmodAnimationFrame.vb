' Computes one animation frame of the structure view and pushes it to the viewport, in either a
' frequency-response mode (plfmod) or a time-domain mode (plftda). In frequency-response mode each
' node gets a harmonic offset from amplitude and phase tables. In time-domain mode nodes get
' summed group shifts plus per-time-step values. Both modes write the offsets into plfmod_Knoten
' and the deformed positions into plfmod_Knoten_Point3D, which the later sections read to place
' labels, point entities, line entities and optional meshes, and to switch each part's entities on
' or off. Labels, points and lines look up node numbers in plfmod_Entity_Vertex_Mapping through
' one running counter, so the per-part entity ranges must follow that mapping's order. Option
' Strict Off lets the Double results of Round and of the divisions go into Integer and Single
' variables without casts.
Option Strict Off

Imports synoBex.FormVibration
Imports Eyeshot = devDept.Eyeshot
Imports VBEyeshot = devDept.Eyeshot.Triangulation
Imports Geom = devDept.Geometry
Imports Plasticity = devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports System.Drawing.Text
Imports System.Windows.Forms.Design
Imports devDept.Eyeshot.Translators
Imports System.Math
Imports devDept.Eyeshot.Labels
Imports devDept.Serialization
Imports System.Management
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of the sections matters: both deformation blocks must finish before the label,
    ''' point, line and mesh blocks, because those only copy positions out of plfmod_Knoten_Point3D.
    ''' In time-domain mode the method also moves the frame forward, fills the trail buffers
    ''' plftda_DisplacementPoints, plftda_Lines and plftda_LineColors, and updates the time display
    ''' on FormVibration.
    ''' </summary>
    Public Sub plfmod_ShowResults_perFrame()
        plfmod_CreateTexture1D()

        Dim a As Double
        Dim b As Double
        Dim c As Double
        Dim d As Double
        Dim e As Double
        Dim f As Double
        Dim g As Double

        Dim iKnoten, iKnoten_Nr, iKnoten_Mapping As Integer
        Dim kn As Integer
        Dim i As Integer
        Dim iBauteil As Integer

        Dim Phi_x, Phi_y, Phi_z As Double
        Dim Amplif As Single
        Dim Phasenwinkel As Single

        ' iStart is the loop variable for results, nodes and entity ranges throughout the method,
        ' not only for start indices.
        Dim iStart As Integer

        '------------------------------------------------------
        ' Berechnung der Verschiebungen
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            ' PLFMOD

            ' Berechnung der farbigen Darstellung des verformten Gesamtobjekts
            If Not plfmod_DirectFrequencyAnalysis Then
                ' The selected result sets the frequency index. That index chooses the column of
                ' the amplitude and phase tables and the maximum deformation d used for colouring
                ' below.
                plfmod_iFrequenz = plfmod_Results(plfmod_iresult).iResonanzstelle

                ' The slider value is scaled by the result's own amplification. For example, a
                ' slider value of 40 with an individual amplification of 2 gives 40 * 2 / 8 = 10.
                Amplif = plfmod_sngAmplification *
                         plfmod_Results(plfmod_iresult).Individuelle_Verstaerkung / 8 ' divide by 8 because in postprocessor enlargened 8 times!!!!!
                ' This extra phase shifts every node and direction by the same angle, so the whole
                ' mode shape starts at a different point of its cycle.
                Phasenwinkel = plfmod_Results(plfmod_iresult).Individueller_Phasenwinkel

            Else
                ' larger values here: larger Amplification but smaller deformation --> phases go from 0° to 180° - degrees whereby the
                ' phase angles become smaller!

                Amplif = (-1000000.0F)

                ' In direct frequency analysis, the largest individual amplification over all
                ' results is used. The start value of -1000000 is replaced by the first real
                ' entry. With an empty result array it stays at that value.
                For iStart = 0 To plfmod_Results.Length - 1
                    If plfmod_Results(iStart).Individuelle_Verstaerkung > Amplif Then
                        Amplif = plfmod_Results(iStart).Individuelle_Verstaerkung
                    End If
                Next

                ' Same scaling as the resonance branch, but using the largest amplification found
                ' above.
                Amplif = (plfmod_sngAmplification * Amplif / 8) ' divide by 8 because in postprocessor enlargened 8 times!!!!!

                ' No extra phase here, and plfmod_iFrequenz keeps whatever value it already had.
                Phasenwinkel = 0

            End If

            ' d is the maximum deformation for the current frequency. It is used only to normalise
            ' the colour coordinate, not to move nodes.
            d = plfmod_MaximaleDeformationen(plfmod_iFrequenz)

            ' One pass per node: each node gets a three-component offset, a deformed position and
            ' a colour coordinate.
            For kn = 0 To UBound(plfmod_Knoten)
                iKnoten = plfmod_Knoten(kn).Nummer
                ' The node number is mapped to a row index. That row picks the node's block in the
                ' amplitude and phase tables.
                iKnoten_Mapping = plfmod_Knoten_Mapping(iKnoten)

                ' The tables hold, for each mapped node, three blocks of plfmod_Frequenz.Length
                ' entries, in X, Y, Z order. For example, with 50 frequencies, mapped node 2 and
                ' frequency 7, X is at 2*150+0+7 = 307, Y at 357 and Z at 407.
                iKnoten_Nr = iKnoten_Mapping * 3 * plfmod_Frequenz.Length + 0 * plfmod_Frequenz.Length + plfmod_iFrequenz
                a = plfmod_UFs_Ampl(iKnoten_Nr)
                ' The animation phase spreads one full cycle over plfall_iFrameNumberMAX + 1
                ' frames. For example, with a maximum of 35 (36 frames), frame 9 adds 9 * 2π / 36
                ' = π/2, a quarter period.
                Phi_x = plfmod_UFs_Phase(iKnoten_Nr) + (plfall_iFrameNumber * 2 * PI / (plfall_iFrameNumberMAX + 1)) + Phasenwinkel
                ' e is the unamplified instantaneous X displacement. It is kept separately because
                ' the colour below is computed before amplification.
                e = a * Cos(Phi_x)
                plfmod_Knoten(kn).dx = e * Amplif

                ' The Y component sits one frequency block after X for the same node.
                iKnoten_Nr = iKnoten_Mapping * 3 * plfmod_Frequenz.Length + 1 * plfmod_Frequenz.Length + plfmod_iFrequenz
                b = plfmod_UFs_Ampl(iKnoten_Nr)
                Phi_y = plfmod_UFs_Phase(iKnoten_Nr) + (plfall_iFrameNumber * 2 * PI / (plfall_iFrameNumberMAX + 1)) + Phasenwinkel
                f = b * Cos(Phi_y)
                plfmod_Knoten(kn).dy = f * Amplif

                ' The Z component sits two frequency blocks after X.
                iKnoten_Nr = iKnoten_Mapping * 3 * plfmod_Frequenz.Length + 2 * plfmod_Frequenz.Length + plfmod_iFrequenz
                c = plfmod_UFs_Ampl(iKnoten_Nr)
                Phi_z = plfmod_UFs_Phase(iKnoten_Nr) + (plfall_iFrameNumber * 2 * PI / (plfall_iFrameNumberMAX + 1)) + Phasenwinkel
                g = c * Cos(Phi_z)
                plfmod_Knoten(kn).dz = g * Amplif

                ' The deformed position is the rest position plus the amplified offset. Labels,
                ' points, lines and meshes all read it from plfmod_Knoten_Point3D.
                plfmod_Knoten_Point3D(kn) = New Geom.Point3D(plfmod_Knoten(kn).x + plfmod_Knoten(kn).dx, plfmod_Knoten(kn).y + plfmod_Knoten(kn).dy, plfmod_Knoten(kn).z + plfmod_Knoten(kn).dz)

                ' Textur-Koordinate --> Farbe berechnen:
                Dim VerschiebungGesamt = System.Math.Sqrt(e * e + f * f + g * g)
                ' Scales the unamplified displacement to 0..1 against the maximum for this
                ' frequency, so colours do not change with the amplification slider. For example,
                ' 0.3 / 1.2 = 0.25. If d is 0 the ratio is Infinity, clamped to 1, or NaN when the
                ' displacement is also 0 (a file without FRF data), which is taken as 0.
                Dim Texturkoordinate As Single = VerschiebungGesamt / d
                ' Negative values cannot come from a square root divided by a positive maximum.
                ' This check, together with the NaN test, keeps the coordinate inside the colour
                ' table range used for line colours.
                If Texturkoordinate < 0 Or Single.IsNaN(Texturkoordinate) Then
                    Texturkoordinate = 0
                End If
                If Texturkoordinate > 1 Then
                    Texturkoordinate = 1
                End If
                ' The coordinate is stored per node index kn. Line colouring later reads it with
                ' the mapped node index of each line endpoint.
                plfmod_Knoten_Point3D_TextureCoord(kn) = Texturkoordinate

            Next

        End If

        '------------------------------------------------------
        ' PLFDTA
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plftda Then

            '------------------------------------------------------
            ' Reset Verschiebungen:
            '------------------------------------------------------
            For iStart = 0 To UBound(plfmod_Knoten)
                ' Time-domain offsets are accumulated with +=, so they must start from zero on
                ' every frame. Without this reset the shifts of earlier frames would add up.
                plfmod_Knoten(iStart).dx = 0.0F
                plfmod_Knoten(iStart).dy = 0.0F
                plfmod_Knoten(iStart).dz = 0.0F
            Next

            '------------------------------------------------------
            ' Berechnung der farbigen Darstellung des verformten Gesamtobjekts
            '------------------------------------------------------
            If Not plftda_Result.Verschiebegruppen Is Nothing Then
                ' Every node of every part in every group receives the group's constant start
                ' shift.
                If plftda_Result.Verschiebegruppen.Count > 0 Then
                    ' plfmod_Result.arrStartverschiebungen:
                    ' 3 Verschiebungen je Verschiebegruppe
                    Dim iverschiebegruppe As Integer
                    ' For each group, arrStartverschiebungen holds three values in X, Y, Z order,
                    ' so the group's base index is 3 * iverschiebegruppe.
                    For iverschiebegruppe = 0 To plftda_Result.Verschiebegruppen.Count - 1

                        Dim iVerschiebegruppen_arrNummernBauteileIndex As Integer
                        Dim iKnotenNummer As Integer

                        Dim Verschiebegruppen As struc_plftda_Verschiebegruppe

                        Verschiebegruppen = plftda_Result.Verschiebegruppen(iverschiebegruppe)
                        For iVerschiebegruppen_arrNummernBauteileIndex = 0 To Verschiebegruppen.Verschiebegruppen_arrNummernBauteile.Count - 1
                            ' A group lists part numbers. Each part's nodes come from
                            ' plftda_Bauteilknoten, and their node numbers are mapped to indices
                            ' into plfmod_Knoten.
                            iBauteil = plftda_Result.Verschiebegruppen(iverschiebegruppe).Verschiebegruppen_arrNummernBauteile.Item(iVerschiebegruppen_arrNummernBauteileIndex)

                            For i = 0 To plftda_Bauteilknoten(iBauteil).Count - 1
                                iKnotenNummer = plftda_Bauteilknoten(iBauteil)(i)
                                iKnoten_Mapping = plfmod_Knoten_Mapping(iKnotenNummer)

                                ' Shifts are added, not assigned. A node whose part belongs to
                                ' several groups, or that appears in several listed parts, gets
                                ' the sum of all of them.
                                plfmod_Knoten(iKnoten_Mapping).dx = plfmod_Knoten(iKnoten_Mapping).dx + plftda_Result.arrStartverschiebungen(3 * iverschiebegruppe + 0) / 10
                                plfmod_Knoten(iKnoten_Mapping).dy = plfmod_Knoten(iKnoten_Mapping).dy + plftda_Result.arrStartverschiebungen(3 * iverschiebegruppe + 1) / 10
                                plfmod_Knoten(iKnoten_Mapping).dz = plfmod_Knoten(iKnoten_Mapping).dz + plftda_Result.arrStartverschiebungen(3 * iverschiebegruppe + 2) / 10
                            Next
                        Next
                    Next
                End If
            End If

            '------------------------------------------------------
            ' Berechnung der farbigen Darstellung des verformten Gesamtobjekts
            ' plftda_Result.Verschiebewerte:
            ' 3 Verschiebungen je Verschiebegruppe
            ' aber: Verformung wird nur Bauteilknoten-weise berechnet!
            '------------------------------------------------------
            If Not plftda_Result.Verschiebegruppen Is Nothing Then
                '------------------------------------------------------
                ' Max Time Step all Shifting Times
                '------------------------------------------------------
                Dim iMaxTimeStep As Integer
                iMaxTimeStep = plftda_Result.iAnzahl_Zeitschritte

                ' The time-dependent values come only for the directions a group enables. They are
                ' stored one after another as channels of iAnzahl_Zeitschritte values each.
                If plftda_Result.Verschiebegruppen.Count > 0 Then
                    Dim VerschiebeZeiger As Integer
                    Dim VerschiebeIndex As Integer
                    Dim iverschiebegruppe As Integer

                    Dim iVerschiebegruppen_arrNummernBauteileIndex As Integer
                    Dim iKnotenNummer As Integer

                    ' plftda_Result.Verschiebewerte:
                    ' 3 Verschiebungen je Verschiebegruppe

                    VerschiebeZeiger = 0
                    ' VerschiebeZeiger counts channels across all groups in the order group, then
                    ' X, Y, Z. For example, if group 0 enables X and Z and group 1 enables Y, the
                    ' channels are 0, 1 and 2. With 200 time steps at frame 10, group 1's Y value
                    ' is read at 2*200+10 = 410.
                    VerschiebeIndex = 0
                    For iverschiebegruppe = 0 To plftda_Result.Verschiebegruppen.Count - 1
                        ' A flag equal to 1 means this group has an X channel. Any other value
                        ' skips it and does not advance the channel counter.
                        If plftda_Result.Verschiebegruppen(iverschiebegruppe).Verschiebegruppen_bVerschiebungX = 1 Then
                            Dim Verschiebegruppen As struc_plftda_Verschiebegruppe
                            Verschiebegruppen = plftda_Result.Verschiebegruppen(iverschiebegruppe)
                            For iVerschiebegruppen_arrNummernBauteileIndex = 0 To Verschiebegruppen.Verschiebegruppen_arrNummernBauteile.Count - 1
                                iBauteil = plftda_Result.Verschiebegruppen(iverschiebegruppe).Verschiebegruppen_arrNummernBauteile(iVerschiebegruppen_arrNummernBauteileIndex)
                                For i = 0 To plftda_Bauteilknoten(iBauteil).Count - 1
                                    iKnotenNummer = plftda_Bauteilknoten(iBauteil)(i)
                                    iKnoten_Mapping = plfmod_Knoten_Mapping(iKnotenNummer)

                                    ' Umrechnung von [mm] in [cm]:
                                    VerschiebeIndex = VerschiebeZeiger * plftda_Result.iAnzahl_Zeitschritte + plftda_iFrameNumber
                                    ' The same channel value at this frame is added to every node
                                    ' of every part in the group.
                                    plfmod_Knoten(iKnoten_Mapping).dx = plfmod_Knoten(iKnoten_Mapping).dx + plftda_Result.Verschiebewerte(VerschiebeIndex) / 10
                                Next
                            Next
                            ' The counter moves on once per enabled direction, after all parts of
                            ' the group, so the next enabled direction reads the next channel.
                            VerschiebeZeiger = VerschiebeZeiger + 1
                        End If
                        If plftda_Result.Verschiebegruppen(iverschiebegruppe).Verschiebegruppen_bVerschiebungY = 1 Then
                            Dim Verschiebegruppen As struc_plftda_Verschiebegruppe
                            For iVerschiebegruppen_arrNummernBauteileIndex = 0 To plftda_Result.Verschiebegruppen(iverschiebegruppe).Verschiebegruppen_arrNummernBauteile.Count - 1
                                Verschiebegruppen = plftda_Result.Verschiebegruppen(iverschiebegruppe)
                                iBauteil = Verschiebegruppen.Verschiebegruppen_arrNummernBauteile(iVerschiebegruppen_arrNummernBauteileIndex)
                                For i = 0 To plftda_Bauteilknoten(iBauteil).Count - 1
                                    iKnotenNummer = plftda_Bauteilknoten(iBauteil)(i)
                                    iKnoten_Mapping = plfmod_Knoten_Mapping(iKnotenNummer)

                                    ' Umrechnung von [mm] in [cm]:
                                    VerschiebeIndex = VerschiebeZeiger * plftda_Result.iAnzahl_Zeitschritte + plftda_iFrameNumber
                                    ' Same channel lookup as for X, using the counter as it stands
                                    ' after any X channel of this group.
                                    plfmod_Knoten(iKnoten_Mapping).dy = plfmod_Knoten(iKnoten_Mapping).dy + plftda_Result.Verschiebewerte(VerschiebeIndex) / 10
                                Next
                            Next
                            VerschiebeZeiger = VerschiebeZeiger + 1
                        End If
                        If plftda_Result.Verschiebegruppen(iverschiebegruppe).Verschiebegruppen_bVerschiebungZ = 1 Then
                            Dim Verschiebegruppen As struc_plftda_Verschiebegruppe
                            For iVerschiebegruppen_arrNummernBauteileIndex = 0 To plftda_Result.Verschiebegruppen(iverschiebegruppe).Verschiebegruppen_arrNummernBauteile.Count - 1
                                Verschiebegruppen = plftda_Result.Verschiebegruppen(iverschiebegruppe)
                                iBauteil = Verschiebegruppen.Verschiebegruppen_arrNummernBauteile(iVerschiebegruppen_arrNummernBauteileIndex)
                                For i = 0 To plftda_Bauteilknoten(iBauteil).Count - 1
                                    iKnotenNummer = plftda_Bauteilknoten(iBauteil)(i)
                                    iKnoten_Mapping = plfmod_Knoten_Mapping(iKnotenNummer)

                                    ' Umrechnung von [mm] in [cm]:
                                    VerschiebeIndex = VerschiebeZeiger * plftda_Result.iAnzahl_Zeitschritte + plftda_iFrameNumber
                                    ' Same for Z. This is the last possible channel of the group
                                    ' before moving to the next group.
                                    plfmod_Knoten(iKnoten_Mapping).dz = plfmod_Knoten(iKnoten_Mapping).dz + plftda_Result.Verschiebewerte(VerschiebeIndex) / 10
                                Next
                            Next
                            VerschiebeZeiger = VerschiebeZeiger + 1
                        End If
                    Next
                End If
            End If
            '
            For kn = 0 To plfmod_Knoten.Length - 1
                ' Positions are rebuilt for every node, including nodes no group touched. Those
                ' keep their zero offset and stay at rest.
                plfmod_Knoten_Point3D(kn) = New Geom.Point3D(plfmod_Knoten(kn).x + plfmod_Knoten(kn).dx, plfmod_Knoten(kn).y + plfmod_Knoten(kn).dy, plfmod_Knoten(kn).z + plfmod_Knoten(kn).dz)
                ' Time-domain mode has no displacement colour scale. Every node gets coordinate 0,
                ' the first colour of the table.
                plfmod_Knoten_Point3D_TextureCoord(kn) = 0
            Next

        End If

        '------------------------------------------------------
        ' PLFMOD: Nur Linien, außer evtl. Labels
        ' Bauteile ausblenden, welche in Verb mit Checkboxen
        ' nicht angezeigt werden sollen.
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_bShowUndeformedStructure = True Then
            ' In frequency-response mode the undeformed outline of a part is shown only if both
            ' the undeformed-structure option and the part's own show flag are set.
            For iBauteil = 0 To UBound(plfmod_Bauteile)
                If plfmod_Bauteile(iBauteil).bShow = True Then
                    For iStart = plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Start To plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Ende
                        plfmod_Entities(iStart).Visible = True
                    Next
                Else
                    For iStart = plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Start To plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Ende
                        plfmod_Entities(iStart).Visible = False
                    Next
                End If
            Next
        End If

        ' With the undeformed-structure option off, the outlines of all parts are hidden
        ' regardless of their show flag.
        If plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_bShowUndeformedStructure = False Then
            For iBauteil = 0 To UBound(plfmod_Bauteile)
                For iStart = plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Start To plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Ende
                    plfmod_Entities(iStart).Visible = False
                Next
            Next
        End If
        '
        '------------------------------------------------------
        ' PLFDTA: Nur Linien, außer evtl. Labels
        ' Bauteile ausblenden
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            ' Time-domain mode never shows the undeformed outlines.
            For iBauteil = 0 To UBound(plfmod_Bauteile)
                For iStart = plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Start To plfmod_Bauteile(iBauteil).Entities_Linien_Undeformiert_Ende
                    plfmod_Entities(iStart).Visible = False
                Next
            Next
        End If

        '------------------------------------------------------
        ' PLFMOD: Labels
        ' Einzelne Bauteile (Knoten) ausblenden, falls erwünscht
        '------------------------------------------------------
        Dim knNr As Integer
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            ' knNr counts label entities across all parts from zero. Labels line up with the point
            ' entities, which are the first entries of plfmod_Entity_Vertex_Mapping.
            knNr = 0
            ' Labels of shown parts are moved to the deformed position of their node. Labels of
            ' hidden parts are only switched off.
            For iBauteil = 0 To UBound(plfmod_Bauteile)
                If plfmod_Bauteile(iBauteil).bShow = True Then
                    ' Labels lie in the order of the point entities, so the running position finds
                    ' the node number in plfmod_Entity_Vertex_Mapping. The counter must advance for
                    ' hidden parts too.
                    For iStart = plfmod_Bauteile(iBauteil).Entities_Labels_Start To plfmod_Bauteile(iBauteil).Entities_Labels_Ende
                        ' Setze die Position des Labels
                        VP.Labels(iStart).AnchorPoint = plfmod_Knoten_Point3D(plfmod_Knoten_Mapping(plfmod_Entity_Vertex_Mapping(knNr)))
                        ' Label-Sichtbarkeit setzen
                        VP.Labels(iStart).Visible = True
                        knNr = knNr + 1
                    Next
                Else
                    For iStart = plfmod_Bauteile(iBauteil).Entities_Labels_Start To plfmod_Bauteile(iBauteil).Entities_Labels_Ende
                        VP.Labels(iStart).Visible = False
                        ' Advance even when hidden so that later parts stay aligned with
                        ' plfmod_Entity_Vertex_Mapping.
                        knNr = knNr + 1
                    Next
                End If
            Next
        End If
        '
        '------------------------------------------------------
        ' PLFDTA: Labels
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            ' In time-domain mode a label is tied to a node only if that node is one of the
            ' measuring points. Part visibility is not checked here.
            knNr = 0
            Dim bPunktDarstellen As Boolean
            For iBauteil = 0 To UBound(plfmod_Bauteile)
                For iStart = plfmod_Bauteile(iBauteil).Entities_Labels_Start To plfmod_Bauteile(iBauteil).Entities_Labels_Ende
                    bPunktDarstellen = False
                    For i = 0 To plftda_Result.arrMesspunkte.Count - 1
                        ' A label becomes visible if any measuring point is its node. Labels lie
                        ' in the order of the point entities, so the running position finds the
                        ' node in plfmod_Entity_Vertex_Mapping. This costs one pass over all
                        ' measuring points per label.
                        If plftda_Result.arrMesspunkte(i) = plfmod_Entity_Vertex_Mapping(knNr) Then
                            bPunktDarstellen = True

                            iKnoten_Nr = plftda_Result.arrMesspunkte(i)
                            Dim iKnotenNummer As Integer
                            iKnotenNummer = plfmod_Knoten_Mapping(iKnoten_Nr)

                            ' Setze die Position des Labels
                            VP.Labels(iStart).AnchorPoint = plfmod_Knoten_Point3D(iKnotenNummer)

                            ' Label-Sichtbarkeit setzen
                            VP.Labels(iStart).Visible = True
                        End If
                    Next
                    ' No measuring point matched this label's node, so the label is hidden even if
                    ' its part is shown.
                    If Not bPunktDarstellen Then
                        VP.Labels(iStart).Visible = False
                    End If


                    ' The counter advances once per label whether or not a measuring point
                    ' matched, which keeps the following labels aligned.
                    knNr = knNr + 1
                Next
            Next
        End If

        '------------------------------------------------------
        ' Geometrie-Vertex-Punkte (Punkt-Entities) nur darstellen,
        ' wenn sie zugelassen sind (Configuration-Dialog)
        ' Einzelne Bauteile (Knoten) ausblenden, falls erwünscht
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            ' The counter restarts at zero because point entities use the same leading entries of
            ' plfmod_Entity_Vertex_Mapping as the labels.
            knNr = 0
            For iBauteil = 0 To UBound(plfmod_Bauteile)
                ' Vertex points appear only when the part is shown and vertex display is enabled.
                ' Otherwise they are hidden but still counted.
                If plfmod_Bauteile(iBauteil).bShow = True And plfmod_bShowVertices = True Then
                    For iStart = plfmod_Bauteile(iBauteil).Entities_Punkte_Start To plfmod_Bauteile(iBauteil).Entities_Punkte_Ende
                        ' Setze die Position des Punktes
                        iKnoten_Mapping = plfmod_Knoten_Mapping(plfmod_Entity_Vertex_Mapping(knNr))
                        ' The point entity's only vertex moves to the deformed node position of
                        ' this frame.
                        plfmod_Entities(iStart).Vertices(0) = plfmod_Knoten_Point3D(iKnoten_Mapping)
                        plfmod_Entities(iStart).Visible = True

                        knNr = knNr + 1
                    Next
                Else
                    For iStart = plfmod_Bauteile(iBauteil).Entities_Punkte_Start To plfmod_Bauteile(iBauteil).Entities_Punkte_Ende
                        plfmod_Entities(iStart).Visible = False
                        ' Hidden points still consume one mapping entry, so the line section that
                        ' follows starts at the right entry.
                        knNr = knNr + 1
                    Next
                End If
            Next
        End If

        '------------------------------------------------------
        ' PLTDTA: Darstellung deformierter Messpunkte
        ' Einzelne Bauteile (Knoten) ausblenden, falls erwünscht
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            Dim knNr_Messpunkt As Integer
            Dim bPunktDarstellen As Boolean

            knNr_Messpunkt = 0

            ' Restarting at zero gives the same layout as in frequency-response mode: one entry
            ' per point entity first, then the line entries.
            knNr = 0

            For iBauteil = 0 To UBound(plfmod_Bauteile)
                For iStart = plfmod_Bauteile(iBauteil).Entities_Punkte_Start To plfmod_Bauteile(iBauteil).Entities_Punkte_Ende
                    ' Setze die Position des Messpunktes, Anzeige nur wenn Bauteil angezeigt
                    bPunktDarstellen = False
                    ' A point entity is placed and shown only if its node is a measuring point.
                    ' The check runs over all measuring points for each entity.
                    For i = 0 To plftda_Result.arrMesspunkte.Count - 1
                        If plftda_Result.arrMesspunkte(i) = plfmod_Entity_Vertex_Mapping(knNr) Then
                            bPunktDarstellen = True

                            iKnoten_Nr = plftda_Result.arrMesspunkte(i)
                            Dim iKnotenNummer As Integer
                            iKnotenNummer = plfmod_Knoten_Mapping(iKnoten_Nr)

                            ' The vertex gets a new Point3D built from the deformed coordinates.
                            plfmod_Entities(iStart).Vertices(0) = New Point3D(plfmod_Knoten_Point3D(iKnotenNummer).X, plfmod_Knoten_Point3D(iKnotenNummer).Y, plfmod_Knoten_Point3D(iKnotenNummer).Z)
                            plfmod_Entities(iStart).Visible = True
                        End If
                    Next
                    If Not bPunktDarstellen Then
                        plfmod_Entities(iStart).Visible = False
                    End If

                    ' A hidden part overrides the measuring-point match, so this check must come
                    ' after the matching loop.
                    If plfmod_Bauteile(iBauteil).bShow = False Then
                        plfmod_Entities(iStart).Visible = False
                    End If

                    ' One mapping entry is used per point entity, matched or not.
                    knNr = knNr + 1
                Next
            Next
        End If

        '------------------------------------------------------
        ' Geometrie-Linien
        ' Einzelne Bauteile (Knoten) ausblenden, falls erwünscht
        ' Koordinaten-bezogene Farbe ändern, falls erwünscht
        '------------------------------------------------------

        ' Farbe vorbelegen:
        Dim Bauteilfarbe As Color

        ' Zwei Koordinatenwerte (Anfang und Ende):
        Dim Punkt() As Geom.Point3D

        Dim iKnotenNummer0 As Integer
        Dim iKnotenNummer1 As Integer
        Dim iTexturwert0 As Integer
        Dim iTexturwert1 As Integer

        Dim Texturwert_rot As Integer
        Dim Texturwert_gelb As Integer
        Dim Texturwert_gruen As Integer

        ' knNr is not reset here. Line entries follow the point entries in
        ' plfmod_Entity_Vertex_Mapping, two per line entity, start then end.
        For iBauteil = 0 To plfmod_Bauteile.Length - 1
            If plfmod_Bauteile(iBauteil).bShow = True Then

                ' The part's base colour is used for lines in the modes without a displacement
                ' colour scale.
                Bauteilfarbe = Color.FromArgb(plfmod_Bauteile(iBauteil).colR, plfmod_Bauteile(iBauteil).ColG, plfmod_Bauteile(iBauteil).colB)

                For iStart = plfmod_Bauteile(iBauteil).Entities_Linien_Start To plfmod_Bauteile(iBauteil).Entities_Linien_Ende

                    ' ReDim creates a new two-element array for each line, so no two line entities
                    ' share one vertex array.
                    ReDim Punkt(1)

                    ' Add Point:
                    iKnoten_Mapping = plfmod_Knoten_Mapping(plfmod_Entity_Vertex_Mapping(knNr))
                    iKnotenNummer0 = iKnoten_Mapping
                    plfmod_Entities(iStart).Vertices(0) = plfmod_Knoten_Point3D(iKnoten_Mapping)
                    Punkt(0) = plfmod_Knoten_Point3D(iKnoten_Mapping)
                    knNr = knNr + 1

                    ' Add Point:
                    iKnoten_Mapping = plfmod_Knoten_Mapping(plfmod_Entity_Vertex_Mapping(knNr))
                    iKnotenNummer1 = iKnoten_Mapping
                    Punkt(1) = plfmod_Knoten_Point3D(iKnoten_Mapping)

                    ' Both endpoints are set at once from the new array, so the line follows the
                    ' deformed nodes of this frame.
                    plfmod_Entities(iStart).Vertices = Punkt

                    ' Line colours are set here only for parts without triangles and only in
                    ' frequency-response mode. Other lines keep whatever colour they already have.
                    If plfmod_Bauteile(iBauteil).bHasTriangles = False Then
                        If plfall_iDisplayMode = eDisplaymode.plfmod Then
                            If plfmod_iTransparentFaces = eTransparentFaces._0_No_Transparency Then
                                plfmod_Entities(iStart).Color = Bauteilfarbe
                            End If

                            If plfmod_iTransparentFaces = eTransparentFaces._2_Transparency Then
                                plfmod_Entities(iStart).Color = Bauteilfarbe
                            End If

                            If plfmod_iTransparentFaces = eTransparentFaces._1_Colors Then
                                ' The 0..1 coordinate is scaled to an index into plfall_texColors.
                                ' For example, with 101 colours, a coordinate of 0.25 gives
                                ' Round(0.25 * 100) = 25.
                                iTexturwert0 = Round(plfmod_Knoten_Point3D_TextureCoord(iKnotenNummer0) * (plfall_texColors.Length - 1))
                                iTexturwert1 = Round(plfmod_Knoten_Point3D_TextureCoord(iKnotenNummer1) * (plfall_texColors.Length - 1))

                                ' The line gets the mean of its two endpoint colours. CInt widens
                                ' the first Byte, so a sum such as 255 + 255 is not done in Byte
                                ' arithmetic.
                                Texturwert_rot = Round((CInt(plfall_texColors(iTexturwert0).R) + plfall_texColors(iTexturwert1).R) / 2)
                                Texturwert_gelb = Round((CInt(plfall_texColors(iTexturwert0).G) + plfall_texColors(iTexturwert1).G) / 2)
                                Texturwert_gruen = Round((CInt(plfall_texColors(iTexturwert0).B) + plfall_texColors(iTexturwert1).B) / 2)

                                plfmod_Entities(iStart).Color = Color.FromArgb(CByte(Texturwert_rot), CByte(Texturwert_gelb), CByte(Texturwert_gruen))

                            End If
                        End If
                    End If

                    ' Together with the increment above, this step uses up both mapping entries of
                    ' the line.
                    knNr = knNr + 1
                    plfmod_Entities(iStart).Visible = True
                Next
            Else

                For iStart = plfmod_Bauteile(iBauteil).Entities_Linien_Start To plfmod_Bauteile(iBauteil).Entities_Linien_Ende
                    plfmod_Entities(iStart).Visible = False
                    ' Hidden lines skip both of their mapping entries, so later parts stay
                    ' aligned.
                    knNr = knNr + 2
                Next
            End If
        Next

        ' Stop, if color is all the same for all elements
        If (plfall_iDisplayMode = eDisplaymode.plfmod _
                    And (plfmod_iTransparentFaces = eTransparentFaces._0_No_Transparency _
                        Or plfmod_iTransparentFaces = eTransparentFaces._1_Colors)) Or
            (plfall_iDisplayMode = eDisplaymode.plftda _
                    And (plftda_iTransparentFaces = eTransparentFaces._0_No_Transparency _
                        Or plftda_iTransparentFaces = eTransparentFaces._1_Colors)) Then
            ' Uniform colour and per-vertex colour modes rebuild through plfmod_CreateVBO. They do
            ' not use the triangle meshes added by the transparency mode.
            plfmod_CreateVBO()

            ' Testpoint
            If VP.Entities.Count > plfmod_iVBOEntity Then
                'Delete meshes
                plfmod_Entities.RemoveRange(plfmod_iVBOEntity, plfmod_Entities.Count - plfmod_iVBOEntity)

                VP.Entities.Clear()
                VP.Entities.AddRange(plfmod_Entities)
            End If

            ' Regen is needed so the moved vertices and changed colours reach the display.
            VP.Entities.Regen()

        End If

        'Plot Faces with triangles
        If (plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_iTransparentFaces = eTransparentFaces._2_Transparency) _
            Or (plfall_iDisplayMode = eDisplaymode.plftda And plftda_iTransparentFaces = eTransparentFaces._2_Transparency) Then

            ' Remove all items between "plfmod_iVBOEntity" and the "VP.Entities.Count.
            ' VP.Entities.Count is either = or > than "plfmod_iVBOEntity". If equal, it starts with empty VP.Entities

            If VP.Entities.Count >= plfmod_iVBOEntity Then
                'Remove entities which were added before as soon as one does want to deactivate the transparency option
                plfmod_Entities.RemoveRange(plfmod_iVBOEntity, plfmod_Entities.Count - plfmod_iVBOEntity)

                VP.Entities.Clear()
                VP.Entities.AddRange(plfmod_Entities)
            End If


            Dim polycolor As Color
            ' Face meshes are built only when the face option of the current mode is on. Otherwise
            ' only the base entities stay after the reset above.
            If (plfall_iDisplayMode = eDisplaymode.plfmod And plfmod_bShowFaces) Or (plfall_iDisplayMode = eDisplaymode.plftda And plftda_bShowFaces) Then

                Dim meshesToAdd As New List(Of Eyeshot.Entities.Mesh)

                Dim pt0, pt1, pt2 As Integer

                For iBauteil = 0 To UBound(plfmod_Bauteile)

                    If plfall_iDisplayMode = eDisplaymode.plfmod Then
                        ' Alpha 180 out of 255 makes the faces semi-transparent, so lines behind
                        ' them stay visible. Plftda uses one grey level for all parts instead of
                        ' part colours.
                        polycolor = Color.FromArgb(180, plfmod_Bauteile(iBauteil).colR, plfmod_Bauteile(iBauteil).ColG, plfmod_Bauteile(iBauteil).colB)
                    End If
                    If plfall_iDisplayMode = eDisplaymode.plftda Then
                        polycolor = Color.FromArgb(180, plftda_Graustufe, plftda_Graustufe, plftda_Graustufe)
                    End If

                    'Only if Bauteile(i) is shown, then show Polygons of Bauteile(i)
                    If plfmod_Bauteile(iBauteil).bShow = True AndAlso plfmod_Bauteile(iBauteil).bHasPolygons Then
                        For iStart = plfmod_Bauteile(iBauteil).Entities_Polygone_Start To plfmod_Bauteile(iBauteil).Entities_Polygone_Ende
                            Dim triangles As New List(Of IndexTriangle)

                            ' Each polygon's vertex list is read as consecutive triples, one
                            ' triangle per triple. Integer division drops any leftover one or two
                            ' entries.
                            For knNr = 0 To plfmod_Polygone(iStart).Vertices.Count \ 3 - 1
                                ' The vertices are node numbers. Mapping them gives indices into
                                ' plfmod_Knoten_Point3D, the mesh's vertex array.
                                pt0 = plfmod_Knoten_Mapping(plfmod_Polygone(iStart).Vertices(knNr * 3 + 0))
                                pt1 = plfmod_Knoten_Mapping(plfmod_Polygone(iStart).Vertices(knNr * 3 + 1))
                                pt2 = plfmod_Knoten_Mapping(plfmod_Polygone(iStart).Vertices(knNr * 3 + 2))
                                triangles.Add(New SmoothTriangle(pt0, pt1, pt2))
                            Next

                            If triangles.Count > 0 Then
                                ' Each mesh is built on the whole deformed position array of this
                                ' frame, so its triangles follow the animation. It is rebuilt on
                                ' every frame.
                                Dim mesh As New Eyeshot.Entities.Mesh(plfmod_Knoten_Point3D, triangles)
                                mesh.Selectable = False
                                mesh.Color = polycolor
                                mesh.EdgeStyle = devDept.Eyeshot.Entities.Mesh.edgeStyleType.None
                                mesh.LightWeight = True
                                mesh.NormalAveragingMode = devDept.Eyeshot.Entities.Mesh.normalAveragingType.Averaged
                                ' byEntity colouring makes the mesh use its own semi-transparent
                                ' colour instead of an inherited one.
                                mesh.ColorMethod = colorMethodType.byEntity

                                mesh.Visible = True
                                meshesToAdd.Add(mesh)
                            End If
                        Next
                    End If
                Next

                ' ProcessSemiTransparent runs on the existing entities before the new meshes are
                ' added to the viewport in one call.
                VP.Entities.ProcessSemiTransparent()
                VP.Entities.AddRange(meshesToAdd)
            End If
        End If

        '
        '------------------------------------------------------
        ' Development: PLFTda: Deformed structure for each time step, live!
        '------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            Dim Iterator_iFrameNumberOLD As Integer
            ' The old and new frame numbers mark the start and end of the newest trail segment.
            ' The new frame is plftda_iSpeed steps ahead.
            Iterator_iFrameNumberOLD = plftda_iFrameNumber

            Dim iFrameNumberNEW As Integer
            iFrameNumberNEW = plftda_iFrameNumber + plftda_iSpeed


            Dim ZeitGesamt As Integer
            ZeitGesamt = plftda_Result.iAnzahl_Zeitschritte

            '------------------------------------------------------
            ' Limit ALL frame numbers:
            '------------------------------------------------------

            ' Modus per Button auf Play oder Pause gesetzt, so dass keine automatischen Frame-Wiederholungen stattfinden sollen.
            ' --> Setze Minimal Frame Number auf 0 !

            If iFrameNumberNEW > plftda_Result.Zeit.Count - 1 Then
                ' The new frame is limited to the last recorded time.
                iFrameNumberNEW = plftda_Result.Zeit.Count - 1 'Repeating the frames without wait for last frame
            End If

            ' Once the current frame reaches the last time step, playback is switched to pause
            ' through ButtonPressed_PlayPause(False), and the old frame stays at the end.
            If Iterator_iFrameNumberOLD >= plftda_Result.Zeit.Count - 1 Then
                Iterator_iFrameNumberOLD = plftda_Result.Zeit.Count - 1 ' stop at last frames
                ButtonPressed_PlayPause(False)
            End If

            Dim idp As Integer
            idp = 0


            ' Update Messpunkte:
            If Not plftda_Result.iAnzahl_Messpunkte * 3 = plftda_DisplacementPoints.Length Then
                ' The array is resized only when the number of measuring points changes, so most
                ' frames reuse it.
                ReDim plftda_DisplacementPoints(plftda_Result.iAnzahl_Messpunkte * 3)
            End If
            Dim LineNr As Integer
            Dim a1, a2, a3 As Double

            LineNr = 0
            ' Each measuring point gets its deformed node position plus its amplified measured
            ' displacement at the new frame.
            For i = 0 To plftda_Result.arrMesspunkte.Count - 1

                iKnoten_Nr = plftda_Result.arrMesspunkte(i)
                Dim iKnotenNummer As Integer
                iKnotenNummer = plfmod_Knoten_Mapping(iKnoten_Nr)

                ' Messpunkt-Verschiebegriff:
                Dim Mp As Integer
                ' arrMesspunktverlagerungen holds, for each measuring point, three runs of
                ' ZeitGesamt values in X, Y, Z order. For example, with 500 steps, point 2 at
                ' frame 40 reads X at 3040, Y at 3540 and Z at 4040.
                Mp = i * 3 * ZeitGesamt + iFrameNumberNEW

                a1 = plfmod_Knoten_Point3D(iKnotenNummer).X
                a2 = plfmod_Knoten_Point3D(iKnotenNummer).Y
                a3 = plfmod_Knoten_Point3D(iKnotenNummer).Z

                plftda_DisplacementPoints(LineNr * 3 + 0) = a1 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 0 * ZeitGesamt)
                plftda_DisplacementPoints(LineNr * 3 + 1) = a2 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 1 * ZeitGesamt)
                plftda_DisplacementPoints(LineNr * 3 + 2) = a3 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 2 * ZeitGesamt)
                LineNr = LineNr + 1
            Next

            Dim iIterator As Integer
            idp = 0
            LineNr = 0
            ' Each segment covers one step of the trail. Segment k runs from frame old − k*speed
            ' to new − k*speed, so the segments together trace the recent path of every measuring
            ' point.
            For iIterator = 0 To plftda_iNumberofLineSegments - 1

                ' Both frames are clamped to 0..iAnzahl_Zeitschritte−1 before use. Once they reach
                ' 0 they stop moving, and the remaining segments all sit at the first time step.
                If Iterator_iFrameNumberOLD < 0 Then Iterator_iFrameNumberOLD = 0
                If Iterator_iFrameNumberOLD > plftda_Result.iAnzahl_Zeitschritte - 1 Then Iterator_iFrameNumberOLD = plftda_Result.iAnzahl_Zeitschritte - 1

                If iFrameNumberNEW < 0 Then iFrameNumberNEW = 0
                If iFrameNumberNEW > plftda_Result.iAnzahl_Zeitschritte - 1 Then iFrameNumberNEW = plftda_Result.iAnzahl_Zeitschritte - 1

                For i = 0 To plftda_Result.arrMesspunkte.Count - 1

                    iKnoten_Nr = plftda_Result.arrMesspunkte(i)
                    Dim iKnotenNummer As Integer
                    iKnotenNummer = plfmod_Knoten_Mapping(iKnoten_Nr)

                    a1 = plfmod_Knoten_Point3D(iKnotenNummer).X
                    a2 = plfmod_Knoten_Point3D(iKnotenNummer).Y
                    a3 = plfmod_Knoten_Point3D(iKnotenNummer).Z

                    ' Messpunkt-Verschiebegriff:
                    Dim Mp As Integer

                    Mp = Iterator_iFrameNumberOLD * 3 * plftda_Result.iAnzahl_Messpunkte + i * 3
                    ' The segment start uses the older frame. The next line then reads the X run
                    ' of this point.
                    Mp = i * 3 * ZeitGesamt + Iterator_iFrameNumberOLD

                    ' Each segment stores six coordinates per measuring point: start X, Y, Z, then
                    ' end X, Y, Z. idp therefore advances by 6.
                    plftda_Lines(idp + 0) = a1 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 0 * ZeitGesamt)
                    plftda_Lines(idp + 1) = a2 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 1 * ZeitGesamt)
                    plftda_Lines(idp + 2) = a3 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 2 * ZeitGesamt)


                    Mp = iFrameNumberNEW * 3 * plftda_Result.iAnzahl_Messpunkte + i * 3
                    ' The segment end uses the newer frame, with the same point-major layout as
                    ' for the start.
                    Mp = i * 3 * ZeitGesamt + iFrameNumberNEW

                    plftda_Lines(idp + 3) = a1 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 0 * ZeitGesamt)
                    plftda_Lines(idp + 4) = a2 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 1 * ZeitGesamt)
                    plftda_Lines(idp + 5) = a3 + plfmod_sngAmplification * plftda_Result.arrMesspunktverlagerungen(Mp + 2 * ZeitGesamt)

                    ' Four colour entries per point per segment: the part's RGB followed by an
                    ' alpha value.
                    plftda_LineColors(LineNr + 0) = plfmod_Bauteile(plftda_Result.arrBauteilIndicesderMesspunkte(i)).colR
                    plftda_LineColors(LineNr + 1) = plfmod_Bauteile(plftda_Result.arrBauteilIndicesderMesspunkte(i)).ColG
                    plftda_LineColors(LineNr + 2) = plfmod_Bauteile(plftda_Result.arrBauteilIndicesderMesspunkte(i)).colB

                    ' Alpha fades with the segment's age. For example, with 8 segments, segment 0
                    ' gets 255, segment 1 gets 255 − 32 = 223, and segment 7 gets 255 − 224 = 31.
                    plftda_LineColors(LineNr + 3) = Round(255 - 256 / plftda_iNumberofLineSegments * iIterator)

                    ' Set Transparent, if not visible:
                    If Not plfmod_Bauteile(plftda_Result.arrBauteilIndicesderMesspunkte(i)).bShow Then
                        ' Points of hidden parts get alpha 0, so their trail stays in the buffer
                        ' but is not seen.
                        plftda_LineColors(LineNr + 3) = 0.0
                    End If

                    idp = idp + 6
                    LineNr = LineNr + 4
                Next

                ' Iterate each frame always by "plftda_iSpeed" :
                Iterator_iFrameNumberOLD = Iterator_iFrameNumberOLD - plftda_iSpeed
                iFrameNumberNEW = iFrameNumberNEW - plftda_iSpeed
            Next

            ' Zeitbalken Messungen in Sekunden anzeigen:
            FormVibration.LB_VibrationTime.Text = Format(plftda_Result.Zeit(plftda_iFrameNumber), "0.000") & " s" & " / " & Format(plftda_Result.Zeit(plftda_Result.iAnzahl_Zeitschritte - 1), "0.000") & " s"

            ' Zeitbalken Vibrations-Dialog spiegeln:
            FormVibration.plftda_SetzeZeitbalken_nachFrame(plftda_iFrameNumber)


        End If

        ' Invalidate asks the viewport to repaint with all positions, visibilities, colours and
        ' meshes set above.
        VP.Invalidate()

    End Sub


End Class
