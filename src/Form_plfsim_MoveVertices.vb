''' <summary>
''' Dialog that moves the selected vertices by the offsets typed into the dX, dY and dZ fields. A
''' click on Move records the viewport indices of the selected entities in
''' Form1.plfsim_arrMoveVertices. It maps each index through plfsim_arrAddNodes to a start position
''' in the flat pla_arrVertices array and adds the offsets there. It then sets plfsim_AcceptChanges
''' to True and calls plfsim_MoveVertices, while the CB_OK handler and Escape make the same call
''' with the flag set to False. Window size and position are saved in Form1 on closing and restored
''' on load.
''' </summary>
Public Class Form_plfsim_MoveVertices

    Private Sub CB_Move_Click(sender As Object, e As EventArgs) Handles CB_Move.Click

        ' The list is rebuilt on every click, so indices from an earlier move do not carry over.
        Form1.plfsim_arrMoveVertices.Clear()
        For iAO As Integer = 0 To Form1.VP.Entities.Count - 1
            If Form1.VP.Entities(iAO).Selected = True Then
                Form1.plfsim_arrMoveVertices.Add(iAO)
            End If
        Next

        ' With nothing selected, the click returns before any input is read or the viewport is
        ' cleared.
        If Form1.plfsim_arrMoveVertices.Count = 0 Then
            MsgBox("Bitte wählen Sie einen oder mehrere Knoten aus!", MsgBoxStyle.Information, "renlania/VIEW")
            Exit Sub
        End If

        Dim dX, dY, dZ As Double

        ' Each field is checked in turn. The first field that is not numeric is reset to "0" and
        ' the click stops, so no vertex is changed.
        If IsNumeric(TB_dX.Text) = False Then
            TB_dX.Text = "0"
            MsgBox("Bitte nur Zahlenwerte eintragen!", MsgBoxStyle.Information, "renlania/VIEW")
            Exit Sub
        End If

        If IsNumeric(TB_dY.Text) = False Then
            TB_dY.Text = "0"
            MsgBox("Bitte nur Zahlenwerte eintragen!", MsgBoxStyle.Information, "renlania/VIEW")
            Exit Sub
        End If

        If IsNumeric(TB_dZ.Text) = False Then
            TB_dZ.Text = "0"
            MsgBox("Bitte nur Zahlenwerte eintragen!", MsgBoxStyle.Information, "renlania/VIEW")
            Exit Sub
        End If

        ' The viewport is cleared only after all three offsets pass validation.
        Form1.VP.Clear()

        dX = CDbl(TB_dX.Text)
        dY = CDbl(TB_dY.Text)
        dZ = CDbl(TB_dZ.Text)

        Dim iNode As Integer
        For iAO As Integer = 0 To Form1.plfsim_arrMoveVertices.Count - 1
            ' Entity indices are shifted by the start entity to index plfsim_arrAddNodes, whose
            ' value is where x sits, with y and z after it. Example: entity 12 with start 10 gives
            ' node 2. If plfsim_arrAddNodes(2) is 30, then dX = 1.5 turns x at 30 from 4.0 into
            ' 5.5.
            iNode = Form1.plfsim_arrMoveVertices(iAO) - Form1.plfsim_iAddLines_StartEntity
            Form1.pla_arrVertices(Form1.plfsim_arrAddNodes(iNode) + 0) = Form1.pla_arrVertices(Form1.plfsim_arrAddNodes(iNode) + 0) + dX
            Form1.pla_arrVertices(Form1.plfsim_arrAddNodes(iNode) + 1) = Form1.pla_arrVertices(Form1.plfsim_arrAddNodes(iNode) + 1) + dY
            Form1.pla_arrVertices(Form1.plfsim_arrAddNodes(iNode) + 2) = Form1.pla_arrVertices(Form1.plfsim_arrAddNodes(iNode) + 2) + dZ
        Next

        ' The flag is set before plfsim_MoveVertices runs, which is called only while the mode is
        ' MoveVertices.
        Form1.plfsim_AcceptChanges = True
        If Form1.plfsim_ActionMode = Form1.eActionMode.MoveVertices Then Form1.plfsim_MoveVertices()

    End Sub

    ''' <summary>
    ''' Sets the same False flag and makes the same conditional call as the Escape path.
    ''' </summary>
    Private Sub CB_Quit_Click(sender As Object, e As EventArgs) Handles CB_OK.Click
        Form1.plfsim_AcceptChanges = False
        If Form1.plfsim_ActionMode = Form1.eActionMode.MoveVertices Then Form1.plfsim_MoveVertices()
    End Sub

    Private Sub Form_plfsim_MoveVertices_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Form1.plfsim_AcceptChanges = False
            If Form1.plfsim_ActionMode = Form1.eActionMode.MoveVertices Then Form1.plfsim_MoveVertices()
        End If
    End Sub

    Private Sub Form_plfsim_MoveVertices_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        With Form1

            ' Manual start position makes the restored Location take effect.
            If .Position_FormplfsimMoveVertices.IsValid Then
                Me.Width = .Position_FormplfsimMoveVertices.Width
                Me.Height = .Position_FormplfsimMoveVertices.Height
                Me.Location = New Point(.Position_FormplfsimMoveVertices.Left, .Position_FormplfsimMoveVertices.Top)
                Me.StartPosition = FormStartPosition.Manual

            Else
                ' With no saved geometry, the client area is sized to just enclose CB_OK plus the
                ' window margin. That size then becomes the minimum.
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent
                Me.ClientSize = New Size(Me.CB_OK.Location.X + Me.CB_OK.Width + .plfall_WindowMargin, Me.CB_OK.Location.Y + Me.CB_OK.Height + .plfall_WindowMargin)
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If

        End With

    End Sub

    Private Sub Form_plfsim_MoveVertices_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' A restored size may be smaller than CB_OK's bottom-right corner plus the margin. In that
        ' case the window grows to fit, and the minimum size is reset to match.
        If Me.ClientSize.Width < (Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin) Or Me.ClientSize.Height < (Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin) Then
            Me.ClientSize = New Size(Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin, Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin)
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If
    End Sub

    ''' <summary>
    ''' Closing stores the geometry and sets IsValid, so the next Load restores it.
    ''' </summary>
    Private Sub Form_plfsim_MoveVertices_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        With Form1
            .Position_FormplfsimMoveVertices.Left = Me.Location.X
            .Position_FormplfsimMoveVertices.Top = Me.Location.Y
            .Position_FormplfsimMoveVertices.Width = Me.Width
            .Position_FormplfsimMoveVertices.Height = Me.Height
            .Position_FormplfsimMoveVertices.IsValid = True
        End With
    End Sub

End Class
