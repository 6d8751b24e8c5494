''' <summary>
''' Lets the user set an individual amplification and a starting frame for the current result, with
''' the frame stored as a phase angle, all in shared data held on Form1. When shown, the form is
''' sized to fit the Next button, labelled in the chosen language and filled from the current
''' result. The two value-changed handlers write edits back and redraw. Two flags stop those
''' handlers during loading and while code fills the controls. Size and position are saved on
''' closing and restored on load.
''' </summary>
Public Class Form_plfmod_Amplification

    Dim bIsLoading As Boolean = True
    ''' <summary>
    ''' True while code itself writes the controls, so the ValueChanged handlers ignore those
    ''' writes.
    ''' </summary>
    Dim bUserChange As Boolean = False

    ' shown event
    Private Sub Form_plfmod_Amplification_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Enlarges the client area only if it cannot show the Next button plus margin, then keeps
        ' that size as the minimum.
        If ClientSize.Width < CB_Next.Location.X + CB_Next.Width + Form1.plfall_WindowMargin _
                        Or ClientSize.Height < CB_Next.Location.Y + CB_Next.Height + Form1.plfall_WindowMargin Then
            ClientSize = New Size(CB_Next.Location.X + CB_Next.Width + Form1.plfall_WindowMargin, CB_Next.Location.Y + CB_Next.Height + Form1.plfall_WindowMargin)
            MinimumSize = New Size(Width, Height)
            Width = MinimumSize.Width
            Height = MinimumSize.Height
        End If

        ' Init Language - By AutoIDE
        Select Case Form1.plfall_iLanguage
            Case Form1.eLanguage.Deutsch
                Me.Text = "Individualverstärkung"
                Label_Amplification.Text = "Verstärkung"
                Label_Frame.Text = "Frame"
                CB_Next.Text = "Nächste Schwingungsform"
            Case Else
                Me.Text = "Amplification"
                Label_Amplification.Text = "Amplification"
                Label_Frame.Text = "Frame"
                CB_Next.Text = "Next Mode Shape"
        End Select
        plfmod_Amplification_UpdateForm()

        ' Cleared only after the first fill, so the initial values are not written back into the
        ' result.
        bIsLoading = False

    End Sub

    Sub plfmod_Amplification_UpdateForm()
        bUserChange = True
        NumericUpDown_Frame.Minimum = 1
        NumericUpDown_Frame.Maximum = Form1.plfall_iDesiredFrames
        NumericUpDown_Amplification.Value = Form1.plfmod_Results(Form1.plfmod_iresult).Individuelle_Verstaerkung
        ' Maps a phase of 0 to 2π onto frames 1 to N. With N = 20 and a phase of π, this gives 1 +
        ' CInt(10) = 11. A phase of 2π gives 21, which the lines below clamp to 20.
        Dim Frame As Integer = 1 + CInt(Form1.plfmod_Results(Form1.plfmod_iresult).Individueller_Phasenwinkel / (2 * Math.PI) * Form1.plfall_iDesiredFrames)
        If Frame < NumericUpDown_Frame.Minimum Then Frame = NumericUpDown_Frame.Minimum
        If Frame > NumericUpDown_Frame.Maximum Then Frame = NumericUpDown_Frame.Maximum
        NumericUpDown_Frame.Value = Frame
        ' The shared frame number is zero-based, while the control is one-based.
        Form1.plfall_iFrameNumber = Frame - 1
        Form1.plfmod_ShowResults_perFrame()
        bUserChange = False
    End Sub

    Private Sub NumericUpDown_Frame_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_Frame.ValueChanged

        If bIsLoading Then Exit Sub
        If bUserChange Then Exit Sub
        ' Any edit first releases toolbar button 5 and pauses playback, so the displayed frame
        ' stays put.
        Form1.VP.ToolBar.Buttons(5).Pushed = False
        Form1.ButtonPressed_PlayPause(False)
        Dim ertwert As Integer = NumericUpDown_Frame.Value
        ' Reverses the mapping above: frame 11 of 20 becomes 10 / 20 · 2π = π.
        Form1.plfmod_Results(Form1.plfmod_iresult).Individueller_Phasenwinkel = (ertwert - 1) / Form1.plfall_iDesiredFrames * 2 * Math.PI
        ' After the phase changes, display restarts from the frame that plfmod_GetInitialFrame
        ' computes.
        Form1.plfall_iFrameNumber = Form1.plfmod_GetInitialFrame
        Form1.plfmod_ShowResults_perFrame()
    End Sub

    Private Sub NumericUpDown_Amplification_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_Amplification.ValueChanged

        If bIsLoading Then Exit Sub
        If bUserChange Then Exit Sub
        Form1.VP.ToolBar.Buttons(5).Pushed = False
        Form1.ButtonPressed_PlayPause(False)
        Form1.plfmod_Results(Form1.plfmod_iresult).Individuelle_Verstaerkung = NumericUpDown_Amplification.Value
        Form1.plfall_iFrameNumber = Form1.plfmod_GetInitialFrame
        Form1.plfmod_ShowResults_perFrame()

    End Sub

    Private Sub CB_Next_Click(sender As Object, e As EventArgs) Handles CB_Next.Click
        Form1.ButtonPressed_NextRes()
    End Sub

    Private Sub Form_plfmod_Amplification_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' formsize and icon
        Icon = Form1.Icon
        With Form1
            ' Restores the saved bounds when a previous close has stored them.
            If .Position_FormplfmodAmplification.IsValid Then
                ' load formsize and location
                Width = .Position_FormplfmodAmplification.Width
                Height = .Position_FormplfmodAmplification.Height
                Location = New Point(.Position_FormplfmodAmplification.Left, .Position_FormplfmodAmplification.Top)
                StartPosition = FormStartPosition.Manual
            Else
                ' Without saved bounds, the form is sized to fit the Next button and centred on
                ' its parent.
                Width = MinimumSize.Width
                Height = MinimumSize.Height
                StartPosition = FormStartPosition.CenterParent
                ClientSize = New Size(CB_Next.Location.X + CB_Next.Width + Form1.plfall_WindowMargin, CB_Next.Location.Y + CB_Next.Height + Form1.plfall_WindowMargin)
                MinimumSize = New Size(Width, Height)
            End If
        End With

    End Sub

    ' save for save formsize and location
    Private Sub Form_plfmod_Amplification_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close and marks the bounds valid, so the next Load restores them.
        With Form1
            .Position_FormplfmodAmplification.Left = Location.X
            .Position_FormplfmodAmplification.Top = Location.Y
            .Position_FormplfmodAmplification.Width = Width
            .Position_FormplfmodAmplification.Height = Height
            .Position_FormplfmodAmplification.IsValid = True
        End With
    End Sub
End Class
