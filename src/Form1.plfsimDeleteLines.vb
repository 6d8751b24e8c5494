' Runs the interactive line-deletion mode of the plfsim viewer, together with a few related menu
' handlers. plfsim_DeleteLines is a toggle. The first call hides the model, rebuilds the first
' shown group's edges as selectable Eyeshot lines appended after the existing entities, and locks
' the other menus. The second call removes those lines, restores the view and, if
' plfsim_AcceptChanges is set, writes the deletions into pla_arrEdges, then saves and reloads the
' model file. While a mode is active, the selection handlers choose how VP selects, the
' ProcessSelection methods turn the viewport selection into red-marked ID lists, and the clear,
' show-all and display-selected handlers act on whichever of the delete-lines, delete-elements or
' switch-normals modes is current.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Eigenschaften von Form1

    'öffentliche Eigenschaften

    Private Sub TSM_plfsim_DeformedStructure_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeformedStructure.Click
        ' Ignored while plfall_CMSisLoading is set, so the toggle does not fire during that
        ' loading phase.
        If plfall_CMSisLoading Then Exit Sub
        ' Flips plfsim_EdgesDeformedStructure; both branches then call
        ' plfsim_Set_Undeformed_Structure and mirror the new state in
        ' TSM_plfsim_DeformedStructureChecked.
        If plfsim_EdgesDeformedStructure Then
            plfsim_EdgesDeformedStructure = False
            Call plfsim_Set_Undeformed_Structure()
            TSM_plfsim_DeformedStructureChecked = False
            ' A redraw is requested only when no animation is running.
            If plfall_AnimationRunning = False Then
                VP.Invalidate()
            End If
        Else
            plfsim_EdgesDeformedStructure = True
            Call plfsim_Set_Undeformed_Structure()
            TSM_plfsim_DeformedStructureChecked = True
            If plfall_AnimationRunning = False Then
                VP.Invalidate()
            End If
        End If
    End Sub

    Private Sub MENU_plfsim_SelfWeight_Click(sender As Object, e As System.EventArgs) Handles MENU_plfsim_SelfWeight.Click
        ' Opens the self-weight window owned by this form; if it is already visible, nothing
        ' happens.
        If Form_plfsim_SelfWeight.Visible = False Then
            Form_plfsim_SelfWeight.Show(Me)
            Form_plfsim_SelfWeight.BringToFront()
        End If
    End Sub

    Private Sub MENU_plfsim_DeleteLines_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_DeleteLines.Click
        Call plfsim_DeleteLines()
    End Sub

    Public Sub plfsim_DeleteLines()
        ' Acts only when no other action mode is active or delete-lines is already on. A call
        ' while delete-elements or switch-normals is active therefore does nothing.
        If plfsim_ActionMode = eActionMode.None Or plfsim_ActionMode = eActionMode.DeleteLines Then
            Dim i As Integer
            Dim ii As Integer
            Dim sngPoint0_X As Single
            Dim sngPoint0_Y As Single
            Dim sngPoint0_Z As Single
            Dim sngPoint1_X As Single
            Dim sngPoint1_Y As Single
            Dim sngPoint1_Z As Single

            'prüfen, ob richtiges Programm gestartet wurde
            If plfall_iDisplayMode <> eDisplaymode.plfsim Then
                Dim sText As String
                ' The message is built from the menu item's own caption plus a German or English
                ' suffix chosen by plfall_iLanguage.
                sText = Me.MENU_plfsim_DeleteLines.Text & vbCrLf
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sText = sText & "ist nur möglich bei *.plfsim-Dateien"
                Else
                    sText = sText & "is only possible with *.plfsim files"
                End If
                MsgBox(sText, MsgBoxStyle.Information, Nothing)
                Exit Sub
            End If

            ' The first group with bShow set is the one whose edges are edited. The result stays
            ' -1 if no group is shown. It is recomputed on every call, so leaving the mode uses
            ' whichever group is shown first at that moment.
            Dim shwGr_Idx As Integer = -1
            For i = 0 To pla_arrGroups.Length - 1
                If pla_arrGroups(i).bShow Then
                    shwGr_Idx = i
                    Exit For
                End If
            Next
            ' The group grid is rewritten so that only that first shown group's checkbox reads 1
            ' and every other row reads 0. This assumes the grid has at least one row per entry of
            ' pla_arrGroups.
            For i = 0 To pla_arrGroups.Length - 1
                If shwGr_Idx = i Then
                    Form_Groups.DG_Groups.Rows(i).Cells(0).Value = 1
                Else
                    Form_Groups.DG_Groups.Rows(i).Cells(0).Value = 0
                End If
            Next
            Me.Cursor = Cursors.WaitCursor
            ' Entering the mode: the current amplification and projection are backed up, so the
            ' exit branch can restore them.
            If plfsim_ActionMode = eActionMode.None Then
                'Zuweisung der Eigenschaften, wenn der Modus eingeschaltet wird
                plfsim_ActionMode = eActionMode.DeleteLines
                MENU_plfsim_DeleteLines.Checked = True
                plfsim_sngAmplification_Backup = plfsim_sngAmplification
                plfsim_iProjection_Backup = plfall_iProjection
                ' The view is switched to orthographic projection while lines are being picked.
                plfall_iProjection = eProjection._0_Ortho
                Call plfall_Set_Perspective()
                VP.Invalidate()
                ' The group grid is disabled so the shown group cannot change while lines are
                ' marked.
                If Form_Groups.Visible Then
                    Form_Groups.DG_Groups.Enabled = False
                End If

                ' IDs marked in an earlier session are discarded.
                plfsim_arrDeleteLines_IDs.Clear()

                'Suchen, ob eine Gruppe angezeigt wird
                If shwGr_Idx = -1 Then
                    'Wenn die Linien nicht angezeigt werden, muss nichts ausgewählt werden
                    plfsim_ActionMode = eActionMode.None
                    ' With no shown group there is nothing to select, so every setting made above
                    ' is undone and the method leaves the mode immediately.
                    MENU_plfsim_DeleteLines.Checked = False
                    plfall_iProjection = plfsim_iProjection_Backup
                    Call plfall_Set_Perspective()
                    VP.Invalidate()
                    If Form_Groups.Visible Then
                        Form_Groups.DG_Groups.Enabled = True
                    End If
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                'gibt die Anzahl der vorhanden Elemente wieder
                plfsim_iDeleteLines_StartEntity = VP.Entities.Count
                ' The current entity count becomes the index of the first added line. All existing
                ' entities are hidden, so only the added lines stay visible and pickable.
                For i = 0 To VP.Entities.Count - 1
                    VP.Entities(i).Visible = False
                Next

                'alle Knoten mit ihren kartesischen Koordinaten einlesen (Schleife)
                For i = pla_arrGroups(shwGr_Idx).EdgeStart To pla_arrGroups(shwGr_Idx).EdgeEnde Step 2
                    ' Each pass reads vertices i and i+1 from the undeformed vertex array, three
                    ' floats per vertex. For EdgeStart = 100 the first pass reads floats 300–305
                    ' and the second reads floats 306–311. The k-th added line therefore stands
                    ' for edge entries EdgeStart+2k and EdgeStart+2k+1.
                    sngPoint0_X = plfsim_VBOUndeformedLines(i * 3 + 0)
                    sngPoint0_Y = plfsim_VBOUndeformedLines(i * 3 + 1)
                    sngPoint0_Z = plfsim_VBOUndeformedLines(i * 3 + 2)
                    sngPoint1_X = plfsim_VBOUndeformedLines((i + 1) * 3 + 0)
                    sngPoint1_Y = plfsim_VBOUndeformedLines((i + 1) * 3 + 1)
                    sngPoint1_Z = plfsim_VBOUndeformedLines((i + 1) * 3 + 2)
                    Dim new_Line As New devDept.Eyeshot.Entities.Line(sngPoint0_X, sngPoint0_Y, sngPoint0_Z, sngPoint1_X, sngPoint1_Y, sngPoint1_Z)              'Linienelement erstellen
                    ' The weight is taken from the entity itself, so every added line is drawn 2
                    ' units wide, independent of its layer.
                    new_Line.LineWeightMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity
                    new_Line.LineWeight = 2
                    new_Line.Selectable = True
                    ' Lines are added in black, the unmarked colour that the clear and deselect
                    ' steps restore.
                    VP.Entities.Add(new_Line, Color.Black)
                Next i

                ' Regen builds the graphics data of the new lines before the viewport draws them.
                VP.Entities.Regen()
                ' The delete-lines context menu replaces the normal one until the mode is left.
                VP.ContextMenuStrip = CMS_DeleteLines

                ' Box selection of visible lines is the starting selection mode, and the five menu
                ' flags are set to match.
                VP.ActionMode = devDept.Eyeshot.actionType.SelectVisibleByBox
                VP.SelectionFilterMode = devDept.Eyeshot.selectionFilterType.Line
                TSM_plfsim_DeleteLines_SelectByBoxChecked = True
                TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = False
                TSM_plfsim_DeleteLines_SelectByPickChecked = False
                TSM_plfsim_DeleteLines_SelectByPolygonChecked = False
                TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = False

                Call VP.Invalidate()
                ' plfsim_AcceptChanges starts False. The later exit only rewrites the model if it
                ' has been set True while the mode is active.
                plfsim_AcceptChanges = False
                Form_ChangesAccept.Show(Me)
                Form_ChangesAccept.BringToFront()
                ' The main menu strip is disabled, so the user must leave the mode through this
                ' toggle.
                MenuStrip2.Enabled = False
            Else
                'Zuweisung der Eigenschaften, wenn der Modus ausgeschaltet wird
                plfsim_ActionMode = eActionMode.None
                ' Leaving the mode: the menus, the context menu and the grid are re-enabled, and
                ' the accept window is closed.
                MENU_plfsim_DeleteLines.Checked = False
                If Form_Groups.Visible Then
                    Form_Groups.DG_Groups.Enabled = True
                End If
                VP.ActionMode = devDept.Eyeshot.actionType.None
                VP.ContextMenuStrip = CMS_plfsim
                MenuStrip2.Enabled = True
                If Form_ChangesAccept.Visible Then
                    Form_ChangesAccept.Hide()
                    Form_ChangesAccept.Close()
                End If

                ' Removes every entity from the recorded start index onward, i.e. the lines added
                ' on entry, then shows the remaining model entities again.
                If VP.Entities.Count > plfsim_iDeleteLines_StartEntity Then
                    VP.Entities.RemoveRange(plfsim_iDeleteLines_StartEntity, VP.Entities.Count - plfsim_iDeleteLines_StartEntity)
                End If
                For i = 0 To VP.Entities.Count - 1
                    VP.Entities(i).Visible = True
                Next i

                ' Both the current and the previous amplification are set from the backup taken on
                ' entry.
                plfsim_sngAmplification = plfsim_sngAmplification_Backup
                plfsim_sngAmplification_old = plfsim_sngAmplification_Backup

                ' The groups' bShow flags are copied before any reload, so they can be reapplied
                ' after the model file is reopened.
                Dim arrShowFlag As New List(Of Boolean)
                For i = 0 To pla_arrGroups.Length - 1
                    arrShowFlag.Add(pla_arrGroups(i).bShow)
                Next
                plfall_iProjection = plfsim_iProjection_Backup
                Call plfall_Set_Perspective()

                VP.Entities.Regen()
                VP.Invalidate()

                ' Only when the changes were accepted: the marked edges are cleared in
                ' pla_arrEdges, and the model is saved, reset and reopened from the same file.
                If plfsim_AcceptChanges Then
                    ' The viewport is emptied first, because the reload rebuilds its entities.
                    VP.Entities.Clear()
                    Me.Cursor = Cursors.WaitCursor

                    ii = 0
                    Dim EnrtyStart As Integer
                    ' EdgeStart of the shown group is the base offset that maps added-line indices
                    ' back to edge entries.
                    EnrtyStart = pla_arrGroups(shwGr_Idx).EdgeStart

                    If plfsim_arrDeleteLines_IDs.Count > 0 Then
                        For i = 0 To plfsim_arrDeleteLines_IDs.Count - 1
                            ' Entity ID minus the start index gives the line's position k in the
                            ' group. For start index 5 and EdgeStart 100, marked entity 7 gives k
                            ' = 2, so edge entries 104 and 105 are set to 0.
                            ii = plfsim_arrDeleteLines_IDs(i) - plfsim_iDeleteLines_StartEntity
                            ' IDs below the start index belong to the hidden model entities, not
                            ' to the added lines, and are skipped.
                            If ii >= 0 Then
                                pla_arrEdges(EnrtyStart + ii * 2 + 0) = 0
                                pla_arrEdges(EnrtyStart + ii * 2 + 1) = 0
                            End If

                        Next
                    End If
                    ' After the edge pairs are zeroed, plfsim_Remove_Multiple_Edges runs before
                    ' the file is written, so the saved model reflects the deletions.
                    Call plfsim_Remove_Multiple_Edges()
                    Call plfsim_SaveFile(plfall_sModelFile)
                    Call Reset_All()
                    ' Reopening the file rebuilds every group and entity from disk, without any
                    ' normals correction.
                    Call plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.None)
                    Me.Cursor = Cursors.Default

                    ' The saved bShow flags are put back on the reloaded groups, and each grid
                    ' checkbox is rewritten and refreshed so it matches.
                    Form_Groups.DG_Groups.BeginEdit(True)
                    For i = 0 To pla_arrGroups.Length - 1
                        pla_arrGroups(i).bShow = arrShowFlag(i)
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
            End If
            ' The cursor is reset on every path that reaches the end of this method.
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Each of the five selection handlers sets VP's action mode, keeps the filter on lines, and
    ''' sets exactly one of the five checked flags. ProcessSelection reads the pick flag to decide
    ''' whether a click unmarks a line.
    ''' </summary>
    Private Sub TSM_plfsim_DeleteLines_SelectByBox_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_SelectByBox.Click
        VP.ActionMode = devDept.Eyeshot.actionType.SelectVisibleByBox
        VP.SelectionFilterMode = devDept.Eyeshot.selectionFilterType.Line
        TSM_plfsim_DeleteLines_SelectByBoxChecked = True
        TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = False
        TSM_plfsim_DeleteLines_SelectByPickChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = False
    End Sub

    Private Sub TSM_plfsim_DeleteLines_SelectByBoxEnclosed_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_SelectByBoxEnclosed.Click
        ' The enclosed variants select only lines lying wholly inside the box or polygon.
        VP.ActionMode = devDept.Eyeshot.actionType.SelectByBoxEnclosed
        VP.SelectionFilterMode = devDept.Eyeshot.selectionFilterType.Line
        TSM_plfsim_DeleteLines_SelectByBoxChecked = False
        TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = True
        TSM_plfsim_DeleteLines_SelectByPickChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = False
    End Sub

    Private Sub TSM_plfsim_DeleteLines_SelectByPick_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_SelectByPick.Click
        VP.ActionMode = devDept.Eyeshot.actionType.SelectVisibleByPick
        VP.SelectionFilterMode = devDept.Eyeshot.selectionFilterType.Line
        TSM_plfsim_DeleteLines_SelectByBoxChecked = False
        TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = False
        TSM_plfsim_DeleteLines_SelectByPickChecked = True
        TSM_plfsim_DeleteLines_SelectByPolygonChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = False
    End Sub

    Private Sub TSM_plfsim_DeleteLines_SelectByPolygon_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_SelectByPolygon.Click
        VP.ActionMode = devDept.Eyeshot.actionType.SelectVisibleByPolygon
        VP.SelectionFilterMode = devDept.Eyeshot.selectionFilterType.Line
        TSM_plfsim_DeleteLines_SelectByBoxChecked = False
        TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = False
        TSM_plfsim_DeleteLines_SelectByPickChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonChecked = True
        TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = False
    End Sub

    Private Sub TSM_plfsim_DeleteLines_SelectByPolygonEnclosed_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_SelectByPolygonEnclosed.Click
        VP.ActionMode = devDept.Eyeshot.actionType.SelectByPolygonEnclosed
        VP.SelectionFilterMode = devDept.Eyeshot.selectionFilterType.Line
        TSM_plfsim_DeleteLines_SelectByBoxChecked = False
        TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked = False
        TSM_plfsim_DeleteLines_SelectByPickChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonChecked = False
        TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked = True
    End Sub

    ''' <summary>
    ''' Clears the marks of whichever mode is active. Each stored entity gets its unmarked colour
    ''' back, black for lines and dim gray for elements, and then the ID list is emptied.
    ''' </summary>
    Private Sub TSM_plfsim_DeleteLines_ClearSelection_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_DeleteFlagsfromAll.Click
        If plfsim_ActionMode = eActionMode.DeleteLines Then
            If plfsim_arrDeleteLines_IDs.Count > 0 Then
                For i = 0 To plfsim_arrDeleteLines_IDs.Count - 1
                    VP.Entities(plfsim_arrDeleteLines_IDs(i)).Color = Color.Black
                Next
                plfsim_arrDeleteLines_IDs.Clear()
                VP.Invalidate()
            End If
        End If
        If plfsim_ActionMode = eActionMode.DeleteElements Then
            If plfsim_arrDeleteElements_IDs.Count > 0 Then
                For i = 0 To plfsim_arrDeleteElements_IDs.Count - 1
                    VP.Entities(plfsim_arrDeleteElements_IDs(i)).Color = Color.DimGray
                Next
                plfsim_arrDeleteElements_IDs.Clear()
                VP.Invalidate()
            End If
        End If
        If plfsim_ActionMode = eActionMode.SwitchElementNormals Then
            If plfsim_arrSwitchElements_IDs.Count > 0 Then
                For i = 0 To plfsim_arrSwitchElements_IDs.Count - 1
                    VP.Entities(plfsim_arrSwitchElements_IDs(i)).Color = Color.DimGray
                Next
                plfsim_arrSwitchElements_IDs.Clear()
                VP.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the viewport's current selection into marks. Entities at indices below 3 are never
    ''' examined.
    ''' </summary>
    Public Sub plfsim_DeleteLines_ProcessSelection()
        Dim i As Integer
        If plfsim_ActionMode = eActionMode.DeleteLines Then
            For i = 3 To VP.Entities.Count - 1
                If VP.Entities(i).Selected Then
                    ' Only in pick mode does selecting an already-marked line unmark it. Picking
                    ' entity 12 twice first turns it red and adds it, then turns it black and
                    ' removes it. Box and polygon modes only add marks, so a repeated box over a
                    ' marked line leaves it marked.
                    If plfsim_arrDeleteLines_IDs.Contains(i) And TSM_plfsim_DeleteLines_SelectByPickChecked Then
                        plfsim_arrDeleteLines_IDs.Remove(i)
                        VP.Entities(i).Color = Color.Black
                    Else
                        ' Contains prevents the same ID from being stored twice.
                        If Not plfsim_arrDeleteLines_IDs.Contains(i) Then
                            plfsim_arrDeleteLines_IDs.Add(i)
                            VP.Entities(i).Color = Color.Red
                        End If
                    End If
                End If
            Next
            ' The viewport selection is cleared after processing. The red colour and the ID list
            ' are what keep the marks, so the next selection starts fresh.
            VP.Entities.ClearSelection()
            VP.Entities.Regen()
            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Same marking rules as for lines, applied to the delete-elements list, with dim gray as the
    ''' unmarked colour.
    ''' </summary>
    Public Sub plfsim_DeleteElements_ProcessSelection()
        Dim i As Integer
        If plfsim_ActionMode = eActionMode.DeleteElements Then
            For i = 3 To VP.Entities.Count - 1
                If VP.Entities(i).Selected Then
                    If plfsim_arrDeleteElements_IDs.Contains(i) And TSM_plfsim_DeleteLines_SelectByPickChecked Then
                        plfsim_arrDeleteElements_IDs.Remove(i)
                        VP.Entities(i).Color = Color.DimGray
                    Else
                        If Not plfsim_arrDeleteElements_IDs.Contains(i) Then
                            plfsim_arrDeleteElements_IDs.Add(i)
                            VP.Entities(i).Color = Color.Red
                        End If
                    End If
                End If
            Next
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Same marking rules again, applied to the list of elements whose normals are to be switched.
    ''' </summary>
    Public Sub plfsim_SwitchElements_ProcessSelection()
        Dim i As Integer
        If plfsim_ActionMode = eActionMode.SwitchElementNormals Then
            For i = 3 To VP.Entities.Count - 1
                If VP.Entities(i).Selected Then
                    If plfsim_arrSwitchElements_IDs.Contains(i) And TSM_plfsim_DeleteLines_SelectByPickChecked Then
                        plfsim_arrSwitchElements_IDs.Remove(i)
                        VP.Entities(i).Color = Color.DimGray
                    Else
                        If Not plfsim_arrSwitchElements_IDs.Contains(i) Then
                            plfsim_arrSwitchElements_IDs.Add(i)
                            VP.Entities(i).Color = Color.Red
                        End If
                    End If
                End If
            Next
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Makes every entity from the active mode's start index onward visible and selectable again,
    ''' undoing a display-selected filter.
    ''' </summary>
    Private Sub TSM_plfsim_DeleteLines_ShowAll_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_ShowAll.Click
        Dim i As Integer
        If plfsim_ActionMode = eActionMode.DeleteLines Then
            ' When no entity lies at or after the start index, the loop is skipped, but the
            ' selection is still cleared and the view redrawn.
            If VP.Entities.Count > plfsim_iDeleteLines_StartEntity Then
                For i = plfsim_iDeleteLines_StartEntity To VP.Entities.Count - 1
                    VP.Entities(i).Visible = True
                    VP.Entities(i).Selectable = True
                Next
            End If
            VP.Entities.ClearSelection()
            VP.Entities.Regen()
            VP.Invalidate()
        End If
        If plfsim_ActionMode = eActionMode.DeleteElements Then
            If VP.Entities.Count > plfsim_iDeleteElements_StartEntity Then
                For i = plfsim_iDeleteElements_StartEntity To VP.Entities.Count - 1
                    VP.Entities(i).Visible = True
                    VP.Entities(i).Selectable = True
                Next
            End If
            VP.Entities.ClearSelection()
            VP.Entities.Regen()
            VP.Invalidate()
        End If
        If plfsim_ActionMode = eActionMode.SwitchElementNormals Then
            If VP.Entities.Count > plfsim_iSwitchElements_StartEntity Then
                For i = plfsim_iSwitchElements_StartEntity To VP.Entities.Count - 1
                    VP.Entities(i).Visible = True
                    VP.Entities(i).Selectable = True
                Next
            End If
            VP.Entities.ClearSelection()
            VP.Entities.Regen()
            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the currently selected entities at or after the active mode's start index visible
    ''' and selectable, and hides the rest from view and from further selection.
    ''' </summary>
    Private Sub TSM_plfsim_DeleteLines_DisplaySelected_Click(sender As Object, e As EventArgs) Handles TSM_plfsim_DeleteLines_DisplaySelected.Click
        If plfsim_ActionMode = eActionMode.DeleteLines Then
            ' The filter runs only when at least two entities lie at or after the start index;
            ' with exactly one, nothing is hidden.
            If VP.Entities.Count - 1 > plfsim_iDeleteLines_StartEntity Then
                For i = plfsim_iDeleteLines_StartEntity To VP.Entities.Count - 1
                    If VP.Entities(i).Selected Then
                        VP.Entities(i).Visible = True
                        VP.Entities(i).Selectable = True
                    Else
                        VP.Entities(i).Visible = False
                        VP.Entities(i).Selectable = False
                    End If
                Next
            End If
            ' The selection that drove the filter is cleared afterwards, so the entities left
            ' visible are not processed as selected again.
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If

        If plfsim_ActionMode = eActionMode.DeleteElements Then
            If VP.Entities.Count - 1 > plfsim_iDeleteElements_StartEntity Then
                For i = plfsim_iDeleteElements_StartEntity To VP.Entities.Count - 1
                    If VP.Entities(i).Selected Then
                        VP.Entities(i).Visible = True
                        VP.Entities(i).Selectable = True
                    Else
                        VP.Entities(i).Visible = False
                        VP.Entities(i).Selectable = False
                    End If
                Next
            End If
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If

        If plfsim_ActionMode = eActionMode.SwitchElementNormals Then
            If VP.Entities.Count - 1 > plfsim_iSwitchElements_StartEntity Then
                For i = plfsim_iSwitchElements_StartEntity To VP.Entities.Count - 1
                    If VP.Entities(i).Selected Then
                        VP.Entities(i).Visible = True
                        VP.Entities(i).Selectable = True
                    Else
                        VP.Entities(i).Visible = False
                        VP.Entities(i).Selectable = False
                    End If
                Next
            End If
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If
    End Sub
End Class
