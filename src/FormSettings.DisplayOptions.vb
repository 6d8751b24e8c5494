' Handles the display-option controls of the settings dialog by copying each control's new state
' into shared fields on Form1 and then refreshing whatever Form1 is currently showing. Every
' handler except the Escape-key handler first checks bIsLoading, so values that code pushes into
' the controls are not written back. The cutting force and moment handlers set that flag
' themselves to keep their two boxes mutually exclusive. Most handlers redraw only when
' Form1.plfall_iDisplayMode matches the mode the option belongs to (plfsrf, plfmod, plftda,
' pla/plfsim or plftmp). Several also branch on plfall_AnimationRunning or on
' VP.ToolBar.Buttons(5).Pushed to choose between recomputing the current frame and a plain
' VP.Invalidate().
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FormSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checkbox value is stored in Form1.plfall_AntiAliasing even when VP reports anti-aliasing
    ''' as unavailable, so the stored preference can differ from what is applied; in that case the
    ''' outer Else forces it off.
    ''' </summary>
    Private Sub CheckBox_AntiAliasing_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_AntiAliasing.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfall_AntiAliasing = CheckBox_AntiAliasing.Checked
        ' The sample count is set to x2 on every path. Only AskForAntiAliasing and AntiAliasing
        ' follow the checkbox, and only when IsAntiAliasingAvailable is true.
        If Form1.VP.IsAntiAliasingAvailable Then
            If Form1.plfall_AntiAliasing Then
                Form1.VP.AskForAntiAliasing = True
                Form1.VP.AntiAliasing = True
                Form1.VP.AntiAliasingSamples = devDept.Graphics.antialiasingSamplesNumberType.x2
            Else
                Form1.VP.AskForAntiAliasing = False
                Form1.VP.AntiAliasing = False
                Form1.VP.AntiAliasingSamples = devDept.Graphics.antialiasingSamplesNumberType.x2
            End If
        Else
            Form1.VP.AskForAntiAliasing = False
            Form1.VP.AntiAliasing = False
            Form1.VP.AntiAliasingSamples = devDept.Graphics.antialiasingSamplesNumberType.x2
        End If
        Form1.VP.Invalidate()
    End Sub

    Private Sub CheckBox_ShowRulers_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ShowRulers.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfsrf_ShowRulers = CheckBox_ShowRulers.Checked

        ' The flag is written before this mode check, so the preference is kept even when plfsrf
        ' is not the current mode; the ruler call and the redraw happen only in plfsrf mode.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then
            ' While plfsrf_bAnimationControl is set, plfsrf_Visibility_Rulers is passed False
            ' whatever the checkbox says; otherwise it is passed True.
            If Form1.plfsrf_bAnimationControl Then
                Form1.plfsrf_Visibility_Rulers(False)
            Else
                Form1.plfsrf_Visibility_Rulers(True)
            End If
            Form1.VP.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Shares its body with Checkbox_NominalToolPosition_CheckedChanged. After storing its own flag
    ''' it reapplies both tool flags, so entities 2 and 3 end up matching plfsrf_ShowUndeformedTool
    ''' and plfsrf_ShowDeformedTool whichever box changed.
    ''' </summary>
    Private Sub CheckBox_ActualToolPosition_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ActualToolPosition.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfsrf_ShowDeformedTool = CheckBox_ActualToolPosition.Checked

        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then
            If Form1.plfsrf_ShowUndeformedTool Then
                ' The Count >= 4 guard keeps indices 2 and 3 in range. With fewer entities the
                ' visibility is left untouched, while the flag stays stored.
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(2).Visible = True
            Else
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(2).Visible = False
            End If
            If Form1.plfsrf_ShowDeformedTool Then
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(3).Visible = True
            Else
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(3).Visible = False
            End If
            Form1.VP.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Forces and moments on the tool are mutually exclusive. Example: checking this box while
    ''' moments are on unchecks the moments box silently and sets forces True and moments False.
    ''' Lines and forces are then redrawn once.
    ''' </summary>
    Private Sub CheckBox_CuttingForcesonTool_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_CuttingForcesonTool.CheckedChanged
        If bIsLoading Then Exit Sub
        If CheckBox_CuttingForcesonTool.Checked Then
            ' With bIsLoading set, the moments handler exits at its first line when the Checked
            ' change below raises it, so it cannot overwrite the flags or redraw a second time.
            bIsLoading = True
            CheckBox_CuttingMomentsonTool.Checked = False
            Form1.plfsrf_CuttingForcesOnTool = True
            Form1.plfsrf_CuttingMomentsOnTool = False
            bIsLoading = False
        Else
            Form1.plfsrf_CuttingForcesOnTool = False
        End If
        ' Runs on both paths, including unchecking, so the drawing follows the new flag values.
        Form1.plfsrf_Linien_und_Kraefte_zeichnen(False)
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Mirror of the forces handler with the roles swapped. The same bIsLoading guard stops the
    ''' forces handler from reacting when its box is unchecked here.
    ''' </summary>
    Private Sub CheckBox_CuttingMomentsonTool_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_CuttingMomentsonTool.CheckedChanged
        If bIsLoading Then Exit Sub
        If CheckBox_CuttingMomentsonTool.Checked Then
            bIsLoading = True
            CheckBox_CuttingForcesonTool.Checked = False
            Form1.plfsrf_CuttingForcesOnTool = False
            Form1.plfsrf_CuttingMomentsOnTool = True
            bIsLoading = False
        Else
            Form1.plfsrf_CuttingMomentsOnTool = False
        End If
        Form1.plfsrf_Linien_und_Kraefte_zeichnen(False)
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Edge forces are independent of the tool forces and moments, so no other box or flag is
    ''' touched.
    ''' </summary>
    Private Sub CheckBox_CuttingForcesonEdges_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_CuttingForcesonEdges.CheckedChanged
        If bIsLoading Then Exit Sub
        If CheckBox_CuttingForcesonEdges.Checked Then
            Form1.plfsrf_CuttingForcesOnEdges = True
        Else
            Form1.plfsrf_CuttingForcesOnEdges = False
        End If
        Form1.plfsrf_Linien_und_Kraefte_zeichnen(False)
        Form1.VP.Invalidate()
    End Sub

    Private Sub Checkbox_NominalToolPosition_CheckedChanged(sender As Object, e As EventArgs) Handles Checkbox_NominalToolPosition.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfsrf_ShowUndeformedTool = Checkbox_NominalToolPosition.Checked

        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then
            If Form1.plfsrf_ShowUndeformedTool Then
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(2).Visible = True
            Else
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(2).Visible = False
            End If
            If Form1.plfsrf_ShowDeformedTool Then
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(3).Visible = True
            Else
                If Form1.VP.Entities.Count >= 4 Then Form1.VP.Entities(3).Visible = False
            End If
            Form1.VP.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' plfmod_SetLabels runs whatever the current mode is; only the frame recompute and the
    ''' ShowLabels switch below depend on plfmod mode.
    ''' </summary>
    Private Sub CheckBox_plfmod_PointCoordinates_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfmod_PointCoordinates.CheckedChanged
        If bIsLoading Then Exit Sub
        If CheckBox_plfmod_PointCoordinates.Checked Then
            Form1.plfmod_bShowVertexCoordinates = True
        Else
            Form1.plfmod_bShowVertexCoordinates = False
        End If

        Form1.plfmod_SetLabels()

        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            ' With no animation running, the frame number is reset to plfmod_GetInitialFrame
            ' before the frame is redrawn; during an animation the frame number is left alone.
            If Not Form1.plfall_AnimationRunning Then
                Form1.plfall_iFrameNumber = Form1.plfmod_GetInitialFrame()
                Form1.plfmod_ShowResults_perFrame()
            End If
            ' Labels stay on while either vertex coordinates or vertex labels are wanted, so
            ' turning off coordinates alone does not hide the vertex labels.
            If Form1.plfmod_bShowVertexCoordinates Or Form1.plfmod_bShowVertexLabels Then
                Form1.VP.ShowLabels = True
            Else
                Form1.VP.ShowLabels = False
            End If
        End If
    End Sub

    Private Sub CheckBox_plfsim_UndeformedStructure_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfsim_UndeformedStructure.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfsim_EdgesUndeformedStructure = CheckBox_plfsim_UndeformedStructure.Checked
        ' Applies in both pla and plfsim modes.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            ' With toolbar button 5 pushed, only the undeformed structure is rebuilt. Otherwise
            ' the frame number returns to 0 and result plfsim_iresult is shown again with 1 and
            ' False as arguments.
            If Form1.VP.ToolBar.Buttons(5).Pushed Then
                Form1.plfsim_Set_Undeformed_Structure()
            Else
                Form1.plfall_iFrameNumber = 0
                Form1.plfsim_Set_Undeformed_Structure()
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
            End If
        End If
    End Sub

    Private Sub CheckBox_plfsim_ShowEdgesWhenHidden_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfsim_ShowEdgesWhenHidden.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfsim_bShowEdgesofHiddenParts = CheckBox_plfsim_ShowEdgesWhenHidden.Checked
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            ' Both branches rebuild the undeformed structure first. With button 5 pushed, the
            ' result is shown with plfall_iDesiredFrames and True; otherwise it is shown with 1
            ' and False, as in the neighbouring plfsim handlers.
            If Form1.VP.ToolBar.Buttons(5).Pushed Then
                Form1.plfsim_Set_Undeformed_Structure()
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iDesiredFrames, True, False)
            Else
                Form1.plfsim_Set_Undeformed_Structure()
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
            End If
        End If
    End Sub

    Private Sub CheckBox_plfsim_FEMesh_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfsim_FEMesh.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfsim_FEMesh = CheckBox_plfsim_FEMesh.Checked
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            ' While button 5 is pushed, only the flag is stored and nothing is redrawn here.
            If Not Form1.VP.ToolBar.Buttons(5).Pushed Then
                Form1.plfall_iFrameNumber = 0
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
            End If
        End If
    End Sub

    Private Sub CheckBox_plfsim_FEColors_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfsim_FEColors.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfsim_FEColors = CheckBox_plfsim_FEColors.Checked
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            ' Same pattern as the FE-mesh handler: a reset to frame 0 and a redraw happen only
            ' while button 5 is not pushed.
            If Not Form1.VP.ToolBar.Buttons(5).Pushed Then
                Form1.plfall_iFrameNumber = 0
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A switch between the two transparency radios raises CheckedChanged on both, including the
    ''' one losing its check. Only the settings block is limited to the checked radio, so both
    ''' handlers recompute the frame.
    ''' </summary>
    Private Sub RB_plftda_NoTransparency_CheckedChanged(sender As Object, e As EventArgs) Handles RB_plftda_NoTransparency.CheckedChanged
        If bIsLoading Then
            Exit Sub
        End If

        ' Outside plftda mode nothing is stored, not even Form1.plftda_iTransparentFaces, so the
        ' radio and the stored value can differ.
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then Exit Sub

        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
            If RB_plftda_NoTransparency.Checked Then
                Form1.VP.AccurateTransparency = False
                ' CType throws InvalidCastException if VP.Rendered is not a
                ' DisplayModeSettingsShaded. Opaque faces get realistic shadows at low quality.
                CType(Form1.VP.Rendered, devDept.Eyeshot.DisplayModeSettingsShaded).ShadowMode = devDept.Graphics.shadowType.Realistic
                Form1.VP.Rendered.RealisticShadowQuality = devDept.Graphics.realisticShadowQualityType.Low
                Form1.plftda_iTransparentFaces = Form1.eTransparentFaces._0_No_Transparency
            End If
            ' Outside an animation the frame number is reset to 0 before the redraw; during an
            ' animation the current frame is redrawn as it is.
            If Not Form1.plfall_AnimationRunning Then
                Form1.plfall_iFrameNumber = 0
                Form1.plfmod_ShowResults_perFrame()
            Else
                Form1.plfmod_ShowResults_perFrame()
            End If
        End If

    End Sub

    Private Sub RB_plftda_AccurateTransparency_CheckedChanged(sender As Object, e As EventArgs) Handles RB_plftda_Transparency.CheckedChanged
        If bIsLoading Then
            Exit Sub
        End If

        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then Exit Sub

        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
            If RB_plftda_Transparency.Checked Then
                Form1.VP.AccurateTransparency = True
                ' Accurate transparency is paired with shadows switched off, the opposite of the
                ' opaque setting.
                CType(Form1.VP.Rendered, devDept.Eyeshot.DisplayModeSettingsShaded).ShadowMode = devDept.Graphics.shadowType.None
                ' Sets x, y and z of every element of plfmod_VBOData to 0 before the redraw. An
                ' empty array skips the loop, and a Nothing array throws at Length.
                For i = 0 To Form1.plfmod_VBOData.Length - 1
                    Form1.plfmod_VBOData(i).x = 0
                    Form1.plfmod_VBOData(i).y = 0
                    Form1.plfmod_VBOData(i).z = 0
                Next
                Form1.VP.Invalidate()
                Form1.plftda_iTransparentFaces = Form1.eTransparentFaces._2_Transparency
            End If
            If Not Form1.plfall_AnimationRunning Then
                Form1.plfall_iFrameNumber = 0
                Form1.plfmod_ShowResults_perFrame()
            Else
                Form1.plfmod_ShowResults_perFrame()
            End If
        End If

    End Sub

    Private Sub ComboBox_plftda_Segments_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_plftda_Segments.SelectedIndexChanged
        If bIsLoading Then Exit Sub
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then Exit Sub
        ' CInt turns the selected item into a number. A Nothing selection becomes 0, and a
        ' non-numeric item throws InvalidCastException.
        Dim bWert As Integer = CInt(ComboBox_plftda_Segments.SelectedItem)
        ' Only the values 8, 16, 32, 64, 128 and 256 are kept. Anything else, for example 0 from
        ' an empty selection or 48, falls back to 32.
        Select Case bWert
            Case 8
                Form1.plftda_iNumberofLineSegments = 8
            Case 16
                Form1.plftda_iNumberofLineSegments = 16
            Case 32
                Form1.plftda_iNumberofLineSegments = 32
            Case 64
                Form1.plftda_iNumberofLineSegments = 64
            Case 128
                Form1.plftda_iNumberofLineSegments = 128
            Case 256
                Form1.plftda_iNumberofLineSegments = 256
            Case Else
                Form1.plftda_iNumberofLineSegments = 32
        End Select
        ' With no animation running, the new segment count is applied by recomputing the frame;
        ' during an animation only VP.Invalidate() is called.
        If Not Form1.plfall_AnimationRunning Then
            Form1.plfmod_ShowResults_perFrame()
        Else
            Form1.VP.Invalidate()
        End If
        ' Focus moves to CB_OK after every change, away from the combo box.
        CB_OK.Focus()
    End Sub

    Private Sub CheckBox_plftda_Faces_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plftda_Faces.CheckedChanged
        If bIsLoading Then Exit Sub
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then Exit Sub
        ' The transparency radios are enabled only while faces are shown. Their Checked state is
        ' kept while they are disabled.
        If CheckBox_plftda_Faces.Checked Then
            Form1.plftda_bShowFaces = True
            RB_plftda_NoTransparency.Enabled = True
            RB_plftda_Transparency.Enabled = True
        Else
            Form1.plftda_bShowFaces = False
            RB_plftda_NoTransparency.Enabled = False
            RB_plftda_Transparency.Enabled = False
        End If
        ' plfmod_Setze_Linienfarben runs even during an animation, after the optional frame
        ' recompute.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
            If Not Form1.plfall_AnimationRunning Then
                Form1.plfmod_ShowResults_perFrame()
            End If
            Form1.plfmod_Setze_Linienfarben()
        End If
    End Sub

    Private Sub CheckBox_plftda_LineTrail_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plftda_LineTrail.CheckedChanged
        If bIsLoading Then Exit Sub
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then Exit Sub
        ' Line trail, displacement point and connecting lines only set a flag and call
        ' VP.Invalidate(); no frame is recomputed for them.
        If CheckBox_plftda_LineTrail.Checked Then
            Form1.plftda_bLineTrail = True
        Else
            Form1.plftda_bLineTrail = False
        End If
        Form1.VP.Invalidate()
    End Sub

    Private Sub CheckBox_plftda_DisplacementPoint_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plftda_DisplacementPoint.CheckedChanged
        If bIsLoading Then Exit Sub
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then Exit Sub
        If CheckBox_plftda_DisplacementPoint.Checked Then
            Form1.plftda_bDisplacementPoint = True
        Else
            Form1.plftda_bDisplacementPoint = False
        End If
        Form1.VP.Invalidate()
    End Sub

    Private Sub CheckBox_plftda_ConnectingLines_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plftda_ConnectingLines.CheckedChanged
        If bIsLoading Then Exit Sub
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then Exit Sub
        If CheckBox_plftda_ConnectingLines.Checked Then
            Form1.plftda_bConnectingLines = True
        Else
            Form1.plftda_bConnectingLines = False
        End If
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' All three projection handlers read whichever radio is checked, so the result does not depend
    ''' on which radio raised the event. The radio losing its check fires as well.
    ''' </summary>
    Private Sub RB_Orthogonal_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Orthogonal.CheckedChanged
        If bIsLoading Then Exit Sub
        If RB_Orthogonal.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._0_Ortho
        If RB_Perspective.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._1_Perspective
        If RB_Anaglyph.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._2_Anaglyph
        Form1.plfall_Set_Perspective()
        Form1.VP.Invalidate()
    End Sub

    Private Sub RB_Perspective_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Perspective.CheckedChanged
        If bIsLoading Then Exit Sub
        If RB_Orthogonal.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._0_Ortho
        If RB_Perspective.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._1_Perspective
        If RB_Anaglyph.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._2_Anaglyph
        Form1.VP.Invalidate()
    End Sub

    Private Sub RB_Anaglyph_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Anaglyph.CheckedChanged
        If bIsLoading Then Exit Sub
        If RB_Orthogonal.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._0_Ortho
        If RB_Perspective.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._1_Perspective
        If RB_Anaglyph.Checked = True Then Form1.plfall_iProjection = Form1.eProjection._2_Anaglyph
        Form1.plfall_Set_Perspective()
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Only the flag is stored; nothing is redrawn.
    ''' </summary>
    Private Sub CheckBox_plfsim_OpenWithMeshDecimation_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfsim_OpenWithMeshDecimation.CheckedChanged
        If bIsLoading Then Exit Sub
        If CheckBox_plfsim_OpenWithMeshDecimation.Checked Then
            Form1.plfsim_bAutomaticOpenWithMeshDecimation = True
        Else
            Form1.plfsim_bAutomaticOpenWithMeshDecimation = False
        End If
    End Sub

    Private Sub CheckBox_ShowMesh_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ShowMesh.CheckedChanged
        If bIsLoading Then Exit Sub
        ' Only the flag is stored and VP.Invalidate() is called, whatever the current display mode
        ' is.
        Form1.plfsrf_bShowMesh = CheckBox_ShowMesh.Checked
        Form1.VP.Invalidate()
    End Sub

    Private Sub ComboBox_MeshColor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_MeshColor.SelectedIndexChanged
        If bIsLoading Then Exit Sub
        ' SelectedIndex is stored as it is, so -1 is stored when no item is selected.
        Form1.plfsrf_iMeshColor = ComboBox_MeshColor.SelectedIndex
        Form1.VP.Invalidate()
    End Sub

    Private Sub FormSettings_plfsim_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the dialog. This handler has no bIsLoading check.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub CheckBox_RotationCenter_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_RotationCenter.CheckedChanged
        If bIsLoading Then Exit Sub
        Form1.plfall_bRotateViewportCenter = CheckBox_RotationCenter.Checked
        ' Checked selects rotationCenterType.ViewportCenter and unchecked selects
        ' rotationCenterType.Point; no Invalidate is called here.
        If Form1.plfall_bRotateViewportCenter = True Then
            Form1.VP.Rotate.RotationCenter = devDept.Eyeshot.rotationCenterType.ViewportCenter
        Else
            Form1.VP.Rotate.RotationCenter = devDept.Eyeshot.rotationCenterType.Point
        End If
    End Sub

    Private Sub ComboBox_FEAColors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_FEAColors.SelectedIndexChanged
        If bIsLoading Then Exit Sub
        ' SelectedIndex is cast directly to Form1.eColorScale, so the order of the combo box items
        ' must match that enum's order.
        Form1.plfsim_iColorScale = CType(ComboBox_FEAColors.SelectedIndex, Form1.eColorScale)
        ' The colour scale arrays are rebuilt from the chosen scale, plfsim_bContourPlot and the
        ' R, G and B arrays before any redraw. This also happens in modes where no redraw follows.
        Form1.plfall_Init_Farbskala(Form1.plfsim_iColorScale, Form1.plfsim_bContourPlot, Form1.plfsim_FarbskalaR, Form1.plfsim_FarbskalaG, Form1.plfsim_FarbskalaB)
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            If Not Form1.VP.ToolBar.Buttons(5).Pushed Then
                Form1.plfall_iFrameNumber = 0
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
            End If
        End If
    End Sub

    Private Sub ComboBox_plftemp_Transparency_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_plftemp_Transparency.SelectedIndexChanged
        If bIsLoading Then Exit Sub
        ' Outside plftmp mode the selection is not stored at all. Inside it, SelectedIndex is cast
        ' to Form1.eTransparency, so the item order must match that enum.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftmp Then
            Form1.plftemp_iTransparency = CType(ComboBox_plftemp_Transparency.SelectedIndex, Form1.eTransparency)
            Form1.plftemp_SetSTLTransparency(True)
            Form1.VP.Invalidate()
        End If
    End Sub

End Class
