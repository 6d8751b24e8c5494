' Builds the 1D colour textures and per-corner texture coordinates that colour the triangle mesh,
' and runs the menu actions for inverting a result and for picking nodes to add lines. The texture
' routines read display-mode flags and colour scales and pass their arrays to the Eyeshot render
' context. The coordinate routines fill plfsim_VBOTextureCoords, which holds one value per
' triangle corner, and push it with plfsim_vboMesh.Assign_TexCoords. Result arrays hold every
' result back to back, so each routine offsets into them by the result index. Actions that change
' model data save the file, call Reset_All and reopen it.
Imports devDept.Graphics
Imports devDept.Eyeshot


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills plfall_texColors and creates plfmod_ColorTexture1D from the first matching case: part
    ''' colours, plain grey, contour bands, or a smooth 256-entry scale. The first three use nearest
    ''' filtering so neighbouring entries never blend; only the smooth scale uses linear filtering.
    ''' </summary>
    Public Sub plfmod_CreateTexture1D()
        Dim m As Integer, jj As Integer
        Dim iNumberOfColors As Integer = 256

        ' Contour plots use one texture entry per contour colour; a count of zero falls back to 8,
        ' so the array is never sized -1.
        If plfmod_bContourPlot = True Then iNumberOfColors = plfmod_iNumberOfContourColors
        If iNumberOfColors = 0 Then iNumberOfColors = 8
        ReDim plfall_texColors(iNumberOfColors - 1)
        jj = 0

        ' With opaque faces in plfmod mode each part gets one entry in its own RGB colour, so the
        ' array is resized to the part count and the size chosen above is discarded.
        If plfall_iDisplayMode = eDisplaymode.plfmod AndAlso plfmod_iTransparentFaces = eTransparentFaces._0_No_Transparency Then
            ReDim plfall_texColors(plfmod_Bauteile.Length - 1)
            For i = 0 To plfmod_Bauteile.Length - 1
                plfall_texColors(i) = Drawing.Color.FromArgb(plfmod_Bauteile(i).colR, plfmod_Bauteile(i).ColG, plfmod_Bauteile(i).colB)
            Next
            plfmod_ColorTexture1D = VP.renderContext.CreateTexture1D(plfall_texColors, textureFilteringFunctionType.Nearest, textureFilteringFunctionType.Nearest, True)
            Exit Sub
        End If

        ' Opaque faces in plftda mode use four identical grey entries from plftda_Graustufe, so
        ' every coordinate maps to the same grey.
        If plfall_iDisplayMode = eDisplaymode.plftda AndAlso plftda_iTransparentFaces = eTransparentFaces._0_No_Transparency Then
            ReDim plfall_texColors(3)
            plfall_texColors(0) = Drawing.Color.FromArgb(plftda_Graustufe, plftda_Graustufe, plftda_Graustufe)
            plfall_texColors(1) = Drawing.Color.FromArgb(plftda_Graustufe, plftda_Graustufe, plftda_Graustufe)
            plfall_texColors(2) = Drawing.Color.FromArgb(plftda_Graustufe, plftda_Graustufe, plftda_Graustufe)
            plfall_texColors(3) = Drawing.Color.FromArgb(plftda_Graustufe, plftda_Graustufe, plftda_Graustufe)
            plfmod_ColorTexture1D = VP.renderContext.CreateTexture1D(plfall_texColors, textureFilteringFunctionType.Nearest, textureFilteringFunctionType.Nearest, True)
            Exit Sub
        End If

        If plfmod_bContourPlot Then         'if contourplot, set values from farbskala
            For m = 0 To iNumberOfColors - 1
                ' Spreads the contour entries evenly over the 256-entry colour scale, the first at
                ' index 0 and the last at 255. With 8 colours the step is 255/7 ≈ 36.43, so entry
                ' 1 reads index 36 and entry 7 reads 255. The clamps keep the index inside the
                ' scale arrays.
                jj = CInt(m * (255 / (iNumberOfColors - 1)))
                If jj < 0 Then jj = 0
                If jj > 255 Then jj = 255
                plfall_texColors(m) = Drawing.Color.FromArgb(plfmod_FarbskalaR(jj), plfmod_FarbskalaG(jj), plfmod_FarbskalaB(jj))
            Next
            plfmod_ColorTexture1D = VP.renderContext.CreateTexture1D(plfall_texColors, textureFilteringFunctionType.Nearest, textureFilteringFunctionType.Nearest, True)
            Exit Sub
        End If

        ' Copies the whole colour scale one-to-one. This needs 256 entries, which holds because
        ' iNumberOfColors only changes from 256 when plfmod_bContourPlot is True.
        For m = 0 To 255
            jj = m
            If jj < 0 Then jj = 0
            If jj > 255 Then jj = 255
            plfall_texColors(m) = Drawing.Color.FromArgb(plfmod_FarbskalaR(jj), plfmod_FarbskalaG(jj), plfmod_FarbskalaB(jj))
        Next
        ' Linear filtering blends coordinates that fall between entries, giving a continuous
        ' gradient.
        plfmod_ColorTexture1D = VP.renderContext.CreateTexture1D(plfall_texColors, textureFilteringFunctionType.Linear, textureFilteringFunctionType.Linear, True)

    End Sub

    ''' <summary>
    ''' Writes the texture coordinate of every triangle corner of every group for the current frame
    ''' of result plfsim_iresult. It uses either fixed part colours or result values scaled by an
    ''' animation factor.
    ''' </summary>
    Public Sub plfsim_SetDeformColors()
        Dim iAdd As Integer, iAdd2 As Integer
        ' The factor follows the frame through one cosine period of plfall_iFrameNumberMAX + 1
        ' frames. For oscillating results it is |cos|: with 8 frames (max 7), frame 2 gives 0 and
        ' frame 4 gives 1. Static results use 0.5*(1+cos), giving 1 at frame 0, 0.5 at frame 2 and
        ' 0 at frame 4.
        Dim cosvalue As Double = Math.Abs(Math.Cos(plfall_iFrameNumber * 2 * Math.PI / (plfall_iFrameNumberMAX + 1)))
        If pla_arrResults(plfsim_iresult).isStatic Then
            cosvalue = 0.5 * (1 + Math.Cos(plfall_iFrameNumber * 2 * Math.PI / (plfall_iFrameNumberMAX + 1)))
        End If
        ' Per-result colour arrays hold one value per triangle corner for each result in turn, so
        ' this is where result plfsim_iresult starts. With 300 corner entries (100 triangles),
        ' result 2 starts at 600.
        Dim iFirstIndex As Integer = plfsim_iresult * CInt((UBound(pla_arrTriangles) + 1) / 3) * 3
        ' The colour texture is rebuilt before the coordinates that index into it are written.
        plfsim_CreateTexture1D(1)
        Dim tex As Single
        ' Part colouring runs once. The flag stays True until the FE branch below clears it, so
        ' repeated frame updates skip this loop.
        If plfsim_FEColors = False And plfsim_bPartColorsAreSet = False Then 'Assign Colors to Parts
            plfsim_bPartColorsAreSet = True
            For i = 0 To UBound(pla_arrGroups)
                ' Spreads the groups evenly over the texture range 0..1. With 5 groups they get 0,
                ' 0.25, 0.5, 0.75 and 1; a single group gets 0.
                tex = i / Math.Max(1, pla_arrGroups.Length - 1)
                ' TriangleStart and TriangleEnde are positions in pla_arrTriangles, three per
                ' triangle. Dividing by 3 gives triangle numbers, and j*3 is the slot of the
                ' triangle's first corner.
                For j = pla_arrGroups(i).TriangleStart \ 3 To pla_arrGroups(i).TriangleEnde \ 3
                    iAdd2 = j * 3
                    plfsim_VBOTextureCoords(iAdd2) = tex
                    iAdd2 += 1
                    plfsim_VBOTextureCoords(iAdd2) = tex
                    iAdd2 += 1
                    plfsim_VBOTextureCoords(iAdd2) = tex
                Next
            Next
        End If
        '-------------------------------
        If plfsim_FEColors = True Then
            ' FE colouring is rewritten on every call. It clears the part flag so that switching
            ' back to part colours repaints them.
            plfsim_bPartColorsAreSet = False
            plfsim_bTextureCoordsAreSet = True
            '------------------------------------------------------------------
            If plfsim_bhasStressValues = False Or (plfsim_bhasStressValues = True And plfsim_bShowStress = False) Then
                ' Plain colour indices are used when there are no stress values or stress display
                ' is off. The next block covers exactly the remaining case, so one of the two
                ' always runs.
                For i = 0 To UBound(pla_arrGroups)
                    For j = pla_arrGroups(i).TriangleStart \ 3 To pla_arrGroups(i).TriangleEnde \ 3
                        iAdd = j * 3 + iFirstIndex + 0
                        iAdd2 = j * 3
                        ' Multiplying by the factor pulls each corner toward texture coordinate 0
                        ' as the factor drops, so the colours pulse with the frames. iAdd includes
                        ' the result offset; iAdd2 does not, because the buffer holds only the
                        ' shown frame.
                        plfsim_VBOTextureCoords(iAdd2) = cosvalue * plfsim_VBOverticesRESULT_ColorIndex(iAdd)
                        iAdd += 1
                        iAdd2 += 1
                        plfsim_VBOTextureCoords(iAdd2) = cosvalue * plfsim_VBOverticesRESULT_ColorIndex(iAdd)
                        iAdd += 1
                        iAdd2 += 1
                        plfsim_VBOTextureCoords(iAdd2) = cosvalue * plfsim_VBOverticesRESULT_ColorIndex(iAdd)
                    Next
                Next
            End If
            '------------------------------------------------------------------
            If plfsim_bhasStressValues = True And plfsim_bShowStress = True Then
                For i = 0 To UBound(pla_arrGroups)
                    For j = pla_arrGroups(i).TriangleStart \ 3 To pla_arrGroups(i).TriangleEnde \ 3
                        iAdd = j * 3 + iFirstIndex + 0
                        iAdd2 = j * 3
                        ' Same per-corner scaling, reading the stress texture coordinates of the
                        ' current result.
                        plfsim_VBOTextureCoords(iAdd2) = cosvalue * plfsim_VBOverticesSTRESS_ColorTexCoord(iAdd)
                        iAdd += 1
                        iAdd2 += 1
                        plfsim_VBOTextureCoords(iAdd2) = cosvalue * plfsim_VBOverticesSTRESS_ColorTexCoord(iAdd)
                        iAdd += 1
                        iAdd2 += 1
                        plfsim_VBOTextureCoords(iAdd2) = cosvalue * plfsim_VBOverticesSTRESS_ColorTexCoord(iAdd)
                    Next
                Next
            End If
            '------------------------------------------------------------------
            plfsim_vboMesh.Assign_TexCoords()
        End If
    End Sub

    ''' <summary>
    ''' Like plfsim_SetDeformColors, but for self-weight results. Each corner is blended between
    ''' results plfsim_iresult and plfsim_iresult2 instead of being scaled by a cosine factor.
    ''' </summary>
    Public Sub plfsim_SetDeformColors_SelfWeight()
        Dim iAdd As Integer, iAdd2 As Integer
        '***************************************************************************
        Dim iFirstIndex As Integer = plfsim_iresult * CInt((UBound(pla_arrTriangles) + 1) / 3) * 3
        ' Start of the second result in the same back-to-back layout.
        Dim iFirstIndex2 As Integer = plfsim_iresult2 * CInt((UBound(pla_arrTriangles) + 1) / 3) * 3
        plfsim_CreateTexture1D(1)
        Dim iii As Integer
        Dim wert1 As Single, wert2 As Single
        Dim tex As Single
        If plfsim_FEColors = False And plfsim_bPartColorsAreSet = False Then 'Assign Colors to Parts
            plfsim_bPartColorsAreSet = True
            For i = 0 To UBound(pla_arrGroups)
                tex = i / Math.Max(1, pla_arrGroups.Length - 1)
                For j = pla_arrGroups(i).TriangleStart \ 3 To pla_arrGroups(i).TriangleEnde \ 3
                    iAdd2 = j * 3
                    plfsim_VBOTextureCoords(iAdd2) = tex
                    iAdd2 += 1
                    plfsim_VBOTextureCoords(iAdd2) = tex
                    iAdd2 += 1
                    plfsim_VBOTextureCoords(iAdd2) = tex
                Next
            Next
            ' In this routine the part coordinates are uploaded at once.
            plfsim_vboMesh.Assign_TexCoords()
        End If

        ' The blend is computed once. plfsim_bTextureCoordsAreSet blocks later calls until it is
        ' cleared again.
        If plfsim_FEColors = True AndAlso Not plfsim_bTextureCoordsAreSet Then
            plfsim_bTextureCoordsAreSet = True
            plfsim_bPartColorsAreSet = False
            Dim f1 As Integer = 0
            Dim temp = plfsim_SelfWeightLoadCase.Count
            ' f1 grows with the requested frame count in steps of 8 frames (one step of 16 for
            ' 49–64) and is plfsrf_Punktgroesse above 64. Counts of 8 or fewer, including zero,
            ' give 1.
            If plfall_iDesiredFrames <= 8 Then f1 = 1
            If plfall_iDesiredFrames > 8 AndAlso plfall_iDesiredFrames <= 16 Then f1 = 2
            If plfall_iDesiredFrames > 16 AndAlso plfall_iDesiredFrames <= 24 Then f1 = 3
            If plfall_iDesiredFrames > 24 AndAlso plfall_iDesiredFrames <= 32 Then f1 = 4
            If plfall_iDesiredFrames > 32 AndAlso plfall_iDesiredFrames <= 40 Then f1 = 5
            If plfall_iDesiredFrames > 40 AndAlso plfall_iDesiredFrames <= 48 Then f1 = 6
            If plfall_iDesiredFrames > 48 AndAlso plfall_iDesiredFrames <= 64 Then f1 = 8
            If plfall_iDesiredFrames > 64 Then f1 = plfsrf_Punktgroesse

            ' f2 is the weight of the second result, and / on two integers gives a Double here.
            ' With 20 desired frames f1 is 3, so an interpolation number of 1 gives f2 ≈ 0.333 and
            ' each corner becomes 0.667·wert1 + 0.333·wert2.
            Dim f2 As Double = plfsim_iSelfWeightInterpolationNumber / f1
            For g = 0 To UBound(pla_arrGroups)
                For s2 = pla_arrGroups(g).TriangleStart \ 3 To pla_arrGroups(g).TriangleEnde \ 3
                    iAdd2 = s2 * 3
                    ' iAdd and iii address the same corner in the two results; iAdd2 addresses it
                    ' in the shown buffer.
                    iAdd = s2 * 3 + iFirstIndex + 0
                    iii = s2 * 3 + iFirstIndex2 + 0
                    wert1 = plfsim_VBOverticesRESULT_ColorIndex(iAdd)
                    wert2 = plfsim_VBOverticesRESULT_ColorIndex(iii)
                    plfsim_VBOTextureCoords(iAdd2) = (1 - f2) * wert1 + f2 * wert2
                    iAdd2 += 1
                    iAdd += 1
                    iii += 1
                    wert1 = plfsim_VBOverticesRESULT_ColorIndex(iAdd)
                    wert2 = plfsim_VBOverticesRESULT_ColorIndex(iii)
                    plfsim_VBOTextureCoords(iAdd2) = (1 - f2) * wert1 + f2 * wert2
                    iAdd2 += 1
                    iAdd += 1
                    iii += 1
                    wert1 = plfsim_VBOverticesRESULT_ColorIndex(iAdd)
                    wert2 = plfsim_VBOverticesRESULT_ColorIndex(iii)
                    plfsim_VBOTextureCoords(iAdd2) = (1 - f2) * wert1 + f2 * wert2
                Next
            Next
            plfsim_vboMesh.Assign_TexCoords()
        End If
    End Sub

    ''' <summary>
    ''' Both plfsim screenshot menus call view_Screenshot_Start, with False here and True for the
    ''' other entry.
    ''' </summary>
    Private Sub MENU_plfsim_Screenshotbereichfestlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MENU_plfsim_Screenshotbereichfestlegen.Click
        view_Screenshot_Start(False)
    End Sub

    Private Sub MENU_plfsim_ScreenshotBereichErmitteln_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MENU_plfsim_ScreenshotBereichErmitteln.Click
        view_Screenshot_Start(True)
    End Sub

    ''' <summary>
    ''' Negates the current result in place and rebuilds the model from file. It does nothing
    ''' outside plfsim mode or for self-weight results.
    ''' </summary>
    Private Sub MENU_plfsim_ErgebnisInvertieren_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_ErgebnisInvertieren.Click
        If plfall_iDisplayMode <> eDisplaymode.plfsim Then Exit Sub
        If plfsim_isSelfWeight = True Then Exit Sub
        ' Each result occupies pla_arrVertices.Length consecutive values in pla_arrResultData.
        ' With 300 vertex values, result 1 spans 300 to 599.
        For j = plfsim_iresult * (pla_arrVertices.Length) To ((plfsim_iresult + 1) * (pla_arrVertices.Length)) - 1
            pla_arrResultData(j) = -1 * pla_arrResultData(j)
        Next
        VP.Entities.Clear()
        Cursor = Cursors.WaitCursor
        ' Reopening reads the values back from plfall_sModelFile, so the negated data is saved
        ' first, with Reset_All between save and reopen.
        plfsim_SaveFile(plfall_sModelFile)
        Reset_All()
        plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.None)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same pair of calls for the plfmod menus.
    ''' </summary>
    Private Sub MENU_plfmod_ScreenshotBereichFestlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MENU_plfmod_ScreenshotBereichFestlegen.Click
        view_Screenshot_Start(False)
    End Sub

    Private Sub MENU_plfmod_ScreenshotBereichErmitteln_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MENU_plfmod_ScreenshotBereichErmitteln.Click
        view_Screenshot_Start(True)
    End Sub

    Private Sub MENU_plfsim_AddLines_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_AddLines.Click
        plfsim_AddLines()
    End Sub

    ''' <summary>
    ''' Toggles add-lines mode. The first call shows every node of the selected group as a pickable
    ''' point and opens Form_ChangesAccept. The next call removes those points, restores the view
    ''' and, if changes were accepted, edits edges and reloads the model. In any other action mode
    ''' it does nothing.
    ''' </summary>
    Public Sub plfsim_AddLines()
        plfall_OldSelectedVertexID = -1
        If plfsim_ActionMode = eActionMode.None Or plfsim_ActionMode = eActionMode.Addlines Then
            If plfall_iDisplayMode <> eDisplaymode.plfsim Then
                Dim str As String = MENU_plfsim_AddLines.Text + vbNewLine
                If plfall_iLanguage = eLanguage.Deutsch Then
                    str += "ist nur möglich bei *.plfsim-Dateien"
                Else
                    str += "is only possible with *.plfsim files"
                End If
                MsgBox(str, MsgBoxStyle.Information)
                Exit Sub
            End If          '  plfall_iDisplayMode = eDisplaymode.plfsim
            ' The selected group is the first with bShow set, or -1 if there is none. The grid
            ' loop below ticks only that row, assuming grid rows follow pla_arrGroups order.
            Dim SelectedGroup As Integer = -1
            For nn = 0 To pla_arrGroups.Length - 1
                If pla_arrGroups(nn).bShow = True Then
                    SelectedGroup = nn
                    Exit For
                End If
            Next
            For nn = 0 To pla_arrGroups.Length - 1
                If SelectedGroup = nn Then
                    Form_Groups.DG_Groups.Rows(nn).Cells(0).Value = 1
                Else
                    Form_Groups.DG_Groups.Rows(nn).Cells(0).Value = 0
                End If
            Next
            Cursor = Cursors.WaitCursor
            If plfsim_ActionMode = eActionMode.None Then
                plfsim_ActionMode = eActionMode.Addlines
                MENU_plfsim_AddLines.Checked = True
                '--------------------------------------------------------------------------------
                'no perspective projection if unwanted lines will be deleted
                plfsim_iProjection_Backup = plfall_iProjection
                plfall_iProjection = eProjection._0_Ortho
                plfall_Set_Perspective()
                VP.Invalidate()
                '--------------------------------------------------------------------------------
                plfsim_sngAmplification_Backup = plfsim_sngAmplification        'backup
                plfsim_sngAmplification = 0                 'no double displacement
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                VP.Invalidate()
                pla_arrRingLinien.Clear()
                '--------------------------------------------------------------------------------
                If Form_Groups.Visible Then Form_Groups.DG_Groups.Enabled = False
                ' With no group shown, every setting changed above is restored and the mode is
                ' left at once.
                If SelectedGroup = -1 Then  'or error cancel
                    plfsim_ActionMode = eActionMode.None
                    MENU_plfsim_AddLines.Checked = False
                    plfsim_sngAmplification = plfsim_sngAmplification_Backup
                    plfsim_sngAmplification_old = plfsim_sngAmplification_Backup
                    plfall_iProjection = plfsim_iProjection_Backup
                    plfall_Set_Perspective()
                    plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                    VP.Invalidate()
                    If Form_Groups.Visible Then Form_Groups.DG_Groups.Enabled = True
                    Cursor = Cursors.Default
                    Exit Sub
                End If
                ' Entities added from here on are the picking points. Remembering the count lets
                ' the leave branch remove exactly those.
                plfsim_iAddLines_StartEntity = VP.Entities.Count
                plfsim_arrAddNodes.Clear()
                plfsim_arrManuelleLinien.Clear()
                '--------------FINDE DIE RING_LINIEN
                Dim ii As Integer
                Dim arrCheck() As Boolean
                ' One flag per vertex (three coordinates each) adds each node of the group once.
                ' Node values are offsets into pla_arrVertices, so they are divided by 3 for the
                ' flag and used directly for coordinates.
                ReDim arrCheck(pla_arrVertices.Length \ 3 - 1)
                For ii = 0 To arrCheck.Length - 1
                    arrCheck(ii) = False
                Next
                For ii = pla_arrGroups(SelectedGroup).TriangleStart To pla_arrGroups(SelectedGroup).TriangleEnde Step 3
                    If arrCheck(pla_arrTriangles(ii + 0) \ 3) = False Then
                        arrCheck(pla_arrTriangles(ii + 0) \ 3) = True
                        plfsim_arrAddNodes.Add(pla_arrTriangles(ii + 0))
                    End If
                    If arrCheck(pla_arrTriangles(ii + 1) \ 3) = False Then
                        arrCheck(pla_arrTriangles(ii + 1) \ 3) = True
                        plfsim_arrAddNodes.Add(pla_arrTriangles(ii + 1))
                    End If
                    If arrCheck(pla_arrTriangles(ii + 2) \ 3) = False Then
                        arrCheck(pla_arrTriangles(ii + 2) \ 3) = True
                        plfsim_arrAddNodes.Add(pla_arrTriangles(ii + 2))
                    End If
                Next
                Dim start As Integer, ende As Integer
                ' Builds an adjacency list for the selected group only, mapping each vertex number
                ' to the vertices it shares a triangle edge with. Each triangle adds its three
                ' edges in both directions, and Contains keeps a shared edge from being listed
                ' twice. Vertices outside the group keep empty lists.
                ReDim pla_EdgesToVertices(pla_arrVertices.Length \ 3 - 1)
                For ii = 0 To pla_EdgesToVertices.Length - 1
                    Dim arr As New List(Of Integer)
                    pla_EdgesToVertices(ii) = arr
                Next
                For jj = pla_arrGroups(SelectedGroup).TriangleStart To pla_arrGroups(SelectedGroup).TriangleEnde Step 3
                    start = pla_arrTriangles(jj + 0) \ 3
                    ende = pla_arrTriangles(jj + 1) \ 3
                    If pla_EdgesToVertices(start).Contains(ende) = False Then pla_EdgesToVertices(start).Add(ende)
                    If pla_EdgesToVertices(ende).Contains(start) = False Then pla_EdgesToVertices(ende).Add(start)
                    '............................................................................................................
                    start = pla_arrTriangles(jj + 0) \ 3
                    ende = pla_arrTriangles(jj + 2) \ 3
                    If pla_EdgesToVertices(start).Contains(ende) = False Then pla_EdgesToVertices(start).Add(ende)
                    If pla_EdgesToVertices(ende).Contains(start) = False Then pla_EdgesToVertices(ende).Add(start)
                    '............................................................................................................
                    start = pla_arrTriangles(jj + 1) \ 3
                    ende = pla_arrTriangles(jj + 2) \ 3
                    If pla_EdgesToVertices(start).Contains(ende) = False Then pla_EdgesToVertices(start).Add(ende)
                    If pla_EdgesToVertices(ende).Contains(start) = False Then pla_EdgesToVertices(ende).Add(start)
                    '............................................................................................................
                Next
                ' Each node becomes a black, selectable point of size 6 at its vertex position.
                ' One AddRange keeps them contiguous after plfsim_iAddLines_StartEntity.
                Dim arrPoints As New List(Of Entities.Point)
                For ii = 0 To plfsim_arrAddNodes.Count - 1
                    Dim p1 As New Entities.Point(pla_arrVertices(plfsim_arrAddNodes(ii) + 0), pla_arrVertices(plfsim_arrAddNodes(ii) + 1),
                        pla_arrVertices(plfsim_arrAddNodes(ii) + 2), 6)
                    p1.Color = Drawing.Color.Black
                    p1.ColorMethod = Entities.colorMethodType.byEntity
                    p1.Selectable = True
                    arrPoints.Add(p1)
                Next
                VP.Entities.AddRange(arrPoints)
                VP.ContextMenuStrip = Nothing
                VP.Invalidate()

                ' plfsim_AcceptChanges starts False here and is checked when the mode is left;
                ' edge changes are applied only if it is True by then.
                plfsim_AcceptChanges = False
                Form_ChangesAccept.Show(Me)
                Form_ChangesAccept.BringToFront()
                MenuStrip2.Enabled = False
            Else
                ' Leaving the mode restores the menus and closes the accept form before the view
                ' is reset.
                plfsim_ActionMode = eActionMode.None
                MENU_plfsim_AddLines.Checked = False
                VP.ContextMenuStrip = CMS_plfsim
                MenuStrip2.Enabled = True

                If Form_ChangesAccept.Visible Then
                    Form_ChangesAccept.Hide()
                    Form_ChangesAccept.Close()
                End If
                System.Threading.Thread.Sleep(300)
                ' Removes only the points added on entry; entities before
                ' plfsim_iAddLines_StartEntity stay.
                If VP.Entities.Count > plfsim_iAddLines_StartEntity Then VP.Entities.RemoveRange(plfsim_iAddLines_StartEntity, VP.Entities.Count - plfsim_iAddLines_StartEntity)
                plfsim_sngAmplification = plfsim_sngAmplification_Backup
                plfsim_sngAmplification_old = plfsim_sngAmplification_Backup
                plfall_iProjection = plfsim_iProjection_Backup
                plfall_Set_Perspective()
                VP.Entities.Regen()
                VP.Invalidate()
                'Save the State of the selected Group for  later
                If plfsim_AcceptChanges Then
                    ' The bShow of each group is copied before the reload and written back by
                    ' index afterwards, so group order must be the same after reopening.
                    Dim arrGRPShowBeforeChange As New List(Of Boolean)
                    For ii = 0 To pla_arrGroups.Length - 1
                        arrGRPShowBeforeChange.Add(pla_arrGroups(ii).bShow)
                    Next
                    ' The flag is cleared before the changes are applied, so a later toggle does
                    ' not apply them again.
                    plfsim_AcceptChanges = False


                    VP.Entities.Clear()

                    '-----------------------------------------------------------------------------------
                    plfsim_CustomizeEdges()
                    ' The edge edits run before saving, so their results are written to the file
                    ' and loaded back by plfsim_OpenFile.
                    plfsim_Remove_Multiple_Edges()
                    Cursor = Cursors.WaitCursor
                    '-----------------------------------------------------------------------------------
                    plfsim_SaveFile(plfall_sModelFile)
                    Reset_All()
                    plfsim_OpenFile(plfall_sModelFile, eNormalsCorrection.None)
                    Cursor = Cursors.Default
                    '-----------------------------------------------------------------------------------
                    Form_Groups.DG_Groups.BeginEdit(True)
                    For ii = 0 To pla_arrGroups.Length - 1
                        pla_arrGroups(ii).bShow = arrGRPShowBeforeChange(ii)
                        If pla_arrGroups(ii).bShow Then
                            Form_Groups.DG_Groups.Rows(ii).Cells(0).Value = 1
                        Else
                            Form_Groups.DG_Groups.Rows(ii).Cells(0).Value = 0
                        End If
                        Form_Groups.DG_Groups.UpdateCellValue(0, ii)
                    Next
                    Form_Groups.DG_Groups.EndEdit()
                    Form_Groups.DG_Groups.ClearSelection()
                    '-----------------------------------------------------------------------------------
                End If
                ' The group grid is re-enabled whether or not changes were accepted.
                If Form_Groups.Visible Then Form_Groups.DG_Groups.Enabled = True
            End If
            ' Restores the cursor after either branch; only the early exit for a missing group
            ' does so separately.
            Cursor = Cursors.Default
        End If
    End Sub
End Class
