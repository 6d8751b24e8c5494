Imports System.Windows.Forms

''' <summary>
''' Floating table of the parts (groups) of the open model: column 0 ticks a part shown or hidden,
''' column 1 holds its name. Form1 fills the rows, places the window at the bottom right of the
''' viewport (FormPosition_geaendert/FormGroesse_geaendert) and reads the names back when saving.
''' Row i belongs to pla_arrGroups(i) (pla, plfsim) or plfmod_Bauteile(i) (plfmod, plftda).
''' </summary>
Public Class Form_Groups

    ''' <summary>
    ''' True only while a tick made by the user is committed. The edit modes of Form1 write the tick
    ''' column themselves to mark the edited group and keep bShow as it is, so only the user's
    ''' ticks change the visibility.
    ''' </summary>
    Private bUserEdit As Boolean = False

    Private Sub Form_Groups_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Groups_Spracheinstellung()

    End Sub


    Public Sub Groups_Spracheinstellung()

        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            Column_Show.HeaderText = "Anzeigen"
            Column_Name.HeaderText = "Bauteil"
        Else
            Column_Show.HeaderText = "Show"
            Column_Name.HeaderText = "Component"
        End If

    End Sub


    Private Sub Form_Groups_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Me.Visible = False Then Exit Sub

        ' Height of the whole table (header, all rows, border). Form1 caps the window height with
        ' it when it sets the window's size and place.
        Form1.iGroupsHeight = DG_Groups.ColumnHeadersHeight + DG_Groups.Rows.Count * DG_Groups.RowTemplate.Height + 2
        Form1.FormPosition_geaendert()

    End Sub


    Private Sub DG_Groups_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DG_Groups.CurrentCellDirtyStateChanged

        ' A click on a tick box is committed at once, so CellValueChanged follows the same click.
        If DG_Groups.IsCurrentCellDirty AndAlso DG_Groups.CurrentCell.ColumnIndex = 0 Then
            bUserEdit = True
            DG_Groups.CommitEdit(DataGridViewDataErrorContexts.Commit)
            bUserEdit = False
        End If

    End Sub


    Private Sub DG_Groups_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG_Groups.CellContentClick

        ' Mono toggles the tick box without marking the cell dirty and would commit it only when
        ' the current cell changes; ending the edit here commits it with the click. When the
        ' change is already committed this does nothing.
        If e.RowIndex < 0 Or e.ColumnIndex <> 0 Then Exit Sub
        bUserEdit = True
        DG_Groups.EndEdit()
        bUserEdit = False

    End Sub


    Private Sub DG_Groups_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DG_Groups.CellValueChanged

        If e.RowIndex < 0 Or e.ColumnIndex <> 0 Then Exit Sub

        If bUserEdit = False Then
            ' The edit modes write 1 and 0; Mono shows and toggles only Boolean values as ticks.
            If TypeOf DG_Groups.Rows(e.RowIndex).Cells(0).Value Is Integer Then
                DG_Groups.Rows(e.RowIndex).Cells(0).Value = CBool(DG_Groups.Rows(e.RowIndex).Cells(0).Value)
            End If
            Exit Sub
        End If

        Dim bShow As Boolean = CBool(DG_Groups.Rows(e.RowIndex).Cells(0).Value)

        Select Case Form1.plfall_iDisplayMode

            Case Form1.eDisplaymode.pla, Form1.eDisplaymode.plfsim
                Form1.pla_arrGroups(e.RowIndex).bShow = bShow
                ' The FE mesh and its edges are drawn per group by bShow; the undeformed lines and
                ' the beam caps are rebuilt from it. In pla mode the group meshes and bars are
                ' rebuilt for the shown result.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
                    Form1.plfsim_Set_Undeformed_Structure()
                    Form1.plfsim_AddBeamCaps()
                Else
                    Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
                End If

            Case Form1.eDisplaymode.plfmod, Form1.eDisplaymode.plftda
                Form1.plfmod_Bauteile(e.RowIndex).bShow = bShow
                ' A running animation shows the change with its next frame.
                If Form1.plfall_AnimationRunning = False Then Form1.plfmod_ShowResults_perFrame()

        End Select

        Form1.VP.Invalidate()

    End Sub

End Class
