' The code colours line entities per component, picks the phase offset with the strongest overall
' vibration for one frequency, and averages complex frequency responses over nodes into the shared
' plfall_ curve arrays that FormFRF then draws. It also opens helper windows, restores a saved
' camera view, and turns the process-visualisation animation on and off. The result arrays
' plfmod_Real, plfmod_Imag, plfmod_UFs_Ampl and plfmod_UFs_Phase share one layout: a block of 3*F
' values per node row, split into X, Y and Z blocks of F frequencies each. plfsrf_AnimationControl
' saves the angle-display value and clears the crop, and plfsrf_Overview later restores both, so
' the two are meant to be called in that order.
Imports System.Math
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'neue Verwaltung für Grafiktoolbar:
    '************************************

    '************************************

    '************************************
    'Programm- und Berechnungsablauf

    '************************************

    '************************************
    'Übertragungsfunktionen zwischen Programmteilen

    '************************************

    '************************************
    'Standardansicht abspeichern und setzen

    '************************************

    '************************************
    '*** Verwaltung der Einstellungen für Prozessvisualisierung ***

    'Speicherung der Grenzen von Bildauschnitten beim Planfräsen

    'Anfang: Verwaltung der Prozessvisualisierung mit verschiedenen Verfahren

    'Ende: Verwaltung der Prozessvisualisierung mit verschiedenen Verfahren


    '************************************

    '************************************
    'Modale Analyse der Schwingformen

    '************************************

    Public Sub plfmod_Setze_Linienfarben()
        'Es werden alle für Linien gesetzten Entities auf die dem Bauteil zugewiesene Farbe geändert.
        Dim clr As Color
        ' Each component owns a contiguous range of indices into plfmod_Entities, from
        ' Entities_Linien_Start to Entities_Linien_Ende. Its colour is built fully opaque (alpha
        ' 255) from colR, ColG and colB.
        For i As Integer = 0 To UBound(plfmod_Bauteile)
            clr = Color.FromArgb(255, plfmod_Bauteile(i).colR, plfmod_Bauteile(i).ColG, plfmod_Bauteile(i).colB)

            For k As Integer = plfmod_Bauteile(i).Entities_Linien_Start To plfmod_Bauteile(i).Entities_Linien_Ende
                ' In plfmod mode, a component with triangles gets black contours when faces are
                ' shown; otherwise it gets its own colour. In plftda mode every line is black. In
                ' any other display mode the colours are left unchanged.
                If plfall_iDisplayMode = eDisplaymode.plfmod Then
                    If plfmod_bShowFaces = True Then
                        If plfmod_Bauteile(i).bHasTriangles = True Then   'ob ein Bauteil Dreiecke hat, also gerendert wird, werden die Konturlinien in schwarz gezeichnet
                            Me.plfmod_Entities(k).Color = Color.Black
                        Else
                            Me.plfmod_Entities(k).Color = clr
                        End If
                    Else
                        Me.plfmod_Entities(k).Color = clr
                    End If
                End If

                If plfall_iDisplayMode = eDisplaymode.plftda Then
                    Me.plfmod_Entities(k).Color = Color.Black
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Samples 48 phase offsets spread over one full period. For each offset it sums, over all
    ''' nodes, the length of the instantaneous displacement vector at frequency index ifreq, and
    ''' returns the offset with the largest sum in radians. The index ifreq must lie in 0..F-1,
    ''' where F is plfmod_Frequenz.Length.
    ''' </summary>
    Public Function plfmod_Finde_Phasenwinkel(ifreq As Integer) As Single
        Dim iStep As Integer

        Dim iKnoten As Integer
        Dim iIndex As Integer

        Dim rAll As Double
        Dim rEnergie = 0.0
        ' Starts far below any possible sum, so step 0 always becomes the first candidate.
        Dim rEnergieMax As Double = -1.0E+20
        ' Holds the winning step index, not an energy; it is turned into an angle only at the
        ' return.
        Dim rEnergieResult As Single = 0.0
        Dim rAx, rAy, rAz As Double
        Dim rPhasex, rPhasey, rPhasez As Double

        ' 48 steps give a resolution of 2π/48, that is 7.5 degrees. If step 12 wins, the return
        ' value is 12/48*2π = π/2.
        iStep = 48

        For i As Integer = 0 To iStep - 1
            rEnergie = 0
            For k As Integer = 0 To UBound(plfmod_Knoten)
                ' plfmod_Knoten_Mapping turns a node number into its row in the result arrays.
                iKnoten = plfmod_Knoten_Mapping(plfmod_Knoten(k).Nummer)

                'X-Komponente

                iIndex = iKnoten * 3 * plfmod_Frequenz.Length + 0 * plfmod_Frequenz.Length + ifreq
                ' The index is row*3*F + direction*F + frequency. With F=100, row 2, direction X
                ' and frequency 5, it is 2*300+0+5 = 605.
                rAx = plfmod_UFs_Ampl(iIndex)
                ' The same offset i*2π/iStep is added to the stored phase of all three directions,
                ' so the whole node moves through one common time instant.
                rPhasex = plfmod_UFs_Phase(iIndex) + (i * 2) * PI / iStep

                'Y-Komponente

                iIndex = iKnoten * 3 * plfmod_Frequenz.Length + 1 * plfmod_Frequenz.Length + ifreq
                rAy = plfmod_UFs_Ampl(iIndex)
                rPhasey = plfmod_UFs_Phase(iIndex) + (i * 2) * PI / iStep

                'Z-Komponente

                iIndex = iKnoten * 3 * plfmod_Frequenz.Length + 2 * plfmod_Frequenz.Length + ifreq
                rAz = plfmod_UFs_Ampl(iIndex)
                rPhasez = plfmod_UFs_Phase(iIndex) + (i * 2) * PI / iStep

                'Summierte Energie
                rAll = (Sqrt(Pow(rAx * Cos(rPhasex), 2) + Pow(rAy * Cos(rPhasey), 2) + Pow((rAz) * Cos(rPhasez), 2)))
                ' Dividing by F scales every step equally, so it never changes which step wins.
                rAll = rAll / plfmod_Frequenz.Length
                rEnergie = rEnergie + rAll
            Next

            ' The comparison is strict, so on a tie the earliest step is kept.
            If rEnergie > rEnergieMax Then
                rEnergieMax = rEnergie
                rEnergieResult = i
            End If
        Next

        'Phasenwinkel der maximalen Energie zurückgeben:

        Return rEnergieResult / iStep * 2 * PI
    End Function


    'Die Prozedur erstellt eine gemittelte Frequenzgangkurve für die Darstellung in FormFRF.
    'Die Kurven werden dabei gemittelt, da die Rohkurve nicht sehr schön zu lesen ist.
    Public Sub plfmod_Summenfrequenzgang()
        '*** Definitionen füllen ***

        plfall_arrFREQ_Name = "Frequency [Hz]"

        ' These are the default labels for the averaged curves. When a single vertex is selected,
        ' the three amplitude labels are replaced by its number, but the phase labels keep the SUM
        ' text.
        plfall_arrGXXREL_Name = "TXX,SUM"
        plfall_arrGYYREL_Name = "TYY,SUM"
        plfall_arrGZZREL_Name = "TZZ,SUM"

        plfall_arrGXXRELPhase_Name = "TXX,SUM,Phase"
        plfall_arrGYYRELPhase_Name = "TYY,SUM,Phase"
        plfall_arrGZZRELPhase_Name = "TZZ,SUM,Phase"

        If Me.plfmod_FRFatVertex > -1 Then
            If Not plfall_arrGXXREL_Name = "" Then
                plfall_arrGXXREL_Name = "TXX," & Me.plfmod_FRFatVertex
            End If
            If Not plfall_arrGYYREL_Name = "" Then
                plfall_arrGYYREL_Name = "TYY," & Me.plfmod_FRFatVertex
            End If
            If Not plfall_arrGZZREL_Name = "" Then
                plfall_arrGZZREL_Name = "TZZ," & Me.plfmod_FRFatVertex
            End If
        End If

        ' ReDim without Preserve discards earlier curves, so each call rebuilds all seven arrays
        ' with F entries.
        ReDim plfall_arrFREQ(plfmod_Frequenz.Length - 1)
        ReDim plfall_arrGXXREL(plfmod_Frequenz.Length - 1)
        ReDim plfall_arrGYYREL(plfmod_Frequenz.Length - 1)
        ReDim plfall_arrGZZREL(plfmod_Frequenz.Length - 1)

        ReDim plfall_arrGXXRELPhase(plfmod_Frequenz.Length - 1)
        ReDim plfall_arrGYYRELPhase(plfmod_Frequenz.Length - 1)
        ReDim plfall_arrGZZRELPhase(plfmod_Frequenz.Length - 1)

        '*** Summierte Kurven ermitteln


        Dim rImag, rReal, rResult, rPhase As Double
        Dim iIndexKnoten, iKnoten, iIndex As Integer

        ' The local accumulators start at zero and collect the real and imaginary sums per
        ' direction and frequency.
        Dim rxR(plfmod_Frequenz.Length - 1), rxI(plfmod_Frequenz.Length - 1) As Double
        Dim ryR(plfmod_Frequenz.Length - 1), ryI(plfmod_Frequenz.Length - 1) As Double
        Dim rzR(plfmod_Frequenz.Length - 1), rzI(plfmod_Frequenz.Length - 1) As Double

        Dim SummierteKnoten = 0

        ' plfmod_FRFatVertex = -1 means no single vertex is selected, so the responses of many
        ' nodes are averaged. And binds tighter than Or here: a component counts if it is shown
        ' and only-selected is on, or whenever only-selected is off.
        If plfmod_FRFatVertex = -1 Then
            For iBau As Integer = 0 To plfmod_Bauteile.Length - 1
                If CBool(plfmod_Bauteile(iBau).bShow) And plfmod_FRFSumButOnlySelected _
                Or plfmod_FRFSumButOnlySelected = False Then
                    For i As Integer = 0 To plfmod_Knoten.Length - 1
                        ' Nodes are tied to a component by matching its Kurzname. A node therefore
                        ' counts once for every component that carries that name.
                        If plfmod_Knoten(i).Bauteil = plfmod_Bauteile(iBau).Kurzname Then  'Ausgabe mehrerer Knoten zusammen
                            iKnoten = plfmod_Knoten(i).Nummer
                            iIndexKnoten = plfmod_Knoten_Mapping(iKnoten)

                            SummierteKnoten = SummierteKnoten + 1

                            For iFreq As Integer = 0 To plfmod_Frequenz.Length - 1
                                '*** X ***
                                iIndex = iIndexKnoten * 3 * plfmod_Frequenz.Length + 0 * plfmod_Frequenz.Length + iFreq
                                ' Real and imaginary parts are summed separately. The average is
                                ' complex, so responses in opposite phase cancel rather than add.
                                rxR(iFreq) += plfmod_Real(iIndex)
                                rxI(iFreq) += plfmod_Imag(iIndex)

                                '*** Y ***
                                iIndex = iIndexKnoten * 3 * plfmod_Frequenz.Length + 1 * plfmod_Frequenz.Length + iFreq
                                ryR(iFreq) += plfmod_Real(iIndex)
                                ryI(iFreq) += plfmod_Imag(iIndex)

                                '*** Z ***
                                iIndex = iIndexKnoten * 3 * plfmod_Frequenz.Length + 2 * plfmod_Frequenz.Length + iFreq
                                rzR(iFreq) += plfmod_Real(iIndex)
                                rzI(iFreq) += plfmod_Imag(iIndex)
                            Next
                        End If
                    Next
                End If
            Next
        Else

            ' A single vertex is used directly through the mapping and counts as one node, so the
            ' averaging below leaves its values unchanged.
            iKnoten = Me.plfmod_FRFatVertex
            iIndexKnoten = plfmod_Knoten_Mapping(iKnoten)

            SummierteKnoten = SummierteKnoten + 1

            For iFreq As Integer = 0 To plfmod_Frequenz.Length - 1
                '*** X ***
                iIndex = iIndexKnoten * 3 * plfmod_Frequenz.Length + 0 * plfmod_Frequenz.Length + iFreq
                rxR(iFreq) += plfmod_Real(iIndex)
                rxI(iFreq) += plfmod_Imag(iIndex)

                '*** Y ***
                iIndex = iIndexKnoten * 3 * plfmod_Frequenz.Length + 1 * plfmod_Frequenz.Length + iFreq
                ryR(iFreq) += plfmod_Real(iIndex)
                ryI(iFreq) += plfmod_Imag(iIndex)

                '*** Z ***
                iIndex = iIndexKnoten * 3 * plfmod_Frequenz.Length + 2 * plfmod_Frequenz.Length + iFreq
                rzR(iFreq) += plfmod_Real(iIndex)
                rzI(iFreq) += plfmod_Imag(iIndex)
            Next

        End If

        'Die Kurvenpunkte wurden gerade summiert, nun werden sie noch geteilt, damit die Mittelwerte der Schwingungspunkte vorliegen:
        'Mittelwertbildung:

        If SummierteKnoten = 0 Then SummierteKnoten = 1
        ' Dividing by the node count gives the mean. The guard just above turns a count of zero
        ' into one, so when no node matched, every curve stays at zero instead of dividing by
        ' zero.
        For i As Integer = 0 To rxR.Length - 1
            rxR(i) = rxR(i) / SummierteKnoten
            rxI(i) = rxI(i) / SummierteKnoten
            ryR(i) = ryR(i) / SummierteKnoten
            ryI(i) = ryI(i) / SummierteKnoten
            rzR(i) = rzR(i) / SummierteKnoten
            rzI(i) = rzI(i) / SummierteKnoten
        Next

        ' For each frequency, the mean complex value is turned into a magnitude and a phase. The
        ' phase is the Acos of real/magnitude, negated when the imaginary part is negative, then
        ' lifted into 0..2π. For example real=-1, imag=0 gives π, and real=1, imag=-1 gives -π/4,
        ' which becomes 7π/4.
        For iFreq As Integer = 0 To rzR.Length - 1

            plfall_arrFREQ(iFreq) = plfmod_Frequenz(iFreq)

            rReal = rxR(iFreq)
            rImag = rxI(iFreq)
            rResult = Sqrt(rReal * rReal + rImag * rImag)

            ' A nonzero real part implies a magnitude above zero, so the division is defined. A
            ' zero real part is handled as a special case: π/2 for a positive imaginary part, 3π/2
            ' for a negative one, and 0 when both are zero.
            If Not rReal = 0 Then
                If rImag >= 0 Then
                    rPhase = Acos(rReal / rResult)
                Else
                    rPhase = -1 * Acos(rReal / rResult)
                End If
                If rPhase < 0 Then rPhase += 2 * PI
            Else
                If rImag > 0 Then rPhase = PI / 2
                If rImag < 0 Then rPhase = PI + PI / 2
                If rImag = 0 Then rPhase = 0 '(Eigentlich nicht definiert)
            End If

            rPhase = Phase_im_Intervall_2PI(rPhase) 'Phasenlage auf Intervall 0..2Pi umrechnen


            plfall_arrGXXREL(iFreq) = rResult
            plfall_arrGXXRELPhase(iFreq) = rPhase

            If rResult <= 0 Then rResult = 0.000000001

            rReal = ryR(iFreq)
            rImag = ryI(iFreq)
            rResult = Sqrt(rReal * rReal + rImag * rImag)

            ' Same magnitude and phase logic for the Y direction.
            If Not rReal = 0 Then
                If rImag >= 0 Then
                    rPhase = Acos(rReal / rResult)
                Else
                    rPhase = -1 * Acos(rReal / rResult)
                End If
                If rPhase < 0 Then rPhase += 2 * PI
            Else
                If rImag > 0 Then rPhase = PI / 2
                If rImag < 0 Then rPhase = PI + PI / 2
                If rImag = 0 Then rPhase = 0 '(Eigentlich nicht definiert)
            End If

            rPhase = Phase_im_Intervall_2PI(rPhase) 'Phasenlage auf Intervall 0..2Pi umrechnen

            plfall_arrGYYREL(iFreq) = rResult
            plfall_arrGYYRELPhase(iFreq) = rPhase

            rReal = rzR(iFreq)
            rImag = rzI(iFreq)
            rResult = Sqrt(rReal * rReal + rImag * rImag)

            ' Same magnitude and phase logic for the Z direction.
            If Not rReal = 0 Then
                If rImag >= 0 Then
                    rPhase = Acos(rReal / rResult)
                Else
                    rPhase = -1 * Acos(rReal / rResult)
                End If
                If rPhase < 0 Then rPhase += 2 * PI
            Else
                If rImag > 0 Then rPhase = PI / 2
                If rImag < 0 Then rPhase = PI + PI / 2
                If rImag = 0 Then rPhase = 0 '(Eigentlich nicht definiert)
            End If

            rPhase = Phase_im_Intervall_2PI(rPhase) 'Phasenlage auf Intervall 0..2Pi umrechnen

            plfall_arrGZZREL(iFreq) = rResult
            plfall_arrGZZRELPhase(iFreq) = rPhase
        Next

        ' Drawing is triggered only after all seven arrays are filled, because FormFRF reads them
        ' from this form.
        FormFRF.plfall_ZeichneFRF()

    End Sub


    ''' <summary>
    ''' Acts only in plfmod display mode. The window is shown with this form as owner, and only if
    ''' it is not already visible.
    ''' </summary>
    Private Sub LinkingFRFResultsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MENU_plfmod_LinkingFRFResults.Click
        'Das Fenster wird angezeigt, mit dem die Beziehung zwischen den FRF-Ergebnissen und zugehörigen UFs zugewiesen wird
        If Not plfall_iDisplayMode = eDisplaymode.plfmod Then Exit Sub

        If Form_FRFLinking_plfsim.Visible = False Then
            Form_FRFLinking_plfsim.Show(Me)
            Form_FRFLinking_plfsim.BringToFront()
        End If
    End Sub

    'Der Button (im Kontext-Menu) öffnet das Fenster zum Speichern der aktuellen Blickrichtung als Standardansicht.
    Private Sub SetStandardViewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MENU_plfsim_SetStandardView.Click
        ' Shows the window only when it is hidden; calling Show again on a visible window would
        ' have no effect anyway.
        If Form_plfsim_SavePosition.Visible = False Then
            Form_plfsim_SavePosition.Show(Me)
            Form_plfsim_SavePosition.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' This second menu entry, for plfmod, opens the same save-position window as the plfsim entry.
    ''' </summary>
    Private Sub SetStandardViewToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MENU_plfmod_SetStandardView.Click
        If Form_plfsim_SavePosition.Visible = False Then
            Form_plfsim_SavePosition.Show(Me)
            Form_plfsim_SavePosition.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Setzt die Standardansicht anhand der gespeicherten Kameravariablen.
    ''' </summary>
    ''' <param name="bOnlyZoom">Bei True wird der Orientierungsmodus nicht aktualisiert.</param>
    ''' <remarks></remarks>
    Public Sub Set_Standard_View(bOnlyZoom As Boolean)
        'Orientierungsmodus aktualisieren

        If Not bOnlyZoom Then
            ' Orientation mode 0 selects Z-up and 1 selects Y-up; any other value leaves the
            ' current mode unchanged.
            If plfall_OrientationMode = 0 Then VP.OrientationMode = orientationType.UpAxisZ
            If plfall_OrientationMode = 1 Then VP.OrientationMode = orientationType.UpAxisY
        End If

        ' The plfsrf branch fits only the first viewport and does not adjust the near and far
        ' planes. The other branch adjusts the planes first and then fits the whole control.
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then

            'Sind alle View-Parameter Null, wird die Vorgabeansicht gesetzt.
            If plfall_StandardView_CameraRotationX = 0 And plfall_StandardView_CameraRotationY = 0 And
            plfall_StandardView_CameraRotationZ = 0 And plfall_StandardView_CameraRotationW = 0 And
            plfall_StandardView_CameraTargetX = 0 And plfall_StandardView_CameraTargetY = 0 And
            plfall_StandardView_CameraTargetZ = 0 And plfall_StandardView_CameraDistance = 0 Then

                ' When all eight stored camera values are zero, no view has been saved, so a
                ' trimetric view is used instead.
                VP.SetView(viewType.Trimetric, True, False)
            Else
                ' The stored quaternion, target and distance are written to the camera.
                ' UpdateLocation and UpdateMatrices then rebuild its position and matrices from
                ' them, so the new values take effect.
                VP.Camera.Rotation.X = plfall_StandardView_CameraRotationX
                VP.Camera.Rotation.Y = plfall_StandardView_CameraRotationY
                VP.Camera.Rotation.Z = plfall_StandardView_CameraRotationZ
                VP.Camera.Rotation.W = plfall_StandardView_CameraRotationW

                VP.Camera.Target.X = plfall_StandardView_CameraTargetX
                VP.Camera.Target.Y = plfall_StandardView_CameraTargetY
                VP.Camera.Target.Z = plfall_StandardView_CameraTargetZ

                VP.Camera.Distance = plfall_StandardView_CameraDistance

                VP.Camera.UpdateLocation()
                VP.Camera.UpdateMatrices()
            End If
            'Bei leerer Grafik soll keine Ansicht zentriert werden.
            If VP.Entities.Count > 0 Then
                ' After fitting, the view is zoomed out by a stored factor, which differs for
                ' perspective and orthographic projection.
                VP.Viewports(0).ZoomFit(False)
                If VP.Camera.ProjectionMode = projectionType.Perspective Then
                    VP.ZoomOut(plfall_StandardView_ZoomOut_Perspective)
                Else
                    VP.ZoomOut(plfall_StandardView_ZoomOut_Ortho)
                End If
            End If
        Else

            'Sind alle View-Parameter Null, wird die Vorgabeansicht gesetzt.
            If plfall_StandardView_CameraRotationX = 0 And plfall_StandardView_CameraRotationY = 0 And
            plfall_StandardView_CameraRotationZ = 0 And plfall_StandardView_CameraRotationW = 0 And
            plfall_StandardView_CameraTargetX = 0 And plfall_StandardView_CameraTargetY = 0 And
            plfall_StandardView_CameraTargetZ = 0 And plfall_StandardView_CameraDistance = 0 Then

                VP.SetView(viewType.Trimetric, True, False)
            Else
                VP.Camera.Rotation.X = plfall_StandardView_CameraRotationX
                VP.Camera.Rotation.Y = plfall_StandardView_CameraRotationY
                VP.Camera.Rotation.Z = plfall_StandardView_CameraRotationZ
                VP.Camera.Rotation.W = plfall_StandardView_CameraRotationW

                VP.Camera.Target.X = plfall_StandardView_CameraTargetX
                VP.Camera.Target.Y = plfall_StandardView_CameraTargetY
                VP.Camera.Target.Z = plfall_StandardView_CameraTargetZ

                VP.Camera.Distance = plfall_StandardView_CameraDistance

                VP.Camera.UpdateLocation()
                VP.Camera.UpdateMatrices()
            End If
            'Bei leerer Grafik soll keine Ansicht zentriert werden.
            If VP.Entities.Count > 0 Then
                VP.AdjustNearAndFarPlanes()
                VP.ZoomFit()
                If VP.Camera.ProjectionMode = projectionType.Perspective Then
                    VP.ZoomOut(plfall_StandardView_ZoomOut_Perspective)
                Else
                    VP.ZoomOut(plfall_StandardView_ZoomOut_Ortho)
                End If
            End If
        End If

        ' The redraw happens in every case, including when the graphic is empty and no zoom was
        ' applied.
        VP.Invalidate()

    End Sub

    ''' <summary>
    ''' Animation beenden: Die vorherige Darstellung (Drehen bzw. Planfräsen) wird wiederhergestellt.
    ''' </summary>
    ''' <remarks>Die Daten stehen noch bereit und müssen nicht erneut eingelesen werden.</remarks>
    Public Sub plfsrf_Overview()

        'Wenn der Winkeldarstellung_alterWert von dem aktuellen Winkeldarstellungwert abweicht,
        'wird beim Rückkehren der alte Wert restauriert und neu gezeichnet.

        If plfsrf_Drehen_Winkeldarstellung_alterWert <> plfsrf_Drehen_Winkeldarstellung Then
            ' Restores the angle-display value saved by plfsrf_AnimationControl. The VBO is
            ' rebuilt only for the three turning processes, because face milling does not depend
            ' on this angle.
            plfsrf_Drehen_Winkeldarstellung = plfsrf_Drehen_Winkeldarstellung_alterWert
            If (plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen) Or (plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen) Or (plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen) Then
                plfsrf_CreateVBO(False)
                VP.Invalidate()
            End If

        End If

        'Beim Planfräsen mit Bildausschnitt werden die vorherigen Grenzen wiederhergestellt.
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen And Form_plfsrf.plfsrf_Planfraesen_IsCropped = True Then

            'Wiederherstellung der vorherigen Grenzen
            plfsrf_Planfraesen_CropX0 = Form_plfsrf.plfsrf_Planfraesen_CropX0_old
            ' The crop bounds come back from the _old copies held by Form_plfsrf, which undoes the
            ' zeroing done in plfsrf_AnimationControl.
            plfsrf_Planfraesen_CropX1 = Form_plfsrf.plfsrf_Planfraesen_CropX1_old
            plfsrf_Planfraesen_CropY0 = Form_plfsrf.plfsrf_Planfraesen_CropY0_old
            plfsrf_Planfraesen_CropY1 = Form_plfsrf.plfsrf_Planfraesen_CropY1_old

            ' The pixel selection rectangle is restored as well, so that the display-range
            ' calculation that follows can use it.
            Form_plfsrf.iAuswahl_Pixel_X0 = Form_plfsrf.iAuswahl_Pixel_X0_old
            Form_plfsrf.iAuswahl_Pixel_Y0 = Form_plfsrf.iAuswahl_Pixel_Y0_old
            Form_plfsrf.iAuswahl_Pixel_Breite = Form_plfsrf.iAuswahl_Pixel_Breite_old
            Form_plfsrf.iAuswahl_Pixel_Hoehe = Form_plfsrf.iAuswahl_Pixel_Hoehe_old

            'Das veranlasst Form_plfsrf zur Berechnung des Darstellungsbereiches
            Form_plfsrf.plfsrf_Berechnung_Darstellungsbereich(True)
            'Das Redrawing veranlassen:
            plfsrf_Linien_und_Kraefte_zeichnen(False)

            ' The visibility of entity 6 follows plfsrf_bAnimationControl, which is read here
            ' before it is reset below. The count check keeps index 6 in range.
            If VP.Entities.Count >= 7 Then
                If plfsrf_bAnimationControl = True Then
                    VP.Entities(6).Visible = True
                Else
                    VP.Entities(6).Visible = False
                End If
            End If

            VP.Invalidate()
        End If

        ' Clears the running state and releases toolbar button 5 (Start).
        plfall_AnimationRunning = False
        VP.ToolBar.Buttons(5).Pushed = False 'Start
        plfsrf_bAnimationControl = False
        ' The time and frame labels are cleared only when plfsrf_isAnimation is false.
        If Not plfsrf_isAnimation Then
            Form_plfsrf.LB_Time.Text = ""
            Form_plfsrf.LB_Frames.Text = ""
        End If

        'Werkzeugdarstellungen ausblenden
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or
            plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
            ' Entities 2 and 3 are the tool displays. The count check prevents an out-of-range
            ' index on a scene with fewer entities.
            If VP.Entities.Count >= 4 Then

                VP.Entities(2).Visible = False
                VP.Entities(3).Visible = False
            End If
        End If

        Form_plfsrf.plfsrf_Vollansicht()
        Form_plfsrf.Invalidate()
    End Sub


    'Schaltet die Animationssteuerung der Prozessvisualisierung an bzw. aktualisiert die Anzeige von Zeit und Frame.
    Public Sub plfsrf_AnimationControl()
        'Der Wert wird beim Zurückkehren aus der Animation wieder hergestellt
        plfsrf_Drehen_Winkeldarstellung_alterWert = plfsrf_Drehen_Winkeldarstellung
        ' For these four processes, the angle display is forced to 0 during the animation. The
        ' undeformed and deformed tool entities are shown according to their flags.
        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or
            plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then

            plfsrf_Drehen_Winkeldarstellung = 0

            If VP.Entities.Count >= 4 Then

                If plfsrf_ShowUndeformedTool = True Then
                    VP.Entities(2).Visible = True
                Else
                    VP.Entities(2).Visible = False
                End If

                If plfsrf_ShowDeformedTool = True Then
                    VP.Entities(3).Visible = True
                Else
                    VP.Entities(3).Visible = False
                End If
            End If
        End If

        ' If control is already on, the labels are only refreshed and the section checkboxes
        ' hidden. Otherwise the flag is set, the labels are made visible and the full view is
        ' drawn.
        If plfsrf_bAnimationControl = True Then
            Form_plfsrf.LB_Time.Visible = True
            Form_plfsrf.LB_Frames.Visible = True
            Form_plfsrf.LB_Mitte.Visible = True
            Form_plfsrf.CB_KeinSchnitt.Visible = False
            Form_plfsrf.CB_Schnitt1.Visible = False
            Form_plfsrf.CB_Schnitt2.Visible = False
            Form_plfsrf.CB_Viereckvoll.Visible = False
            Form_plfsrf.CB_ViereckSchnitt.Visible = False

            ' Shows "current time s / last time s" with three decimals and "frame / last index".
            ' Both need a non-empty plfsrf_Frames and a plfsrf_iFrameNumber within its bounds.
            Form_plfsrf.LB_Time.Text = Format(plfsrf_Frames(plfsrf_iFrameNumber).time, "0.000") & " s / " & Format(plfsrf_Frames(plfsrf_Frames.Length - 1).time, "0.000") & " s"
            Form_plfsrf.LB_Mitte.Text = ""
            Form_plfsrf.LB_Frames.Text = (plfsrf_iFrameNumber) & " / " & (plfsrf_Frames.Length - 1)

        Else
            ' Setting the flag here means the next call takes the refresh-only branch.
            plfsrf_bAnimationControl = True
            'Anschalten:

            Form_plfsrf.LB_Time.Visible = True
            Form_plfsrf.LB_Frames.Visible = True
            Form_plfsrf.LB_Mitte.Visible = True
            Form_plfsrf.plfsrf_Vollansicht()
            Form_plfsrf.LB_Time.Text = Format(plfsrf_Frames(plfsrf_iFrameNumber).time, "0.000") & " s / " & Format(plfsrf_Frames(plfsrf_Frames.Length - 1).time, "0.000") & " s"
            Form_plfsrf.LB_Mitte.Text = ""
            Form_plfsrf.LB_Frames.Text = (plfsrf_iFrameNumber) & " / " & (plfsrf_Frames.Length - 1)
        End If

        If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Or plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or
            plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
            plfsrf_Drehen_Winkeldarstellung = 0

            ' Crop bounds of 0 remove any cropping, and the VBO is then rebuilt from the full
            ' data. plfsrf_Overview later restores the previous bounds.
            plfsrf_Planfraesen_CropX0 = 0
            plfsrf_Planfraesen_CropX1 = 0
            plfsrf_Planfraesen_CropY0 = 0
            plfsrf_Planfraesen_CropY1 = 0

            plfsrf_CreateVBO(False)
            VP.Invalidate()


        End If

    End Sub

End Class
