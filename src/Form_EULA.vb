''' <summary>
''' Shows the license text in a window whose size and position persist in Form1.Position_FormEULA.
''' Load restores the stored bounds if they are marked valid; otherwise it fits the client area to
''' the OK button plus Form1's window margin and centers the window on its parent. Shown then
''' enlarges the window if the OK button still does not fit. Every close, whether by OK, Escape or
''' the title bar, passes through FormClosing, which stores the bounds for the next opening.
''' </summary>
Public Class Form_EULA

#Region "Form_EULA_Load"
    Private Sub Form_EULA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Form1.Icon

        ' Clears the selection so the license text does not open highlighted.
        Me.TB_EULA.SelectionStart = 0
        Me.TB_EULA.SelectionLength = 0

        'Fensterposition berücksichtigen
        With Form1
            If .Position_FormEULA.IsValid Then
                Me.Width = .Position_FormEULA.Width
                Me.Height = .Position_FormEULA.Height
                Me.Location = New Point(.Position_FormEULA.Left, .Position_FormEULA.Top)
                Me.StartPosition = Windows.Forms.FormStartPosition.Manual
            Else
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent
                ' The client area ends one margin past the OK button's right and bottom edges,
                ' e.g. X 300 + width 75 + margin 12 = 387.
                Me.ClientSize = New Size(Me.CB_OK.Location.X + Me.CB_OK.Width + .plfall_WindowMargin, Me.CB_OK.Location.Y + Me.CB_OK.Height + .plfall_WindowMargin)
                ' Locks the outer size reached here as the minimum, so the user cannot shrink the
                ' window enough to hide the button.
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If
        End With
    End Sub
#End Region

#Region "Form_EULA_KeyDown - ESC für Schließen"
    Private Sub Form_EULA_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
#End Region

#Region "Form_EULA_Shown - prüfen, ob alle Steuerelemente sichtbar"
    Private Sub Form_EULA_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Restored bounds bypass the sizing in Load, so a stored size too small for the OK button
        ' is corrected here.
        If Me.ClientSize.Width < Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin Or Me.ClientSize.Height < Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin Then
            Me.ClientSize = New Size(Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin, Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin)
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If
    End Sub
#End Region

#Region "Form_EULA_FormClosing - Fensterposition speichern"
    Private Sub Form_EULA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        With Form1
            .Position_FormEULA.Left = Me.Location.X
            .Position_FormEULA.Top = Me.Location.Y
            .Position_FormEULA.Width = Me.Width
            .Position_FormEULA.Height = Me.Height
            ' Marks the stored bounds valid so the next Load restores them.
            .Position_FormEULA.IsValid = True
        End With
    End Sub
#End Region

#Region "CB_OK_Click - Fenster schließen"
    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click
        Me.Close()
    End Sub
#End Region

End Class
