' Lets the user flip the facing of chosen triangles in the first visible group of a plfsim model.
' plfsim_SwitchElementNormals is a toggle, and plfsim_ActionMode holds its state between calls.
' The first call hides the model entities and draws that group's triangles and edges as selectable
' entities. It also opens Form_ChangesAccept. The second call removes those entities and restores
' the view. If plfsim_AcceptChanges is True by then, it reverses the vertex order of each triangle
' listed in plfsim_arrSwitchElements_IDs, saves the file and reloads it. The shared start index
' plfsim_iSwitchElements_StartEntity ties the selected entity indices back to triangles.
Imports synoBex.clsMathematics
Imports synoBex.Global_VBO
Imports synoBex.Global_Constants
Imports synoBex.Global_Enumerations
Imports synoBex.Form_GotoPoint
Imports synoBex.clsTransformation

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports devDept.Geometry

Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " PUBLIC VARIABLES "

    ' für die Veränderung von Triangles

#End Region ' "PUBLIC VARIABLES"

#Region " plfsim_DeleteLines "

#End Region ' "plfsim_DeleteLines"

#Region " plfsim_SwitchElementNormals "

    Public Sub plfsim_SwitchElementNormals()

        ' The call is ignored while any other action mode is active, so two editing modes never
        ' overlap; the same call both starts and ends this mode.
        If plfsim_ActionMode = eActionMode.None Or plfsim_ActionMode = eActionMode.SwitchElementNormals Then

            Dim sText As String

            ' Only a model loaded in plfsim display mode carries the triangle and edge arrays used
            ' below, so other modes get a message in the current UI language and nothing else.
            If Not plfall_iDisplayMode = eDisplaymode.plfsim Then
                sText = MENU_plfsim_SwitchElementNormals.Text & vbNewLine
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sText &= "ist nur möglich bei *.plfsim-Dateien"
                Else
                    sText &= "is only possible with *.plfsim files"
                End If
                MsgBox(sText, MsgBoxStyle.Information)
                Exit Sub
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' sichtbare Group aktiv?

            Dim sel_Group = -1
            ' The group chosen is the first one with bShow set; sel_Group stays -1 if none is
            ' shown. The exit branch recomputes it the same way and uses it again.
            For i = 0 To pla_arrGroups.Length - 1
                If pla_arrGroups(i).bShow Then
                    sel_Group = i
                    Exit For
                End If
            Next
            ' Grid rows match the group array by index, so only the chosen group's checkbox ends
            ' up ticked.
            For i = 0 To pla_arrGroups.Length - 1
                If sel_Group = i Then
                    Form_Groups.DG_Groups.Rows(i).Cells(0).Value = 1
                Else
                    Form_Groups.DG_Groups.Rows(i).Cells(0).Value = 0
                End If
            Next

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If plfsim_ActionMode = eActionMode.None Then
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Start SwitchElementNormals
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                plfsim_ActionMode = eActionMode.SwitchElementNormals
                ' Amplification and projection are backed up before the view changes, so the exit
                ' branch can restore them.
                MENU_plfsim_SwitchElementNormals.Checked = True

                plfsim_sngAmplification_Backup = plfsim_sngAmplification
                plfsim_iProjection_Backup = plfall_iProjection

                ' Editing always happens in orthographic projection.
                plfall_iProjection = eProjection._0_Ortho
                plfall_Set_Perspective()
                VP.Invalidate()

                If Form_Groups.Visible Then
                    Form_Groups.DG_Groups.Enabled = False
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If sel_Group = -1 Then
                    plfsim_ActionMode = eActionMode.None
                    MENU_plfsim_SwitchElementNormals.Checked = False
                    plfall_iProjection = plfsim_iProjection_Backup
                    plfall_Set_Perspective()
                    VP.Invalidate()
                    If Form_Groups.Visible Then
                        Form_Groups.DG_Groups.Enabled = True
                    End If
                    Exit Sub
                End If
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                ' für Angabe der veränderten Triangles
                plfsim_arrSwitchElements_IDs.Clear()
                ' Index des ersten Drahtes
                plfsim_iSwitchElements_StartEntity = VP.Entities.Count
                ' Existing model entities are only hidden, not removed, and are made visible again
                ' when the mode ends.
                For i = 0 To VP.Entities.Count - 1
                    VP.Entities(i).Visible = False
                Next

                Dim x1, y1, z1 As Double
                Dim x2, y2, z2 As Double
                Dim x3, y3, z3 As Double

                VP.Rendered.ShowEdges = True

                ' Triangles in Farbe DimGray:
                ' Farbe der Rückseite des Elements
                VP.Backface.ColorMethod = backfaceColorMethodType.SingleColor
                ' Backfaces get a single blue colour while front faces stay DimGray, so triangles
                ' facing away from the viewer stand out.
                VP.Backface.Color = System.Drawing.Color.Blue

                Dim i1, i2, i3 As Integer
                ' TriangleStart and TriangleEnde are positions in pla_arrTriangles, and integer
                ' division turns them into triangle numbers. For example, 30 and 57 give triangles
                ' 10 to 19 inclusive, which reads entries 30 to 59.
                Dim iStart As Integer = pla_arrGroups(sel_Group).TriangleStart \ 3
                Dim iEnde As Integer = pla_arrGroups(sel_Group).TriangleEnde \ 3
                Dim tri As Triangle
                For i = iStart To iEnde
                    ' Each triangle entry is used directly as an offset into pla_arrVertices,
                    ' where x, y and z follow one another.
                    i1 = pla_arrTriangles(i * 3 + 0)
                    i2 = pla_arrTriangles(i * 3 + 1)
                    i3 = pla_arrTriangles(i * 3 + 2)
                    x1 = pla_arrVertices(i1 + 0)
                    y1 = pla_arrVertices(i1 + 1)
                    z1 = pla_arrVertices(i1 + 2)
                    x2 = pla_arrVertices(i2 + 0)
                    y2 = pla_arrVertices(i2 + 1)
                    z2 = pla_arrVertices(i2 + 2)
                    x3 = pla_arrVertices(i3 + 0)
                    y3 = pla_arrVertices(i3 + 1)
                    z3 = pla_arrVertices(i3 + 2)
                    tri = New Triangle(x1, y1, z1, x2, y2, z2, x3, y3, z3)
                    tri.LineWeight = 1.0F
                    tri.Selectable = True
                    ' --> Farbe DimGray
                    VP.Entities.Add(tri, System.Drawing.Color.DimGray)
                Next

                ' Rand der Triangles
                Dim ln As Line
                Dim j As Integer
                ' Edges are stored as point pairs of three coordinates each. For example, j = 4
                ' reads indices 12 to 14 for the first point and 15 to 17 for the second.
                For j = pla_arrGroups(sel_Group).EdgeStart To pla_arrGroups(sel_Group).EdgeEnde Step 2
                    x1 = plfsim_VBOUndeformedLines(3 * j + 0)
                    y1 = plfsim_VBOUndeformedLines(3 * j + 1)
                    z1 = plfsim_VBOUndeformedLines(3 * j + 2)
                    x2 = plfsim_VBOUndeformedLines(3 * (j + 1) + 0)
                    y2 = plfsim_VBOUndeformedLines(3 * (j + 1) + 1)
                    z2 = plfsim_VBOUndeformedLines(3 * (j + 1) + 2)
                    ln = New Line(x1, y1, z1, x2, y2, z2)
                    ln.LineWeightMethod = colorMethodType.byEntity
                    ln.LineWeight = 3.0F
                    ln.Selectable = True
                    VP.Entities.Add(ln, System.Drawing.Color.Yellow)
                Next

                VP.Entities.Regen()

                ' The context menu and the box-selection flags below come from the DeleteLines
                ' mode, so the same selection tools are reused here.
                VP.ContextMenuStrip = CMS_DeleteLines

                ' The action and selection-filter types are set from numeric values. The exit
                ' branch resets the action to actionType.None.
                VP.ActionMode = CType(11, actionType)
                VP.SelectionFilterMode = CType(1, selectionFilterType)

                TSM_plfsim_DeleteLines_SelectByBoxChecked = True
                TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = False
                TSM_plfsim_DeleteLines_SelectByPickChecked = False
                TSM_plfsim_DeleteLines_SelectByPolygonChecked = False
                TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = False

                VP.Invalidate()

                ' The flag is cleared here. The exit branch applies the collected swaps only if it
                ' is True when the mode ends.
                plfsim_AcceptChanges = False
                Form_ChangesAccept.Show(Me)
                Form_ChangesAccept.BringToFront()

                ' The main menu stays disabled until the mode ends, so no other command can run in
                ' between.
                Me.MenuStrip2.Enabled = False

            Else
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' End SwitchElementNormals
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                plfsim_ActionMode = eActionMode.None
                MENU_plfsim_SwitchElementNormals.Checked = False

                If Form_Groups.Visible Then
                    Form_Groups.DG_Groups.Enabled = True
                End If

                ' This restores the normal viewport state: no action, the plfsim context menu and
                ' culled backfaces.
                VP.ActionMode = actionType.None

                VP.ContextMenuStrip = CMS_plfsim
                VP.Backface.ColorMethod = backfaceColorMethodType.Cull

                Me.MenuStrip2.Enabled = True

                If Form_ChangesAccept.Visible Then
                    Form_ChangesAccept.Hide()
                    Form_ChangesAccept.Close()
                End If

                ' This removes the temporary triangles and lines added on entry. The guard skips
                ' the call if nothing was added.
                If VP.Entities.Count > plfsim_iSwitchElements_StartEntity Then
                    VP.Entities.RemoveRange(plfsim_iSwitchElements_StartEntity, VP.Entities.Count - plfsim_iSwitchElements_StartEntity)
                End If

                ' zuvor auf invisible gesetzt
                For i = 0 To VP.Entities.Count - 1
                    VP.Entities(i).Visible = True
                Next

                ' Amplification is restored from the backup; setting the _old copy as well keeps
                ' the two values equal.
                plfsim_sngAmplification = plfsim_sngAmplification_Backup
                plfsim_sngAmplification_old = plfsim_sngAmplification_Backup

                ' Status Show
                Dim sb_List As New List(Of Boolean)
                ' The show flags are captured before the reload rebuilds pla_arrGroups. They are
                ' restored by index afterwards, which relies on the reloaded file having the same
                ' number of groups.
                For i = 0 To pla_arrGroups.Length - 1
                    sb_List.Add(pla_arrGroups(i).bShow)
                Next

                plfall_iProjection = plfsim_iProjection_Backup
                plfall_Set_Perspective()

                VP.Entities.Regen()
                VP.Invalidate()

                ' raus gewählte Triangles
                If plfsim_AcceptChanges Then

                    ' The entities are cleared before the file is saved and reloaded, because the
                    ' reload rebuilds the scene from the arrays.
                    VP.Entities.Clear()
                    plfsim_AcceptChanges = False

                    ' (veränderte Normale:)
                    '   hintere Punktereihe nach vorne
                    Dim ID As Integer = 0
                    ' bei welchem Triangle im Groups-Bereich setzen?
                    Dim TriStart As Integer = pla_arrGroups(sel_Group).TriangleStart
                    Dim p1, p2, p3 As Integer

                    If plfsim_arrSwitchElements_IDs.Count > 0 Then
                        For i = 0 To plfsim_arrSwitchElements_IDs.Count - 1
                            ' raus gewählte
                            ID = plfsim_arrSwitchElements_IDs(i) - plfsim_iSwitchElements_StartEntity
                            p1 = pla_arrTriangles(TriStart + ID * 3 + 0)
                            p2 = pla_arrTriangles(TriStart + ID * 3 + 1)
                            p3 = pla_arrTriangles(TriStart + ID * 3 + 2)
                            ' The first vertex is kept and the second and third are swapped, so
                            ' (a, b, c) becomes (a, c, b). Reversing the winding order flips the
                            ' triangle's normal.
                            pla_arrTriangles(TriStart + ID * 3 + 0) = p1
                            pla_arrTriangles(TriStart + ID * 3 + 1) = p3
                            pla_arrTriangles(TriStart + ID * 3 + 2) = p2
                        Next
                    End If

                    Me.Cursor = Cursors.WaitCursor
                    ' The changed arrays are written to the model file, all state is reset, and
                    ' the file is reopened with no normals correction.
                    plfsim_SaveFile(plfall_sModelFile)
                    ' reset all
                    Reset_All()
                    plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.None)
                    Me.Cursor = Cursors.Default

                    ' The saved show flags are written back into both the groups and the grid
                    ' checkboxes. UpdateCellValue refreshes each cell between BeginEdit and
                    ' EndEdit.
                    Form_Groups.DG_Groups.BeginEdit(True)
                    For i = 0 To pla_arrGroups.Length - 1
                        pla_arrGroups(i).bShow = sb_List(i)
                        If pla_arrGroups(i).bShow Then
                            Form_Groups.DG_Groups.Rows(i).Cells(0).Value = 1
                        Else
                            Form_Groups.DG_Groups.Rows(i).Cells(0).Value = 0
                        End If
                        Form_Groups.DG_Groups.UpdateCellValue(0, i)
                    Next
                    Form_Groups.DG_Groups.EndEdit()
                    Form_Groups.DG_Groups.ClearSelection()

                End If

                ' The grid is enabled again on exit, including after the reload.
                If Form_Groups.Visible Then
                    Form_Groups.DG_Groups.Enabled = True
                End If

            End If

        End If

    End Sub

#End Region ' "plfsim_SwitchElementNormals"

End Class
