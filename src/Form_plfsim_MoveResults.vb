' Lets the user reorder the loaded simulation results and applies the new order by saving and
' reopening the model. Load fills a two-column grid with each trimmed result name and its original
' array index, and restores the saved window geometry. The Up and Down buttons swap both cells of
' adjacent rows, so each name stays paired with its index. OK copies the index column into
' Form1.plfsim_arrResultOrder, then saves, clears the viewport entities, resets and reopens the
' model file. FormClosing stores the geometry that the next Load reads back.
Imports System.Windows.Forms

Public Class Form_plfsim_MoveResults

    Private Sub Form_plfsim_MoveResults_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Icon = Form1.Icon

        ' Outside plfsim mode the form closes before the grid is filled.
        If Form1.plfall_iDisplayMode <> Form1.eDisplaymode.plfsim Then Me.Close() : Exit Sub

        DG_Resultlist.Rows.Clear()
        If Form1.pla_arrResults IsNot Nothing Then
            ' Column 1 keeps the original array position, so after reordering, rows map new
            ' position to old index; results A,B,C moved to C,A,B give indices 2,0,1.
            For result As Integer = 0 To UBound(Form1.pla_arrResults)
                DG_Resultlist.Rows.Add(Trim(Form1.pla_arrResults(result).Name), result)
            Next
        End If

        With Form1.Position_FormplfsimMoveResults
            ' IsValid is only set in FormClosing, so the first opening takes the Else branch.
            If .IsValid Then
                Me.Width = .Width
                Me.Height = .Height
                Me.Location = New Point(.Left, .Top)
                Me.StartPosition = FormStartPosition.Manual
            Else
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent
                ' The client area is fitted to the OK button's right and bottom edges plus the
                ' margin, and that size becomes the minimum.
                Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin,
                                         CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If
        End With

    End Sub
    Private Sub CB_ChangeResultOrder_Click(sender As Object, e As EventArgs) Handles CB_OK.Click

        ' With fewer than two rows there is nothing to reorder, so the form closes without saving
        ' or reloading.
        If DG_Resultlist.Rows.Count < 2 Then Me.Close() : Exit Sub

        ' Clearing first leaves exactly one entry per grid row in the order list.
        Form1.plfsim_arrResultOrder.Clear()
        For i As Integer = 0 To DG_Resultlist.Rows.Count - 1
            Form1.plfsim_arrResultOrder.Add(CInt(DG_Resultlist.Rows.Item(i).Cells.Item(1).Value))
        Next

        Cursor = Cursors.WaitCursor
        ' The model is saved, cleared and reset before the same file is reopened, so the view is
        ' rebuilt from the saved model.
        Form1.plfsim_SaveFile(Form1.plfall_sModelFile)
        Form1.VP.Entities.Clear()
        Form1.Reset_All()
        Form1.plfsim_OpenFile(Form1.plfall_sModelFile, Form1.eNormalsCorrection.None)
        Cursor = Cursors.Default
        Me.Close()
    End Sub

    Private Sub CB_Up_Click(sender As Object, e As EventArgs) Handles CB_Up.Click
        If DG_Resultlist.SelectedRows.Count <> 1 Then Exit Sub

        Dim index As Integer = DG_Resultlist.SelectedRows.Item(0).Index
        ' The top row cannot move up.
        If index = 0 Then Exit Sub

        Dim old_result As String = DG_Resultlist.Rows.Item(index).Cells.Item(0).Value
        Dim new_result As String = DG_Resultlist.Rows.Item(index - 1).Cells.Item(0).Value

        Dim old_no As String = DG_Resultlist.Rows.Item(index).Cells.Item(1).Value
        Dim new_no As String = DG_Resultlist.Rows.Item(index - 1).Cells.Item(1).Value

        ' Both columns are swapped so each name keeps its original index.
        DG_Resultlist.Rows.Item(index).Cells.Item(0).Value = new_result
        DG_Resultlist.Rows.Item(index - 1).Cells.Item(0).Value = old_result

        DG_Resultlist.Rows.Item(index).Cells.Item(1).Value = new_no
        DG_Resultlist.Rows.Item(index - 1).Cells.Item(1).Value = old_no


        ' Selecting the moved row lets repeated clicks keep moving the same result, and setting
        ' CurrentCell keeps the focus on it.
        DG_Resultlist.Rows.Item(index - 1).Selected = True
        DG_Resultlist.CurrentCell = DG_Resultlist.SelectedRows.Item(0).Cells.Item(0)
    End Sub

    Private Sub CB_Down_Click(sender As Object, e As EventArgs) Handles CB_Down.Click

        If DG_Resultlist.SelectedRows.Count <> 1 Then Exit Sub

        Dim index As Integer = DG_Resultlist.SelectedRows.Item(0).Index
        ' The last row cannot move down.
        If index = DG_Resultlist.Rows.Count - 1 Then Exit Sub

        Dim old_result As String = DG_Resultlist.Rows.Item(index).Cells.Item(0).Value
        Dim new_result As String = DG_Resultlist.Rows.Item(index + 1).Cells.Item(0).Value

        Dim old_no As String = DG_Resultlist.Rows.Item(index).Cells.Item(1).Value
        Dim new_no As String = DG_Resultlist.Rows.Item(index + 1).Cells.Item(1).Value

        DG_Resultlist.Rows.Item(index).Cells.Item(0).Value = new_result
        DG_Resultlist.Rows.Item(index + 1).Cells.Item(0).Value = old_result

        DG_Resultlist.Rows.Item(index).Cells.Item(1).Value = new_no
        DG_Resultlist.Rows.Item(index + 1).Cells.Item(1).Value = old_no


        DG_Resultlist.Rows.Item(index + 1).Selected = True
        DG_Resultlist.CurrentCell = DG_Resultlist.SelectedRows.Item(0).Cells.Item(0)

    End Sub

    Private Sub Form_plfsim_MoveResults_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Escape closes without applying the order, but FormClosing still saves the geometry.
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub Form_plfsim_MoveResults_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Restored geometry can leave the OK button cut off, so after layout the client area is
        ' enlarged and the minimum size is raised to match.
        If Me.ClientSize.Width < CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin Or
           Me.ClientSize.Height < CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin Then
            Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin,
                                     CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If

    End Sub

    Private Sub Form_plfsim_MoveResults_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        With Form1.Position_FormplfsimMoveResults
            ' Marking the position valid makes the next Load restore it with a manual start
            ' position.
            .Left = Me.Location.X
            .Top = Me.Location.Y
            .Width = Me.Width
            .Height = Me.Height
            .IsValid = True
        End With

    End Sub
End Class
