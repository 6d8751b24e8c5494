''' <summary>
''' Information dialog that shows the operating system, computer name and installed memory, the
''' OpenGL vendor, renderer and version reported by Form1.VP, and a description of the current file,
''' in German or English depending on Form1's language setting. Load also fills the caption and text
''' of the separate license form, so that form is ready before its button is pressed. Load restores
''' the window size and position from Form1.Position_FormInfo, and FormClosing writes them back and
''' marks them valid, so every opening after the first reuses the last placement. Shown then
''' enlarges the window if the OK button would lie outside the client area.
''' </summary>
Public Class Form_Info
    Private Sub Form_Info_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Form1.Icon
        ' This local named Text hides the form's own Text property inside this method, so the
        ' assignments below build label strings and never change the window caption.
        Dim Text As String = ""
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            Me.GroupBox_Graphics.Text = "Grafikkarte"
            Me.GroupBox_System.Text = "System"
            Me.GroupBox_File.Text = "Datei"
            Me.CB_Nutzungsbedingungen.Text = "Lizenzabkommen"
            ' Only the license form's caption and content are set here; that form is shown later,
            ' from CB_Nutzungsbedingungen_Click.
            Form_EULA.Text = "renlania/VIEW - Lizenzabkommen"
            Nutzungsbedingungen_Deutsch()
            ' If the display mode matches none of these cases, the group caption stays at the
            ' plain "Datei" set just above.
            Select Case Form1.plfall_iDisplayMode
                Case Form1.eDisplaymode.pla
                    Me.GroupBox_File.Text = "Datei (*.plfsim)"
                Case Form1.eDisplaymode.plfsim
                    Me.GroupBox_File.Text = "Datei (*.plfsim)"
                Case Form1.eDisplaymode.plfsrf
                    Me.GroupBox_File.Text = "Datei (*.plfsrf)"
                Case Form1.eDisplaymode.plfmod
                    Me.GroupBox_File.Text = "Datei (*.plfmod)"
                Case Form1.eDisplaymode.plftda
                    Me.GroupBox_File.Text = "Datei (*.plftda)"
                Case Form1.eDisplaymode.plftmp
                    Me.GroupBox_File.Text = "Datei (*.plftmp)"
            End Select
            Text = My.Computer.Info.OSFullName + "(" + My.Computer.Info.OSVersion + ")" + vbCrLf
            Text = Text + "Computer Name: " + My.Computer.Name + vbCrLf
            ' TotalPhysicalMemory is in bytes, and three divisions by 1024 give gibibytes as a
            ' Double. For example, 17179869184 bytes becomes 16 and is shown as "16.0 GB".
            Text = Text + "Hauptspeicher: " + Format(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024 / 1024, "0.0") + " GB" + vbCrLf
            Me.Label_system.Text = Text
            Text = "Hersteller: " + Form1.VP.RendererVendor + vbCrLf
            Text = Text + "Renderer: " + Form1.VP.RendererName + vbCrLf
            Text = Text + "OpenGL Version: " + Form1.VP.RendererVersion.ToString + vbCrLf
            Me.Label_graphics.Text = Text
            ' The file description is prepared by Form1 in both languages, and this branch only
            ' picks the matching one.
            Me.Label_file.Text = Form1.plfall_Dateibeschreibung_Deutsch
        Else
            Me.GroupBox_Graphics.Text = "Graphics"
            Me.GroupBox_System.Text = "System"
            Me.GroupBox_File.Text = "File"
            Form_EULA.Text = "renlania/VIEW - License Agreement"
            Me.CB_Nutzungsbedingungen.Text = "License Agreement"
            Nutzungsbedingungen_Englisch()
            Select Case Form1.plfall_iDisplayMode
                Case Form1.eDisplaymode.pla
                    Me.GroupBox_File.Text = "File (*.plfsim)"
                Case Form1.eDisplaymode.plfsim
                    Me.GroupBox_File.Text = "File (*.plfsim)"
                Case Form1.eDisplaymode.plfsrf
                    Me.GroupBox_File.Text = "File (*.plfsrf)"
                Case Form1.eDisplaymode.plfmod
                    Me.GroupBox_File.Text = "File (*.plfmod)"
                Case Form1.eDisplaymode.plftda
                    Me.GroupBox_File.Text = "File (*.plftda)"
                Case Form1.eDisplaymode.plftmp
                    Me.GroupBox_File.Text = "File (*.plftmp)"
            End Select
            Text = My.Computer.Info.OSFullName + "(" + My.Computer.Info.OSVersion + ")" + vbCrLf
            Text = Text + "Computer Name: " + My.Computer.Name + vbCrLf
            Text = Text + "Total Memory: " + Format(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024 / 1024, "0.0") + " GB" + vbCrLf
            Me.Label_system.Text = Text
            Text = "Vendor: " + Form1.VP.RendererVendor + vbCrLf
            Text = Text + "Renderer: " + Form1.VP.RendererName + vbCrLf
            Text = Text + "OpenGL Version: " + Form1.VP.RendererVersion.ToString + vbCrLf
            Me.Label_graphics.Text = Text
            Me.Label_file.Text = Form1.plfall_Dateibeschreibung_Englisch
        End If
        With Form1
            ' IsValid is set to True only in FormClosing, so the first opening in a session always
            ' takes the Else branch.
            If .Position_FormInfo.IsValid Then
                Me.Width = .Position_FormInfo.Width
                Me.Height = .Position_FormInfo.Height
                Me.Location = New Point(.Position_FormInfo.Left, .Position_FormInfo.Top)
                ' Manual is required because the stored Location would otherwise be overridden by
                ' the default start position when the form is shown.
                Me.StartPosition = FormStartPosition.Manual
            Else
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent
                ' The client area is sized to reach the far corner of the OK button plus the
                ' margin. With OK at X=300, Width=80 and a margin of 10, the client width becomes
                ' 390.
                Me.ClientSize = New System.Drawing.Size(Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin,
                                         Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin)        ' Größe des Fensters einstellen
                ' The minimum is fixed to the resulting outer size, including borders, so the user
                ' cannot shrink the window until the OK button is clipped.
                Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the whole license text, in English, line by line with vbCrLf and blank lines around
    ''' each heading. It then writes the text into the license form's text box.
    ''' </summary>
    Sub Nutzungsbedingungen_Deutsch()
        Dim Text As String = ""
        Text = Text + "renlania/VIEW 2019 - End User Software License Agreement" + vbCrLf
        Text = Text + "February 2019" + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "This is a contract between the user and renlania GmbH (in the following referred to as ""we""). By installing and running the software on a computer the user agrees to the following software license agreement." + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "================" + vbCrLf
        Text = Text + "1. Rights of use" + vbCrLf
        Text = Text + "================" + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "The user is granted a simple, perpetual right to use the software and the included user manual in a non commercial manner. The user is allowed to copy the software for backup purposes. There is no right to lay open any parts of the programs source code. The user obligates to refer to the ownership rights of this software held by renlania GmbH." + vbCrLf
        Text = Text + "Any commercial use of the software or of any part of it is prohibited. The user is not allowed to make any changes, editing, or other modifications of the software. Any copying, publishing or presentation of the software or parts of it in a modified form is forbidden." + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "===========================================" + vbCrLf
        Text = Text + "2. Ownership, copyright and property rights" + vbCrLf
        Text = Text + "===========================================" + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "This software is protected by copyright and is under ownership of renlania GmbH. Parts of the software are under copyright of devDept Software S.a.s. " + vbCrLf
        Text = Text + "In terms of an unlimited and nonpaid distribution to the user all rights remain in our property. We assure to be the owner of all rights of utilization of the software. All trade names, as well as all company names and trademarks included in the software can be under property rights, even if not indicated. Any appearance in the software of those contents does not imply their free usage." + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "=============" + vbCrLf
        Text = Text + "3. Disclaimer" + vbCrLf
        Text = Text + "=============" + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "This software is provided by renlania GmbH for free usage and distribution as is by the user. We take no warranty for the usage and performance of the software. In particular, we are not responsible for usability, functionality or flawlessness of the software, including achievement of the desired results. Any accountability for direct or indirect damage caused by the usage of the software is excluded. All risks, in direct or indirect dependencies with the usage of the software are exclusively up to the user. This also involves possible loss of data or damage to the user’s computer as well as any secondary damage. renlania GmbH takes no guarantees for clean and complete download transfers as well as complete absence of malware in any form. We also take no responsibility in case of third party license rights violation." + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "===============" + vbCrLf
        Text = Text + "4. Final clause" + vbCrLf
        Text = Text + "===============" + vbCrLf
        Text = Text + vbCrLf
        Text = Text + "This license agreement underlies German rights. Loss of effectiveness of any part of this agreement does not affect the other appointments made. Invalid provisions are substituted by the appropriate legal regulations." + vbCrLf
        ' Assigning the text replaces whatever was there before, so running Load again does not
        ' duplicate the text.
        Form_EULA.TB_EULA.Text = Text
    End Sub
    ''' <summary>
    ''' Delegates to the other routine, so both language branches put the same license text into the
    ''' text box.
    ''' </summary>
    Sub Nutzungsbedingungen_Englisch()
        Nutzungsbedingungen_Deutsch()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The mailto URI is handed to the shell, which opens the system's default mail handler
        ' with the subject already filled in.
        System.Diagnostics.Process.Start("mailto:view@renlania.example?subject=renlania/VIEW")
    End Sub

    Private Sub CB_OK_Click_1(sender As Object, e As EventArgs) Handles CB_OK.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' The URL is passed to the shell, so it opens in the default browser.
        System.Diagnostics.Process.Start("http://www.devdept.com/")
    End Sub

    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        System.Diagnostics.Process.Start("http://www.renlania.example/")
    End Sub

    Private Sub CB_Nutzungsbedingungen_Click(sender As Object, e As EventArgs) Handles CB_Nutzungsbedingungen.Click
        ' ShowDialog throws if the form is already visible, hence the check. Because ShowDialog
        ' blocks until the license form closes, BringToFront runs only after that.
        If Not Form_EULA.Visible Then
            Form_EULA.ShowDialog(Me)
            Form_EULA.BringToFront()

        End If

    End Sub

    Private Sub Form_Info_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the dialog like the OK button does, which also passes through FormClosing
        ' and saves the placement.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub Label_graphics_Click(sender As Object, e As EventArgs) Handles Label_graphics.Click
        ' Opens the OpenGL details modally over this dialog, with the same guard against showing a
        ' form that is already visible.
        If Not FormOpenGL.Visible Then
            FormOpenGL.ShowDialog(Me)
        End If
    End Sub

    Private Sub Form_Info_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown runs after Load has applied a restored placement. A stored size from an earlier
        ' opening may be too small for the current layout, so both dimensions are checked against
        ' the OK button's far corner plus the margin.
        If Me.ClientSize.Width < Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin Or
        Me.ClientSize.Height < Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin Then
            Me.ClientSize = New System.Drawing.Size(Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin,
                                                    Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin)        ' Größe des Fensters einstellen
            ' Raising the minimum size to the new outer size keeps later resizing from cutting off
            ' the OK button again.
            Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If
    End Sub

    ''' <summary>
    ''' The outer bounds are stored, not the client size, which matches how Load applies Width and
    ''' Height on the next opening.
    ''' </summary>
    Private Sub Form_Info_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        With Form1
            .Position_FormInfo.Left = Me.Location.X
            .Position_FormInfo.Top = Me.Location.Y
            .Position_FormInfo.Width = Me.Width
            .Position_FormInfo.Height = Me.Height
            ' Marking the data valid switches the next Load to the restoring branch.
            .Position_FormInfo.IsValid = True
        End With
    End Sub
End Class
