''' <summary>
''' Dialog that edits the main form's standard-view settings (view-cube up axis, perspective and
''' orthographic zoom, stored camera pose), shifts visible parts, imports geometry, view or results
''' from another file, and remembers its own window bounds. It has no model state of its own: every
''' handler reads and writes public fields of Form1 directly. Most setting changes are applied at
''' once by calling Form1.Set_Standard_View(False). Operations that change the model follow one
''' fixed sequence: modify, save to plfall_sModelFile, clear the viewport, Reset_All, then reopen
''' the file. bForm_Loading keeps handlers quiet while Load fills the controls.
''' </summary>
Public Class Form_plfsim_SavePosition

    ''' <summary>
    ''' True until Load has finished. While it is true, the radio-button and NumericUpDown handlers
    ''' return early, so filling the controls from Form1 neither writes values back nor redraws the
    ''' view.
    ''' </summary>
    Public bForm_Loading As Boolean = True

    Private Sub RadioButton_YAxis_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_YAxis.CheckedChanged

        ' Each radio button's CheckedChanged fires both when it gains and when it loses its check,
        ' so the mode is only written on the checked side. Set_Standard_View is still called in
        ' both cases, so switching the axis can apply the view twice.
        If bForm_Loading = True Then Exit Sub
        ' Y-axis radio maps to orientation mode 1; the Z-axis handler maps to 0.
        If RadioButton_YAxis.Checked = True Then Form1.plfall_OrientationMode = 1

        Form1.Set_Standard_View(False)

    End Sub

    Private Sub RadioButton_ZAxis_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_ZAxis.CheckedChanged

        If bForm_Loading = True Then Exit Sub
        If RadioButton_ZAxis.Checked = True Then Form1.plfall_OrientationMode = 0

        Form1.Set_Standard_View(False)

    End Sub

    Private Sub Form_plfsim_SavePosition_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Icon = Form1.Icon

        ' Controls inside GroupBox_plfsim are usable only when the main form shows a plfsim model.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            GroupBox_plfsim.Enabled = True
        Else
            GroupBox_plfsim.Enabled = False
        End If

        ' Any language other than Deutsch falls back to the English captions.
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then

            Label_Hochachse.Text = "Hochachse für Ansichtswürfel"

            CB_SetStandardView.Text = "Aktuelle Ansicht als Standardansicht"
            CB_Trimetric.Text = "Trimetrische Ansicht als Standardansicht"
            CB_RestoreStandardView.Text = "Standardansicht wiederherstellen"

            Label_ZoomPersp.Text = "Zoom / Perspektivische Ansicht"
            Label_ZoomOrtho.Text = "Zoom / Orthogonale Ansicht"

            GroupBox_plfsim.Text = "*.plfsim"

            CB_ApplyMoveModel.Text = "Eingeblendete Bauteile verschieben"

            CB_ImportGeometry.Text = "Geometrie aus *.plfsim importieren"
            CB_ImportView.Text = "Ansicht/Verformungsfaktor importieren"

        Else

            Label_Hochachse.Text = "Up Axis for ViewCube"

            CB_SetStandardView.Text = "Current View as Standard View"
            CB_Trimetric.Text = "Trimetric View as Standard View"
            CB_RestoreStandardView.Text = "Restore Standard View"

            Label_ZoomPersp.Text = "Zoom / Perspective View"
            Label_ZoomOrtho.Text = "Zoom / Orthogonal View"

            GroupBox_plfsim.Text = "*.plfsim"

            CB_ApplyMoveModel.Text = "Move Visible Parts"

            CB_ImportGeometry.Text = "Import Geometry from *.plfsim"
            CB_ImportView.Text = "Import View/Deformation Factor"

        End If

        ' Only modes 0 and 1 select a radio button; any other value leaves the designer's default
        ' check state.
        If Form1.plfall_OrientationMode = 0 Then RadioButton_ZAxis.Checked = True
        If Form1.plfall_OrientationMode = 1 Then RadioButton_YAxis.Checked = True

        ' Assigning a NumericUpDown value outside its Minimum/Maximum throws, so the stored zoom
        ' factors must stay within the control ranges.
        NumericUpDown_Zoomout.Value = Form1.plfall_StandardView_ZoomOut_Perspective
        NumericUpDown_ZoomOrtho.Value = Form1.plfall_StandardView_ZoomOut_Ortho

        With Form1
            ' IsValid is set only in FormClosing, so the first opening falls through to the
            ' computed default size and later openings reuse the last bounds.
            If .Position_FormplfsimSavePosition.IsValid Then

                Width = .Position_FormplfsimSavePosition.Width
                Height = .Position_FormplfsimSavePosition.Height

                Location = New Point(.Position_FormplfsimSavePosition.Left, .Position_FormplfsimSavePosition.Top)

                StartPosition = System.Windows.Forms.FormStartPosition.Manual

            Else

                ' Start from the designer minimum, then let ClientSize grow so the OK button plus
                ' margin fits. Example: OK at X=300, width 80, margin 10 gives a client width of
                ' 390. The resulting outer size becomes the new MinimumSize.
                Width = MinimumSize.Width
                Height = MinimumSize.Height

                StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

                ClientSize = New Size(((CB_OK.Location.X + CB_OK.Width) + Form1.plfall_WindowMargin), ((CB_OK.Location.Y + CB_OK.Height) + Form1.plfall_WindowMargin))

                MinimumSize = New Size(Width, Height)

            End If
        End With

        ' Cleared last so that none of the control assignments above reached the change handlers.
        bForm_Loading = False

    End Sub

    Private Sub NumericUpDown_Zoomout_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_Zoomout.ValueChanged

        If bForm_Loading = True Then Exit Sub

        ' The projection is switched to match the zoom factor being edited, so the effect of the
        ' new value is visible immediately.
        Form1.VP.Camera.ProjectionMode = devDept.Graphics.projectionType.Perspective

        Form1.plfall_StandardView_ZoomOut_Perspective = NumericUpDown_Zoomout.Value

        Form1.Set_Standard_View(False)

    End Sub

    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click

        Close()

    End Sub

    Private Sub NumericUpDown_ZoomOrtho_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_ZoomOrtho.ValueChanged

        If bForm_Loading = True Then Exit Sub

        Form1.VP.Camera.ProjectionMode = devDept.Graphics.projectionType.Orthographic

        Form1.plfall_StandardView_ZoomOut_Ortho = NumericUpDown_ZoomOrtho.Value

        Form1.Set_Standard_View(False)

    End Sub

    Private Sub CB_SetStandardView_Click(sender As Object, e As EventArgs) Handles CB_SetStandardView.Click

        ' Copies the current camera rotation quaternion (X, Y, Z, W), target point and distance
        ' into Form1's stored standard-view fields, then reapplies the view.
        Form1.plfall_StandardView_CameraRotationX = Form1.VP.Camera.Rotation.X
        Form1.plfall_StandardView_CameraRotationY = Form1.VP.Camera.Rotation.Y
        Form1.plfall_StandardView_CameraRotationZ = Form1.VP.Camera.Rotation.Z
        Form1.plfall_StandardView_CameraRotationW = Form1.VP.Camera.Rotation.W

        Form1.plfall_StandardView_CameraTargetX = Form1.VP.Camera.Target.X
        Form1.plfall_StandardView_CameraTargetY = Form1.VP.Camera.Target.Y
        Form1.plfall_StandardView_CameraTargetZ = Form1.VP.Camera.Target.Z

        Form1.plfall_StandardView_CameraDistance = Form1.VP.Camera.Distance

        Form1.Set_Standard_View(False)

    End Sub

    Private Sub CB_Trimetric_Click(sender As Object, e As EventArgs) Handles CB_Trimetric.Click

        ' Sets every stored rotation, target and distance field to zero. A zero quaternion is not
        ' a usable rotation, so the resulting view depends entirely on how Set_Standard_View
        ' treats these values.
        Form1.plfall_StandardView_CameraRotationX = 0.0
        Form1.plfall_StandardView_CameraRotationY = 0.0
        Form1.plfall_StandardView_CameraRotationZ = 0.0
        Form1.plfall_StandardView_CameraRotationW = 0.0

        Form1.plfall_StandardView_CameraTargetX = 0.0
        Form1.plfall_StandardView_CameraTargetY = 0.0
        Form1.plfall_StandardView_CameraTargetZ = 0.0

        Form1.plfall_StandardView_CameraDistance = 0.0

        Form1.Set_Standard_View(False)

    End Sub

    Private Sub CB_RestoreStandardView_Click(sender As Object, e As EventArgs) Handles CB_RestoreStandardView.Click

        ' Reapplies the stored standard view without changing any stored value.
        Form1.Set_Standard_View(False)

    End Sub

    Private Sub CB_ApplyMoveModel_Click(sender As Object, e As EventArgs) Handles CB_ApplyMoveModel.Click

        ' Shift amounts come from Decimal control values converted to Single, the element type
        ' being added to the vertex array.
        Dim fShiftX As Single = NumericUpDown_X.Value
        Dim fShiftY As Single = NumericUpDown_Y.Value
        Dim fShiftZ As Single = NumericUpDown_Z.Value

        Dim index As Integer = 0

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' pla_arrVertices is a flat X,Y,Z array, so Length \ 3 is the vertex count and this array
        ' holds one "already moved" flag per vertex.
        Dim b_isCheck(((Form1.pla_arrVertices.Length \ 3) - 1)) As Boolean

        For i = 0 To (b_isCheck.Length - 1)

            b_isCheck(i) = False

        Next i

        Form1.Cursor = Cursors.WaitCursor
        Cursor = Cursors.WaitCursor

        ' Each group covers an inclusive range of pla_arrTriangles entries, stepping three entries
        ' per triangle. Each entry is the offset of a vertex's X component in pla_arrVertices, so
        ' index \ 3 is the vertex number.
        For i = 0 To (Form1.pla_arrGroups.Length - 1)

            If Form1.pla_arrGroups(i).bShow = True Then 'Only move visible parts

                For j = Form1.pla_arrGroups(i).TriangleStart To Form1.pla_arrGroups(i).TriangleEnde Step 3 'each triangle

                    For k = 0 To 2  'each vertex of a triangle

                        index = Form1.pla_arrTriangles(j + k)

                        ' A vertex shared by several visible triangles is shifted only once.
                        ' Example: offset 12 is reached from two triangles; flag 4 is set on the
                        ' first visit, so the second visit skips it. A vertex shared with a hidden
                        ' group also moves.
                        If b_isCheck(index \ 3) = False Then

                            Form1.pla_arrVertices(index + 0) += fShiftX
                            Form1.pla_arrVertices(index + 1) += fShiftY
                            Form1.pla_arrVertices(index + 2) += fShiftZ

                            b_isCheck(index \ 3) = True

                        End If


                    Next k


                Next j

            End If

        Next i


        ' The viewport is cleared, the changed arrays are written to the model file, and the model
        ' is then rebuilt from that file, so the display matches what was saved.
        Form1.VP.Entities.Clear()

        Form1.plfsim_SaveFile(Form1.plfall_sModelFile)

        Form1.VP.Entities.Clear()

        Form1.Reset_All()
        Form1.plfsim_OpenFile(Form1.plfall_sModelFile, Form1.eNormalsCorrection.None)

        Form1.Cursor = Cursors.Default
        Cursor = Cursors.Default

        ' Closing triggers FormClosing, which stores this dialog's bounds.
        Close()

    End Sub

    Private Sub CB_ImportGeometry_Click(sender As Object, e As EventArgs) Handles CB_ImportGeometry.Click

        Dim FileName As String = ""

        Dim fileDlg As OpenFileDialog = New OpenFileDialog()

        fileDlg.Filter = "renlania/VIEW (*.plfsim)|*.plfsim|Alle Dateien (*.*)|*.*"

        If fileDlg.ShowDialog() = DialogResult.OK Then

            FileName = fileDlg.FileName

            ' These early exits happen before the wait cursor is set, so no cursor reset is needed
            ' on these paths.
            If FileName = "" Then Exit Sub

            If System.IO.File.Exists(FileName) = False Then Exit Sub

            Form1.VP.Entities.Clear()

            Cursor = Cursors.WaitCursor
            Form1.Cursor = Cursors.WaitCursor

            ' The checkbox state is passed straight through and decides whether imported node
            ' positions overwrite the current ones.
            Form1.plfsim_Import_Geometry(FileName, CB_OverwriteNodePositions.Checked)

            Form1.plfsim_SaveFile(Form1.plfall_sModelFile)

            Form1.VP.Entities.Clear()

            Form1.Reset_All()
            Form1.plfsim_OpenFile(Form1.plfall_sModelFile, Form1.eNormalsCorrection.None)

            Cursor = Cursors.Default
            Form1.Cursor = Cursors.Default

            Close()

        End If

    End Sub

    Private Sub CB_ImportView_Click(sender As Object, e As EventArgs) Handles CB_ImportView.Click

        Dim FileName As String = ""

        Dim fileDlg As OpenFileDialog = New OpenFileDialog()

        ' The file filter follows the main form's display mode; any mode not listed returns
        ' without showing a dialog.
        Select Case Form1.plfall_iDisplayMode

            Case Form1.eDisplaymode.plfsim

                fileDlg.Filter = "*.plfsim|*.plfsim"

            Case Form1.eDisplaymode.plfmod

                fileDlg.Filter = "*.plfmod;*.plftda|*.plfmod;*.plftda"

            Case Form1.eDisplaymode.plftda

                fileDlg.Filter = "*.plfmod;*.plftda|*.plfmod;*.plftda"

            Case Form1.eDisplaymode.plfsrf

                fileDlg.Filter = "*.plfsrf|*.plfsrf"

            Case Else

                Exit Sub

        End Select

        If fileDlg.ShowDialog() = DialogResult.OK Then

            FileName = fileDlg.FileName

            If FileName = "" Then Exit Sub

            If System.IO.File.Exists(FileName) = False Then Exit Sub

            Cursor = Cursors.WaitCursor
            Form1.Cursor = Cursors.WaitCursor


            ' For plfsim, the imported view is saved into the model file and the model is
            ' reloaded. The other modes only apply the view to the running display.
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then

                Form1.plfsim_Import_View(FileName)

                Form1.plfsim_SaveFile(Form1.plfall_sModelFile)

                Form1.VP.Entities.Clear()

                Form1.Reset_All()

                Form1.plfsim_OpenFile(Form1.plfall_sModelFile, Form1.eNormalsCorrection.None)


            End If

            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then

                ' The loader is chosen by the last six characters, case-insensitive. "part.plftda"
                ' gives "PLFTDA"; a file ending in anything else imports nothing, yet the dialog
                ' still closes.
                If UCase(Strings.Right(FileName, 6)) = "PLFTDA" Then

                    Form1.plftda_ImportView(FileName)

                    Form1.Set_Standard_View(False)

                ElseIf UCase(Strings.Right(FileName, 6)) = "PLFMOD" Then


                    Form1.plfmod_ImportView(FileName)

                    Form1.Set_Standard_View(False)

                End If


            End If

            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then

                Form1.plfsrf_ImportView(FileName)

                Form1.Set_Standard_View(False)

            End If

            Cursor = Cursors.Default
            Form1.Cursor = Cursors.Default

            Close()

        End If

    End Sub

    ''' <summary>
    ''' Follows the same save-and-reload sequence as the geometry import, except the viewport is
    ''' cleared before the results are read.
    ''' </summary>
    Private Sub CB_ImportResults_Click(sender As Object, e As EventArgs) Handles CB_ImportResults.Click

        Dim FileName As String = ""

        Dim fileDlg As OpenFileDialog = New OpenFileDialog()

        fileDlg.Filter = "renlania/VIEW (*.plfsim)|*.plfsim|Alle Dateien (*.*)|*.*"

        If fileDlg.ShowDialog() = DialogResult.OK Then

            FileName = fileDlg.FileName

            If FileName = "" Then Exit Sub

            If System.IO.File.Exists(FileName) = False Then Exit Sub

            Cursor = Cursors.WaitCursor
            Form1.Cursor = Cursors.WaitCursor

            Form1.VP.Entities.Clear()

            Form1.plfsim_Import_Results(FileName)

            Form1.plfsim_SaveFile(Form1.plfall_sModelFile)

            Form1.VP.Entities.Clear()

            Form1.Reset_All()
            Form1.plfsim_OpenFile(Form1.plfall_sModelFile, Form1.eNormalsCorrection.None)

            Cursor = Cursors.Default
            Form1.Cursor = Cursors.Default

            Close()

        End If

    End Sub

    Private Sub Form_plfsim_SavePosition_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' The form-level KeyDown only sees Escape when the form itself has focus or KeyPreview is
        ' enabled.
        If e.KeyCode = Keys.Escape Then Close()

    End Sub

    Private Sub Form_plfsim_SavePosition_Shown(sender As Object, e As EventArgs) Handles Me.Shown


        ' Restored bounds from an earlier session may be too small for the OK button plus margin.
        ' In that case the client area is enlarged and the minimum size reset to the new outer
        ' size. Or evaluates both comparisons.
        If Me.ClientSize.Width < (CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin) Or Me.ClientSize.Height < (CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin) Then

            Me.ClientSize = New Size(((CB_OK.Location.X + CB_OK.Width) + Form1.plfall_WindowMargin), ((CB_OK.Location.Y + CB_OK.Height) + Form1.plfall_WindowMargin))

            Me.MinimumSize = New Size(Me.Width, Me.Height)

            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height

        End If


    End Sub

    Private Sub Form_plfsim_SavePosition_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        With Form1

            ' Runs on every close path (OK, Escape, after an import or move), and marks the bounds
            ' valid so the next Load restores them.
            .Position_FormplfsimSavePosition.Left = Me.Location.X
            .Position_FormplfsimSavePosition.Top = Me.Location.Y
            .Position_FormplfsimSavePosition.Width = Me.Width
            .Position_FormplfsimSavePosition.Height = Me.Height
            .Position_FormplfsimSavePosition.IsValid = True

        End With


    End Sub

End Class
