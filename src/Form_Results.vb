Imports System.Windows.Forms

''' <summary>
''' Floating list of the results of the open model, one row per result in the order of
''' pla_arrResults (pla, plfsim) or plfmod_Results (plfmod). Form1 fills the rows, places the
''' window at the top left of the viewport and selects the row of the shown result; a click on a
''' row shows that result.
''' </summary>
Public Class Form_Results

    Private Sub Form_Results_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Me.Visible = False Then Exit Sub

        ' Height of the whole list (all rows, border). Form1 caps the window height with it when
        ' it sets the window's size and place.
        Form1.iResultsHeight = DG_Results.Rows.Count * DG_Results.RowTemplate.Height + 2
        Form1.FormPosition_geaendert()

    End Sub


    Private Sub DG_Results_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG_Results.CellClick

        If e.RowIndex < 0 Then Exit Sub

        ' Row i is result i; the two routines select the row again and show the result.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
            Form1.plfsim_ResultClicked(e.RowIndex)
        End If
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            Form1.plfmod_ResultClicked(e.RowIndex)
        End If

    End Sub

End Class
