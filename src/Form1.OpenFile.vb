' Loads a result file into the 3D viewport and sets up the related UI around it. plfall_Oeffnen
' gets a path either from an open dialog or from the caller. It then closes the secondary windows,
' clears the viewport, picks a loader by the path's extension and enables only the matching
' settings tab; if the viewport still holds no entities afterward, the program is reset and a
' placeholder scene is drawn. After the first successful load of a type, plfall_ShowQuickStart
' clears that type's first-open flag and may open the type's PDF manual, unless command mode is
' active, in which case only the display mode is stored in CommandMode_FirstOpenDisplayMode.
' plfmod_ResultClicked moves the modal view to another result and keeps the results grid selection
' in step with it.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.IO.Ports
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "FRF der plfsim-Maske"

#End Region

#Region "       frei verfügbare globale Variable"

    ''' <summary>
    ''' globale Variablen
    ''' </summary>
    ''' <remarks>Felder für Berechnungsergebnisse</remarks>
#Region "Konstanten"

#End Region

#Region "Variablen"

#End Region


#Region "plfmod"

#End Region '-------------------------------------------------------------------------------------------------


#End Region

    ''' <summary>
    ''' Selects modal result iRes and does nothing unless the modal display is active. The index is
    ''' clamped into the bounds of plfmod_Results, so with an upper bound of 9, -3 becomes 0 and 12
    ''' becomes 9. The grid row with the same index is then selected, so the rows of
    ''' Form_Results.DG_Results are taken to be in the same order as plfmod_Results.
    ''' </summary>
    Public Sub plfmod_ResultClicked(ByVal iRes As Integer)

        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            If iRes < 0 Then iRes = 0
            If iRes > UBound(plfmod_Results) Then iRes = UBound(plfmod_Results)
            plfmod_iresult = iRes
            If plfmod_iresult > UBound(plfmod_Results) Then
                plfmod_iresult = UBound(plfmod_Results)
            Else
                plfmod_Setze_Status_zu_Ergebnis()
                ' The frequency index comes from the chosen result's iResonanzstelle, before the
                ' frame is reset and the scene is redrawn for it.
                plfmod_iFrequenz = plfmod_Results(plfmod_iresult).iResonanzstelle
                Form_Results.DG_Results.ClearSelection()
                Form_Results.DG_Results.Rows(plfmod_iresult).Selected = True
                ' Rendering restarts at plfmod_GetInitialFrame's frame rather than at the frame
                ' shown for the previous result. Focus then returns to the viewport, so keyboard
                ' input goes there instead of to the grid.
                plfall_iFrameNumber = plfmod_GetInitialFrame()
                Call plfmod_ShowResults_perFrame()
                VP.Focus()
            End If
        End If

    End Sub

