' Handles toolbar actions for the VP viewer in each display mode held in plfall_iDisplayMode:
' changing the animation frame count, playback speed or time step, jumping to the next or previous
' result or to the end or start of a sequence, toggling play/pause, and selecting a clicked
' result. Each handler branches on the mode, updates shared Form1 fields (result index, desired
' frames, speed and slow-motion divisor, frame number, plfall_AnimationRunning), then calls that
' mode's redraw routine, which reads those fields. The pushed state of toolbar button 5 serves as
' the play state. Handlers read it to choose an animated or a single-frame redraw, and clear it
' when playback stops. Timer1 is started once plfall_AnimationRunning is set.
Imports synoBex.Form1

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps the current mode one notch up. In pla/plfsim and plfmod the frame count climbs the
    ''' ladder 8, 16, 24, 32, 40, 48, 64, 96. In plfsrf and plftda the speed doubles up to 32x, or a
    ''' slow-motion divisor halves. In plftmp the time step doubles.
    ''' </summary>
    Sub ButtonPressed_MoreSteps()

        If plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim Then
            ' Stops when the result index lies past the last entry of pla_arrResults, so the
            ' redraw below never indexes beyond the array.
            If plfsim_iresult > UBound(pla_arrResults) Then Exit Sub
            ' Values of 96 or more are clamped to 96 and exit without a redraw. A count not on the
            ' ladder, such as 20, matches no Case and stays unchanged, but the redraw below still
            ' runs.
            Select Case plfall_iDesiredFrames
                Case Is >= 96
                    plfall_iDesiredFrames = 96
                    Exit Sub
                Case 64
                    plfall_iDesiredFrames = 96
                Case 48
                    plfall_iDesiredFrames = 64
                Case 40
                    plfall_iDesiredFrames = 48
                Case 32
                    plfall_iDesiredFrames = 40
                Case 24
                    plfall_iDesiredFrames = 32
                Case 16
                    plfall_iDesiredFrames = 24
                Case 8
                    plfall_iDesiredFrames = 16
            End Select
            ' While playing, the animation is rebuilt from frame 0 with the new frame count. When
            ' paused, only one static frame is drawn, so the new count takes effect at the next
            ' play.
            If VP.ToolBar.Buttons(5).Pushed Then
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
            Else
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
            End If
        ElseIf plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' First pass: doubles whole speeds from 1 to 16 and keeps slow motion off. Speed 1
            ' doubles only when the slow-motion divisor is already 1. Speed 32 matches nothing, so
            ' it is the ceiling.
            Select Case plfsrf_iSpeed
                Case 16
                    plfsrf_iSpeed = 32
                    plfsrf_iSpeedSlowMotion = 1
                Case 8
                    plfsrf_iSpeed = 16
                    plfsrf_iSpeedSlowMotion = 1
                Case 4
                    plfsrf_iSpeed = 8
                    plfsrf_iSpeedSlowMotion = 1
                Case 2
                    plfsrf_iSpeed = 4
                    plfsrf_iSpeedSlowMotion = 1
                Case 1
                    If plfsrf_iSpeedSlowMotion = 1 Then
                        plfsrf_iSpeed = 2
                        plfsrf_iSpeedSlowMotion = 1
                    End If
            End Select
            ' Second pass: if the speed is still 1, a divisor above 1 is halved, so 1/8x becomes
            ' 1/4x and 1/2x becomes 1x. When the first pass has just moved 1x to 2x, this pass
            ' finds speed 2 and does nothing, so each press moves exactly one step.
            Select Case plfsrf_iSpeed
                Case 1
                    Select Case plfsrf_iSpeedSlowMotion
                        Case 2
                            plfsrf_iSpeedSlowMotion = 1
                        Case 4
                            plfsrf_iSpeedSlowMotion = 2
                        Case 8
                            plfsrf_iSpeedSlowMotion = 4
                        Case 16
                            plfsrf_iSpeedSlowMotion = 8
                        Case 32
                            plfsrf_iSpeedSlowMotion = 16
                    End Select
            End Select
            ' Label text for the speed. For example, speed 4 with divisor 1 gives "4x", and speed
            ' 1 with divisor 8 gives "1/8x".
            Dim StatusText1 As String
            If plfsrf_iSpeedSlowMotion = 1 Then
                StatusText1 = CStr(plfsrf_iSpeed) & "x"
            Else
                StatusText1 = "1/" & CStr(plfsrf_iSpeedSlowMotion) & "x"
            End If


        ElseIf plfall_iDisplayMode = eDisplaymode.plfmod Then
            Select Case plfall_iDesiredFrames
                Case Is >= 96
                    plfall_iDesiredFrames = 96
                    Exit Sub
                Case 64
                    plfall_iDesiredFrames = 96
                Case 48
                    plfall_iDesiredFrames = 64
                Case 40
                    plfall_iDesiredFrames = 48
                Case 32
                    plfall_iDesiredFrames = 40
                Case 24
                    plfall_iDesiredFrames = 32
                Case 16
                    plfall_iDesiredFrames = 24
                Case 8
                    plfall_iDesiredFrames = 16
            End Select
            ' The last valid frame index, for example 47 for 48 frames. plfmod_GetInitialFrame
            ' reads it, so it must be set before the calls below.
            plfall_iFrameNumberMAX = plfall_iDesiredFrames - 1
            ' In either play state the frame number restarts at the phase-based initial frame of
            ' the current plfmod result.
            If VP.ToolBar.Buttons(5).Pushed Then
                plfall_iFrameNumber = 0
                If plfall_iDisplayMode = eDisplaymode.plfmod Then
                    plfall_iFrameNumber = plfmod_GetInitialFrame()
                End If
            Else
                plfall_iFrameNumber = 0
                If plfall_iDisplayMode = eDisplaymode.plfmod Then
                    plfall_iFrameNumber = plfmod_GetInitialFrame()
                End If
            End If
        ElseIf plfall_iDisplayMode = eDisplaymode.plftda Then
            ' Same two-pass speed ladder as the plfsrf branch above, applied to the plftda speed
            ' fields.
            Select Case plftda_iSpeed
                Case 16
                    plftda_iSpeed = 32
                    plftda_iSpeedSlowMotion = 1
                Case 8
                    plftda_iSpeed = 16
                    plftda_iSpeedSlowMotion = 1
                Case 4
                    plftda_iSpeed = 8
                    plftda_iSpeedSlowMotion = 1
                Case 2
                    plftda_iSpeed = 4
                    plftda_iSpeedSlowMotion = 1
                Case 1
                    If plftda_iSpeedSlowMotion = 1 Then
                        plftda_iSpeed = 2
                        plftda_iSpeedSlowMotion = 1
                    End If
            End Select
            Select Case plftda_iSpeed
                Case 1
                    Select Case plftda_iSpeedSlowMotion
                        Case 2
                            plftda_iSpeedSlowMotion = 1
                        Case 4
                            plftda_iSpeedSlowMotion = 2
                        Case 8
                            plftda_iSpeedSlowMotion = 4
                        Case 16
                            plftda_iSpeedSlowMotion = 8
                        Case 32
                            plftda_iSpeedSlowMotion = 16
                    End Select
            End Select
            Dim StatusText1 As String
            If plftda_iSpeedSlowMotion = 1 Then
                StatusText1 = CStr(plftda_iSpeed) & "x"
            Else
                StatusText1 = "1/" & CStr(plftda_iSpeedSlowMotion) & "x"
            End If
        ElseIf plfall_iDisplayMode = eDisplaymode.plftmp Then
            ' Doubles the temperature time step, with no upper bound applied here.
            plftemp_dTimeStep *= 2
        End If

    End Sub

    ''' <summary>
    ''' Mirror of ButtonPressed_MoreSteps. Frame counts step down from 96 to 8, and speeds halve to
    ''' 1x before the slow-motion divisor doubles up to 32. The temperature time step halves.
    ''' </summary>
    Sub ButtonPressed_FewerSteps()
        If plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim Then
            If plfsim_iresult > UBound(pla_arrResults) Then Exit Sub
            ' At the bottom of the ladder (8), a further press stops the animation, releases the
            ' play button and exits without a redraw.
            Select Case plfall_iDesiredFrames
                Case 8
                    plfall_iDesiredFrames = 8
                    plfall_AnimationRunning = False
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                Case 16
                    plfall_iDesiredFrames = 8
                Case 24
                    plfall_iDesiredFrames = 16
                Case 32
                    plfall_iDesiredFrames = 24
                Case 40
                    plfall_iDesiredFrames = 32
                Case 48
                    plfall_iDesiredFrames = 40
                Case 64
                    plfall_iDesiredFrames = 48
                Case 96
                    plfall_iDesiredFrames = 64
                ' Counts above 96 fall back to 96. Other off-ladder values stay as they are.
                Case Is > 96
                    plfall_iDesiredFrames = 96
            End Select
            If VP.ToolBar.Buttons(5).Pushed Then
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
            Else
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
            End If
        ElseIf plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' At speed 1 the press deepens slow motion. The divisor is first clamped into 1..32,
            ' then doubled (1 to 2, 2 to 4, and so on). At 32 no Case matches, so 1/32x is the
            ' floor. Speeds above 32 or below 1 are reset to 32 or 1 with slow motion off.
            ' Example: 2x, then 1x, then 1/2x.
            Select Case plfsrf_iSpeed
                Case 1
                    If plfsrf_iSpeedSlowMotion < 1 Then plfsrf_iSpeedSlowMotion = 1
                    If plfsrf_iSpeedSlowMotion > 32 Then plfsrf_iSpeedSlowMotion = 32
                    Select Case plfsrf_iSpeedSlowMotion
                        Case 16
                            plfsrf_iSpeedSlowMotion = 32
                        Case 8
                            plfsrf_iSpeedSlowMotion = 16
                        Case 4
                            plfsrf_iSpeedSlowMotion = 8
                        Case 2
                            plfsrf_iSpeedSlowMotion = 4
                        Case 1
                            plfsrf_iSpeedSlowMotion = 2
                    End Select
                Case 2
                    plfsrf_iSpeed = 1
                    plfsrf_iSpeedSlowMotion = 1
                Case 4
                    plfsrf_iSpeed = 2
                    plfsrf_iSpeedSlowMotion = 1
                Case 8
                    plfsrf_iSpeed = 4
                    plfsrf_iSpeedSlowMotion = 1
                Case 16
                    plfsrf_iSpeed = 8
                    plfsrf_iSpeedSlowMotion = 1
                Case 32
                    plfsrf_iSpeed = 16
                    plfsrf_iSpeedSlowMotion = 1
                Case Is > 32
                    plfsrf_iSpeed = 32
                    plfsrf_iSpeedSlowMotion = 1
                Case Is < 1
                    plfsrf_iSpeed = 1
                    plfsrf_iSpeedSlowMotion = 1
            End Select
            Dim StatusText1 As String
            If plfsrf_iSpeedSlowMotion = 1 Then
                StatusText1 = CStr(plfsrf_iSpeed) & "x"
            Else
                StatusText1 = "1/" & CStr(plfsrf_iSpeedSlowMotion) & "x"
            End If
        ElseIf plfall_iDisplayMode = eDisplaymode.plfmod Then
            Select Case plfall_iDesiredFrames
                Case 8
                    plfall_iDesiredFrames = 8
                    plfall_AnimationRunning = False
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                Case 16
                    plfall_iDesiredFrames = 8
                Case 24
                    plfall_iDesiredFrames = 16
                Case 32
                    plfall_iDesiredFrames = 24
                Case 40
                    plfall_iDesiredFrames = 32
                Case 48
                    plfall_iDesiredFrames = 40
                Case 64
                    plfall_iDesiredFrames = 48
                Case 96
                    plfall_iDesiredFrames = 64
                Case Is > 96
                    plfall_iDesiredFrames = 96
            End Select
            ' Recomputes the last frame index before plfmod_GetInitialFrame reads it, then
            ' restarts at the phase-based frame.
            plfall_iFrameNumberMAX = plfall_iDesiredFrames - 1
            plfall_iFrameNumber = plfmod_GetInitialFrame()
        ElseIf plfall_iDisplayMode = eDisplaymode.plftda Then
            ' Same slow-down ladder as the plfsrf branch, applied to the plftda speed fields.
            Select Case plftda_iSpeed
                Case 1
                    If plftda_iSpeedSlowMotion < 1 Then plftda_iSpeedSlowMotion = 1
                    If plftda_iSpeedSlowMotion > 32 Then plftda_iSpeedSlowMotion = 32
                    Select Case plftda_iSpeedSlowMotion
                        Case 16
                            plftda_iSpeedSlowMotion = 32
                        Case 8
                            plftda_iSpeedSlowMotion = 16
                        Case 4
                            plftda_iSpeedSlowMotion = 8
                        Case 2
                            plftda_iSpeedSlowMotion = 4
                        Case 1
                            plftda_iSpeedSlowMotion = 2
                    End Select
                Case 2
                    plftda_iSpeed = 1
                    plftda_iSpeedSlowMotion = 1
                Case 4
                    plftda_iSpeed = 2
                    plftda_iSpeedSlowMotion = 1
                Case 8
                    plftda_iSpeed = 4
                    plftda_iSpeedSlowMotion = 1
                Case 16
                    plftda_iSpeed = 8
                    plftda_iSpeedSlowMotion = 1
                Case 32
                    plftda_iSpeed = 16
                    plftda_iSpeedSlowMotion = 1
                Case Is > 32
                    plftda_iSpeed = 32
                    plftda_iSpeedSlowMotion = 1
                Case Is < 1
                    plftda_iSpeed = 1
                    plftda_iSpeedSlowMotion = 1
            End Select
            Dim StatusText1 As String
            If plftda_iSpeedSlowMotion = 1 Then
                StatusText1 = CStr(plftda_iSpeed) & "x"
            Else
                StatusText1 = "1/" & CStr(plftda_iSpeedSlowMotion) & "x"
            End If
        ElseIf plfall_iDisplayMode = eDisplaymode.plftmp Then
            ' Halves the temperature time step, with no lower bound applied here.
            plftemp_dTimeStep /= 2
        End If


    End Sub

    ''' <summary>
    ''' Advances to the next result in the result modes, or jumps to the final frame or time in the
    ''' frame-based modes.
    ''' </summary>
    Sub ButtonPressed_NextRes()

        ' Resets the space-key flag so a toolbar action is not treated as a key press.
        plfall_SpacePressed = False

        ' Self-weight results are excluded here and are handled by plfsim_SelfWeightNextRes below.
        ' The isSelfWeight test keeps the two blocks from both running.
        If (plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim) And plfsim_isSelfWeight = False Then
            If plfsim_iresult > UBound(pla_arrResults) Then Exit Sub
            ' Increments the index, then clamps it. With UBound 4 and index 4, the index goes to
            ' 5, is reset to 4, and the sub exits without changing the selection or redrawing.
            plfsim_iresult += 1
            If plfsim_iresult > UBound(pla_arrResults) Then
                plfsim_iresult = UBound(pla_arrResults)
                Exit Sub
            End If
            Form_Results.DG_Results.ClearSelection()
            ' The grid row is addressed by the same index as pla_arrResults, so the highlighted
            ' row follows the displayed result.
            Form_Results.DG_Results.Rows(plfsim_iresult).Selected = True
            If FormFRF.Visible Then
                FormFRF.Set_Result_to_Graph()
            End If
            ' Stops any running animation before redrawing the new result.
            plfall_AnimationRunning = False
            If VP.ToolBar.Buttons(5).Pushed Then
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
            Else
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_isSelfWeight = True Then
            plfsim_SelfWeightNextRes()
        End If
        ' Runs only while an plfsrf animation exists and is under animation control. It stops
        ' playback and shows the last frame.
        If plfall_iDisplayMode = eDisplaymode.plfsrf And plfsrf_isAnimation And plfsrf_bAnimationControl Then
            plfall_AnimationRunning = False
            VP.ToolBar.Buttons(5).Pushed = False
            ' The frame number is set again after drawing, so it ends on the last frame whatever
            ' the draw routine leaves in it.
            plfsrf_iFrameNumber = plfsrf_Frames.Length - 1
            plfsrf_Animation_ZeichneFrame(True, True)
            plfsrf_iFrameNumber = plfsrf_Frames.Length - 1
            ' Clearing both fixed indices to -1 before plfsrf_Zeichnen_Joints redraws the joints
            ' without a fixed selection.
            plfsrf_ifixed1 = -1
            plfsrf_ifixed2 = -1
            plfsrf_Zeichnen_Joints()
            StatusText = ""
            If Form_plfsrf.Visible Then
                Form_plfsrf.PictureBox1.Invalidate()
            End If
        End If
        ' plfmod uses its own result index and array, with the same increment-and-clamp rule as
        ' above.
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            plfmod_iresult += 1
            If plfmod_iresult > UBound(plfmod_Results) Then
                plfmod_iresult = UBound(plfmod_Results)
                Exit Sub
            End If
            Form_Results.DG_Results.ClearSelection()
            Form_Results.DG_Results.Rows(plfmod_iresult).Selected = True
            ' Updates the status for the new result, then restarts the frame at the result's phase
            ' before plfmod_ShowResults_perFrame redraws.
            plfmod_Setze_Status_zu_Ergebnis()
            If FormFRF.Visible Then
                FormFRF.Set_Result_to_Graph()
            End If
            If plfall_iDisplayMode = eDisplaymode.plfmod Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
            End If
            plfmod_ShowResults_perFrame()
        End If
        ' Jumps to the last time step, that is iAnzahl_Zeitschritte - 1, with playback stopped.
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            plfall_AnimationRunning = False
            VP.ToolBar.Buttons(5).Pushed = False
            plftda_iFrameNumber = plftda_Result.iAnzahl_Zeitschritte - 1
            plfmod_ShowResults_perFrame()
            StatusText = ""
        End If
        If plfall_iDisplayMode = eDisplaymode.plftmp Then
            plfall_AnimationRunning = False
            VP.ToolBar.Buttons(5).Pushed = False
            ' Moves the temperature time to the measurement end and syncs the time bar on
            ' Form_Temperatures before redrawing.
            plftemp_dAddSeconds = plftemp_dMeasurementEndTime
            Form_Temperatures.plftemp_Zeit_Balken_gesetzt = plftemp_dAddSeconds
            plftemp_ShowTemperaturesPerFrame()
            StatusText = ""
        End If

    End Sub
    ''' <summary>
    ''' Maps the phase angle of the current plfmod result to a starting frame as angle / 2π × frame
    ''' count, rounded by CInt and clamped to 0..plfall_iFrameNumberMAX. With MAX 47, an angle of π
    ''' gives 0.5 × 48 = 24, and 2π gives 48, which is clamped to 47. Negative angles give 0.
    ''' Returns 0 in any other mode. plfmod_iresult must index plfmod_Results.
    ''' </summary>
    Function plfmod_GetInitialFrame() As Integer
        If plfall_iDisplayMode <> eDisplaymode.plfmod Then Return 0
        Dim iInitialFrame As Integer = CInt(plfmod_Results(plfmod_iresult).Individueller_Phasenwinkel / (2 * Math.PI) * (plfall_iFrameNumberMAX + 1))
        If iInitialFrame < 0 Then iInitialFrame = 0
        If iInitialFrame > plfall_iFrameNumberMAX Then iInitialFrame = plfall_iFrameNumberMAX
        Return iInitialFrame
    End Function

    ''' <summary>
    ''' Mirror of ButtonPressed_NextRes. It steps back one result, or jumps to the first frame or
    ''' time in the frame-based modes.
    ''' </summary>
    Sub ButtonPressed_PrevRes()

        plfall_SpacePressed = False

        If (plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim) And plfsim_isSelfWeight = False Then
            If plfsim_iresult > UBound(pla_arrResults) Then Exit Sub
            ' At the first result the index drops to -1, is clamped back to 0, and the sub exits
            ' without a redraw.
            plfsim_iresult = plfsim_iresult - 1
            If plfsim_iresult < 0 Then
                plfsim_iresult = 0
                Exit Sub
            End If
            Form_Results.DG_Results.ClearSelection()
            Form_Results.DG_Results.Rows(plfsim_iresult).Selected = True
            If FormFRF.Visible Then
                FormFRF.Set_Result_to_Graph()
            End If
            plfall_AnimationRunning = False
            If VP.ToolBar.Buttons(5).Pushed Then
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
            Else
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_isSelfWeight = True Then
            plfsim_SelfWeightPrevRes()
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsrf And plfsrf_isAnimation And plfsrf_bAnimationControl Then
            plfall_AnimationRunning = False
            VP.ToolBar.Buttons(5).Pushed = False
            ' Clears both fixed joint indices and redraws the joints, then rewinds the plfsrf
            ' animation to frame 0.
            plfsrf_ifixed1 = -1 : plfsrf_ifixed2 = -1 : plfsrf_Zeichnen_Joints() : StatusText = ""
            plfsrf_iFrameNumber = 0
            plfsrf_Animation_ZeichneFrame(True, True)
            If Form_plfsrf.Visible Then
                Form_plfsrf.PictureBox1.Invalidate()
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            plfmod_iresult -= 1
            If plfmod_iresult < 0 Then
                plfmod_iresult = 0
                Exit Sub
            End If
            Form_Results.DG_Results.ClearSelection()
            Form_Results.DG_Results.Rows(plfmod_iresult).Selected = True
            plfmod_Setze_Status_zu_Ergebnis()
            If FormFRF.Visible Then
                FormFRF.Set_Result_to_Graph()
            End If
            If plfall_iDisplayMode = eDisplaymode.plfmod Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
            End If
            plfmod_ShowResults_perFrame()
        End If
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            plfall_AnimationRunning = False
            VP.ToolBar.Buttons(5).Pushed = False
            ' Rewinds the plftda sequence to its first time step.
            plftda_iFrameNumber = 0
            plfmod_ShowResults_perFrame()
            StatusText = ""
        End If
        If plfall_iDisplayMode = eDisplaymode.plftmp Then
            plfall_AnimationRunning = False
            VP.ToolBar.Buttons(5).Pushed = False
            ' Rewinds the temperature time to 0 seconds and syncs the time bar.
            plftemp_dAddSeconds = 0
            Form_Temperatures.plftemp_Zeit_Balken_gesetzt = plftemp_dAddSeconds
            plftemp_ShowTemperaturesPerFrame()
            StatusText = ""
        End If
    End Sub

    ''' <summary>
    ''' bPushed is the new play-button state. Pushing starts playback by setting
    ''' plfall_AnimationRunning and starting Timer1. Releasing stops it. Whenever playback cannot
    ''' start (file not read, result index out of range, no plfsrf animation), button 5 is set back
    ''' to unpushed so it matches the real state.
    ''' </summary>
    Sub ButtonPressed_PlayPause(bPushed As Boolean)

        plfall_SpacePressed = False

        ' Clears entity and label selections in VP before playback changes the scene.
        VP.Entities.ClearSelection()
        VP.Labels.ClearSelection()

        If plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim Then

            If bPushed Then
                If plfall_bFileIsRead = False Then
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                End If
                If plfsim_iresult > UBound(pla_arrResults) Then
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                End If
                ' Self-weight results draw their own frame. Other results rebuild the animation
                ' from frame 0 with the desired frame count.
                If plfsim_isSelfWeight Then
                    plfsim_ShowSelfWeightFrame(False, False)
                Else
                    plfall_iFrameNumber = 0
                    plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
                End If

                plfall_AnimationRunning = True
                Timer1.Start()
            Else
                ' Pausing clears the running flag. Outside self-weight it also redraws the result
                ' as one static frame.
                If plfsim_isSelfWeight = False Then
                    plfall_iFrameNumber = 0
                    plfall_AnimationRunning = False
                    plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                Else
                    plfall_AnimationRunning = False
                End If
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' Clears the fixed joints on both play and pause in plfsrf.
            plfsrf_ifixed1 = -1 : plfsrf_ifixed2 = -1 : plfsrf_Zeichnen_Joints()
            ' Without an plfsrf animation there is nothing to play, so the button is released and
            ' the flag cleared.
            If Not plfsrf_isAnimation Then
                VP.ToolBar.Buttons(5).Pushed = False
                plfall_AnimationRunning = False
                Exit Sub
            End If
            If bPushed Then
                If plfall_bFileIsRead = False Then
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                End If
                plfsrf_bAnimationControl = True
                Form_plfsrf.LB_Time.Visible = True
                Form_plfsrf.LB_Frames.Visible = True
                Form_plfsrf.LB_Mitte.Visible = True
                Form_plfsrf.CB_Flatten.Visible = False
                ' For the three turning procedures, a nonzero plfsrf_Drehen_Winkeldarstellung is
                ' saved into plfsrf_Drehen_Winkeldarstellung_alterWert and set to 0, and the VBO
                ' is rebuilt so the animation draws with it at 0.
                If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
                    If plfsrf_Drehen_Winkeldarstellung <> 0 Then
                        plfsrf_Drehen_Winkeldarstellung_alterWert = plfsrf_Drehen_Winkeldarstellung
                        plfsrf_Drehen_Winkeldarstellung = 0
                        plfsrf_CreateVBO(False)
                    End If
                End If
                If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then
                    ' If any of the form's old crop values is positive, all four crop fields are
                    ' zeroed and the VBO is rebuilt before playing.
                    If Form_plfsrf.plfsrf_Planfraesen_CropX0_old > 0 Or Form_plfsrf.plfsrf_Planfraesen_CropX1_old > 0 Or Form_plfsrf.plfsrf_Planfraesen_CropY0_old > 0 Or Form_plfsrf.plfsrf_Planfraesen_CropY1_old > 0 Then
                        plfsrf_Planfraesen_CropX0 = 0
                        plfsrf_Planfraesen_CropX1 = 0
                        plfsrf_Planfraesen_CropY0 = 0
                        plfsrf_Planfraesen_CropY1 = 0
                        plfsrf_CreateVBO(False)
                    End If
                End If
                ' Playback from the last frame restarts at frame 0, and frame 0 is drawn
                ' explicitly before the timer takes over.
                If plfsrf_iFrameNumber >= plfsrf_Frames.Length - 1 Then plfsrf_iFrameNumber = 0
                If plfsrf_iFrameNumber = 0 Then
                    plfsrf_Animation_ZeichneFrame(True, False)
                End If
                Form_plfsrf.plfsrf_Vollansicht()
                plfall_AnimationRunning = True
                Timer1.Start()
            Else
                plfall_AnimationRunning = False
                Timer1.Stop()
            End If
            StatusText = ""
            ' Returns here. The blocks below test other modes.
            Exit Sub
        End If
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            If bPushed Then
                If plfall_bFileIsRead = False Then
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                End If
                plfall_AnimationRunning = True
                Timer1.Start()
            Else
                plfall_AnimationRunning = False
                Timer1.Stop()
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            If bPushed Then
                If plfall_bFileIsRead = False Then
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                End If
                ' If the sequence sits at its last time step, playback restarts from the first
                ' step.
                If plftda_iFrameNumber = plftda_Result.iAnzahl_Zeitschritte - 1 Then plftda_iFrameNumber = 0
                plfall_AnimationRunning = True
                Timer1.Start()
            Else
                plfall_AnimationRunning = False
                Timer1.Stop()
                VP.ToolBar.Buttons(5).Pushed = False
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plftmp Then
            If bPushed Then
                If plfall_bFileIsRead = False Then
                    VP.ToolBar.Buttons(5).Pushed = False
                    Exit Sub
                End If
                ' If the time has reached or passed the measurement end, playback restarts from 0
                ' seconds.
                If plftemp_dAddSeconds >= plftemp_dMeasurementEndTime Then plftemp_dAddSeconds = 0
                plfall_AnimationRunning = True
                Timer1.Start()
            Else
                plfall_AnimationRunning = False
                Timer1.Stop()
                VP.ToolBar.Buttons(5).Pushed = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selects result iRes, clamped into 0..UBound(pla_arrResults). It turns off edge rendering,
    ''' highlights the matching grid row, stops the animation and redraws, animated or static
    ''' according to button 5.
    ''' </summary>
    Public Sub plfsim_ResultClicked(iRes As Integer)

        VP.Rendered.ShowEdges = False
        If iRes < 0 Then iRes = 0
        If iRes > UBound(pla_arrResults) Then iRes = UBound(pla_arrResults)

        plfsim_iresult = iRes

        If plfsim_iresult > UBound(pla_arrResults) Then
            plfsim_iresult = UBound(pla_arrResults)
            Exit Sub
        End If
        Form_Results.DG_Results.ClearSelection()
        Form_Results.DG_Results.Rows(plfsim_iresult).Selected = True
        plfall_AnimationRunning = False
        If VP.ToolBar.Buttons(5).Pushed Then
            plfall_iFrameNumber = 0
            plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
        Else
            plfall_iFrameNumber = 0
            plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
        End If

    End Sub


End Class
