' Implements the main form's side-menu commands, its animation timer and two keyboard shortcuts.
' Both the save-as handler and the timer tick branch on plfall_iDisplayMode and do only the work
' for the current display mode. The animation branches share state with the rest of the form:
' plfall_AnimationRunning, per-mode frame counters, plfall_time1 and Timer1.Interval. The menu
' toggles show or hide child forms and keep the matching TSM_*Checked flags in step. Most of them
' end by calling FormGroesse_geaendert, so the layout follows whatever changed.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading

Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Serialization
Imports devDept.CollectionEditor
Imports devDept.Geometry


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' In pla mode the model is written as a new plfsim file and reopened from that file. In the
    ''' other handled modes the model is written in its own format under a name the user picks. In
    ''' every branch, cancelling the dialog leaves plfall_sModelFile unchanged and writes nothing.
    ''' </summary>
    Private Sub TSMSide_SaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMSide_SaveAs.Click

        ' The title shows only the program name while saving; each exit path below puts back the "
        ' - " & path suffix.
        Me.Text = synoBex

        '-------------------------------------------------------------
        'Speichern des aktuellen Modells
        'Fall 1: Neue Datei auf SimDateiformat:
        '-------------------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.pla Then

            ' Create New Dialog Object
            Dim dlgSaveAs As New SaveFileDialog()
            ' The suggested name stays empty unless the current file ends in ".pla"; the test uses
            ' UCase, so ".PLA" or ".Pla" also match.
            Dim sModelname As String = ""

            If plfall_sModelFile <> "" Then
                ' Example: "C:\Daten\Modell.pla" gives the last token "Modell.pla", then "Modell",
                ' then "Modell.plfsim".
                If UCase(Strings.Right(plfall_sModelFile, 4)) = ".PLA" Then
                    Dim alleTokens() As String
                    ' Only backslashes split the path, so with forward slashes the whole path
                    ' becomes the suggested name.
                    alleTokens = Split(plfall_sModelFile, "\")
                    If alleTokens.Length > 0 Then
                        sModelname = alleTokens(alleTokens.Length - 1)   'Letzten Teil rausholen
                        ' Cutting exactly four characters is only valid because the ".pla" ending
                        ' was checked above.
                        sModelname = Strings.Left(sModelname, Len(sModelname) - 4) 'letzte 4 Zeichen (.pla) weg
                        sModelname = sModelname & ".plfsim"
                    End If
                End If
            End If

            'Wenn es sich nicht um den 1. Speicherung als plfsim handelt (1.) Speichern, (2.) Gleich neu laden, d.h. progremmatisch ausführen)!!!!
            If Not pla_bAutoSaveMode Then
                ' In auto-save mode no dialog is shown, so this prefilled name is used only when
                ' the user is asked.
                dlgSaveAs.FileName = sModelname
                ' Only the label of the second filter entry is localised; the plfsim pattern is
                ' the same in both languages.
                If plfall_iLanguage = eLanguage.Deutsch Then
                    dlgSaveAs.Filter = "renlania/VIEW (*.plfsim)|*.plfsim| Alle Dateien (*.*)|*.*"
                Else
                    dlgSaveAs.Filter = "renlania/VIEW (*.plfsim)|*.plfsim| All Files (*.*)|*.*"
                End If
                ' A cancel returns before any edge correction or write happens.
                If dlgSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    plfall_sModelFile = dlgSaveAs.FileName
                Else
                    Me.Text = synoBex & " - " & plfall_sModelFile
                    Exit Sub
                End If
            Else
                ' With no dialog, the target is the current path with its extension swapped for
                ' ".plfsim"; a ".pla" in a folder name stays.
                plfall_sModelFile = IO.Path.ChangeExtension(plfall_sModelFile, ".plfsim") 'Ersetze pla durch plfsim
            End If

            ' The wait cursor covers both the write and the reload that follows, since both may
            ' take time.
            Me.Cursor = Cursors.WaitCursor


            ' The edge correction runs before the write, so the saved file already holds the
            ' corrected model.
            plfsim_AutomatischeKantenkorrektur()
            plfsim_SaveFile(plfall_sModelFile)

            ' The write must finish before this reset, so that plfsim_OpenFile below reads back
            ' the file just written.
            Reset_All()
            ' The reopened model is loaded with eNormalsCorrection.Partly.
            plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.Partly)  'Speichert und öffnet die neue Form

            Me.Cursor = Cursors.Default
            Me.Text = synoBex & " - " & plfall_sModelFile

            ' Leaving here keeps the later mode branches from running, whatever mode the reload
            ' leaves behind.
            Exit Sub
        End If
        '---------------------------------------------------
        'Speichern als anderes Dateiformat
        '---------------------------------------------------
        If plfall_iDisplayMode = eDisplaymode.plfsim Then
            ' Create New Dialog Object
            Dim dlgSaveAs As New SaveFileDialog()

            ' Outside pla mode the suggested name keeps the file's current extension.
            Dim sModelname As String = ""
            If plfall_sModelFile <> "" Then
                Dim alleTokens() As String
                alleTokens = Split(plfall_sModelFile, "\")
                If alleTokens.Length > 0 Then
                    sModelname = alleTokens(alleTokens.Length - 1)   'Letzten Teil rausholen
                End If
            End If
            ' The dialog starts with the current file name, so accepting it at once overwrites the
            ' file.
            dlgSaveAs.FileName = sModelname

            If plfall_iLanguage = eLanguage.Deutsch Then
                dlgSaveAs.Filter = "renlania/VIEW (*.plfsim)|*.plfsim| Alle Dateien (*.*)|*.*"
            Else
                dlgSaveAs.Filter = "renlania/VIEW (*.plfsim)|*.plfsim| All Files (*.*)|*.*"
            End If

            ' Cancel leaves the title and the stored path as they were.
            If dlgSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then
                plfall_sModelFile = dlgSaveAs.FileName
            Else
                Me.Text = synoBex & " - " & plfall_sModelFile
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            ' In plfsim mode the model is written in plfsim format again, with no edge correction
            ' and no reload.
            plfsim_SaveFile(plfall_sModelFile)
            Me.Cursor = Cursors.Default
            Me.Text = synoBex & " - " & plfall_sModelFile
        End If

        ' The plfsrf filter has no "All files" entry and no language variant.
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' Create New Dialog Object
            Dim dlgSaveAs As New SaveFileDialog()
            Dim sModelname As String = ""
            If plfall_sModelFile <> "" Then
                Dim alleTokens() As String
                alleTokens = Split(plfall_sModelFile, "\")
                If alleTokens.Length > 0 Then
                    sModelname = alleTokens(alleTokens.Length - 1)   'Letzten Teil rausholen
                End If
            End If
            dlgSaveAs.FileName = sModelname
            dlgSaveAs.Filter = "renlania/VIEW (*.plfsrf)|*.plfsrf"
            ' Here the write happens inside the OK branch, unlike the other modes; the result is
            ' the same.
            If dlgSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then
                plfall_sModelFile = dlgSaveAs.FileName
                Me.Cursor = Cursors.WaitCursor
                Write_plfsrf(plfall_sModelFile)
                Me.Cursor = Cursors.Default
                Me.Text = synoBex & " - " & plfall_sModelFile
            Else
                Me.Text = synoBex & " - " & plfall_sModelFile
                Exit Sub
            End If
        End If
        ' plfmod models are written through Write_plfmod to the chosen path.
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            ' Create New Dialog Object
            Dim dlgSaveAs As New SaveFileDialog()
            Dim sModelname As String = ""
            If plfall_sModelFile <> "" Then
                Dim alleTokens() As String
                alleTokens = Split(plfall_sModelFile, "\")
                If alleTokens.Length > 0 Then
                    sModelname = alleTokens(alleTokens.Length - 1)   'Letzten Teil rausholen
                End If
            End If
            dlgSaveAs.FileName = sModelname
            If plfall_iLanguage = eLanguage.Deutsch Then
                dlgSaveAs.Filter = "renlania/VIEW (*.plfmod)|*.plfmod| Alle Dateien (*.*)|*.*"
            Else
                dlgSaveAs.Filter = "renlania/VIEW (*.plfmod)|*.plfmod| All Files (*.*)|*.*"
            End If
            If dlgSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then
                plfall_sModelFile = dlgSaveAs.FileName
            Else
                Me.Text = synoBex & " - " & plfall_sModelFile
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Write_plfmod(plfall_sModelFile)
            Me.Cursor = Cursors.Default
            Me.Text = synoBex & " - " & plfall_sModelFile
        End If

        ' plftda models are written through Write_plftda to the chosen path.
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            ' Create New Dialog Object
            Dim dlgSaveAs As New SaveFileDialog()
            Dim sModelname As String = ""
            If plfall_sModelFile <> "" Then
                Dim alleTokens() As String
                alleTokens = Split(plfall_sModelFile, "\")
                If alleTokens.Length > 0 Then
                    sModelname = alleTokens(alleTokens.Length - 1)   'Letzten Teil rausholen
                End If
            End If
            dlgSaveAs.FileName = sModelname
            If plfall_iLanguage = eLanguage.Deutsch Then
                dlgSaveAs.Filter = "renlania/VIEW (*.plftda)|*.plftda| Alle Dateien (*.*)|*.*"
            Else
                dlgSaveAs.Filter = "renlania/VIEW (*.plftda)|*.plftda| All Files (*.*)|*.*"
            End If
            If dlgSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then
                plfall_sModelFile = dlgSaveAs.FileName
            Else
                Me.Text = synoBex & " - " & plfall_sModelFile
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Write_plftda(plfall_sModelFile)
            Me.Cursor = Cursors.Default
            Me.Text = synoBex & " - " & plfall_sModelFile
        End If
    End Sub


    ''' <summary>
    ''' Settings open as a modal dialog owned by this form.
    ''' </summary>
    Private Sub TSMSide_Settings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMSide_Settings.Click
        FormSettings.ShowDialog(Me)
    End Sub

    Private Sub TSMSide_Exit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMSide_Exit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Outside plftda mode the click does nothing. Each click flips
    ''' TSM_plftda_VibrationSignalsChecked, even if the form is already in the matching state.
    ''' </summary>
    Private Sub TCM_plftda_VibrationSignals_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plftda_VibrationSignals.Click
        If plfall_iDisplayMode <> eDisplaymode.plftda Then Return

        If TSM_plftda_VibrationSignalsChecked = False Then
            TSM_plftda_VibrationSignalsChecked = True
            If FormVibration.Visible = False Then
                FormVibration.Show(Me)
                FormVibration.BringToFront()
                FormVibration.ChartVibration.Focus()
                ' Measurement points are highlighted only when this click actually shows the form.
                plftda_HighlightMeasurementPoint = True
            End If
        Else
            TSM_plftda_VibrationSignalsChecked = False
            If FormVibration.Visible = True Then FormVibration.Hide()
            plftda_HighlightMeasurementPoint = False
        End If
        ' The layout is recalculated after each toggle so it matches the new set of visible child
        ' forms.
        FormGroesse_geaendert()
    End Sub


    ''' <summary>
    ''' Unlike the vibration toggle, this group toggle has no display-mode check.
    ''' </summary>
    Private Sub TCM_plftda_Groups_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plftda_Groups.Click
        If TSM_plftda_GroupsChecked = False Then
            TSM_plftda_GroupsChecked = True
            If Form_Groups.Visible = False Then
                Form_Groups.Show(Me)
                Form_Groups.BringToFront()
            End If
        Else
            TSM_plftda_GroupsChecked = False
            If Form_Groups.Visible = True Then Form_Groups.Hide()
        End If
        FormGroesse_geaendert()
    End Sub


    ''' <summary>
    ''' Public, so code outside the Timer1 event can run one animation step. The guards stop the
    ''' tick while the form is hidden, the viewport is too narrow, no file is loaded, the animation
    ''' is paused, or Space is held. Each mode branch ends with Exit Sub, so one tick runs at most
    ''' one branch.
    ''' </summary>
    Public Sub renlania_TimerTick()
        If Me.Visible = False Then Exit Sub

        ' A viewport narrower than 128 pixels is not animated.
        If VP.Width < 128 Then Exit Sub
        If plfall_bFileIsRead = False Then Exit Sub
        If plfall_AnimationRunning = False Then Exit Sub

        If plfall_SpacePressed = True Then Exit Sub


        If plfall_iDisplayMode = eDisplaymode.plfsim And Not plfsim_isSelfWeight Then
            If plfall_AnimationRunning = False Then Exit Sub
            ' Frames are paced by elapsed time, not by tick count. Example: plfall_CycleTime 1000
            ' and plfall_iFrameNumberMAX 9 give 1000 / 10 = 100 ms per frame, so ticks inside that
            ' window return. CInt rounds both values to whole milliseconds.
            If CInt(DateTime.Now.Subtract(plfall_time1).TotalMilliseconds) < CInt(plfall_CycleTime / (plfall_iFrameNumberMAX + 1)) Then Exit Sub
            plfall_time1 = DateTime.Now
            ' The wrap is checked before drawing, so frames 0 through plfall_iFrameNumberMAX are
            ' shown in a loop.
            If plfall_iFrameNumber > plfall_iFrameNumberMAX Then plfall_iFrameNumber = 0

            ' The frame is built first and the counter advanced afterwards, so the counter always
            ' holds the next frame to show.
            plfsim_CreateVBOResults(plfall_iFrameNumber)
            plfall_iFrameNumber = plfall_iFrameNumber + 1
            VP.Invalidate()
            Exit Sub
        End If

        'Selbstgewicht-Booster
        '****************************************************************************************************************************
        If plfall_iDisplayMode = eDisplaymode.plfsim And plfsim_isSelfWeight Then
            If plfall_AnimationRunning = False Then Exit Sub
            ' The self-weight display has no time throttle and advances on every tick.
            plfsim_ShowSelfWeightFrame(True, False)
            VP.Invalidate()
            Exit Sub
        End If

        'plfsrf-Datentabelle
        '****************************************************************************************************************************
        If plfall_iDisplayMode = eDisplaymode.plfsrf And
                plfsrf_isAnimation = True And plfall_AnimationRunning = True Then

            ' plfsrf_iSpeedSlowMotion sets the timer interval: 1 uses plfsrf_Punktgroesse as
            ' milliseconds, and 2 to 32 give ten times the factor. Any other value leaves
            ' Timer1.Interval as it was.
            If plfsrf_iSpeedSlowMotion = 1 Then Timer1.Interval = plfsrf_Punktgroesse
            If plfsrf_iSpeedSlowMotion = 2 Then Timer1.Interval = 20
            If plfsrf_iSpeedSlowMotion = 4 Then Timer1.Interval = 40
            If plfsrf_iSpeedSlowMotion = 8 Then Timer1.Interval = 80
            If plfsrf_iSpeedSlowMotion = 16 Then Timer1.Interval = 160
            If plfsrf_iSpeedSlowMotion = 32 Then Timer1.Interval = 320

            ' If the counter is already past the last frame on entry, the animation stops, the
            ' full view is restored and the counter goes back to 0.
            If plfsrf_iFrameNumber > plfsrf_Frames.Length - 1 Then
                plfsrf_iFrameNumber = plfsrf_Frames.Length - 1
                ' Toolbar button 5 is released so its state matches the stopped animation.
                VP.ToolBar.Buttons(5).Pushed = False
                plfsrf_bFramehochzaehlen = False
                plfall_AnimationRunning = False
                Form_plfsrf.plfsrf_Vollansicht()
                plfsrf_iFrameNumber = 0
                Exit Sub
            End If

            ' The plfsrf form's picture box is repainted on each tick while that form is visible.
            If Form_plfsrf.Visible = True Then Form_plfsrf.PictureBox1.Invalidate()

            ' The first tick after a start draws the current frame without advancing, because the
            ' flag is set only at the end of this branch. Example: speed 3 and 10 frames show 0,
            ' 3, 6, 9. Then 12 is clamped to 9, drawn once more, and the animation stops.
            If plfsrf_bFramehochzaehlen = True Then
                plfsrf_iFrameNumber = plfsrf_iFrameNumber + plfsrf_iSpeed
                If plfsrf_iFrameNumber > plfsrf_Frames.Length - 1 Then
                    plfsrf_iFrameNumber = plfsrf_Frames.Length - 1
                    VP.ToolBar.Buttons(5).Pushed = False
                    plfsrf_bFramehochzaehlen = False
                    plfall_AnimationRunning = False
                    plfsrf_Animation_ZeichneFrame(False, False)
                    Form_plfsrf.plfsrf_Vollansicht()
                    ' The counter is reset after the last frame is drawn, so the next start begins
                    ' at frame 0.
                    plfsrf_iFrameNumber = 0
                    Exit Sub
                End If
            End If
            plfsrf_Animation_ZeichneFrame(False, False)
            plfsrf_bFramehochzaehlen = True
            Exit Sub
        End If
        '****************************************************************************************************************************


        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            ' Uses the same time pacing as the plfsim branch, but without CInt rounding.
            If DateTime.Now.Subtract(plfall_time1).TotalMilliseconds < plfall_CycleTime / (plfall_iFrameNumberMAX + 1) Then Exit Sub
            plfall_time1 = DateTime.Now
            ' Here the counter is advanced before display, so a cycle shows frames 1 through
            ' plfall_iFrameNumberMAX and then 0.
            plfall_iFrameNumber = plfall_iFrameNumber + 1
            If plfall_iFrameNumber > plfall_iFrameNumberMAX Then plfall_iFrameNumber = 0
            plfmod_ShowResults_perFrame()
            Exit Sub
        End If

        If plfall_iDisplayMode = eDisplaymode.plftda Then
            'Timer entsprechend der Zeitschritten
            Select Case plftda_iSpeedSlowMotion
                Case 1 : Timer1.Interval = 20
                Case 2 : Timer1.Interval = 40
                Case 4 : Timer1.Interval = 80
                Case 8 : Timer1.Interval = 160
                Case 16 : Timer1.Interval = 320
                Case 32 : Timer1.Interval = 640
                Case Else : Timer1.Interval = 20
            End Select

            ' The step advances by plftda_iSpeed and is clamped to the last time step. The
            ' animation neither wraps nor stops, so later ticks keep showing the last step.
            plftda_iFrameNumber = plftda_iFrameNumber + plftda_iSpeed
            If plftda_iFrameNumber > plftda_Result.iAnzahl_Zeitschritte - 1 Then plftda_iFrameNumber = plftda_Result.iAnzahl_Zeitschritte - 1
            plfmod_ShowResults_perFrame()
            Exit Sub
        End If

        If plfall_iDisplayMode = eDisplaymode.plftmp Then
            ' Paced like plfsim, but the divisor comes from plfall_iDefaultNumberofFrames rather
            ' than plfall_iFrameNumberMAX.
            If CInt(DateTime.Now.Subtract(plfall_time1).TotalMilliseconds) < CInt(plfall_CycleTime / (plfall_iDefaultNumberofFrames + 1)) Then Exit Sub
            plfall_time1 = DateTime.Now

            ' The shown time advances by plftemp_dTimeStep per frame. Past the measurement end it
            ' is clamped to the end time and copied to the temperature form's time bar. The final
            ' frame is drawn and the animation stops.
            plftemp_dAddSeconds = plftemp_dAddSeconds + plftemp_dTimeStep
            If plftemp_dAddSeconds > plftemp_dMeasurementEndTime Then
                plfall_AnimationRunning = False
                VP.ToolBar.Buttons(5).Pushed = False
                plftemp_dAddSeconds = plftemp_dMeasurementEndTime
                Form_Temperatures.plftemp_Zeit_Balken_gesetzt = plftemp_dAddSeconds
                plftemp_ShowTemperaturesPerFrame()
                Exit Sub
            End If

            plftemp_ShowTemperaturesPerFrame()
            Exit Sub
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' All timer work goes through renlania_TimerTick, so a direct call behaves like a tick.
        renlania_TimerTick()
    End Sub

    Private Sub Form1_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.I AndAlso e.Control = True Then
            Form_Info.ShowDialog(Me)
            Form_Info.BringToFront()
        End If
        If e.KeyCode = Keys.H AndAlso e.Control = True Then
            plfall_ShowQuickStart(plfall_iDisplayMode, False)
        End If
    End Sub


    ''' <summary>
    ''' If Overview is already checked, a click only switches the overview on the plfsrf form, and
    ''' only while that form is visible. Otherwise Overview becomes the only checked plfsrf view,
    ''' the Forces and FRF forms are closed, and the overview is drawn after the layout update.
    ''' </summary>
    Private Sub TCM_plfsrf_Overview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfsrf_Overview.Click
        If FormForces.bisloading = True Then Exit Sub
        '  ---------------- Overview
        If TSM_plfsrf_OverviewChecked = True Then

            If Form_plfsrf.Visible = True Then Form_plfsrf.SwitchOverview()

        Else
            TSM_plfsrf_OverviewChecked = True
            TSM_plfsrf_FRFsChecked = False
            TSM_plfsrf_ForcesChecked = False

            If FormForces.Visible = True Then FormForces.Close()
            If FormFRF.Visible = True Then FormFRF.Close()

            If Form_plfsrf.Visible = False Then Form_plfsrf.Show(Me)
            Form_plfsrf.BringToFront()

            FormGroesse_geaendert()
            plfsrf_Overview()
        End If
    End Sub

    Private Sub TCM_plfsrf_Forces_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfsrf_Forces.Click

        ' Clicks are ignored while FormForces is loading.
        If FormForces.bisloading Then Exit Sub

        ' These two calls and SwitchOverview run on every click, before the checked state is
        ' tested.
        Form_plfsrf.Viereck_voll()  'Für Animationen die sequentiell betrachtet werden.....
        plfsrf_bAnimationControl = False

        ' -------------------------------- Angriffspunkte
        Form_plfsrf.SwitchOverview()
        ' A second click while Forces is checked changes nothing beyond the steps above.
        If TSM_plfsrf_ForcesChecked = True Then

        Else
            TSM_plfsrf_OverviewChecked = False
            TSM_plfsrf_FRFsChecked = False
            TSM_plfsrf_ForcesChecked = True


            If Form_plfsrf.Visible = True Then Form_plfsrf.Close()
            If FormFRF.Visible = True Then FormFRF.Close()

            If FormForces.Visible = False Then FormForces.Show(Me)
            FormForces.BringToFront()

            FormGroesse_geaendert()

        End If

    End Sub

    Private Sub TCM_plfsrf_FRFs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfsrf_FRFs.Click
        ' FRFs need plfsrf mode and a non-empty frequency name. There is no branch that unchecks
        ' it, so a repeated click only updates the layout.
        If plfall_iDisplayMode <> eDisplaymode.plfsrf Then Exit Sub
        If plfall_arrFREQ_Name = "" Then Exit Sub
        '--------------FRFs

        If TSM_plfsrf_FRFsChecked = False Then
            TSM_plfsrf_FRFsChecked = True
            TSM_plfsrf_OverviewChecked = False
            TSM_plfsrf_ForcesChecked = False
            If Form_plfsrf.Visible = True Then Form_plfsrf.Close()
            If FormForces.Visible = True Then FormForces.Close()

            If FormFRF.Visible = False Then

                FormFRF.Show(Me)
                FormFRF.BringToFront()
                FormFRF.ChartFRF.Focus()

            End If
        End If
        FormGroesse_geaendert()
    End Sub


    Private Sub TCM_plftmp_TemperaturSignals_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TCM_plftmp_TemperaturSignals.Click
        ' Outside plftmp mode the click does nothing; otherwise the temperature form is toggled
        ' like the other child forms.
        If plfall_iDisplayMode <> eDisplaymode.plftmp Then Exit Sub
        If TCM_plftmp_TemperaturSignalsChecked = False Then
            TCM_plftmp_TemperaturSignalsChecked = True
            If Form_Temperatures.Visible = False Then
                Form_Temperatures.Show(Me)
                Form_Temperatures.BringToFront()
            End If
        Else
            TCM_plftmp_TemperaturSignalsChecked = False
            If Form_Temperatures.Visible = True Then Form_Temperatures.Hide()
        End If
        FormGroesse_geaendert()
    End Sub


    Private Sub MENU_plfsim_ChangeFRFSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MENU_plfsim_ChangeFRFSettings.Click
        ' This only shows the FRF linking form and never hides it; a click while it is visible
        ' does nothing.
        If Form_FRFLinking_plfsim.Visible = False Then
            Form_FRFLinking_plfsim.Show(Me)
            Form_FRFLinking_plfsim.BringToFront()
        End If
    End Sub

    Private Sub TSM_plfsim_ShowResults_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfsim_ShowResults.Click
        ' In plfsim mode the Results and FRF views are mutually exclusive: turning one on clears
        ' the other's flag and hides its form.
        If TSM_plfsim_ShowResultsChecked = False Then

            TSM_plfsim_ShowResultsChecked = True
            TSM_plfsim_ShowFRFChecked = False
            If FormFRF.Visible = True Then FormFRF.Hide()

            If Form_Results.Visible = False Then

                Form_Results.Show(Me)
                Form_Results.BringToFront()
            End If
        Else
            TSM_plfsim_ShowResultsChecked = False
            If Form_Results.Visible = True Then Form_Results.Hide()

        End If
        FormGroesse_geaendert()

    End Sub


    Private Sub TSM_plfsim_ShowFRF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfsim_ShowFRF.Click
        ' Without a frequency name the FRF view cannot be toggled either way.
        If plfall_arrFREQ_Name = "" Then Exit Sub

        If TSM_plfsim_ShowFRFChecked = False Then

            TSM_plfsim_ShowFRFChecked = True

            TSM_plfsim_ShowResultsChecked = False
            If Form_Results.Visible = True Then Form_Results.Hide()


            If FormFRF.Visible = False Then

                FormFRF.Show(Me)
                FormFRF.BringToFront()
                FormFRF.ChartFRF.Focus()


            End If
        Else

            TSM_plfsim_ShowFRFChecked = False
            If FormFRF.Visible = True Then FormFRF.Hide()

        End If
        FormGroesse_geaendert()
    End Sub


    Private Sub TSM_plfsim_ShowGroups_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfsim_ShowGroups.Click
        If TSM_plfsim_ShowGroupsChecked = False Then
            TSM_plfsim_ShowGroupsChecked = True
            If Form_Groups.Visible = False Then
                Form_Groups.Show(Me)
                Form_Groups.BringToFront()
            End If
        Else
            TSM_plfsim_ShowGroupsChecked = False
            If Form_Groups.Visible = True Then Form_Groups.Hide()
        End If

        FormGroesse_geaendert()

    End Sub


    Private Sub TSM_plfmod_ShowResults_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfmod_ShowResults.Click
        ' The Results flag is set even when plfmod_bNoFRFData blocks the form from showing, so the
        ' flag can be on while no form is visible.
        If TSM_plfmod_ShowResultsChecked = False Then

            TSM_plfmod_ShowResultsChecked = True
            TSM_plfmod_ShowFRFChecked = False
            If FormFRF.Visible = True Then FormFRF.Hide()

            If Form_Results.Visible = False AndAlso plfmod_bNoFRFData = False Then
                Form_Results.Show(Me)
                Form_Results.BringToFront()
            End If
        Else
            TSM_plfmod_ShowResultsChecked = False
            If Form_Results.Visible = True Then Form_Results.Hide()


        End If
        FormGroesse_geaendert()

    End Sub


    Private Sub TSM_plfmod_ShowFRF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfmod_ShowFRF.Click
        ' Both checks must pass before the FRF state changes; otherwise the click is ignored.
        If plfmod_bNoFRFData = True Then Exit Sub
        If plfall_arrFREQ_Name = "" Then Exit Sub

        If TSM_plfmod_ShowFRFChecked = False Then

            TSM_plfmod_ShowFRFChecked = True
            TSM_plfmod_ShowResultsChecked = False
            If Form_Results.Visible = True Then Form_Results.Hide()
            If FormFRF.Visible = False Then

                FormFRF.Show(Me)
                FormFRF.BringToFront()
                FormFRF.ChartFRF.Focus()


            End If
        Else

            TSM_plfmod_ShowFRFChecked = False
            If FormFRF.Visible = True Then FormFRF.Hide()

        End If
        FormGroesse_geaendert()
    End Sub


    Private Sub TSM_plfmod_ShowGroups_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfmod_ShowGroups.Click
        ' Group display for plfmod uses its own flag, separate from the plfsim and plftda group
        ' flags, but the same Form_Groups.
        If TSM_plfmod_ShowGroupsChecked = False Then
            TSM_plfmod_ShowGroupsChecked = True
            If Form_Groups.Visible = False Then
                Form_Groups.Show(Me)
                Form_Groups.BringToFront()
            End If
        Else
            TSM_plfmod_ShowGroupsChecked = False
            If Form_Groups.Visible = True Then Form_Groups.Hide()
        End If
        FormGroesse_geaendert()
    End Sub


    Private Sub TSM_plfmod_UndeformedStructure_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfmod_UndeformedStructure.Click
        ' Ignored while CMS data is loading. When the plfmod animation is paused, the display
        ' returns to the initial frame so the change shows at once.
        If plfall_CMSisLoading = True Then Exit Sub
        If plfmod_bShowUndeformedStructure = True Then
            plfmod_bShowUndeformedStructure = False
            TSM_plfmod_UndeformedStructureChecked = False

        Else
            plfmod_bShowUndeformedStructure = True
            TSM_plfmod_UndeformedStructureChecked = True
        End If

        If plfall_iDisplayMode = eDisplaymode.plfmod And plfall_AnimationRunning = False Then
            plfall_iFrameNumber = plfmod_GetInitialFrame()
            plfmod_ShowResults_perFrame()
        End If
    End Sub

    Private Sub TSM_plftda_Faces_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plftda_Faces.Click

        ' Ignored while CMS data is loading. The frame is redrawn only when paused, since a
        ' running animation redraws on its next tick; line colours are reapplied in both cases.
        If plfall_CMSisLoading = True Then Exit Sub
        If plftda_bShowFaces = True Then
            plftda_bShowFaces = False
            TSM_plftda_FacesChecked = False
        Else
            plftda_bShowFaces = True
            TSM_plftda_FacesChecked = True
        End If

        If plfall_AnimationRunning = False Then plfmod_ShowResults_perFrame()
        plfmod_Setze_Linienfarben()
    End Sub

    Private Sub TSM_PresentationMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_PresentationMode.Click
        ' Presentation mode is started through ter_PresentationMode_Start.
        ter_PresentationMode_Start()
    End Sub


End Class