#Region "Sub Maschinenzustand art des daten einlesens bestimmen"
    ''' <summary>
    ''' Maschinenzustand art des daten einlesens bestimmen
    ''' </summary>
    Public Sub plfall_Oeffnen(sCommandFile As String, bAutoMode As Boolean)
        ' Any running animation is stopped and the decimation choice is cleared, so state from the
        ' previous file does not carry into this load. Decimation is set again below, from the
        ' dialog choice or from the automatic setting.
        plfall_AnimationRunning = False
        StatusText = ""
        plfsim_OpenWithMeshDecimation = False
        Dim sDateiNamen() As String
        ' An empty sCommandFile means interactive use, and the path comes from an open dialog.
        ' Otherwise the given path is used unchanged, and bAutoMode is passed on only for .pla
        ' files.
        If sCommandFile = "" Then
            Dim OpenFileDialog As New OpenFileDialog
            plfall_sModelFile = ""
            ' The two filter sets differ only in their first, combined entry: when bkundenversion
            ' is False, that entry's pattern also accepts *.pla files, although its label does not
            ' list them. Entry order matters, because FilterIndex is matched against positions
            ' below.
            If bkundenversion = True Then
                If plfall_iLanguage = eLanguage.Deutsch Then
                    OpenFileDialog.Filter = "renlania/VIEW (*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.plftmp)|*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.plftmp" +
                        "|renlania/VIEW Maschinensimulation (*.plfsim)|*.plfsim" +
                        "|renlania/VIEW Maschinensimulation (*.plfsim) mit Netzreduktion |*.plfsim" +
                        "|renlania/VIEW Modalanalyse (*.plfmod)|*.plfmod" +
                        "|renlania/VIEW Zeitbereichsanalyse (*.plftda)|*.plftda" +
                        "|renlania/VIEW Zerspansimulation (*.plfsrf)|*.plfsrf" +
                        "|renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/2 Auflösung |*.plfsrf" +
                        "|renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/4 Auflösung |*.plfsrf" +
                        "|renlania/VIEW Temperaturmessung (*.plftmp)|*.plftmp"
                Else
                    OpenFileDialog.Filter = "renlania/VIEW (*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.plftmp)|*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.plftmp" +
                        "|renlania/VIEW Machine Simulation (*.plfsim)|*.plfsim" +
                        "|renlania/VIEW Machine Simulation (*.plfsim) with Mesh Decimation |*.plfsim" +
                        "|renlania/VIEW Modal Analysis (*.plfmod)|*.plfmod" +
                        "|renlania/VIEW Time Domain Analysis (*.plftda)|*.plftda" +
                        "|renlania/VIEW Machining Simulation (*.plfsrf)|*.plfsrf" +
                        "|renlania/VIEW Machining Simulation (*.plfsrf) with 1/2 resolution |*.plfsrf" +
                        "|renlania/VIEW Machining Simulation (*.plfsrf) with 1/4 resolution |*.plfsrf" +
                        "|renlania/VIEW Temperature Measurement (*.plftmp)|*.plftmp"
                End If
            Else
                If plfall_iLanguage = eLanguage.Deutsch Then
                    OpenFileDialog.Filter = "renlania/VIEW (*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.plftmp)|*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.pla;*.plftmp" +
                        "|renlania/VIEW Maschinensimulation (*.plfsim)|*.plfsim" +
                        "|renlania/VIEW Maschinensimulation (*.plfsim) mit Netzreduktion |*.plfsim" +
                        "|renlania/VIEW Modalanalyse (*.plfmod)|*.plfmod" +
                        "|renlania/VIEW Zeitbereichsanalyse (*.plftda)|*.plftda" +
                        "|renlania/VIEW Zerspansimulation (*.plfsrf)|*.plfsrf" +
                        "|renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/2 Auflösung |*.plfsrf" +
                        "|renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/4 Auflösung |*.plfsrf" +
                        "|renlania/VIEW Temperaturmessung (*.plftmp)|*.plftmp"
                Else
                    OpenFileDialog.Filter = "renlania/VIEW (*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.plftmp)|*.plfsim;*.plfmod;*.plftda;*.plfsrf;*.pla;*.plftmp" +
                        "|renlania/VIEW Machine Simulation (*.plfsim)|*.plfsim" +
                        "|renlania/VIEW Machine Simulation (*.plfsim) with Mesh Decimation |*.plfsim" +
                        "|renlania/VIEW Modal Analysis (*.plfmod)|*.plfmod" +
                        "|renlania/VIEW Time Domain Analysis (*.plftda)|*.plftda" +
                        "|renlania/VIEW Machining Simulation (*.plfsrf)|*.plfsrf" +
                        "|renlania/VIEW Machining Simulation (*.plfsrf) with 1/2 resolution |*.plfsrf" +
                        "|renlania/VIEW Machining Simulation (*.plfsrf) with 1/4 resolution |*.plfsrf" +
                        "|renlania/VIEW Temperature Measurement (*.plftmp)|*.plftmp"
                End If
            End If
            ' The .plfsrf resolution step defaults to full (1). Only the dialog path resets it, so
            ' a command-line open keeps whatever step the previous load left.
            plfsrf_istep = 1
            If OpenFileDialog.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            ' FilterIndex is 1-based. Entry 3 is the .plfsim entry with mesh decimation, and
            ' entries 7 and 8 are the .plfsrf entries with 1/2 and 1/4 resolution, giving steps 2
            ' and 4. A file picked under the combined entry 1 or under any other entry keeps the
            ' defaults.
            If OpenFileDialog.FilterIndex = 3 Then plfsim_OpenWithMeshDecimation = True
            If OpenFileDialog.FilterIndex = 7 Then plfsrf_istep = 2
            If OpenFileDialog.FilterIndex = 8 Then plfsrf_istep = 4
            plfall_sModelFile = OpenFileDialog.FileName
            ' A cancelled or empty choice, or a file that no longer exists, returns with an empty
            ' status and leaves the current viewport and windows untouched.
            If plfall_sModelFile = "" Then
                StatusText = ""
                Exit Sub
            End If
            If Not (System.IO.File.Exists(plfall_sModelFile)) Then
                StatusText = ""
                Exit Sub
            End If
        Else
            plfall_sModelFile = sCommandFile
            ' A command-line path that does not exist is ignored in the same way, before anything
            ' is cleared.
            If Not (System.IO.File.Exists(plfall_sModelFile)) Then
                StatusText = ""
                Exit Sub
            End If
        End If
        ' The automatic setting forces decimation for both dialog and command-line opens, even
        ' when the dialog entry chosen had none.
        If plfsim_bAutomaticOpenWithMeshDecimation Then plfsim_OpenWithMeshDecimation = True
        Me.Cursor = Cursors.WaitCursor
        ' The extension is the text after the last dot of the whole path, e.g. C:\data\run.PLFSIM
        ' gives PLFSIM. A path with no dot at all returns here, before any window or geometry is
        ' cleared.
        sDateiNamen = Split(plfall_sModelFile, ".")
        If UBound(sDateiNamen) < 1 Then Exit Sub
        ' Every secondary window is hidden and closed, and the viewport's entities, layers and
        ' labels are emptied before loading, so nothing from the previous file survives. The empty
        ' entity list is also what the final check relies on to detect that no loader produced
        ' geometry.
        Form_Groups.Hide()
        Form_Groups.Close()
        Form_Results.Hide()
        Form_Results.Close()
        FormFRF.Hide()
        FormFRF.Close()
        FormForces.Hide()
        FormForces.Close()
        Form_FRFLinking_plfsim.Hide()
        Form_FRFLinking_plfsim.Close()
        Form_Screenshot.Hide()
        Form_Screenshot.Close()
        FormVibration.Hide()
        FormVibration.Close()
        Form_Temperatures.Hide()
        Form_Temperatures.Close()
        Form_plfsrf.Hide()
        Form_plfsrf.Close()
        Form_plfmod_Amplification.Hide()
        Form_plfmod_Amplification.Close()
        VP.Entities.Clear()
        VP.Layers.Clear()
        VP.Labels.Clear()

        ' The camera returns to a Z-up top view with the toolbar, axis icon and view cube hidden.
        ' The result and FRF menu flags go back to results shown and FRF hidden, before the
        ' repaint shows the cleared viewport.
        plfall_OrientationMode = 0
        VP.OrientationMode = orientationType.Zup
        VP.SetView(viewType.Top)
        VP.ToolBar.Visible = False
        VP.CoordinateSystemIcon.Visible = False
        VP.ViewCubeIcon.Visible = False
        TSM_plfsim_ShowResultsChecked = True
        TSM_plfsim_ShowFRFChecked = False
        TSM_plfmod_ShowResultsChecked = True
        TSM_plfmod_ShowFRFChecked = False
        VP.Invalidate()
        Me.Refresh()

        ' The progress bar shows the file name without its folder while loading.
        plfall_Progressbar.Text = "... " & System.IO.Path.GetFileName(plfall_sModelFile) & " ..."

        ' The comparison is case-insensitive through UCase. The .pla branch resets the cursor and
        ' language itself and then falls through to the placeholder check below.
        If UCase(sDateiNamen(UBound(sDateiNamen))) = "PLA" Then
            ' Each branch enables only its own settings tab and disables the other four; .pla
            ' files use the .plfsim tab.
            FormSettings.TCSettings.TabPages("Tab_plfsim").Enabled = True
            FormSettings.TCSettings.TabPages("Tab_plfmod").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfsrf").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftda").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftmp").Enabled = False
            pla_bAutoSaveMode = bAutoMode
            pla_OpenFile(plfall_sModelFile, bAutoMode)
            Call Sprachumstellung()
            Me.Cursor = Cursors.Default
        End If

        ' The extension checks are separate Ifs, but the extension holds a single value, so at
        ' most one loader branch runs.
        If UCase(sDateiNamen(UBound(sDateiNamen))) = "PLFSIM" Then
            FormSettings.TCSettings.TabPages("Tab_plfsim").Enabled = True
            FormSettings.TCSettings.TabPages("Tab_plfmod").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfsrf").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftda").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftmp").Enabled = False
            ' The progress bar is made visible and zeroed, and both viewport and form are
            ' repainted, so the bar is on screen during plfsim_OpenFile; it is hidden again right
            ' after.
            plfall_Progressbar.Visible = True
            plfall_Progressbar.Value = 0
            VP.Invalidate()
            Me.Refresh()
            Dim bResult As Boolean = plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.None)
            plfall_Progressbar.Visible = False
            VP.Invalidate()
            Me.Refresh()
            ' The first successful open of this type either stores the display mode for command
            ' mode to use later or offers the manual at once. plfall_ShowQuickStart clears
            ' plfsim_bFirstOpen, so the offer comes only once.
            If bResult AndAlso plfsim_bFirstOpen Then
                If CommandMode_bIsCommandMode Then
                    CommandMode_FirstOpenDisplayMode = eDisplaymode.plfsim
                Else
                    plfall_ShowQuickStart(eDisplaymode.plfsim, True)
                End If
            End If
        End If

        If UCase(sDateiNamen(UBound(sDateiNamen))) = "PLFSRF" Then
            FormSettings.TCSettings.TabPages("Tab_plfsim").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfmod").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfsrf").Enabled = True
            FormSettings.TCSettings.TabPages("Tab_plftda").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftmp").Enabled = False
            ' bb, bbb and bbbb hold the results of the first, second and third load attempts.
            ' Before each retry the program is reset with Reset_All and plfsrf_istep is raised,
            ' lowering the resolution.
            Dim bb, bbb, bbbb As Boolean
            ' Retries read the path from this local copy rather than from plfall_sModelFile.
            Dim ssplfall_sModelFile As String = plfall_sModelFile
            bb = plfsrf_OpenFile(ssplfall_sModelFile, False)
            VP.Invalidate()
            Dim s As String = ""
            ' Fallback when a load at 1/2 resolution fails: one more try at 1/4, then a message
            ' reports either total failure or that the lower resolution was used. A first try at
            ' 1/4 that fails gets no retry here and falls through to the placeholder check.
            If bb = False And plfsrf_istep = 2 Then
                Reset_All()
                plfsrf_istep = 4
                bbb = plfsrf_OpenFile(ssplfall_sModelFile, False)
                If bbb = False Then
                    If plfall_iLanguage = eLanguage.Deutsch Then
                        s = "Der vorhandene Speicher reicht zum Öffnen der Datei nicht aus." + vbCrLf + vbCrLf + "Die Versuche, " +
                            "die Datei mit reduzierter Auflösung zu laden, sind gescheitert."
                    Else
                        s = "Insufficient memory to open the file even with reduced resolution."
                    End If
                    MsgBox(s, vbExclamation, synoBex)
                Else
                    If plfall_iLanguage = eLanguage.Deutsch Then
                        s = "Der vorhandene Speicher reicht zum Öffnen der Datei mit halber Auflösung nicht aus." + vbCrLf + vbCrLf +
                            "Die Datei konnte nur mit 1/4 Auflösung geöffnet werden. Eventuell wird die Oberfläche " +
                            "durch die geringere Auflösung nicht korrekt dargestellt."
                    Else
                        s = "Insufficient memory to open the file with half resolution." + vbCrLf + vbCrLf +
                            "The file could successfully be opened with 1/4 resolution. The surface might be not accurate."
                    End If
                    MsgBox(s, vbExclamation, synoBex)
                End If
            End If
            ' Fallback from full resolution: 1/2 is tried, then 1/4. For example, a file that
            ' fails at steps 1 and 2 but loads at step 4 ends with plfsrf_istep = 4 and shows the
            ' 1/4 notice.
            If bb = False And plfsrf_istep = 1 Then
                Reset_All()
                plfsrf_istep = 2
                bbb = plfsrf_OpenFile(ssplfall_sModelFile, False)
                If bbb = False Then
                    Reset_All()
                    plfsrf_istep = 4
                    bbbb = plfsrf_OpenFile(ssplfall_sModelFile, False)
                    If bbbb = False Then
                        ' All three attempts failed, so the program is reset once more before the
                        ' failure message is shown.
                        Reset_All()
                        If plfall_iLanguage = eLanguage.Deutsch Then
                            s = "Der vorhandene Speicher reicht zum Öffnen der Datei nicht aus." + vbCrLf + vbCrLf + "Die Versuche, " +
                                "die Datei mit reduzierter Auflösung zu laden, sind gescheitert."
                        Else
                            s = "Insufficient memory to open the file even with reduced resolution."
                        End If
                        MsgBox(s, vbExclamation, synoBex)
                    Else
                        If plfall_iLanguage = eLanguage.Deutsch Then
                            s = "Der vorhandene Speicher reicht zum Öffnen der Datei mit voller oder halber Auflösung nicht aus." + vbCrLf + vbCrLf +
                            "Die Datei konnte nur mit 1/4 Auflösung geöffnet werden. Eventuell wird die Oberfläche " +
                            "durch die geringere Auflösung nicht korrekt dargestellt."
                        Else
                            s = "Insufficient memory to open the file with full or half resolution." + vbCrLf + vbCrLf +
                            "The file could successfully be opened with 1/4 resolution. The surface might be not accurate."
                        End If
                        MsgBox(s, vbExclamation, synoBex)
                    End If
                Else
                    ' Success at 1/2 resolution reports the reduced resolution and returns at
                    ' once, which skips the quick-start offer and the placeholder check.
                    If plfall_iLanguage = eLanguage.Deutsch Then
                        s = "Der vorhandene Speicher reicht zum Öffnen der Datei mit voller Auflösung nicht aus." + vbCrLf + vbCrLf +
                            "Die Datei konnte nur mit 1/2 Auflösung geöffnet werden. Eventuell wird die Oberfläche " +
                            "durch die geringere Auflösung nicht korrekt dargestellt."
                    Else
                        s = "Insufficient memory to open the file with full resolution." + vbCrLf + vbCrLf +
                            "The file could successfully be opened with 1/2 resolution. The surface might be not accurate."
                    End If
                    MsgBox(s, vbExclamation, synoBex)
                    Exit Sub
                End If
            End If
            ' The quick-start offer follows only when the first attempt succeeded. A file that
            ' needed a reduced-resolution fallback has bb False and gets no offer.
            If bb AndAlso plfsrf_bFirstOpen Then
                If CommandMode_bIsCommandMode Then
                    CommandMode_FirstOpenDisplayMode = eDisplaymode.plfsrf
                Else
                    plfall_ShowQuickStart(eDisplaymode.plfsrf, True)
                End If
            End If
        End If

        If UCase(sDateiNamen(UBound(sDateiNamen))) = "PLFMOD" Then
            FormSettings.TCSettings.TabPages("Tab_plfsim").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfmod").Enabled = True
            FormSettings.TCSettings.TabPages("Tab_plfsrf").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftda").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftmp").Enabled = False
            ' On success the frame is reset only if plfall_iDisplayMode is plfmod after
            ' plfmod_OpenFile returns; the results are drawn either way.
            Dim bb As Boolean = plfmod_OpenFile(plfall_sModelFile)
            If bb Then
                If plfall_iDisplayMode = eDisplaymode.plfmod Then plfall_iFrameNumber = plfmod_GetInitialFrame()
                Call plfmod_ShowResults_perFrame()
                If plfmod_bFirstOpen AndAlso plfmod_bFirstOpen Then
                    If CommandMode_bIsCommandMode Then
                        CommandMode_FirstOpenDisplayMode = eDisplaymode.plfmod
                    Else
                        plfall_ShowQuickStart(eDisplaymode.plfmod, True)
                    End If
                End If
            End If
        End If

        If UCase(sDateiNamen(UBound(sDateiNamen))) = "PLFTDA" Then
            FormSettings.TCSettings.TabPages("Tab_plfsim").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfmod").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfsrf").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftda").Enabled = True
            FormSettings.TCSettings.TabPages("Tab_plftmp").Enabled = False
            ' Time-domain and temperature files follow the plain pattern: load, then the
            ' first-open handling on success, with no retry.
            Dim bb As Boolean = plftda_OpenFile(plfall_sModelFile)
            If bb AndAlso plftda_bFirstOpen Then
                If CommandMode_bIsCommandMode Then
                    CommandMode_FirstOpenDisplayMode = eDisplaymode.plftda
                Else
                    plfall_ShowQuickStart(eDisplaymode.plftda, True)
                End If
            End If
        End If

        If UCase(sDateiNamen(UBound(sDateiNamen))) = "PLFTMP" Then
            FormSettings.TCSettings.TabPages("Tab_plfsim").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfmod").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plfsrf").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftda").Enabled = False
            FormSettings.TCSettings.TabPages("Tab_plftmp").Enabled = True
            Dim bb As Boolean = plftemp_OpenFile(plfall_sModelFile)
            If bb AndAlso plftmp_bFirstOpen Then
                If CommandMode_bIsCommandMode Then
                    CommandMode_FirstOpenDisplayMode = eDisplaymode.plftmp
                Else
                    plfall_ShowQuickStart(eDisplaymode.plftmp, True)
                End If
            End If
        End If

        ' Reached after a failed open or an extension that matches no branch; the program goes
        ' back to its no-file state and a placeholder scene is shown so the viewport is not blank.
        If VP.Entities.Count < 1 Then
            StatusText = ""
            Reset_All()
            plfall_ShowDummy()
            VP.ZoomFit()
            VP.Invalidate()      'Aktualisierung der Grafik
        End If
        ' The wait cursor set before loading is restored here on every path that reaches the end.
        Me.Cursor = Cursors.Default
    End Sub
#End Region


    ''' <summary>
    ''' Offers or opens the PDF manual for a display mode. The mode's first-open flag is cleared
    ''' before anything is shown, so the automatic offer from plfall_Oeffnen happens once per mode
    ''' even when the user answers No. .pla shares the .plfsim flag and manual, and with
    ''' bAskIfShowing False the manual opens without asking.
    ''' </summary>
    Public Sub plfall_ShowQuickStart(iDisplaymode As eDisplaymode, bAskIfShowing As Boolean)
        ' The viewport is repainted and pending window messages are processed, so the freshly
        ' loaded scene is visible behind the modal question.
        VP.Invalidate()
        Application.DoEvents()
        Select Case iDisplaymode
            Case eDisplaymode.None
                plfall_bFirstOpen = False
            Case eDisplaymode.plfsim, eDisplaymode.pla
                plfsim_bFirstOpen = False
            Case eDisplaymode.plfmod
                plfmod_bFirstOpen = False
            Case eDisplaymode.plftda
                plftda_bFirstOpen = False
            Case eDisplaymode.plfsrf
                plfsrf_bFirstOpen = False
            Case eDisplaymode.plftmp
                plftmp_bFirstOpen = False
        End Select

        ' The question names the mode and adds a hint about the CTRL + H shortcut. Any language
        ' other than Deutsch gets the English text.
        If bAskIfShowing Then
            Dim s As String = "", Ret As DialogResult
            Select Case plfall_iLanguage
                Case eLanguage.Deutsch
                    Select Case iDisplaymode
                        Case eDisplaymode.None
                            s = "Möchten Sie die Hilfe zur 3D-Steuerung anzeigen?"
                        Case eDisplaymode.plfsim
                            s = "Möchten Sie die Hilfe zur Maschinensimulation anzeigen?"
                        Case eDisplaymode.plfmod
                            s = "Möchten Sie die Hilfe zur Modalanalyse anzeigen?"
                        Case eDisplaymode.plftda
                            s = "Möchten Sie die Hilfe zur Zeitbereichsanalyse anzeigen?"
                        Case eDisplaymode.plfsrf
                            s = "Möchten Sie die Hilfe zur Zerspansimulation anzeigen?"
                        Case eDisplaymode.plftmp
                            s = "Möchten Sie die Hilfe zur Temperaturmessung anzeigen?"
                    End Select
                    s &= vbCrLf & vbCrLf & "Sie können die Hilfe jederzeit über das die Tastenkombination STRG + H aufrufen."
                Case Else
                    Select Case iDisplaymode
                        Case eDisplaymode.None
                            s = "Would you like to show the 3D-control manual?"
                        Case eDisplaymode.plfsim
                            s = "Would you like to show the Machine Simulation manual?"
                        Case eDisplaymode.plfmod
                            s = "Would you like to show the Modal Analysis manual?"
                        Case eDisplaymode.plftda
                            s = "Would you like to show the Time Domain Analysis manual?"
                        Case eDisplaymode.plfsrf
                            s = "Would you like to show the Machining Simulation manual?"
                        Case eDisplaymode.plftmp
                            s = "Would you like to show the Temperature Measurement manual?"
                    End Select
                    s &= vbCrLf & vbCrLf & "You can always access the manual with CTRL + H."
            End Select

            ' Only Yes continues; No or closing the box returns without opening anything, and the
            ' flag cleared above stays cleared either way.
            Ret = MessageBox.Show(Me, s, synoBex, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
            If Ret <> DialogResult.Yes Then Exit Sub
        End If

        ' The manual's file name depends on both language and mode, and plfall_Show_Help is given
        ' only the bare file name, with no folder.
        Select Case plfall_iLanguage
            Case eLanguage.Deutsch
                Select Case iDisplaymode
                    Case eDisplaymode.None
                        plfall_Show_Help("synoBex_Hilfe_3D-Steuerung.pdf")
                    Case eDisplaymode.plfsim, eDisplaymode.pla
                        plfall_Show_Help("synoBex_Hilfe_Maschinensimulation.pdf")
                    Case eDisplaymode.plfmod
                        plfall_Show_Help("synoBex_Hilfe_Modalanalyse.pdf")
                    Case eDisplaymode.plftda
                        plfall_Show_Help("synoBex_Hilfe_Zeitbereichsanalyse.pdf")
                    Case eDisplaymode.plfsrf
                        plfall_Show_Help("synoBex_Hilfe_Zerspansimulation.pdf")
                    Case eDisplaymode.plftmp
                        plfall_Show_Help("synoBex_Hilfe_Temperaturmessung.pdf")
                End Select
            Case Else
                Select Case iDisplaymode
                    Case eDisplaymode.None
                        plfall_Show_Help("synoBex_Manual_3D-Control.pdf")
                    Case eDisplaymode.plfsim, eDisplaymode.pla
                        plfall_Show_Help("synoBex_Manual_MachineSimulation.pdf")
                    Case eDisplaymode.plfmod
                        plfall_Show_Help("synoBex_Manual_ModalAnalysis.pdf")
                    Case eDisplaymode.plftda
                        plfall_Show_Help("synoBex_Manual_TimeDomainAnalysis.pdf")
                    Case eDisplaymode.plfsrf
                        plfall_Show_Help("synoBex_Manual_MachiningSimulation.pdf")
                    Case eDisplaymode.plftmp
                        plfall_Show_Help("synoBex_Manual_TemperatureMeasurement.pdf")
                End Select
        End Select
    End Sub


End Class
