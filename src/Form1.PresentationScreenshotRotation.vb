' Switches the main form into and out of a borderless full-screen presentation layout, swaps the
' viewport's colour theme while the screenshot window is open, and drives a back-and-forth camera
' rotation from a timer. Each mode saves the state it overwrites into form fields at its start,
' and the matching end call puts that state back, so start and end calls must be paired. Rotation
' works in two stages: view_PrepareRotationAngles fills view_lRotationAngles with per-tick angle
' increments, and Timer_Rotate_Tick applies one increment every 20 ms, wrapping round to the start
' of the list. The context-menu Opening handlers refresh checkmark icons from Boolean flags. The
' remaining types are enums and structures used by the rest of Form1.
Imports System.ComponentModel
Imports System.Math
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Presentation Mode"
    ''' <summary>
    ''' Members carry the implicit values 0 to 5, so converting one to an integer gives its position
    ''' in the list, not the percentage written in its name.
    ''' </summary>
    Protected Friend Enum eTransparency
        _000p
        _020p
        _040p
        _060p
        _080p
        _100p
    End Enum
    ''' <summary>
    ''' Saves the viewport's context menu and the current fullscreen flag before overwriting them,
    ''' so ter_PresentationMode_End can restore both; Start and End must alternate, because a second
    ''' Start would save the presentation-mode values themselves.
    ''' </summary>
    Protected Friend Sub ter_PresentationMode_Start()
        ter_BackupContextMenuStrip = VP.ContextMenuStrip
        VP.ContextMenuStrip = Nothing
        ter_bPresentationModeBackupFullscreen = ter_bFullscreen
        ter_bFullscreen = True
        ' Collapsing Panel2 together with the forced fullscreen flag lets the viewport side of the
        ' split container take the whole screen.
        SplitContainer1.Panel2Collapsed = True
        ' Toolbar buttons 11 and 12 are visible only during presentation mode;
        ' ter_PresentationMode_End hides the same two indices, so both methods must change
        ' together if the toolbar order changes.
        VP.ToolBar.Buttons(11).Visible = True
        VP.ToolBar.Buttons(12).Visible = True
        ' Applying the flag with True backs up the window's current state and bounds inside
        ' ter_SetFullscreenMode before the form is resized.
        ter_SetFullscreenMode(ter_bFullscreen)
        VP.Invalidate()
        ' DoEvents lets the pending resize and repaint be processed before the caller continues,
        ' so the new layout is on screen by the time this returns.
        Application.DoEvents()
    End Sub
    Protected Friend Sub ter_PresentationMode_End()
        ' Restores the flag saved at Start, so a window that was already fullscreen before
        ' presentation mode stays fullscreen afterwards.
        ter_bFullscreen = ter_bPresentationModeBackupFullscreen
        SplitContainer1.Panel2Collapsed = False
        ' With a restored flag of False, this puts back the window state and bounds saved by the
        ' most recent call with True.
        ter_SetFullscreenMode(ter_bFullscreen)
        VP.ToolBar.Buttons(11).Visible = False
        VP.ToolBar.Buttons(12).Visible = False
        VP.ContextMenuStrip = ter_BackupContextMenuStrip
        VP.Invalidate()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' True saves WindowState and Bounds and turns the form into a borderless window covering the
    ''' primary screen; False restores the border and the saved values. The backup fields are
    ''' overwritten on every True call, so False always restores what was current at the latest True
    ''' call.
    ''' </summary>
    Protected Friend Sub ter_SetFullscreenMode(ByVal bFullscreen As Boolean)
        If bFullscreen Then
            ter_WindowStateBackup = Me.WindowState
            ter_BoundsBackup = Me.Bounds
            ' The state is set to Normal before Bounds is assigned, because a form left maximized
            ' keeps its maximized size and the screen bounds below would not take effect.
            Me.WindowState = FormWindowState.Normal
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            ' Uses the full bounds of the primary screen, including the taskbar area, regardless
            ' of which monitor the form was on.
            Me.Bounds = Screen.PrimaryScreen.Bounds
        Else
            ' The sizable border comes back before state and bounds are restored, so the restored
            ' window gets its frame again.
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Me.WindowState = ter_WindowStateBackup
            Me.Bounds = ter_BoundsBackup
            If Me.WindowState = FormWindowState.Maximized Then
                Me.Size = Me.MinimumSize
            End If
        End If
    End Sub

#End Region

#Region "Screenshot"
    ''' <summary>
    ''' Prepares the viewport for choosing a screenshot area and opens Form_Screenshot owned by this
    ''' form. The current colour theme is saved in view_iBackupColorTheme and replaced by White
    ''' until view_Screenshot_End restores it. bFindScreenshotArea is only stored in
    ''' plfsim_FindScreenshotArea for other code to read.
    ''' </summary>
    Private Sub view_Screenshot_Start(ByVal bFindScreenshotArea As Boolean)
        'Startwerte vorgeben, falls diese Werte noch nicht bestimmt wurden:
        If view_iScreenshot_BorderLeft = -1 AndAlso view_iScreenshot_BorderRight = -1 AndAlso view_iScreenshot_BorderRight = -1 AndAlso view_iScreenshot_BorderBottom = -1 Then
            ' A value of -1 in the border fields marks them as not yet set; only then are they
            ' filled with view_iScreenshot_InitialBorder, so later sessions keep the borders from
            ' earlier ones.
            view_iScreenshot_BorderLeft = view_iScreenshot_InitialBorder
            view_iScreenshot_BorderRight = view_iScreenshot_InitialBorder
            view_iScreenshot_BorderTop = view_iScreenshot_InitialBorder
            view_iScreenshot_BorderBottom = view_iScreenshot_InitialBorder
        End If

        ' Clears hover and drag state (-1 meaning no border line under the mouse), so each session
        ' begins with nothing selected and no button considered held.
        view_iLineUnderMouse = -1
        view_bMouseDown = False
        view_bShowScreenshotArea = True
        ' Called after the defaults are assigned, so on a first session it works on the initial
        ' border values rather than on -1.
        Call view_CheckScreenshotBorder()

        ' The backup must be taken before the theme is overwritten; calling Start twice without
        ' End would save White as the theme to restore.
        view_iBackupColorTheme = plfall_ColorTheme
        plfall_ColorTheme = eColorTheme.White
        ' The new theme reaches the viewport only through plfall_SetBackgroundAndStyle and the
        ' invalidate that follows.
        Call plfall_SetBackgroundAndStyle(True)
        Me.VP.Invalidate()

        ' Stored before the window is shown, so the value is already in place when Form_Screenshot
        ' opens.
        plfsim_FindScreenshotArea = bFindScreenshotArea
        ' Both branches end with Form_Screenshot shown with this form as owner and brought to the
        ' front; a window that is already open is closed and opened again rather than just
        ' activated.
        If Not Form_Screenshot.Visible Then
            Form_Screenshot.Show(Me)
            Form_Screenshot.BringToFront()
        Else
            Form_Screenshot.Hide()
            Form_Screenshot.Close()
            Form_Screenshot.Show(Me)
            Form_Screenshot.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Restores the theme saved by view_Screenshot_Start and turns off the area overlay; it does
    ''' not close Form_Screenshot.
    ''' </summary>
    Protected Friend Sub view_Screenshot_End()
        view_bShowScreenshotArea = False
        plfall_ColorTheme = view_iBackupColorTheme
        Call plfall_SetBackgroundAndStyle(True)
        Me.VP.Invalidate()
    End Sub

#End Region

#Region "Rotation"
    ''' <summary>
    ''' Fills view_lRotationAngles with one camera rotation increment per 20 ms timer tick, covering
    ''' one full back-and-forth swing, and flips plfall_bRotationDirection so the next call swings
    ''' the other way first. The increments follow one cosine period, so over the whole list they
    ''' add up to zero and the camera is back at its starting view after every cycle.
    ''' </summary>
    Private Sub view_PrepareRotationAngles()
        view_iRotationAngleIndex = 0

        ' Negative values mean unset: the time falls back to 5 and the peak angle to the value of
        ' plfsrf_Punktgroesse.
        If plfall_iRotationTime < 0 Then plfall_iRotationTime = 5
        If plfall_iRotationAngle < 0 Then plfall_iRotationAngle = plfsrf_Punktgroesse
        '-----------------------------------------------------------------------------------------------------------------------
        Dim iAnzahlRotationAngles As Integer
        ' weight cancels out, because the normalisation below divides by a sum that contains the
        ' same factor; it has no effect on the final values.
        Dim weight As Double
        ' Holds the sum of the first quarter-period of increments; it is used as the divisor for
        ' normalisation.
        Dim time As Double
        '-----------------------------------------------------------------------------------------------------------------------
        iAnzahlRotationAngles = (CInt(0.5 * plfall_iRotationTime / 0.02) \ 2) * 2 'Gerade Zahl, durch 2 teilbar
        ' The count N is T/0.02 halved and rounded down to an even number: T = 5 gives 0.5*5/0.02
        ' = 125, then 125 \ 2 = 62, so N = 124. A time small enough to give 0 is raised to 1, the
        ' only possible odd count, so the division below never divides by zero.
        If iAnzahlRotationAngles = 0 Then iAnzahlRotationAngles = 1
        '-----------------------------------------------------------------------------------------------------------------------
        view_lRotationAngles.Clear()
        '-----------------------------------------------------------------------------------------------------------------------
        weight = 1 / iAnzahlRotationAngles
        Dim KorrekturFaktor As Double
        KorrekturFaktor = 1.0
        ' Direction False gives a factor of -1; the flag is toggled right after, so successive
        ' calls start the swing in opposite directions.
        If plfall_bRotationDirection = False Then KorrekturFaktor = -1.0
        plfall_bRotationDirection = Not plfall_bRotationDirection 'Bei jedem Aufruf dieser Funktion wird die Rotationsrichtung geändert
        '-----------------------------------------------------------------------------------------------------------------------
        'Zunächst werden die Rotationswinkel ohne Korrekturfaktoren gespeichert:
        For i As Integer = 0 To 2 * iAnzahlRotationAngles - 1
            ' Entry i is cos(i*pi/N), and the 2N entries span one full period; with N = 124 there
            ' are 248 entries, which at 20 ms per tick last 4.96 s, close to the 5 s rotation
            ' time.
            view_lRotationAngles.Add(KorrekturFaktor * Cos(i / (2 * iAnzahlRotationAngles) * 2 * PI) * weight)
        Next
        '-----------------------------------------------------------------------------------------------------------------------
        'Die Werte werden aufaddiert: Anschließend ist die Summe < 1 (da in jedem Schritt die Kosinus-Wichtung vorgenommen wurde)
        time = 0
        ' Sums indices 0 to N/2, the quarter period from cos 0 = 1 down to cos(pi/2) = 0, where
        ' every increment has the same sign; the running camera angle reaches its peak at the end
        ' of this stretch.
        For i As Integer = 0 To (iAnzahlRotationAngles \ 2)
            time = time + view_lRotationAngles(i)
        Next
        '-----------------------------------------------------------------------------------------------------------------------
        'Die Summe ist noch nicht exakt auf 1 normiert, daher wird sie auf 1 normiert (siehe Korrekturfaktor):
        Dim korrekturFaktor2 As Double
        ' Divides the wanted peak angle by the quarter sum; since time already contains
        ' KorrekturFaktor and weight, both cancel in the result.
        korrekturFaktor2 = plfall_iRotationAngle / time

        'Die Rotationswinkel erhalten noch einen kleinen, anscheinend erforderlichen Korrekturfaktor und werden auf 1 normiert:
        For i As Integer = 0 To 2 * iAnzahlRotationAngles - 1
            ' Multiplying by KorrekturFaktor again leaves each entry at KorrekturFaktor *
            ' plfall_iRotationAngle * cos(i*pi/N) / S, where S is the quarter sum of the plain
            ' cosines. The first N/2+1 increments therefore add up to exactly plus or minus
            ' plfall_iRotationAngle, and the camera then swings back past the start to about the
            ' opposite peak before returning.
            view_lRotationAngles(i) = view_lRotationAngles(i) * (korrekturFaktor2 * KorrekturFaktor)
        Next
        '-----------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Rebuilds the angle list from the current time and angle settings, picks the axis and runs
    ''' the timer. Each start begins at index 0 and in the opposite direction from the last start.
    ''' Ticks rotate the camera only while view_bRotationIsRunning is True, and this method leaves
    ''' that flag as it is.
    ''' </summary>
    Private Sub view_StartRotation()
        'Diese Funktion wird nach Drücken des Start-Buttons aufgerufen

        'Hier sind nur Eigenschaften zum Start und Laufzeit wichtig.
        'Diese Eigenschaften sind in der Funktion Ribbon_plfall_Rotation_TextBoxt_TextChanged geändert, d.h.
        'wenn man in der Textbox etwas ändert wird automatisch gestoppt.
        view_iRotationAngleIndex = 0

        view_PrepareRotationAngles() 'Die Rotationswinkel neu bestimmen
        Select Case plfall_iRotationAxis
            ' Axis 0 follows the viewport's up axis. With any other OrientationMode, and for any
            ' plfall_iRotationAxis outside 0 to 3, view_RotationAxis keeps its previous value.
            Case 0 'Drehung um die Hochachse
                If VP.OrientationMode = orientationType.UpAxisY Then view_RotationAxis = New Vector3D(0, 1, 0)
                If VP.OrientationMode = orientationType.UpAxisZ Then view_RotationAxis = New Vector3D(0, 0, 1)

            Case 1 'x-Achsen-Drehung
                view_RotationAxis = New Vector3D(1, 0, 0)

            Case 2 'y-Achsen-Drehung
                view_RotationAxis = New Vector3D(0, 1, 0)

            Case 3 'z-Achsen-Drehung
                view_RotationAxis = New Vector3D(0, 0, 1)

        End Select
        '---------------------------------------------------------------------------------------------------------------------------------------------
        Timer_Rotate.Interval = 20

        'Rotation starten:
        Timer_Rotate.Enabled = True
        ' The 20 ms interval matches the 0.02 s step used to size the angle list; changing one
        ' without the other changes the swing period.
        Timer_Rotate.Start()
        '-----------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Clears the running flag as well as stopping the timer, so a tick that is already queued does
    ''' nothing.
    ''' </summary>
    Private Sub view_StopRotation()
        view_bRotationIsRunning = False
        'Rotation anhalten:
        Timer_Rotate.Enabled = False
        Timer_Rotate.Stop()

    End Sub

    ''' <summary>
    ''' Applies one increment per tick and then advances the index; after the last entry the index
    ''' wraps to 0, so the swing repeats until view_StopRotation is called. Stopping at a cycle
    ''' boundary leaves the original view, while stopping mid-cycle leaves the camera turned.
    ''' </summary>
    Private Sub Timer_Rotate_Tick(sender As Object, e As EventArgs) Handles Timer_Rotate.Tick
        'Mit jedem Timertick wird der Viewport so gedreht, dass ein Eindruck der Rotation entsteht:

        If view_bRotationIsRunning = False Then Exit Sub
        ' Lists with 0 or 1 entries are ignored; view_PrepareRotationAngles always produces at
        ' least 2, since N is at least 1 and the list holds 2N entries.
        If view_lRotationAngles.Count <= 1 Then Exit Sub
        If view_iRotationAngleIndex <= 0 Then view_iRotationAngleIndex = 0
        ' Wraps an index left past the end, for example after the list was rebuilt with fewer
        ' entries for a shorter rotation time.
        If view_iRotationAngleIndex > view_lRotationAngles.Count - 1 Then view_iRotationAngleIndex = 0

        ' Rotates about the axis chosen by the last view_StartRotation, by the signed increment
        ' for this tick.
        VP.RotateCamera(view_RotationAxis, view_lRotationAngles(view_iRotationAngleIndex), False)
        VP.Invalidate()
        view_iRotationAngleIndex = view_iRotationAngleIndex + 1

    End Sub

    ''' <summary>
    ''' Any click on MenuStrip2 stops a running rotation.
    ''' </summary>
    Private Sub MenuStrip2_Click(sender As Object, e As EventArgs) Handles MenuStrip2.Click
        view_StopRotation()
    End Sub

#End Region

    ''' <summary>
    ''' Just before the menu appears, each item gets either the checkmark icon or the empty icon
    ''' from its Boolean flag, so the icons show the state at that moment; the flags, not the menu
    ''' items, hold the state.
    ''' </summary>
    Private Sub CMS_plfsim_Opening(sender As Object, e As CancelEventArgs) Handles CMS_plfsim.Opening
        If TSM_plfsim_ShowResultsChecked = True Then
            TSM_plfsim_ShowResults.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_ShowResults.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_ShowFRFChecked = True Then
            TSM_plfsim_ShowFRF.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_ShowFRF.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_ShowGroupsChecked = True Then
            TSM_plfsim_ShowGroups.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_ShowGroups.Image = My.Resources.Icon32x32_Empty
        End If

        If TSM_plfsim_FEMeshChecked = True Then
            TSM_plfsim_FEMesh.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_FEMesh.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_FiniteElementColorsOffChecked = True Then
            TSM_plfsim_FiniteElementColorsOff.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_FiniteElementColorsOff.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_FiniteElementColorsDisplacementChecked = True Then
            TSM_plfsim_FiniteElementColorsDisplacement.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_FiniteElementColorsDisplacement.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_FiniteElementColorsStressChecked = True Then
            TSM_plfsim_FiniteElementColorsStress.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_FiniteElementColorsStress.Image = My.Resources.Icon32x32_Empty
        End If

        If TSM_plfsim_UndeformedStructureChecked = True Then
            TSM_plfsim_UndeformedStructure.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_UndeformedStructure.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_DeformedStructureChecked = True Then
            TSM_plfsim_DeformedStructure.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_DeformedStructure.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_ShowEdgesofHiddenPartsChecked = True Then
            TSM_plfsim_ShowEdgesofHiddenParts.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_ShowEdgesofHiddenParts.Image = My.Resources.Icon32x32_Empty
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the icons the same way for the plfmod menu, from the TSM_plfmod flags.
    ''' </summary>
    Private Sub CMS_plfmod_Opening(sender As Object, e As CancelEventArgs) Handles CMS_plfmod.Opening
        If TSM_plfmod_ShowResultsChecked = True Then
            TSM_plfmod_ShowResults.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_ShowResults.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfmod_ShowFRFChecked = True Then
            TSM_plfmod_ShowFRF.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_ShowFRF.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfmod_ShowGroupsChecked = True Then
            TSM_plfmod_ShowGroups.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_ShowGroups.Image = My.Resources.Icon32x32_Empty
        End If

        If TSM_plfmod_UndeformedStructureChecked = True Then
            TSM_plfmod_UndeformedStructure.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_UndeformedStructure.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfmod_MeasuringPointsChecked = True Then
            TSM_plfmod_MeasuringPoints.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_MeasuringPoints.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfmod_MeasuringPointLabelsChecked = True Then
            TSM_plfmod_MeasuringPointLabels.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_MeasuringPointLabels.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfmod_MeasuringPointCoordinatesChecked = True Then
            TSM_plfmod_MeasuringPointCoordinates.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_MeasuringPointCoordinates.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfmod_FacesChecked = True Then
            TSM_plfmod_Faces.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfmod_Faces.Image = My.Resources.Icon32x32_Empty
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the icons the same way for the plfsrf menu, from the TSM_plfsrf flags.
    ''' </summary>
    Private Sub CMS_plfsrf_Opening(sender As Object, e As CancelEventArgs) Handles CMS_plfsrf.Opening
        If TSM_plfsrf_OverviewChecked = True Then
            TSM_plfsrf_Overview.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_Overview.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsrf_ForcesChecked = True Then
            TSM_plfsrf_Forces.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_Forces.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsrf_FRFsChecked = True Then
            TSM_plfsrf_FRFs.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_FRFs.Image = My.Resources.Icon32x32_Empty
        End If

        If TSM_plfsrf_NominalToolPositionChecked = True Then
            TSM_plfsrf_NominalToolPosition.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_NominalToolPosition.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsrf_ActualToolPositionChecked = True Then
            TSM_plfsrf_ActualToolPosition.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_ActualToolPosition.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsrf_CuttingForcesOnToolChecked = True Then
            TSM_plfsrf_CuttingForcesOnTool.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_CuttingForcesOnTool.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsrf_CuttingMomentsOnToolChecked = True Then
            TSM_plfsrf_CuttingMomentsOnTool.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_CuttingMomentsOnTool.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsrf_CuttingForcesOnEdgesChecked = True Then
            TSM_plfsrf_CuttingForcesOnEdges.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_CuttingForcesOnEdges.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsrf_RulersChecked = True Then
            TSM_plfsrf_Rulers.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsrf_Rulers.Image = My.Resources.Icon32x32_Empty
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the icons the same way for the plftda menu, from the TSM_plftda flags.
    ''' </summary>
    Private Sub CMS_plftda_Opening(sender As Object, e As CancelEventArgs) Handles CMS_plftda.Opening
        If TSM_plftda_VibrationSignalsChecked = True Then
            TSM_plftda_VibrationSignals.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftda_VibrationSignals.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftda_GroupsChecked = True Then
            TSM_plftda_Groups.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftda_Groups.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftda_DisplacementPointChecked = True Then
            TSM_plftda_DisplacementPoint.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftda_DisplacementPoint.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftda_ConnectingLinesChecked = True Then
            TSM_plftda_ConnectingLines.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftda_ConnectingLines.Image = My.Resources.Icon32x32_Empty
        End If

        If TSM_plftda_FacesChecked = True Then
            TSM_plftda_Faces.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftda_Faces.Image = My.Resources.Icon32x32_Empty
        End If
    End Sub

    ''' <summary>
    ''' The five selection-method items are set independently from their own flags; nothing here
    ''' keeps only one of them checked.
    ''' </summary>
    Private Sub CMS_DeleteLines_Opening(sender As Object, e As CancelEventArgs) Handles CMS_DeleteLines.Opening
        If TSM_plfsim_DeleteLines_SelectByBoxChecked = True Then
            TSM_plfsim_DeleteLines_SelectByBox.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_DeleteLines_SelectByBox.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = True Then
            TSM_plfsim_DeleteLines_SelectByBoxEnclosed.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_DeleteLines_SelectByBoxEnclosed.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_DeleteLines_SelectByPickChecked = True Then
            TSM_plfsim_DeleteLines_SelectByPick.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_DeleteLines_SelectByPick.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_DeleteLines_SelectByPolygonChecked = True Then
            TSM_plfsim_DeleteLines_SelectByPolygon.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_DeleteLines_SelectByPolygon.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = True Then
            TSM_plfsim_DeleteLines_SelectByPolygonEnclosed.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plfsim_DeleteLines_SelectByPolygonEnclosed.Image = My.Resources.Icon32x32_Empty
        End If

    End Sub

#Region "Typen"
    ''' <summary>
    ''' None has the value 0, so an eActionMode variable that was never assigned reads as None.
    ''' </summary>
    Protected Friend Enum eActionMode
        None
        Addlines
        DeleteLines
        DeleteElements
        SwitchElementNormals
        MoveVertices
        MeasureDistance
    End Enum

    ''' <summary>
    ''' Fourteen lists of time/temperature samples, one per ratio named in its field. As a Structure
    ''' holding List references, copying it copies only the references, and in a default instance
    ''' all fourteen lists are Nothing until they are created.
    ''' </summary>
    Public Structure eAllAndDownsampleData
        Public Data_1_1 As List(Of eTemperature)
        Public Data_1_4 As List(Of eTemperature)
        Public Data_1_8 As List(Of eTemperature)
        Public Data_1_16 As List(Of eTemperature)
        Public Data_1_32 As List(Of eTemperature)
        Public Data_1_64 As List(Of eTemperature)
        Public Data_1_128 As List(Of eTemperature)
        Public Data_1_256 As List(Of eTemperature)
        Public Data_1_512 As List(Of eTemperature)
        Public Data_1_1024 As List(Of eTemperature)
        Public Data_1_2048 As List(Of eTemperature)
        Public Data_1_4096 As List(Of eTemperature)
        Public Data_1_8192 As List(Of eTemperature)
        Public Data_1_16384 As List(Of eTemperature)
    End Structure

    ''' <summary>
    ''' The implicit values 0 to 5 match the digit prefixes; the _log members are values 3 to 5.
    ''' </summary>
    Public Enum eColorScale
        _0_renlania
        _1_Iso
        _2_Pastel
        _3_renlania_log
        _4_Iso_log
        _5_Pastel_log
    End Enum

    ''' <summary>
    ''' Dark has the value 0 and is therefore what an unassigned eColorTheme holds.
    ''' </summary>
    Public Enum eColorTheme
        Dark
        Light
        White
    End Enum

    ''' <summary>
    ''' None = -1 places the unset state below the 0-based values of the modes.
    ''' </summary>
    Public Enum eDisplaymode
        None = -1
        pla = 0
        plfsim = 1
        plfsrf = 2
        plfmod = 3
        plftda = 4
        plftmp = 5
    End Enum

    ''' <summary>
    ''' IsValid lets a stored record be told apart from a default instance, whose integers are all
    ''' 0.
    ''' </summary>
    Protected Friend Structure eFormPositionAndSize
        Public Top As Integer
        Public Left As Integer
        Public Width As Integer
        Public Height As Integer
        Public IsValid As Boolean
    End Structure

    Public Enum eLanguage
        Englisch
        Deutsch
    End Enum

    Public Enum eNormalsCorrection
        None
        Partly
        Complete
    End Enum

    ''' <summary>
    ''' The implicit values 0 to 2 match the digit prefixes of the members.
    ''' </summary>
    Protected Friend Enum eProjection
        _0_Ortho
        _1_Perspective
        _2_Anaglyph
    End Enum

    ''' <summary>
    ''' Value type: copies are independent, and sUID is Nothing in a default instance.
    ''' </summary>
    Protected Friend Structure eSensor
        Public bUse As Boolean
        Public iNumber As Integer
        Public sUID As String
        Public iSensorType As eSensorType
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    Protected Friend Enum eSensorType
        PTC_2Wire
        PTC_3Wire
        PTC_4Wire
    End Enum

    ''' <summary>
    ''' Time is held as Double while Temperature is only Single.
    ''' </summary>
    Public Structure eTemperature
        Public Time As Double
        Public Temperature As Single
    End Structure

    ''' <summary>
    ''' The implicit values 0 to 2 match the digit prefixes of the members.
    ''' </summary>
    Protected Friend Enum eTransparentFaces
        _0_No_Transparency
        _1_Colors
        _2_Transparency
    End Enum

    Protected Friend Enum eplfsrfVerfahren
        None
        Planfraesen
        Aussendrehen
        Innendrehen
        Plandrehen
    End Enum

    ''' <summary>
    ''' V1, V2 and V3 are array references that stay Nothing until assigned, and copies of the
    ''' structure share them.
    ''' </summary>
    Public Structure pla_Group
        Public Name_Deutsch As String
        Public Name_Englisch As String
        Public ColorR As Byte
        Public ColorG As Byte
        Public ColorB As Byte
        Public V1 As Integer()
        Public V2 As Integer()
        Public V3 As Integer()
    End Structure

    ''' <summary>
    ''' Stores a line as two explicit 3D endpoints, x0 to z0 and x1 to z1, together with its group
    ''' number.
    ''' </summary>
    Public Structure pla_ManuelleLinie
        Public iGRP As Integer
        Public bLoeschen As Boolean
        Public x0 As Double
        Public y0 As Double
        Public z0 As Double
        Public x1 As Double
        Public y1 As Double
        Public z1 As Double
        Public bused As Boolean
    End Structure

    ''' <summary>
    ''' dX, dY, dZ and Stress are array references, so copies of a vertex share the same arrays.
    ''' </summary>
    Public Structure pla_Vertex
        Public Nr As Integer
        Public NrNeu As Integer
        Public X As Single
        Public Y As Single
        Public Z As Single
        Public dX As Single()
        Public dY As Single()
        Public dZ As Single()
        Public Stress As Byte()
        Public Gruppe As Byte
    End Structure

    ''' <summary>
    ''' Each Start/Ende pair marks a range of its own kind: triangles, edges, FE edges and temporary
    ''' edges.
    ''' </summary>
    Public Structure pla_arrGroup
        Public Name_Deutsch As String
        Public Name_Englisch As String
        Public isBeams As Boolean
        Public ColorR As Byte
        Public ColorG As Byte
        Public ColorB As Byte
        Public TriangleStart As Integer
        Public TriangleEnde As Integer
        Public EdgeStart As Integer
        Public EdgeEnde As Integer
        Public FEEdgeStart As Integer
        Public FEEdgeEnde As Integer
        Public TempEdgeStart As Integer
        Public TempEdgeEnde As Integer
        Public bShow As Boolean
        Public bTransparent As Boolean
    End Structure

    ''' <summary>
    ''' ResultStart and ResultEnde mark the range of a result entry.
    ''' </summary>
    Public Structure pla_arrResult
        Public Name As String
        Public isStatic As Boolean
        Public ResultStart As Integer
        Public ResultEnde As Integer
        Public MaxDeformation As Single
        Public bShallBeDeleted As Boolean
        Public bHasStressValues As Boolean
    End Structure

    Public Structure plfall_ResultLink
        Public ResultName As String
        Public Frequency As Double
        Public bx As Boolean
        Public by As Boolean
        Public bz As Boolean
    End Structure

    Public Structure plfmod_BigTriangle
        Public iPass As Integer
        Public k As Integer
    End Structure

    Public Structure plfmod_Label
        Public Nummer As String
        Public Koordinate As String
        Public Nummer_Koordinate As String
    End Structure

    ''' <summary>
    ''' Vertices is a List reference, so copies of a polygon share and modify the same list.
    ''' </summary>
    Public Structure plfmod_Polygon
        Public Bauteil As String
        Public Vertices As List(Of Integer)
        Public VBOStart As Integer
        Public VBOEnd As Integer
    End Structure

    Public Structure plfmod_Result
        Public Name As String
        Public Resonanzstelle_Hz As Single
        Public iResonanzstelle As Integer
        Public Individuelle_Verstaerkung As Single
        Public Individueller_Phasenwinkel As Single
        Public bDirectionX As Boolean
        Public bDirectionY As Boolean
        Public bDirectionZ As Boolean
    End Structure

    Public Structure plfmod_Vertex
        Public x As Single
        Public y As Single
        Public z As Single
        Public nx As Single
        Public ny As Single
        Public nz As Single
        Public col_r As Byte
        Public col_g As Byte
        Public col_b As Byte
        Public col_a As Byte
        Public TextureCoord As Single
    End Structure

    Public Structure plfmod_sGruppe
        Public Kurzname As String
        Public Langname_Deutsch As String
        Public Langname_Englisch As String
        Public Entities_Punkte_Start As Integer
        Public Entities_Punkte_Ende As Integer
        Public Entities_Labels_Start As Integer
        Public Entities_Labels_Ende As Integer
        Public Entities_Linien_Start As Integer
        Public Entities_Linien_Ende As Integer
        Public Entities_Linien_Undeformiert_Start As Integer
        Public Entities_Linien_Undeformiert_Ende As Integer
        Public Entities_Polygone_Start As Integer
        Public Entities_Polygone_Ende As Integer
        Public colR As Byte
        Public ColG As Byte
        Public colB As Byte
        Public bShow As Boolean
        Public bHasTriangles As Boolean
        Public bHasPolygons As Boolean
        Public b_plftda_Verformungsbauteil As Boolean
        Public iBauteilNummer As Integer
    End Structure

    Public Structure plfmod_sKnoten
        Public Nummer As Integer
        Public Bauteil As String
        Public x As Single
        Public y As Single
        Public z As Single
        Public dx As Single
        Public dy As Single
        Public dz As Single
        Public colR As Byte
        Public ColG As Byte
        Public colB As Byte
    End Structure

    Public Structure plfmod_sLinie
        Public Bauteil As String
        Public Startknoten As Integer
        Public Endknoten As Integer
    End Structure

    Public Structure plfmod_sTriangle
        Public Bauteil As String
        Public V1 As Integer
        Public V2 As Integer
        Public V3 As Integer
        Public colR As Byte
        Public ColG As Byte
        Public colB As Byte
        Public iPolygon As Integer
        Public ZDepth As Double
    End Structure

    ''' <summary>
    ''' Unlike pla_ManuelleLinie, a line here is given by two vertex numbers rather than by
    ''' coordinates.
    ''' </summary>
    Public Structure plfsim_ManuelleLinie
        Public iGRP As Integer
        Public bLoeschen As Boolean
        Public iVertex1 As Integer
        Public iVertex2 As Integer
    End Structure

    Public Structure plfsrf_Normal
        Public nx As Single
        Public ny As Single
        Public nz As Single
    End Structure

    Public Structure plfsrf_Vertex
        Public x As Single
        Public y As Single
        Public z As Single
        Public nx As Single
        Public ny As Single
        Public nz As Single
        Public col_r As Byte
        Public col_g As Byte
        Public col_b As Byte
        Public col_a As Byte
        Public leer As Integer
    End Structure

    ''' <summary>
    ''' The nine dNM values and tx, ty, tz make up a 3x3 matrix plus a translation, held once as
    ''' _Soll and once as _Ist. Kraefte is a shared List reference that is Nothing in a default
    ''' instance.
    ''' </summary>
    Public Structure plfsrf_sFrame
        Public time As Double
        Public count As Integer
        Public startindex As Integer
        Public d11_Soll As Single
        Public d12_Soll As Single
        Public d13_Soll As Single
        Public d21_Soll As Single
        Public d22_Soll As Single
        Public d23_Soll As Single
        Public d31_Soll As Single
        Public d32_Soll As Single
        Public d33_Soll As Single
        Public tx_Soll As Single
        Public ty_Soll As Single
        Public tz_Soll As Single
        Public d11_Ist As Single
        Public d12_Ist As Single
        Public d13_Ist As Single
        Public d21_Ist As Single
        Public d22_Ist As Single
        Public d23_Ist As Single
        Public d31_Ist As Single
        Public d32_Ist As Single
        Public d33_Ist As Single
        Public tx_Ist As Single
        Public ty_Ist As Single
        Public tz_Ist As Single
        Public Kraefte As List(Of Single)
    End Structure
#End Region

End Class
