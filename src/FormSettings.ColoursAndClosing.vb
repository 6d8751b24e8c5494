' Event handlers for the settings form that copy each control's value into shared state on Form1
' and redraw the Eyeshot viewport. Every handler except Shown and FormClosing returns at once
' while bIsLoading is set, so filling the controls during load causes no redraws. Colour-scale
' handlers store the new flag, rebuild that mode's RGB tables with plfall_Init_Farbskala, and
' redraw only when the matching display mode is active. On closing, the window's geometry is saved
' to Form1.Position_FormSettings.
Imports devDept.Eyeshot
Imports devDept.Graphics

Partial Public Class FormSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The flag is stored only in plftmp mode, so toggling the box in another mode leaves
    ''' Form1.plftemp_bShowEdges unchanged.
    ''' </summary>
    Private Sub CheckBox_plftemp_ShowEdges_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plftemp_ShowEdges.CheckedChanged
        If (bIsLoading) Then Return

        If (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftmp) Then
            Form1.plftemp_bShowEdges = CheckBox_plftemp_ShowEdges.Checked
            Form1.VP.Rendered.ShowEdges = Form1.plftemp_bShowEdges
            ' Without Invalidate the viewport would not repaint, and the edge change would not
            ' show until the next redraw.
            Form1.VP.Invalidate()
        End If
    End Sub
    Private Sub CheckBox_ContourPlot_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfsim_ContourPlot.CheckedChanged
        If (bIsLoading) Then Return

        ' The flag and colour tables are updated even when the viewport is not redrawn, so a later
        ' redraw uses them.
        Form1.plfsim_bContourPlot = CheckBox_plfsim_ContourPlot.Checked
        ' Temperaturfarbskala neu initialisieren
        Form1.plfall_Init_Farbskala(Form1.plfsim_iColorScale,
                                    Form1.plfsim_bContourPlot,
                                    Form1.plfsim_FarbskalaR, Form1.plfsim_FarbskalaG, Form1.plfsim_FarbskalaB)

        ' Temperatur zeichnen, wenn VP nicht deaktiviert
        If (Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla) Or
           (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim) Then

            ' Nothing is drawn while toolbar button 5 is pushed.
            If (Form1.VP.ToolBar.Buttons(5).Pushed = False) Then
                ' The frame is reset to 0 before the result is shown again.
                Form1.plfall_iFrameNumber = 0
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
            End If
        End If
    End Sub
    Private Sub RB_plfmod_Colors_CheckedChanged(sender As Object, e As EventArgs) Handles RB_plfmod_Colors.CheckedChanged
        If (bIsLoading) Then Return
        If (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod) Then

            If (RB_plfmod_Colors.Checked) Then
                Form1.VP.AccurateTransparency = False    ' Durchsichtigkeit nach Farben
                If (Form1.plfall_bShadows) Then
                    ' CType throws InvalidCastException unless Rendered is a
                    ' DisplayModeSettingsShaded.
                    CType(Form1.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.GroundPlaneLocal
                    Form1.VP.Rendered.RealisticShadowQuality = realisticShadowQualityType.BestQuality ' Local IS better quality but we get empty images in zoom fit (sometimes) BestQuality
                Else
                    CType(Form1.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
                End If
                ' The choice is recorded so that later frames are drawn with it.
                Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._1_Colors
            End If

            ' When no animation is running, the initial frame is shown. While it runs, only the
            ' current frame is redrawn, so playback continues from where it is.
            If (Form1.plfall_AnimationRunning = False) Then
                Form1.plfall_iFrameNumber = Form1.plfmod_GetInitialFrame()
                Form1.plfmod_ShowResults_perFrame()
            Else
                Form1.plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Setting plfmod_iColorScale before plfall_Init_Farbskala matters, because the tables are
    ''' built from the new scale.
    ''' </summary>
    Private Sub ComboBox_plfmod_ColorScales_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_plfmod_ColorScales.SelectedIndexChanged
        If (bIsLoading) Then Return
        ' Any index other than 1, including -1 for no selection, selects _0_renlania.
        Select Case ComboBox_plfmod_ColorScales.SelectedIndex
            Case Is = 1
                Form1.plfmod_iColorScale = Form1.eColorScale._3_renlania_log
            Case Else
                Form1.plfmod_iColorScale = Form1.eColorScale._0_renlania
        End Select
        ' Temperaturfarbskala neu initialisieren
        Form1.plfall_Init_Farbskala(Form1.plfmod_iColorScale,
                                    Form1.plfmod_bContourPlot,
                                    Form1.plfmod_FarbskalaR, Form1.plfmod_FarbskalaG, Form1.plfmod_FarbskalaB)
        If (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod) Then
            If (Form1.plfall_AnimationRunning = False) Then
                Form1.plfall_iFrameNumber = Form1.plfmod_GetInitialFrame()
                Form1.plfmod_ShowResults_perFrame()
            Else
                Form1.plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This follows the same flow as the colour-scale handler, but toggles contour mode instead of
    ''' the scale.
    ''' </summary>
    Private Sub CheckBox_plfmod_ContourPlot_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfmod_ContourPlot.CheckedChanged
        If (bIsLoading) Then Return
        Form1.plfmod_bContourPlot = CheckBox_plfmod_ContourPlot.Checked

        ' Temperaturfarbskala neu initialisieren
        Form1.plfall_Init_Farbskala(Form1.plfmod_iColorScale,
                                    Form1.plfmod_bContourPlot,
                                    Form1.plfmod_FarbskalaR, Form1.plfmod_FarbskalaG, Form1.plfmod_FarbskalaB)
        If (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod) Then
            If (Form1.plfall_AnimationRunning = False) Then
                Form1.plfall_iFrameNumber = Form1.plfmod_GetInitialFrame()
                Form1.plfmod_ShowResults_perFrame()
            Else
                Form1.plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub

    Private Sub FormSettings_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The client area must hold CB_OK plus the margin. For example, with CB_OK at X=300, width
        ' 80 and a margin of 10, the width must be at least 390.
        If (Me.ClientSize.Width < CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin) Or
           (Me.ClientSize.Height < CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin) Then
            ' Both dimensions are set to their required values, even when only one was too small.
            Me.ClientSize = New System.Drawing.Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
            ' MinimumSize is taken from the outer size after the client area is resized, so the
            ' user cannot shrink the form below this.
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = MinimumSize.Width
            Me.Height = MinimumSize.Height
        End If
    End Sub

    ''' <summary>
    ''' The geometry is saved for every close reason, including cancelled closes, because e.Cancel
    ''' is never checked.
    ''' </summary>
    Private Sub FormSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        With Form1
            .Position_FormSettings.Left = Me.Location.X
            .Position_FormSettings.Top = Me.Location.Y
            .Position_FormSettings.Width = Me.Width
            .Position_FormSettings.Height = Me.Height
            .Position_FormSettings.IsValid = True    ' mark as valid (at least the next time this Form is opened )
        End With
    End Sub

    Private Sub ComboBox_ColorTheme_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_ColorTheme.SelectedIndexChanged
        If (bIsLoading) Then Return
        ' The selected index is stored unchanged, so the order of ComboBox_ColorTheme must match
        ' the theme numbering that plfall_SetBackgroundAndStyle expects.
        Form1.plfall_ColorTheme = ComboBox_ColorTheme.SelectedIndex
        Form1.plfall_SetBackgroundAndStyle(True)
    End Sub

End Class
