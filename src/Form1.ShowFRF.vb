' Toggles a frequency-response (FRF) window for the active display mode, keeping it from showing
' alongside the results window, and opens a modal FRF import dialog. Each mode keeps its own pair
' of checked flags.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Windows
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Works as a toggle: the checked flag, not the window's visibility, decides whether to show or
    ''' hide it.
    ''' </summary>
    Public Sub plfall_ShowFRF()
        If plfall_iDisplayMode = eDisplaymode.plfsim Then
            ' With no frequency data name set, nothing changes and the layout refresh is skipped
            ' too.
            If plfall_arrFREQ_Name = "" Then Exit Sub
            If TSM_plfsim_ShowFRFChecked = False Then
                TSM_plfsim_ShowFRFChecked = True
                ' Turning FRF on clears the results flag and hides that window.
                TSM_plfsim_ShowResultsChecked = False
                If Form_Results.Visible = True Then
                    Form_Results.Hide()
                End If
                If FormFRF.Visible = False Then
                    ' Passing Me makes this form the owner, so the FRF window stays in front of
                    ' it.
                    FormFRF.Show(Me)
                    FormFRF.BringToFront()
                    FormFRF.ChartFRF.Focus()
                End If
            Else
                TSM_plfsim_ShowFRFChecked = False
                If FormFRF.Visible = True Then
                    FormFRF.Hide()
                End If
            End If
            ' Runs after either branch, so the layout is recalculated for the new panel state.
            FormGroesse_geaendert()
        End If

        ' Same toggle as above, but on the plfmod flags.
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            If plfall_arrFREQ_Name = "" Then Exit Sub
            If TSM_plfmod_ShowFRFChecked = False Then
                TSM_plfmod_ShowFRFChecked = True
                TSM_plfmod_ShowResultsChecked = False
                If Form_Results.Visible = True Then
                    Form_Results.Hide()
                End If
                If FormFRF.Visible = False Then
                    FormFRF.Show(Me)
                    FormFRF.BringToFront()
                    FormFRF.ChartFRF.Focus()
                End If
            Else
                TSM_plfmod_ShowFRFChecked = False
                If FormFRF.Visible = True Then
                    FormFRF.Hide()
                End If
            End If
            FormGroesse_geaendert()
        End If
    End Sub
    Private Sub ImportFRFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MENU_plfsim_ImportFRF.Click
        ' ShowDialog blocks until the import dialog closes.
        FormImportFRFplfsim.ShowDialog(Me)
    End Sub


End Class
