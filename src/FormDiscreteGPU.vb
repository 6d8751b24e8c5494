''' <summary>
''' Shows the notice that the viewer is rendering on the integrated graphics while a discrete
''' adapter exists, with text chosen from Form1's language setting and the discrete adapter's name.
''' On load it restores the window geometry saved in Form1.Position_FormDiscreteGPU, or sizes itself
''' around the OK button when none is stored. Shown then enlarges a window restored too small to fit
''' that button. FormClosing writes the geometry back, and the checkbox toggles Form1's flag that
''' controls whether this check runs again.
''' </summary>
Public Class FormDiscreteGPU

    Private Sub FormDiscreteGPU_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = Form1.Icon
        Select Case Form1.plfall_iLanguage
            Case Form1.eLanguage.Deutsch
                Me.Text = Form1.synoBex & " - Leistungsfähigere Grafikkarte gefunden"
                CheckBox_ShowGPUInfo.Text = "Grafikkarte überprüfen und Hinweis anzeigen"
                Label1.Text = "renlania/VIEW verwendet aktuell die integrierte Grafikkarte"
                Label2.Text = Form1.VP.RendererName
                Label3.Text = "obwohl eine leistungsfähigere Grafikkarte vorhanden ist."
                ' The uppercase substring test picks the vendor-specific hint. Any adapter name
                ' matching neither vendor gets the generic wording.
                If UCase(Form1.plfall_DiscreteGraphics).Contains("NVIDIA") Then
                    Label4.Text = "Mit Hilfe der NVIDIA Systemsteuerung können Sie die leistungsfähigere Grafikkarte"
                    Label5.Text = "für renlania/VIEW auswählen. Für weitere Informationen wenden Sie sich bitte an:"
                ElseIf UCase(Form1.plfall_DiscreteGraphics).Contains("ATI") Or UCase(Form1.plfall_DiscreteGraphics).Contains("AMD") Then
                    Label4.Text = "Mit Hilfe der AMD Catalyst™ Software können Sie die leistungsfähigere Grafikkarte"
                    Label5.Text = "für renlania/VIEW auswählen. Für weitere Informationen wenden Sie sich bitte an:"
                Else
                    Label4.Text = "Die leistungsfähigere Grafikkarte kann für renlania/VIEW eingestellt werden."
                    Label5.Text = "Für weitere Informationen wenden Sie sich bitte an:"
                End If
            Case Else   'LANGUAGE_ENGLISH
                Me.Text = Form1.synoBex & " - Discrete GPU found"
                CheckBox_ShowGPUInfo.Text = "Check GPU and show information"
                Label1.Text = "renlania/VIEW currently uses the integrated GPU"
                Label2.Text = Form1.VP.RendererName
                Label3.Text = "even though there is a more powerful GPU available."
                If UCase(Form1.plfall_DiscreteGraphics).Contains("NVIDIA") Then
                    Label4.Text = "NVIDIA Control Panel allows you to assign the discrete GPU"
                    Label5.Text = "to renlania/VIEW. For more information please contact:"
                ElseIf UCase(Form1.plfall_DiscreteGraphics).Contains("ATI") Or UCase(Form1.plfall_DiscreteGraphics).Contains("AMD") Then
                    Label4.Text = "AMD Catalyst™ Software allows you to assign the discrete GPU"
                    Label5.Text = "to renlania/VIEW. For more information please contact:"
                Else
                    Label4.Text = "The discrete GPU can be assigned to renlania/VIEW."
                    Label5.Text = "For more information please contact:"
                End If
        End Select

        With Form1
            ' A saved geometry exists only after this form has been closed once, because
            ' FormClosing is what sets IsValid.
            If .Position_FormDiscreteGPU.IsValid = True Then
                Me.Width = .Position_FormDiscreteGPU.Width
                Me.Height = .Position_FormDiscreteGPU.Height
                Me.Location = New Point(.Position_FormDiscreteGPU.Left, .Position_FormDiscreteGPU.Top)
                ' Manual start position is needed, or the restored Location would be overridden by
                ' the default placement.
                StartPosition = FormStartPosition.Manual
            Else
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                StartPosition = FormStartPosition.CenterParent
                ' The client area is fitted to the OK button's far corner plus the margin. For
                ' example, a button at X=300 with width 75 and a margin of 12 gives a client width
                ' of 387.
                Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
                ' The fitted outer size becomes the minimum, so the user cannot shrink the window
                ' below the OK button.
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If
        End With
    End Sub

    Private Sub CheckBox_ShowGPUInfo_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ShowGPUInfo.CheckedChanged
        ' Unchecking needs confirmation. Answering anything but Yes re-checks the box, which
        ' raises this handler again and reaches the Else branch.
        If CheckBox_ShowGPUInfo.Checked = False Then
            Dim rvMsgBox As MsgBoxResult
            Dim sMessageText As String = ""
            Select Case Form1.plfall_iLanguage
                Case Form1.eLanguage.Deutsch
                    sMessageText = "Sind Sie sicher, dass Sie diesen Hinweis in Zukunft nicht mehr angezeigt bekommen wollen?"
                Case Else   'LANGUAGE_ENGLISH
                    sMessageText = "Are you sure that you don't want to see this information in the future?"
            End Select
            rvMsgBox = MsgBox(sMessageText, MsgBoxStyle.YesNo, Form1.synoBex)
            Select Case rvMsgBox
                Case MsgBoxResult.Yes
                    Form1.plfall_bCheckDiscreteGPU = False
                Case Else
                    Form1.plfall_bCheckDiscreteGPU = True
                    ' Restoring the tick keeps the checkbox consistent with the flag that was just
                    ' set back to True.
                    CheckBox_ShowGPUInfo.Checked = True
            End Select
        Else
            Form1.plfall_bCheckDiscreteGPU = True
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The mailto URI hands the contact request to the system's default mail handler.
        System.Diagnostics.Process.Start("mailto:contact@viewer-support.example?subject=renlania/VIEW")
    End Sub

    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click
        Me.Close()
    End Sub

    Private Sub FormDiscreteGPU_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A restored geometry may come from a larger screen or older layout. This test catches a
        ' client area too narrow or too short for the OK button plus margin.
        If Me.ClientSize.Width < CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin Or Me.ClientSize.Height < CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin Then
            'Window is too small - usually on small laptop screens
            Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
            ' The minimum is taken from the outer size only after the client size has grown, so
            ' borders are included. Width and Height are then pinned to it.
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If
    End Sub

    Private Sub FormDiscreteGPU_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The geometry is stored on every close, including via the OK button, and IsValid lets the
        ' next Load restore it instead of recalculating.
        With Form1.Position_FormDiscreteGPU
            .Left = Me.Location.X
            .Top = Me.Location.Y
            .Width = Me.Width
            .Height = Me.Height
            .IsValid = True
        End With
    End Sub

End Class
