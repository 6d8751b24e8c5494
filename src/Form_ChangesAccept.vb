''' <summary>
''' Dialog that confirms or cancels a pending plfsim action. Both buttons set
''' Form1.plfsim_AcceptChanges and then call the Form1 method that matches plfsim_ActionMode, so the
''' same method runs in both cases and only the flag differs. Load resets the flag, localizes the
''' texts and restores the saved geometry. FormClosing saves that geometry again.
''' </summary>
Public Class Form_ChangesAccept

    Private Sub CB_Apply_Click(sender As Object, e As EventArgs) Handles CB_Apply.Click
        ' The flag is set before dispatching so it is already in place while the action method
        ' runs. Action modes not listed here trigger nothing.
        Form1.plfsim_AcceptChanges = True
        Select Case Form1.plfsim_ActionMode
            Case Form1.eActionMode.Addlines : Form1.plfsim_AddLines()
            Case Form1.eActionMode.DeleteLines : Form1.plfsim_DeleteLines()
            Case Form1.eActionMode.DeleteElements : Form1.plfsim_DeleteElements()
            Case Form1.eActionMode.MeasureDistance : Form1.plfsim_MeasureDistance()
            Case Form1.eActionMode.SwitchElementNormals : Form1.plfsim_SwitchElementNormals()
        End Select
    End Sub
    Private Sub CB_Cancel_Click(sender As Object, e As EventArgs) Handles CB_Cancel.Click
        Cancel()
    End Sub
    ''' <summary>
    ''' Cancel is public so it can be triggered from outside the dialog as well as by the button and
    ''' by Escape.
    ''' </summary>
    Public Sub Cancel()
        Form1.plfsim_AcceptChanges = False
        Select Case Form1.plfsim_ActionMode
            Case Form1.eActionMode.Addlines : Form1.plfsim_AddLines()
            Case Form1.eActionMode.DeleteLines : Form1.plfsim_DeleteLines()
            Case Form1.eActionMode.DeleteElements : Form1.plfsim_DeleteElements()
            Case Form1.eActionMode.MeasureDistance : Form1.plfsim_MeasureDistance()
            Case Form1.eActionMode.SwitchElementNormals : Form1.plfsim_SwitchElementNormals()
        End Select
    End Sub
    Private Sub Form_ChangesAccept_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The flag is reset on every load, so a stale True from an earlier dialog cannot carry
        ' over.
        Form1.plfsim_AcceptChanges = False ' wird durch CB-Klick aktiviert
        ' - Sprache -
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            Me.Text = "Änderungen übernehmen"
            CB_Apply.Text = "Übernehmen"
            CB_Cancel.Text = "Abbrechen"
        Else
            Me.Text = "Apply Changes"
            CB_Apply.Text = "Apply"
            CB_Cancel.Text = "Cancel"
        End If
        ' - Position -
        With Form1
            ' IsValid becomes True only after a first close, so the first opening centres on the
            ' parent at minimum size.
            If .Position_FormChangesAccept.IsValid Then
                Me.Width = .Position_FormChangesAccept.Width
                Me.Height = .Position_FormChangesAccept.Height
                Me.Location = New Point(.Position_FormChangesAccept.Left, .Position_FormChangesAccept.Top)
                Me.StartPosition = FormStartPosition.Manual
            Else
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent
                ' The client area is fitted to the Cancel button's right and bottom edges plus the
                ' margin. For example, Cancel at X 200 with width 80 and a margin of 10 gives a
                ' client width of 290. That size then becomes the minimum.
                Me.ClientSize = New Size(CB_Cancel.Location.X + CB_Cancel.Width + Form1.plfall_WindowMargin, CB_Cancel.Location.Y + CB_Cancel.Height + Form1.plfall_WindowMargin) ' Fenstergröße nach rechts unten Standardposition bestimmen (Schaltflächen)
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If
        End With
    End Sub
    Private Sub Form_ChangesAccept_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then ' Escape
            Cancel()
            Me.Close()
        End If
    End Sub
    Private Sub Form_ChangesAccept_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' - Größe der Schaltfläche beachten -
        If Me.ClientSize.Width < CB_Cancel.Location.X + CB_Cancel.Width + Form1.plfall_WindowMargin Or Me.ClientSize.Height < CB_Cancel.Location.Y + CB_Cancel.Height + Form1.plfall_WindowMargin Then
            Me.ClientSize = New Size(CB_Cancel.Location.X + CB_Cancel.Width + Form1.plfall_WindowMargin, CB_Cancel.Location.Y + CB_Cancel.Height + Form1.plfall_WindowMargin) ' Fenstergröße nach rechts unten Standardposition bestimmen (Schaltflächen)
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If
    End Sub
    Private Sub Form_ChangesAccept_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' - Fensterposition speichern -
        With Form1
            ' The geometry is saved on every close, including Escape, so the next Load restores
            ' it.
            .Position_FormChangesAccept.Left = Me.Location.X
            .Position_FormChangesAccept.Top = Me.Location.Y
            .Position_FormChangesAccept.Width = Me.Width
            .Position_FormChangesAccept.Height = Me.Height
            .Position_FormChangesAccept.IsValid = True
        End With
    End Sub

End Class
