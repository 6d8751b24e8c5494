' Switches the 3D viewport in and out of two editing modes for simulation result files: picking
' the vertices of one mesh group for moving, and measuring distances on a point cloud of all
' vertices. Both modes go through the same cycle: force an orthographic view, zero the
' amplification, redraw the result, lock the menus, and later restore the saved projection and
' amplification from shared backup fields. The action-mode field makes each entry method a toggle
' and keeps the two modes apart, so the backups are not overwritten. Helpers here apply the
' projection and colour theme, read saved standard views from binary files, handle function keys,
' open help files and reload surface models.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Graphics
Imports System.IO
Imports System.Text
Imports devDept.Geometry
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Structures.Accelerators
Imports System.Runtime.InteropServices.Marshal

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles the vertex-move mode: the first call enters it and the next call leaves it. The call
    ''' does nothing if another action mode is active.
    ''' </summary>
    Public Sub plfsim_MoveVertices()
        If (plfsim_ActionMode = eActionMode.None) Or
           (plfsim_ActionMode = eActionMode.MoveVertices) Then

            ' Vertices can only be picked on a loaded simulation mesh, so other display modes get
            ' a message in the current language and return before any state changes.
            If plfall_iDisplayMode <> eDisplaymode.plfsim Then
                Dim sMSG As String = MENU_plfsim_MoveVertices.Text + vbNewLine
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sMSG = sMSG + "ist nur möglich bei *.plfsim-Dateien"
                Else
                    sMSG = sMSG + "is only possible with *.plfsim files"
                End If
                MsgBox(sMSG, MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Only the first group with bShow set is used for picking. If no group is shown,
            ' iGroup stays -1 and the entry branch below undoes itself.
            Dim iGroup As Integer = -1
            For iG = 0 To pla_arrGroups.Length - 1
                If pla_arrGroups(iG).bShow = True Then
                    iGroup = iG
                    Exit For
                End If
            Next iG
            ' Ticks the first column of the groups grid for the chosen group only and clears it
            ' for every other row. This changes what the grid shows but does not change any bShow
            ' flag.
            For iGroupCG As Integer = 0 To pla_arrGroups.Length - 1
                If iGroup = iGroupCG Then
                    Form_Groups.DG_Groups.Rows(iGroupCG).Cells(0).Value = 1
                Else
                    Form_Groups.DG_Groups.Rows(iGroupCG).Cells(0).Value = 0
                End If
            Next


            Me.Cursor = Cursors.WaitCursor


            If (plfsim_ActionMode = eActionMode.None) Then
                plfsim_ActionMode = eActionMode.MoveVertices
                MENU_plfsim_MoveVertices.Checked = True

                ' Saves the projection and amplification into the backup fields. The exit branch,
                ' and the no-group case below, restore them from there, so this must run before
                ' they are overwritten.
                plfsim_iProjection_Backup = plfall_iProjection
                plfall_iProjection = eProjection._0_Ortho
                plfall_Set_Perspective()
                VP.Invalidate()

                plfsim_sngAmplification_Backup = plfsim_sngAmplification
                plfsim_sngAmplification = 0

                ' With amplification set to 0 and frame 0, the result is redrawn before the pick
                ' points are built from the raw vertex coordinates.
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)

                VP.Invalidate()

                If Form_Groups.Visible = True Then
                    Form_Groups.DG_Groups.Enabled = False
                End If

                ' No visible group: every change made above is rolled back at once. The mode,
                ' checkmark, amplification, projection and grid state are returned to how they
                ' were, and no points are added.
                If iGroup = -1 Then
                    plfsim_ActionMode = eActionMode.None
                    MENU_plfsim_MoveVertices.Checked = False

                    plfsim_sngAmplification = plfsim_sngAmplification_Backup
                    plfsim_sngAmplification_old = plfsim_sngAmplification_Backup
                    plfall_iProjection = plfsim_iProjection_Backup
                    plfall_Set_Perspective()
                    plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                    VP.Invalidate()

                    If Form_Groups.Visible = True Then
                        Form_Groups.DG_Groups.Enabled = True
                    End If
                Else

                    ' Saves the entity count before the pick points are added. On exit, everything
                    ' from this index to the end of the list is removed.
                    plfsim_iAddLines_StartEntity = VP.Entities.Count
                    plfsim_arrAddNodes.Clear()

                    ' pla_arrVertices holds flat x,y,z triples, so there is one flag per node. The
                    ' flags make each node be added only once, even when many triangles share it.
                    Dim arrNodes(pla_arrVertices.Length \ 3 - 1) As Boolean
                    For iNode As Integer = 0 To arrNodes.Length - 1 Step 1
                        arrNodes(iNode) = False
                    Next iNode

                    ' Each triangle takes three entries of pla_arrTriangles, and each entry is the
                    ' flat offset of a vertex's x coordinate. Example: an entry of 12 is node 4
                    ' (12 \ 3), and its coordinates are at offsets 12, 13 and 14.
                    ' plfsim_arrAddNodes keeps these offsets in the order they are first met.
                    For iTriangles As Integer = pla_arrGroups(iGroup).TriangleStart To pla_arrGroups(iGroup).TriangleEnde Step 3
                        If arrNodes(pla_arrTriangles(iTriangles + 0) \ 3) = False Then
                            arrNodes(pla_arrTriangles(iTriangles + 0) \ 3) = True
                            plfsim_arrAddNodes.Add(pla_arrTriangles(iTriangles + 0))
                        End If
                        If arrNodes(pla_arrTriangles(iTriangles + 1) \ 3) = False Then
                            arrNodes(pla_arrTriangles(iTriangles + 1) \ 3) = True
                            plfsim_arrAddNodes.Add(pla_arrTriangles(iTriangles + 1))
                        End If
                        If arrNodes(pla_arrTriangles(iTriangles + 2) \ 3) = False Then
                            arrNodes(pla_arrTriangles(iTriangles + 2) \ 3) = True
                            plfsim_arrAddNodes.Add(pla_arrTriangles(iTriangles + 2))
                        End If
                    Next iTriangles

                    ' Builds one selectable black point, size 6, per collected node, and adds them
                    ' all to the viewport in a single AddRange call.
                    Dim listP As List(Of Entities.Point) = New List(Of Entities.Point)()
                    For iNodes2 As Integer = 0 To plfsim_arrAddNodes.Count - 1 Step 1
                        Dim point1 As New Entities.Point(pla_arrVertices(plfsim_arrAddNodes(iNodes2) + 0), pla_arrVertices(plfsim_arrAddNodes(iNodes2) + 1), pla_arrVertices(plfsim_arrAddNodes(iNodes2) + 2), 6)
                        point1.Color = Color.Black
                        point1.ColorMethod = colorMethodType.byLayer
                        point1.Selectable = True
                        listP.Add(point1)
                    Next iNodes2
                    VP.Entities.AddRange(listP)


                    ' Dynamic picking is limited to vertices, and the viewport context menu is
                    ' removed while the mode is active. The exit branch puts CMS_plfsim back.
                    VP.ActionMode = actionType.SelectVisibleByPickDynamic
                    VP.SelectionFilterMode = selectionFilterType.Vertex
                    VP.ContextMenuStrip = Nothing

                    VP.Invalidate()

                    ' The move-vertices form is shown owned by this form. The main menu strip
                    ' stays disabled until the mode is left.
                    Form_plfsim_MoveVertices.Show(Me)
                    Form_plfsim_MoveVertices.BringToFront()

                    MenuStrip2.Enabled = False
                End If
            Else
                ' Exit branch: returns to normal mode, puts back the context menu and the menu
                ' strip, and removes the entities added since entry.
                plfsim_ActionMode = eActionMode.None
                MENU_plfsim_MoveVertices.Checked = False

                VP.ContextMenuStrip = CMS_plfsim
                MenuStrip2.Enabled = True

                ' Uses the count saved at entry. If entities before that index were removed
                ' meanwhile, entities that were not added here would be removed instead.
                If VP.Entities.Count > plfsim_iAddLines_StartEntity Then
                    VP.Entities.RemoveRange(plfsim_iAddLines_StartEntity, VP.Entities.Count - plfsim_iAddLines_StartEntity)
                End If

                VP.Invalidate()

                If Form_plfsim_MoveVertices.Visible = True Then
                    Form_plfsim_MoveVertices.Hide()
                    Form_plfsim_MoveVertices.Close()
                End If

                ' Restores amplification and projection from the backups taken at entry. The _old
                ' field is set to the same value as well.
                plfsim_sngAmplification = plfsim_sngAmplification_Backup
                plfsim_sngAmplification_old = plfsim_sngAmplification_Backup

                plfall_iProjection = plfsim_iProjection_Backup
                plfall_Set_Perspective()
                VP.Invalidate()

                VP.ActionMode = actionType.None

                ' If the move form accepted changes, the model is saved to its file and then
                ' reloaded in full. The flag is cleared first, so a later exit does not reload
                ' again.
                If plfsim_AcceptChanges = True Then

                    ' True: Gruppensichtbarkeit zwischenspeichern
                    Dim bGruppenSichtbarkeitBKP As List(Of Boolean) = New List(Of Boolean)()
                    ' Reset_All and the reload rebuild the groups, so their visibility is copied
                    ' to a list by index before the save.
                    For iG = 0 To pla_arrGroups.Length - 1
                        bGruppenSichtbarkeitBKP.Add(pla_arrGroups(iG).bShow)
                    Next iG

                    plfsim_AcceptChanges = False
                    Me.Cursor = Cursors.WaitCursor
                    plfsim_SaveFile(plfall_sModelFile)
                    Reset_All()
                    plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.None)
                    Me.Cursor = Cursors.Default
                    Form_Groups.DG_Groups.BeginEdit(True)
                    ' After the reload, visibility is written back by index into both the group
                    ' array and the grid's first column. Each cell is refreshed inside a
                    ' BeginEdit/EndEdit pair.
                    For iG = 0 To pla_arrGroups.Length - 1
                        pla_arrGroups(iG).bShow = bGruppenSichtbarkeitBKP.Item(iG)
                        If pla_arrGroups(iG).bShow Then
                            Form_Groups.DG_Groups.Rows(iG).Cells(0).Value = 1
                        Else
                            Form_Groups.DG_Groups.Rows(iG).Cells(0).Value = 0
                        End If

                        Form_Groups.DG_Groups.UpdateCellValue(0, iG)
                    Next iG
                    Form_Groups.DG_Groups.EndEdit()
                    Form_Groups.DG_Groups.ClearSelection()

                End If

                If Form_Groups.Visible = True Then
                    Form_Groups.DG_Groups.Enabled = True
                End If
            End If

            Me.Cursor = Cursors.Default

        End If
    End Sub
    ''' <summary>
    ''' Opens a file from the program folder with its associated application. If the file is
    ''' missing, shows a critical message in the current language naming the file and the folder.
    ''' </summary>
    Public Sub plfall_Show_Help(ByVal sFile As String)

        Dim sFile_original As String = sFile
        Dim sMSG As String = ""

        ' sFile is given relative to the startup folder. The original value is kept only so the
        ' message can show the name as the caller passed it.
        sFile = Application.StartupPath + "\" + sFile
        If plfall_iLanguage = eLanguage.Deutsch Then
            If System.IO.File.Exists(sFile) Then
                Process.Start(sFile)
            Else
                sMSG = "Die Datei " + Chr(34) + sFile_original + Chr(34) + vbNewLine
                sMSG = sMSG + "konnte nicht im Programmverzeichnis" + vbNewLine
                sMSG = sMSG + Application.StartupPath + vbNewLine
                sMSG = sMSG + "gefunden werden." + vbNewLine + vbNewLine
                sMSG = sMSG + "Das aktuelle Benutzerhandbuch steht unter" + vbNewLine
                sMSG = sMSG + "www.viewer-manual.example zur Verfügung."
                MsgBox(sMSG, MsgBoxStyle.Critical, synoBex)
            End If
        Else
            If System.IO.File.Exists(sFile) Then
                Process.Start(sFile)
            Else
                sMSG = "The file " + Chr(34) + sFile_original + Chr(34) + vbNewLine
                sMSG = sMSG + "could not be found in" + vbNewLine
                sMSG = sMSG + Application.StartupPath + vbNewLine + vbNewLine
                sMSG = sMSG + "The latest manual is available at www.viewer-manual.example."
                MsgBox(sMSG, MsgBoxStyle.Critical, synoBex)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies plfall_iProjection to the camera. Orthographic and perspective use dark grey lights;
    ''' anaglyph uses perspective with brighter WhiteSmoke lights. Each case ends by updating the
    ''' bounding box. Values outside the three cases leave the camera unchanged.
    ''' </summary>
    Public Sub plfall_Set_Perspective()

        Select Case plfall_iProjection
            Case eProjection._0_Ortho
                VP.Camera.ProjectionMode = projectionType.Orthographic
                VP.Camera.Anaglyph3D = False
                VP.Light1.Color = Color.DarkGray
                VP.Light2.Color = Color.DarkGray
                VP.Light3.Color = Color.DarkGray
                VP.Light4.Color = Color.DarkGray
                VP.Entities.UpdateBoundingBox()
            Case eProjection._1_Perspective
                VP.Camera.ProjectionMode = projectionType.Perspective
                VP.Camera.Anaglyph3D = False
                VP.Light1.Color = Color.DarkGray
                VP.Light2.Color = Color.DarkGray
                VP.Light3.Color = Color.DarkGray
                VP.Light4.Color = Color.DarkGray
                VP.Entities.UpdateBoundingBox()
            Case eProjection._2_Anaglyph
                VP.Camera.ProjectionMode = projectionType.Perspective
                VP.Camera.Anaglyph3D = True
                VP.Light1.Color = Color.WhiteSmoke
                VP.Light2.Color = Color.WhiteSmoke
                VP.Light3.Color = Color.WhiteSmoke
                VP.Light4.Color = Color.WhiteSmoke
                VP.Entities.UpdateBoundingBox()
        End Select

    End Sub

    ''' <summary>
    ''' Reads a standard view from a binary file and stores it in the view fields; the camera itself
    ''' is not changed here. A missing file returns silently.
    ''' </summary>
    Public Sub plftda_ImportView(ByVal sfile As String)

        If File.Exists(sfile) = False Then Exit Sub

        ' The reader's encoding decides how the length-prefixed strings are decoded, so it has to
        ' match the encoding the file was written with.
        Dim T_encode As System.Text.Encoding = System.Text.Encoding.UTF7
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim br As New BinaryReader(File.Open(sfile, FileMode.Open, FileAccess.Read), T_encode)
        ' Exit Sub inside the Try still runs Finally, so the reader and its stream are disposed on
        ' every path. A truncated file raises an end-of-stream exception after the reader is
        ' disposed.
        Try
            Dim sV As String = ""
            Dim iV As Integer = 0
            Dim bV As Boolean = False
            Dim sMSG As String
            '
            sV = br.ReadString
            ' The first string must match this exact header. Any other value shows a message and
            ' stops before the view fields are read.
            If sV = "renlania GmbH plftda V2013.4.1.0.0.0" Then
                '
                ' Keine Aktion
            Else
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sMSG = sfile + vbNewLine + "ist keine gültige *.plftda-Datei"
                Else
                    sMSG = sfile + vbNewLine + "is not a valid *.plftda-file"
                End If
                MsgBox(sMSG, MsgBoxStyle.Exclamation, Me.synoBex)
                Exit Sub
            End If
            '
            sV = br.ReadString 'Dateiname
            sV = br.ReadString 'Pfad
            sV = br.ReadString 'Datum
            sV = br.ReadString 'Uhrzeit
            '
            bV = br.ReadBoolean()
            iV = br.ReadInt32()
            iV = br.ReadInt32()
            iV = br.ReadInt32()
            ' From here on the reads must follow the writer's field order exactly: one Double, one
            ' Byte for the orientation mode, four rotation Doubles, three target Doubles, the
            ' distance, and two Int32 zoom-out values.
            plfmod_sngAmplification = br.ReadDouble()
            '
            plfall_OrientationMode = br.ReadByte()
            plfall_StandardView_CameraRotationX = br.ReadDouble()
            plfall_StandardView_CameraRotationY = br.ReadDouble()
            plfall_StandardView_CameraRotationZ = br.ReadDouble()
            plfall_StandardView_CameraRotationW = br.ReadDouble()
            plfall_StandardView_CameraTargetX = br.ReadDouble()
            plfall_StandardView_CameraTargetY = br.ReadDouble()
            plfall_StandardView_CameraTargetZ = br.ReadDouble()
            plfall_StandardView_CameraDistance = br.ReadDouble()
            plfall_StandardView_ZoomOut_Perspective = br.ReadInt32()
            plfall_StandardView_ZoomOut_Ortho = br.ReadInt32()
            '
        Finally
            br.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same layout as plftda_ImportView and accepts only its own header string. Every
    ''' field after the header is read in the same order into the same fields.
    ''' </summary>
    Public Sub plfmod_ImportView(ByVal sfile As String)

        If File.Exists(sfile) = False Then Exit Sub

        Dim T_encode As System.Text.Encoding = System.Text.Encoding.UTF7
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim br As New BinaryReader(File.Open(sfile, FileMode.Open, FileAccess.Read), T_encode)
        Try
            Dim sV As String = ""
            Dim iV As Integer = 0
            Dim bV As Boolean = False
            Dim sMSG As String
            '
            sV = br.ReadString
            ' Any header other than this exact string is rejected with a localised message. No
            ' view field is changed in that case.
            If sV = "renlania GmbH plfmod V2013.2.1.0.0.0" Then
                '
                ' Keine Aktion
            Else
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sMSG = sfile + vbNewLine + "ist keine gültige *.plfmod-Datei"
                Else
                    sMSG = sfile + vbNewLine + "is not a valid *.plfmod-file"
                End If
                MsgBox(sMSG, MsgBoxStyle.Exclamation, Me.synoBex)
                Exit Sub
            End If
            '
            sV = br.ReadString 'Dateiname
            sV = br.ReadString 'Pfad
            sV = br.ReadString 'Datum
            sV = br.ReadString 'Uhrzeit
            '
            bV = br.ReadBoolean()
            iV = br.ReadInt32()
            iV = br.ReadInt32()
            iV = br.ReadInt32()
            ' The amplification and standard-view fields are overwritten in file order. A short
            ' file raises an exception partway through, so fields read before that point keep
            ' their new values.
            plfmod_sngAmplification = br.ReadDouble()
            '
            plfall_OrientationMode = br.ReadByte()
            plfall_StandardView_CameraRotationX = br.ReadDouble()
            plfall_StandardView_CameraRotationY = br.ReadDouble()
            plfall_StandardView_CameraRotationZ = br.ReadDouble()
            plfall_StandardView_CameraRotationW = br.ReadDouble()
            plfall_StandardView_CameraTargetX = br.ReadDouble()
            plfall_StandardView_CameraTargetY = br.ReadDouble()
            plfall_StandardView_CameraTargetZ = br.ReadDouble()
            plfall_StandardView_CameraDistance = br.ReadDouble()
            plfall_StandardView_ZoomOut_Perspective = br.ReadInt32()
            plfall_StandardView_ZoomOut_Ortho = br.ReadInt32()
            '
        Finally
            br.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Hotkeys: F12 toggles rotation and F10 cycles the colour theme for everyone. F8, F9, F11 and
    ''' PageUp/PageDown work only when bkundenversion is False.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F12 Then
            ' The flag is flipped first, and its new value decides whether rotation starts or
            ' stops.
            view_bRotationIsRunning = Not view_bRotationIsRunning
            If view_bRotationIsRunning = True Then
                view_StartRotation()
            Else
                view_StopRotation()
            End If
        End If

        If e.KeyCode = Keys.F10 Then
            ' Cycles Dark, then Light, then White, then back to Dark, and applies each theme with
            ' an immediate recompile and repaint.
            If plfall_ColorTheme = eColorTheme.Dark Then
                plfall_ColorTheme = eColorTheme.Light
                plfall_SetBackgroundAndStyle(True)
            ElseIf plfall_ColorTheme = eColorTheme.Light Then
                plfall_ColorTheme = eColorTheme.White
                plfall_SetBackgroundAndStyle(True)
            ElseIf plfall_ColorTheme = eColorTheme.White Then
                plfall_ColorTheme = eColorTheme.Dark
                plfall_SetBackgroundAndStyle(True)
            End If
        End If

        If bkundenversion = False Then

            If e.KeyCode = Keys.F8 Then
                ' Puts the window into the normal state with a fixed size and position.
                Me.Width = 1280
                Me.Height = iFormMinimumWidth
                Me.WindowState = FormWindowState.Normal
                Me.Left = 320
                Me.Top = 140
            End If

            If e.KeyCode = Keys.F9 Then
                ' Stores the language being left in FormSettings before switching, because
                ' Sprache_umstellen relabels the interface from old to new.
                If plfall_iLanguage = eLanguage.Englisch Then
                    FormSettings.iOldLanguage = eLanguage.Englisch
                    plfall_iLanguage = eLanguage.Deutsch
                Else
                    FormSettings.iOldLanguage = eLanguage.Deutsch
                    plfall_iLanguage = eLanguage.Englisch
                End If
                FormSettings.Sprache_umstellen()
            End If

            If e.KeyCode = Keys.F11 Then
                plfall_InsertCoordinateSystemToPPT()
            End If

            ' Changes the focal length by a factor of 1.02 per key press. Example: PageUp turns 50
            ' into about 49.02, and PageDown turns 50 into 51.
            If e.KeyCode = Keys.PageUp Then
                VP.Camera.FocalLength = VP.Camera.FocalLength / 1.02
                VP.Invalidate()
            End If
            If e.KeyCode = Keys.PageDown Then
                VP.Camera.FocalLength = VP.Camera.FocalLength * 1.02
                VP.Invalidate()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sets the viewport gradient, icon lighting, axis label colour and progress-bar colours for
    ''' the current theme. Recompiling and repainting happen only when the caller asks for them.
    ''' </summary>
    Protected Friend Sub plfall_SetBackgroundAndStyle(ByVal bCompileAndInvalidate As Boolean)
        Select Case plfall_ColorTheme
            Case eColorTheme.Light  'Heller Hintergrund, dunkle Schrift, schwarze Labels, Okularachsen
                ' All three themes set the background colour theme to Light. What sets them apart
                ' is the gradient colours, the icon lighting and the label colour.
                VP.Viewports(0).Background.TopColor = synoBex_TopColor_Light
                VP.Viewports(0).Background.BottomColor = synoBex_BottomColor_Light
                VP.Viewports(0).Background.ColorTheme = colorThemeType.Light
                VP.ViewCubeIcon.Lighting = True
                VP.CoordinateSystemIcon.Lighting = True
                VP.CoordinateSystemIcon.LabelColor = Color.Black
                VP.CoordinateSystemIcon.LabelAxisX = "X"
                VP.CoordinateSystemIcon.LabelAxisY = "Y"
                VP.CoordinateSystemIcon.LabelAxisZ = "Z"
                If plfall_Progressbar IsNot Nothing Then
                    ' Die Progressbar hat leider eine zu geringe Sichtbarkeit,
                    ' daher die pauschale Festlegung auf orange hier
                    plfall_Progressbar.TextColor = Color.FromArgb(50, 0, 0, 0)
                    plfall_Progressbar.Color = renlania_Orange
                End If
            Case eColorTheme.White
                VP.Viewports(0).Background.TopColor = Color.White
                VP.Viewports(0).Background.BottomColor = Color.White
                VP.Viewports(0).Background.ColorTheme = colorThemeType.Light
                VP.ViewCubeIcon.Lighting = True
                VP.CoordinateSystemIcon.Lighting = True
                VP.CoordinateSystemIcon.LabelColor = Color.Black
                VP.CoordinateSystemIcon.LabelAxisX = "X"
                VP.CoordinateSystemIcon.LabelAxisY = "Y"
                VP.CoordinateSystemIcon.LabelAxisZ = "Z"
                If plfall_Progressbar IsNot Nothing Then
                    ' Die Progressbar hat leider eine zu geringe Sichtbarkeit,
                    ' daher die pauschale Festlegung auf orange hier
                    plfall_Progressbar.TextColor = Color.FromArgb(50, 0, 0, 0) ' Black, but transparent 50/255
                    plfall_Progressbar.Color = renlania_Orange
                End If
            ' Case Else catches Dark and also any theme value not listed, so unknown values get
            ' the dark styling.
            Case Else 'Case eColorTheme.Dark  'Dunkler Hintergrund, helle Schrift, weiße Labels;
                VP.Viewports(0).Background.TopColor = synoBex_TopColor_Dark
                VP.Viewports(0).Background.BottomColor = synoBex_BottomColor_Dark
                VP.Viewports(0).Background.ColorTheme = colorThemeType.Light
                VP.ViewCubeIcon.Lighting = False
                VP.CoordinateSystemIcon.Lighting = False
                VP.CoordinateSystemIcon.LabelColor = Color.White
                VP.CoordinateSystemIcon.LabelAxisX = "X"
                VP.CoordinateSystemIcon.LabelAxisY = "Y"
                VP.CoordinateSystemIcon.LabelAxisZ = "Z"
                If plfall_Progressbar IsNot Nothing Then
                    ' Die Progressbar hat leider eine zu geringe Sichtbarkeit,
                    ' daher die pauschale Festlegung auf orange hier
                    plfall_Progressbar.TextColor = Color.FromArgb(50, 255, 255, 255) ' White, but transparent 50/255)
                    plfall_Progressbar.Color = renlania_Orange
                End If
        End Select
        '
        If plfall_iDisplayMode = eDisplaymode.None Then
            ' With no model loaded, the dummy scene is redrawn so it picks up the new colours.
            plfall_ShowDummy()
        End If
        '
        If bCompileAndInvalidate Then
            ' Only the callers that pass True pay for recompiling the UI elements and repainting
            ' the viewport and the right panel. Callers that pass False can set up several things
            ' and refresh once.
            VP.CompileUserInterfaceElements()
            VP.Invalidate()
            Me.SplitContainer1.Panel2.Invalidate()
        End If
    End Sub


    Private Sub MENU_plfsim_MeasureDistance_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_MeasureDistance.Click
        plfsim_MeasureDistance()
    End Sub

    ''' <summary>
    ''' Toggles distance-measuring mode using the same guard, projection and amplification cycle as
    ''' the vertex-move mode. Here, though, it shows every vertex of the model, not just one group.
    ''' </summary>
    Public Sub plfsim_MeasureDistance()

        If (plfsim_ActionMode = eActionMode.None) Or
           (plfsim_ActionMode = eActionMode.MeasureDistance) Then

            If plfall_iDisplayMode <> eDisplaymode.plfsim Then
                Dim sMSG As String = MENU_plfsim_MeasureDistance.Text + vbNewLine
                If plfall_iLanguage = eLanguage.Deutsch Then
                    sMSG = sMSG + "ist nur möglich bei *.plfsim-Dateien"
                Else
                    sMSG = sMSG + "is only possible with *.plfsim files"
                End If
                MsgBox(sMSG, MsgBoxStyle.Information)
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            ' The entry branch saves the backups, switches to orthographic, redraws with zero
            ' amplification, and locks the group grid, the context menu and the main menu.
            If plfsim_ActionMode = eActionMode.None Then
                plfsim_ActionMode = eActionMode.MeasureDistance
                MENU_plfsim_MeasureDistance.Checked = True

                plfsim_iProjection_Backup = plfall_iProjection
                plfall_iProjection = eProjection._0_Ortho
                plfall_Set_Perspective()
                VP.Invalidate()

                plfsim_sngAmplification_Backup = plfsim_sngAmplification
                plfsim_sngAmplification = 0

                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)

                VP.Invalidate()

                If Form_Groups.Visible = True Then
                    Form_Groups.DG_Groups.Enabled = False
                End If

                VP.ActionMode = actionType.None
                VP.ContextMenuStrip = Nothing
                VP.Invalidate()

                ' Every vertex of the model is shown as one black point cloud, point size 4. The
                ' exit branch finds and removes it by its type.
                Dim pointcloud1 As New FastPointCloud(pla_arrVertices, 4)
                VP.Entities.Add(pointcloud1, Color.Black)

                VP.Invalidate()

                ' The status bar tells the user how to leave the mode, in the current language.
                Select Case plfall_iLanguage
                    Case eLanguage.Deutsch
                        StatusText = "ESC/RMB beendet den Messmodus"
                    Case Else   'Case eLanguage.Englisch
                        StatusText = "Press ESC/RMB to end measurement mode"
                End Select

                MenuStrip2.Enabled = False
            Else
                plfsim_ActionMode = eActionMode.None
                MENU_plfsim_MeasureDistance.Checked = False

                VP.ContextMenuStrip = CMS_plfsim
                MenuStrip2.Enabled = True

                ' Walks backwards so that RemoveAt does not shift entities that have not been
                ' checked yet.
                For intI As Integer = VP.Entities.Count - 1 To 0 Step -1
                    If TypeOf VP.Entities.Item(intI) Is FastPointCloud Then
                        VP.Entities.RemoveAt(intI)
                    End If
                Next

                ' Measurement markers are found only by type and colour. Any Point or Line
                ' coloured RGB(0,60,160) or Orange is removed, whoever created it.
                For intI As Integer = VP.Entities.Count - 1 To 0 Step -1
                    If (TypeOf VP.Entities.Item(intI) Is Entities.Point Or
                       TypeOf VP.Entities.Item(intI) Is Line) AndAlso
                       (VP.Entities.Item(intI).Color = Color.FromArgb(0, 60, 160) Or
                       VP.Entities.Item(intI).Color = Color.Orange) Then
                        VP.Entities.RemoveAt(intI)
                    End If
                Next

                VP.Invalidate()

                plfsim_sngAmplification = plfsim_sngAmplification_Backup
                plfsim_sngAmplification_old = plfsim_sngAmplification_Backup

                plfall_iProjection = plfsim_iProjection_Backup
                plfall_Set_Perspective()
                ' After the backups are restored, the result is redrawn and the entities
                ' regenerated, so the mesh shows the restored amplification again.
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                VP.Entities.Regen()

                VP.Invalidate()

                VP.ActionMode = actionType.None

                If Form_Groups.Visible = True Then
                    Form_Groups.DG_Groups.Enabled = True
                End If
            End If

            Me.Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Opens the save-position form owned by this form, but only if it is not already visible, so
    ''' repeated clicks do not reopen it.
    ''' </summary>
    Private Sub MENU_plfsrf_SetStandardView_Click(sender As Object, e As EventArgs) Handles MENU_plfsrf_SetStandardView.Click
        If Form_plfsim_SavePosition.Visible = False Then
            Form_plfsim_SavePosition.Show(Me)
            Form_plfsim_SavePosition.BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' Reloads the current surface model with the flattening flag set. This happens only for the
    ''' Aussendrehen and Innendrehen methods; for any other method nothing is done.
    ''' </summary>
    Public Sub plfsrf_Reload_Flattened()

        If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then

            ' The viewport is emptied and repainted before the reload, so the old geometry
            ' disappears while the file is being read.
            VP.Entities.Clear()
            VP.Invalidate()
            Me.Refresh()
            Dim bSuccess As Boolean = plfsrf_OpenFile(plfall_sModelFile, True)

        End If

    End Sub
    ''' <summary>
    ''' Reloads the current surface model with the flattening flag cleared, whatever the method,
    ''' after emptying and repainting the viewport.
    ''' </summary>
    Public Sub plfsrf_Reload_Unflattened()

        VP.Entities.Clear()
        VP.Invalidate()
        Me.Refresh()
        Dim bSuccess As Boolean = plfsrf_OpenFile(plfall_sModelFile, False)

    End Sub


End Class
