' A settings dialog that mirrors display options stored as fields on the main form. Load copies
' each stored value into its control, and each change handler writes one control's value back to
' the main form and, if the matching display mode is active, redraws the viewport at once. A
' shared loading flag stays raised while Load fills the controls, so that handlers fired by those
' assignments return early and push nothing back. Changing the language relabels the group grid on
' a second form from an array chosen by display mode, then asks the main form to relabel itself.
' OK stores the rotation values, calls the main form's settings writer and closes the dialog.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class FormSettings
    Inherits Form

    ''' <summary>
    ''' Nearly every control assignment below would fire its change handler, so all of them sit
    ''' between raising the loading flag here and clearing it at the end of Load.
    ''' </summary>
    Private Sub FormSettings_plfsim_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = My.Forms.Form1.Icon

        bIsLoading = True
        ' The current language is read from Form1, not from the language box, so this can run
        ' before that box is filled. The language routine clears the flag when it ends, so it is
        ' set again for the rest of Load.
        Sprache_umstellen()
        bIsLoading = True

        ' Only the three listed projection values check a button; any other value leaves the radio
        ' buttons as the designer set them.
        Select Case My.Forms.Form1.plfall_iProjection
            Case Form1.eProjection._0_Ortho
                RB_Orthogonal.Checked = True
            Case Form1.eProjection._1_Perspective
                RB_Perspective.Checked = True
            Case Form1.eProjection._2_Anaglyph
                RB_Anaglyph.Checked = True
        End Select

        ' The stored language number is used directly as the index here, and the handler writes
        ' the index straight back as the language, so the order of these two items is what ties
        ' each language value to its entry.
        ComboBox_Language.Items.Clear()
        ComboBox_Language.Items.Add("English")
        ComboBox_Language.Items.Add("Deutsch")
        ComboBox_Language.SelectedIndex = My.Forms.Form1.plfall_iLanguage

        ' This box is not filled here, so its items come from the designer, and the stored theme
        ' number is used directly as the index.
        ComboBox_ColorTheme.SelectedIndex = My.Forms.Form1.plfall_ColorTheme

        ComboBox_MeshColor.Items.Clear()

        ' The mesh colour labels follow the current language: German for Deutsch and English for
        ' any other value.
        Select Case My.Forms.Form1.plfall_iLanguage
            Case Form1.eLanguage.Deutsch
                ComboBox_MeshColor.Items.Add("Weiß")
                ComboBox_MeshColor.Items.Add("Schwarz")

            Case Else
                ComboBox_MeshColor.Items.Add("White")
                ComboBox_MeshColor.Items.Add("Black")
        End Select

        ' A stored mesh colour of 0 selects the first item (White), and any other value, such as 2
        ' or -1, selects Black.
        Select Case My.Forms.Form1.plfsrf_iMeshColor
            Case 0
                ComboBox_MeshColor.SelectedIndex = 0
            Case Else
                ComboBox_MeshColor.SelectedIndex = 1
        End Select

        CheckBox_plfsim_FEMesh.Checked = My.Forms.Form1.plfsim_FEMesh
        CheckBox_plfsim_FEColors.Checked = My.Forms.Form1.plfsim_FEColors
        CheckBox_Shadows.Checked = My.Forms.Form1.plfall_bShadows
        CheckBox_plfsim_ShowDeformedStructure.Checked = My.Forms.Form1.plfsim_EdgesDeformedStructure
        CheckBox_plfsim_UndeformedStructure.Checked = My.Forms.Form1.plfsim_EdgesUndeformedStructure
        CheckBox_plfsim_ShowEdgesWhenHidden.Checked = My.Forms.Form1.plfsim_bShowEdgesofHiddenParts
        CheckBox_plfsim_ContourPlot.Checked = My.Forms.Form1.plfsim_bContourPlot
        CheckBox_plfmod_ContourPlot.Checked = My.Forms.Form1.plfmod_bContourPlot

        ComboBox_NoFrames.Items.Clear()
        ComboBox_NoFrames.Items.Add(8)
        ComboBox_NoFrames.Items.Add(16)
        ComboBox_NoFrames.Items.Add(24)
        ComboBox_NoFrames.Items.Add(32)
        ComboBox_NoFrames.Items.Add(40)
        ComboBox_NoFrames.Items.Add(48)
        ComboBox_NoFrames.Items.Add(64)
        ComboBox_NoFrames.Items.Add(96)

        ComboBox_plftda_Segments.Items.Clear()
        ComboBox_plftda_Segments.Items.Add(8)
        ComboBox_plftda_Segments.Items.Add(16)
        ComboBox_plftda_Segments.Items.Add(32)
        ComboBox_plftda_Segments.Items.Add(64)
        ComboBox_plftda_Segments.Items.Add(128)
        ComboBox_plftda_Segments.Items.Add(256)

        CheckBox_AntiAliasing.Checked = My.Forms.Form1.plfall_AntiAliasing

        ' A frame count of zero or less leaves the box unselected. A positive count not in the
        ' list, for example 20, displays index 2 (24), which matches the fallback in the frame
        ' handler. The stored value stays 20 until the user picks an entry, because the handler
        ' returns early during loading.
        If My.Forms.Form1.plfall_iDefaultNumberofFrames > 0 Then
            Select Case My.Forms.Form1.plfall_iDefaultNumberofFrames
                Case 8
                    ComboBox_NoFrames.SelectedIndex = 0
                Case 16
                    ComboBox_NoFrames.SelectedIndex = 1
                Case 24
                    ComboBox_NoFrames.SelectedIndex = 2
                Case 32
                    ComboBox_NoFrames.SelectedIndex = 3
                Case 40
                    ComboBox_NoFrames.SelectedIndex = 4
                Case 48
                    ComboBox_NoFrames.SelectedIndex = 5
                Case 64
                    ComboBox_NoFrames.SelectedIndex = 6
                Case 96
                    ComboBox_NoFrames.SelectedIndex = 7
                Case Else
                    ComboBox_NoFrames.SelectedIndex = 2
            End Select
        End If  '>0

        CheckBox_ShowRulers.Checked = My.Forms.Form1.plfsrf_ShowRulers
        CheckBox_ShowMesh.Checked = My.Forms.Form1.plfsrf_bShowMesh
        CheckBox_ActualToolPosition.Checked = My.Forms.Form1.plfsrf_ShowDeformedTool
        Checkbox_NominalToolPosition.Checked = My.Forms.Form1.plfsrf_ShowUndeformedTool
        CheckBox_CuttingForcesonTool.Checked = My.Forms.Form1.plfsrf_CuttingForcesOnTool
        CheckBox_CuttingMomentsonTool.Checked = My.Forms.Form1.plfsrf_CuttingMomentsOnTool
        CheckBox_CuttingForcesonEdges.Checked = My.Forms.Form1.plfsrf_CuttingForcesOnEdges

        CheckBox_plfmod_UndeformedStructure.Checked = My.Forms.Form1.plfmod_bShowUndeformedStructure
        CheckBox_plfmod_Vertices.Checked = My.Forms.Form1.plfmod_bShowVertices
        CheckBox_plfmod_Show_VertexLabels.Checked = My.Forms.Form1.plfmod_bShowVertexLabels
        CheckBox_plfmod_PointCoordinates.Checked = My.Forms.Form1.plfmod_bShowVertexCoordinates
        CheckBox_plfmod_Faces.Checked = My.Forms.Form1.plfmod_bShowFaces

        CheckBox_plftda_LineTrail.Checked = My.Forms.Form1.plftda_bLineTrail
        CheckBox_plftda_Faces.Checked = My.Forms.Form1.plftda_bShowFaces
        CheckBox_plftda_DisplacementPoint.Checked = My.Forms.Form1.plftda_bDisplacementPoint
        CheckBox_plftda_ConnectingLines.Checked = My.Forms.Form1.plftda_bConnectingLines

        ' These three separate tests act as a single choice between the transparency buttons of
        ' the model view. The trajectory view has buttons only for no transparency and full
        ' transparency, so a stored _1_Colors value checks neither of them.
        If My.Forms.Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._0_No_Transparency Then
            RB_plfmod_NoTransparency.Checked = True
        End If

        If My.Forms.Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._1_Colors Then
            RB_plfmod_Colors.Checked = True
        End If

        If My.Forms.Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._2_Transparency Then
            RB_plfmod_Transperency.Checked = True
        End If

        If My.Forms.Form1.plftda_iTransparentFaces = Form1.eTransparentFaces._0_No_Transparency Then
            RB_plftda_NoTransparency.Checked = True
        End If

        If My.Forms.Form1.plftda_iTransparentFaces = Form1.eTransparentFaces._2_Transparency Then
            RB_plftda_Transparency.Checked = True
        End If

        ' Display modes pla and plfsim share tab 1, and the other modes map to tabs 2 to 5. Any
        ' other mode keeps the tab that the designer selected.
        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            TCSettings.SelectedIndex = 1
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then
            TCSettings.SelectedIndex = 3
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            TCSettings.SelectedIndex = 2
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
            TCSettings.SelectedIndex = 4
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftmp Then
            TCSettings.SelectedIndex = 5
        End If

        CheckBox_RotationCenter.Checked = My.Forms.Form1.plfall_bRotateViewportCenter

        ' Assigning a NumericUpDown value outside its Minimum to Maximum range throws
        ' ArgumentOutOfRangeException, so the stored exponent must lie within the designer's
        ' range.
        NumericUpDown_ColorExponent.Value = My.Forms.Form1.plfsrf_ColorExponent

        CheckBox_plfsim_OpenWithMeshDecimation.Checked = My.Forms.Form1.plfsim_bAutomaticOpenWithMeshDecimation

        ' The items step in 20 percent increments, and the stored transparency value is an index
        ' into them. For example, a stored 3 shows "60%".
        ComboBox_plftemp_Transparency.Items.Clear()

        ComboBox_plftemp_Transparency.Items.Add("0%")
        ComboBox_plftemp_Transparency.Items.Add("20%")
        ComboBox_plftemp_Transparency.Items.Add("40%")
        ComboBox_plftemp_Transparency.Items.Add("60%")
        ComboBox_plftemp_Transparency.Items.Add("80%")
        ComboBox_plftemp_Transparency.Items.Add("100%")

        ComboBox_plftemp_Transparency.SelectedIndex = My.Forms.Form1.plftemp_iTransparency

        CheckBox_plftemp_ShowEdges.Checked = My.Forms.Form1.plftemp_bShowEdges

        ' Unlike the frame box, this box has no fallback: a positive segment count not in the
        ' list, such as 48, leaves it unselected.
        If My.Forms.Form1.plftda_iNumberofLineSegments > 0 Then
            Select Case My.Forms.Form1.plftda_iNumberofLineSegments
                Case 8
                    ComboBox_plftda_Segments.SelectedIndex = 0
                Case 16
                    ComboBox_plftda_Segments.SelectedIndex = 1
                Case 32
                    ComboBox_plftda_Segments.SelectedIndex = 2
                Case 64
                    ComboBox_plftda_Segments.SelectedIndex = 3
                Case 128
                    ComboBox_plftda_Segments.SelectedIndex = 4
                Case 256
                    ComboBox_plftda_Segments.SelectedIndex = 5
            End Select
        End If

        ' The three rotation values are written back only in CB_OK_Click, so edits to these
        ' controls are lost if the dialog closes any other way. Every other option here takes
        ' effect as soon as it changes.
        NumericUpDown_RotationAngle.Value = My.Forms.Form1.plfall_iRotationAngle
        NumericUpDown_RotationTime.Value = My.Forms.Form1.plfall_iRotationTime
        ComboBox_RotationAxis.SelectedIndex = My.Forms.Form1.plfall_iRotationAxis

        'Bereich der Form festlegen
        With My.Forms.Form1
            ' When saved bounds exist, they are restored and placed manually. Otherwise the form
            ' starts at its minimum size, centred on its parent, and the client area is fitted so
            ' that the OK button's bottom-right corner plus the window margin lies inside it. For
            ' example, an OK button at X 400 with width 80 and a margin of 10 gives a client width
            ' of 490. The minimum size is set after that, so the fitted size, not the designer's
            ' minimum, becomes the new floor.
            If .Position_FormSettings.IsValid = True Then
                Width = .Position_FormSettings.Width
                Height = .Position_FormSettings.Height
                Location = New Point(.Position_FormSettings.Left, .Position_FormSettings.Top)
                StartPosition = FormStartPosition.Manual
            Else
                Width = MinimumSize.Width
                Height = MinimumSize.Height
                StartPosition = FormStartPosition.CenterParent
                ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + My.Forms.Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + My.Forms.Form1.plfall_WindowMargin)
                MinimumSize = New Size(Width, Height)
            End If
        End With

        ' From here on, control changes come from the user and are written through to the main
        ' form.
        bIsLoading = False

    End Sub


    ''' <summary>
    ''' This is the pattern for the model-view handlers: store the flag, and then, only if the model
    ''' view is shown and no animation is running, rewind to the initial frame and redraw. While an
    ''' animation runs, no redraw is forced here.
    ''' </summary>
    Private Sub CheckBox_plfmod_UndeformedStructure_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfmod_UndeformedStructure.CheckedChanged
        If bIsLoading Then Return

        If CheckBox_plfmod_UndeformedStructure.Checked Then
            My.Forms.Form1.plfmod_bShowUndeformedStructure = True
        Else
            My.Forms.Form1.plfmod_bShowUndeformedStructure = False
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            If My.Forms.Form1.plfall_AnimationRunning = False Then
                My.Forms.Form1.plfall_iFrameNumber = My.Forms.Form1.plfmod_GetInitialFrame()
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub

    Private Sub CheckBox_plfmod_Vertices_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfmod_Vertices.CheckedChanged
        If bIsLoading Then Return

        If CheckBox_plfmod_Vertices.Checked Then
            My.Forms.Form1.plfmod_bShowVertices = True
        Else
            My.Forms.Form1.plfmod_bShowVertices = False
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            If My.Forms.Form1.plfall_AnimationRunning = False Then
                My.Forms.Form1.plfall_iFrameNumber = My.Forms.Form1.plfmod_GetInitialFrame()
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Besides the usual redraw, this handler refreshes the line colours in the model view even
    ''' while an animation is running.
    ''' </summary>
    Private Sub CheckBox_plfmod_Faces_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfmod_Faces.CheckedChanged
        If bIsLoading Then Return

        If CheckBox_plfmod_Faces.Checked Then
            My.Forms.Form1.plfmod_bShowFaces = True
        Else
            My.Forms.Form1.plfmod_bShowFaces = False
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            If My.Forms.Form1.plfall_AnimationRunning = False Then
                My.Forms.Form1.plfall_iFrameNumber = My.Forms.Form1.plfmod_GetInitialFrame()
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            End If
            My.Forms.Form1.plfmod_Setze_Linienfarben()
        End If
    End Sub

    ''' <summary>
    ''' Labels are rebuilt in every display mode. In the model view, the viewport's label display
    ''' stays on while either the vertex labels or the point coordinates are enabled, so clearing
    ''' this box still shows labels if coordinates are on.
    ''' </summary>
    Private Sub CheckBox_plfmod_Show_VertexLabels_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfmod_Show_VertexLabels.CheckedChanged
        If bIsLoading Then Return

        If CheckBox_plfmod_Show_VertexLabels.Checked Then
            My.Forms.Form1.plfmod_bShowVertexLabels = True
        Else
            My.Forms.Form1.plfmod_bShowVertexLabels = False
        End If

        My.Forms.Form1.plfmod_SetLabels()

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            If My.Forms.Form1.plfall_AnimationRunning = False Then
                My.Forms.Form1.plfall_iFrameNumber = My.Forms.Form1.plfmod_GetInitialFrame()
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            End If

            If My.Forms.Form1.plfmod_bShowVertexCoordinates Or My.Forms.Form1.plfmod_bShowVertexLabels Then
                My.Forms.Form1.VP.ShowLabels = True
            Else
                My.Forms.Form1.VP.ShowLabels = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' The viewport is invalidated before the new flag is stored. A full redraw of the current
    ''' result from frame 0 follows only in the pla or plfsim modes, and only when toolbar button 5
    ''' is not pushed. Otherwise, nothing more happens.
    ''' </summary>
    Private Sub CheckBox_LineWeight_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_plfsim_ShowDeformedStructure.CheckedChanged
        If bIsLoading Then Return

        With My.Forms.Form1
            .VP.Invalidate()
            .plfsim_EdgesDeformedStructure = CheckBox_plfsim_ShowDeformedStructure.Checked
            If .plfall_iDisplayMode = Form1.eDisplaymode.pla Or .plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
                If .VP.ToolBar.Buttons(5).Pushed Then

                Else
                    .plfall_iFrameNumber = 0
                    .plfsim_Mesh_Show_Result(.plfsim_iresult, 1, False, False)
                End If
            End If


        End With
    End Sub

    ''' <summary>
    ''' The rotation settings are copied here because no change handler writes them. They must be
    ''' stored before Write_MySettings so that they are included.
    ''' </summary>
    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click
        'Startunterlagen für Rotationsfunktion in EINSTELLUNGEN
        My.Forms.Form1.plfall_iRotationAngle = NumericUpDown_RotationAngle.Value
        My.Forms.Form1.plfall_iRotationTime = NumericUpDown_RotationTime.Value
        My.Forms.Form1.plfall_iRotationAxis = ComboBox_RotationAxis.SelectedIndex

        My.Forms.Form1.Write_MySettings()

        Close()
    End Sub

    ''' <summary>
    ''' Does nothing during Load. The selected index becomes the language value, which relies on the
    ''' item order set in Load.
    ''' </summary>
    Private Sub ComboBox_Language_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Language.SelectedIndexChanged
        If bIsLoading Then Return
        My.Forms.Form1.plfall_iLanguage = ComboBox_Language.SelectedIndex
        Sprache_umstellen()
    End Sub

    ''' <summary>
    ''' Row i of the group grid receives the trimmed name of entry i. Group names are used for the
    ''' pla and plfsim modes, and component long names for the plfmod and plftda modes. The grid
    ''' must therefore have at least as many rows as the array has entries, or Rows.Item throws.
    ''' Other display modes skip the grid, and only the main form is relabelled.
    ''' </summary>
    Public Sub Sprache_umstellen()
        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            If My.Forms.Form1.plfall_iLanguage = Form1.eLanguage.Englisch Then
                For i As Integer = 0 To (My.Forms.Form1.pla_arrGroups.Length - 1)
                    My.Forms.Form_Groups.DG_Groups.Rows.Item(i).Cells(1).Value = Trim(My.Forms.Form1.pla_arrGroups(i).Name_Englisch)
                Next
                My.Forms.Form_Groups.Invalidate()
            End If

            If My.Forms.Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
                For i As Integer = 0 To (My.Forms.Form1.pla_arrGroups.Length - 1)
                    My.Forms.Form_Groups.DG_Groups.Rows.Item(i).Cells(1).Value = Trim(My.Forms.Form1.pla_arrGroups(i).Name_Deutsch)
                Next
                My.Forms.Form_Groups.Invalidate()
            End If
        End If

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Or My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
            If My.Forms.Form1.plfall_iLanguage = Form1.eLanguage.Englisch Then
                For i As Integer = 0 To (My.Forms.Form1.plfmod_Bauteile.Length - 1)
                    My.Forms.Form_Groups.DG_Groups.Rows.Item(i).Cells(1).Value = Trim(My.Forms.Form1.plfmod_Bauteile(i).Langname_Englisch)
                Next
                My.Forms.Form_Groups.Invalidate()
            End If

            If My.Forms.Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
                For i As Integer = 0 To (My.Forms.Form1.plfmod_Bauteile.Length - 1)
                    My.Forms.Form_Groups.DG_Groups.Rows.Item(i).Cells(1).Value = Trim(My.Forms.Form1.plfmod_Bauteile(i).Langname_Deutsch)
                Next
                My.Forms.Form_Groups.Invalidate()
            End If
        End If

        ' The main form is relabelled in every mode, and then focus returns to OK, away from the
        ' control that triggered the change.
        My.Forms.Form1.Sprachumstellung()
        CB_OK.Focus()
    End Sub

    ''' <summary>
    ''' SelectedItem holds a boxed Integer and converts implicitly. If nothing is selected, it is
    ''' Nothing, which converts to 0 and so stores the fallback of 24 through Case Else.
    ''' </summary>
    Private Sub ComboBox_NoFrames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_NoFrames.SelectedIndexChanged
        If bIsLoading Then Return

        ' Each listed item maps to the same frame count. The Select limits the stored value to
        ' those eight counts.
        Dim iValue As Integer = ComboBox_NoFrames.SelectedItem
        Select Case iValue
            Case 8
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 8
            Case 16
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 16
            Case 24
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 24
            Case 32
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 32
            Case 40
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 40
            Case 48
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 48
            Case 64
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 64
            Case 96
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 96
            Case Else
                My.Forms.Form1.plfall_iDefaultNumberofFrames = 24
        End Select

        CB_OK.Focus()
    End Sub

    ''' <summary>
    ''' The exponent is stored and the colour scale rebuilt in every display mode. Only the surface
    ''' view resets its two fixed indices to -1, rebuilds its vertex buffer and redraws.
    ''' </summary>
    Private Sub NumericUpDown_ColorExponent_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_ColorExponent.ValueChanged
        If bIsLoading Then Return

        My.Forms.Form1.plfsrf_ColorExponent = NumericUpDown_ColorExponent.Value
        My.Forms.Form1.plfsrf_Farbskala(My.Forms.Form1.plfsrf_ColorExponent)

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then
            My.Forms.Form1.plfsrf_ifixed1 = -1
            My.Forms.Form1.plfsrf_ifixed2 = -1
            My.Forms.Form1.plfsrf_CreateVBO(False)
            My.Forms.Form1.VP.Invalidate()

            ' The preview on the surface form is redrawn only while that form is visible.
            If My.Forms.Form_plfsrf.Visible Then
                My.Forms.Form_plfsrf.plfsrf_Draw_Preview()
            End If
            CB_OK.Focus()
        End If

    End Sub

    ''' <summary>
    ''' This handler acts only in the model view. CheckedChanged also fires when this button loses
    ''' its check, so the redraw below runs in that case too. Both redraw branches draw the current
    ''' state; the only difference is that the frame is rewound when no animation is running.
    ''' </summary>
    Private Sub RB_NoTransparency_CheckedChanged(sender As Object, e As EventArgs) Handles RB_plfmod_NoTransparency.CheckedChanged
        If bIsLoading Then Return

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            If RB_plfmod_NoTransparency.Checked Then
                My.Forms.Form1.VP.AccurateTransparency = False

                ' With accurate transparency off, shadows follow the shared shadow flag, using low
                ' realistic quality when they are on.
                If My.Forms.Form1.plfall_bShadows Then
                    DirectCast(My.Forms.Form1.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.Realistic
                    My.Forms.Form1.VP.Rendered.RealisticShadowQuality = realisticShadowQualityType.Low
                Else
                    DirectCast(My.Forms.Form1.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
                End If

                My.Forms.Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._0_No_Transparency
            End If

            If Not My.Forms.Form1.plfall_AnimationRunning Then
                My.Forms.Form1.plfall_iFrameNumber = My.Forms.Form1.plfmod_GetInitialFrame()
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            Else
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Choosing full transparency turns on accurate transparency and turns shadows off, whatever
    ''' the shadow flag says. It also zeroes the x, y and z of every model vertex-buffer entry
    ''' before the viewport is invalidated.
    ''' </summary>
    Private Sub RB_AccurateTransperency_CheckedChanged(sender As Object, e As EventArgs) Handles RB_plfmod_Transperency.CheckedChanged
        If bIsLoading Then Return

        If My.Forms.Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            If RB_plfmod_Transperency.Checked Then
                My.Forms.Form1.VP.AccurateTransparency = True
                DirectCast(My.Forms.Form1.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None

                For i As Integer = 0 To (My.Forms.Form1.plfmod_VBOData.Length - 1)
                    My.Forms.Form1.plfmod_VBOData(i).x = 0
                    My.Forms.Form1.plfmod_VBOData(i).y = 0
                    My.Forms.Form1.plfmod_VBOData(i).z = 0
                Next

                My.Forms.Form1.VP.Invalidate()
                My.Forms.Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._2_Transparency
            End If

            ' As with the other transparency button, the model view is redrawn after both checking
            ' and unchecking, and the frame is rewound only when no animation runs.
            If Not My.Forms.Form1.plfall_AnimationRunning Then
                My.Forms.Form1.plfall_iFrameNumber = My.Forms.Form1.plfmod_GetInitialFrame()
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            Else
                My.Forms.Form1.plfmod_ShowResults_perFrame()
            End If

        End If
    End Sub

    ''' <summary>
    ''' The shadow flag is stored and applied to the viewport in every display mode, not only the
    ''' current one. The viewport is then invalidated so that the change appears without waiting for
    ''' another redraw.
    ''' </summary>
    Private Sub CheckBox_Shadows_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Shadows.CheckedChanged
        If bIsLoading Then Return

        My.Forms.Form1.plfall_bShadows = CheckBox_Shadows.Checked

        If My.Forms.Form1.plfall_bShadows Then
            DirectCast(My.Forms.Form1.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.Realistic
        Else
            DirectCast(My.Forms.Form1.VP.Rendered, DisplayModeSettingsShaded).ShadowMode = shadowType.None
        End If

        My.Forms.Form1.VP.Invalidate()

    End Sub

End Class
