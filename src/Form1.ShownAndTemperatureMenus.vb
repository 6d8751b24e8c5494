' Manages the temperature view's display options, the startup sequence that runs once the form is
' first shown, opening dropped files, pasting the viewport's coordinate-system icon into
' PowerPoint, and the side menu's Open and Save commands. Most handlers check plfall_iDisplayMode
' first and do nothing in other modes. The transparency level lives in plftemp_iTransparency: each
' menu click writes it, plftemp_SetSTLTransparency turns it into an alpha value and recolors the
' geometry, and the context menu's Opening handler reads it to place the checkmark. Every change
' to the viewport is followed by VP.Invalidate so it is redrawn.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports System.IO
Imports synoBex.clsCompound

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Globale Variablen "

#End Region

#Region " Command Block "
#End Region

#Region " Mesh -- allgemeine Methoden "
    ''' <summary>
    ''' Maps the transparency step to an alpha byte, for example _040p gives 120, so geometry
    ''' becomes ARGB(120, 240, 240, 240); the steps do not scale evenly (20 % gives 170, not 204).
    ''' Outside the temperature display mode it returns before plftemp_Transparency is touched. With
    ''' bAssignToVPGeo False only the alpha field is updated. The caller must invalidate the
    ''' viewport.
    ''' </summary>
    Public Sub plftemp_SetSTLTransparency(ByVal bAssignToVPGeo As Boolean)
        If plfall_iDisplayMode <> eDisplaymode.plftmp Then Exit Sub
        Select Case plftemp_iTransparency
            Case eTransparency._000p : plftemp_Transparency = 255
            Case eTransparency._020p : plftemp_Transparency = 170
            Case eTransparency._040p : plftemp_Transparency = 120
            Case eTransparency._060p : plftemp_Transparency = 70
            Case eTransparency._080p : plftemp_Transparency = 25
            Case eTransparency._100p : plftemp_Transparency = 0
        End Select

        ' Only entities on the layer named "Geometry" are recolored, and all of them get the same
        ' light grey. Other layers keep their colors.
        If bAssignToVPGeo Then
            If VP.Entities.Count > 0 Then
                For i As Integer = 0 To VP.Entities.Count - 1
                    If VP.Entities(i).LayerName = "Geometry" Then
                        VP.Entities(i).Color = System.Drawing.Color.FromArgb(plftemp_Transparency, 240, 240, 240)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the menu's check images from the current state each time the menu opens, so items
    ''' never need updating when the state changes. All six transparency flags are cleared before
    ''' one is set, so at most one transparency item shows a checkmark. The temperature-signals flag
    ''' is not set here; its image follows whatever value the flag already holds.
    ''' </summary>
    Private Sub CMS_Temperature_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CMS_plftmp.Opening
        TSM_plftemp_ShowEdgesChecked = plftemp_bShowEdges
        TSM_plftemp_Transparency_0Checked = False
        TSM_plftemp_Transparency_20Checked = False
        TSM_plftemp_Transparency_40Checked = False
        TSM_plftemp_Transparency_60Checked = False
        TSM_plftemp_Transparency_80Checked = False
        TSM_plftemp_Transparency_100Checked = False
        Select Case plftemp_iTransparency
            Case eTransparency._000p : TSM_plftemp_Transparency_0Checked = True
            Case eTransparency._020p : TSM_plftemp_Transparency_20Checked = True
            Case eTransparency._040p : TSM_plftemp_Transparency_40Checked = True
            Case eTransparency._060p : TSM_plftemp_Transparency_60Checked = True
            Case eTransparency._080p : TSM_plftemp_Transparency_80Checked = True
            Case eTransparency._100p : TSM_plftemp_Transparency_100Checked = True
        End Select
        If TSM_plftemp_Transparency_0Checked = True Then
            TSM_plftemp_Transparency_0.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftemp_Transparency_0.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftemp_Transparency_20Checked = True Then
            TSM_plftemp_Transparency_20.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftemp_Transparency_20.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftemp_Transparency_40Checked = True Then
            TSM_plftemp_Transparency_40.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftemp_Transparency_40.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftemp_Transparency_60Checked = True Then
            TSM_plftemp_Transparency_60.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftemp_Transparency_60.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftemp_Transparency_80Checked = True Then
            TSM_plftemp_Transparency_80.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftemp_Transparency_80.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftemp_Transparency_100Checked = True Then
            TSM_plftemp_Transparency_100.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftemp_Transparency_100.Image = My.Resources.Icon32x32_Empty
        End If
        If TSM_plftemp_ShowEdgesChecked = True Then
            TSM_plftemp_ShowEdges.Image = My.Resources.Icon32x32_Checkmark
        Else
            TSM_plftemp_ShowEdges.Image = My.Resources.Icon32x32_Empty
        End If
        ' Checkmark and empty icons are used instead of the items' Checked property, so these
        ' images are the only visible check state.
        If TCM_plftmp_TemperaturSignalsChecked = True Then
            TCM_plftmp_TemperaturSignals.Image = My.Resources.Icon32x32_Checkmark
        Else
            TCM_plftmp_TemperaturSignals.Image = My.Resources.Icon32x32_Empty
        End If
    End Sub

    ''' <summary>
    ''' Toggles the edge flag and applies it to the rendered display right away. The menu image
    ''' catches up the next time the menu opens.
    ''' </summary>
    Private Sub TSM_plftemp_ShowEdges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftemp_ShowEdges.Click
        If plftemp_bShowEdges = True Then
            plftemp_bShowEdges = False
        Else
            plftemp_bShowEdges = True
        End If
        VP.Rendered.ShowEdges = plftemp_bShowEdges
        VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Each transparency click takes the same three steps in this order: store the level, recompute
    ''' the alpha and recolor the geometry, then redraw.
    ''' </summary>
    Private Sub TSM_plftemp_Transparency_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftemp_Transparency_0.Click
        plftemp_iTransparency = eTransparency._000p
        plftemp_SetSTLTransparency(True)
        VP.Invalidate()
    End Sub

    Private Sub TSM_plftemp_Transparency_20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftemp_Transparency_20.Click
        plftemp_iTransparency = eTransparency._020p
        plftemp_SetSTLTransparency(True)
        VP.Invalidate()
    End Sub

    Private Sub TSM_plftemp_Transparency_40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftemp_Transparency_40.Click
        plftemp_iTransparency = eTransparency._040p
        plftemp_SetSTLTransparency(True)
        VP.Invalidate()
    End Sub

    Private Sub TSM_plftemp_Transparency_60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftemp_Transparency_60.Click
        plftemp_iTransparency = eTransparency._060p
        plftemp_SetSTLTransparency(True)
        VP.Invalidate()
    End Sub

    Private Sub TSM_plftemp_Transparency_80_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftemp_Transparency_80.Click
        plftemp_iTransparency = eTransparency._080p
        plftemp_SetSTLTransparency(True)
        VP.Invalidate()
    End Sub

    Private Sub TSM_plftemp_Transparency_100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_plftemp_Transparency_100.Click
        plftemp_iTransparency = eTransparency._100p
        plftemp_SetSTLTransparency(True)
        VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Runs once after the form first appears. If a temperature file was already loaded, the file
    ''' name is tested with Contains rather than an extension check, and the cross temperatures and
    ''' sensors are added before the first redraw.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If plfall_iDisplayMode = eDisplaymode.plftmp Then
            If plfall_FileName <> "" Then
                If plfall_FileName.Contains(".plftmp") Then
                    plftemp_SetCrossTemperaturesInVPGeo()
                    plftemp_AddSensorsToVPGeo(True)
                    VP.Invalidate()
                End If
            End If
        End If

        ' The adapter check runs only when the renderer name, upper-cased, mentions INTEL or HD
        ' GRAPHICS. The list and the stored adapter name are reset first, so no result from an
        ' earlier check is left behind.
        If plfall_bCheckDiscreteGPU = True Then
            plfall_lGPUs.Clear()
            plfall_DiscreteGraphics = ""
            If UCase(VP.RendererName).Contains("INTEL") OrElse UCase(VP.RendererName).Contains("HD GRAPHICS") Then
                If plfall_DiscreteGPUExists(plfall_lGPUs) = True Then
                    FormDiscreteGPU.ShowDialog(Me)
                End If
            End If
        End If

        ' A single command-line argument with one of the listed extensions opens that file in
        ' command mode. Zero or several arguments show the dummy model instead. A single argument
        ' with any other extension does neither.
        If My.Application.CommandLineArgs.Count = 1 Then
            Select Case IO.Path.GetExtension(My.Application.CommandLineArgs(0))
                Case ".plfsim", ".plfmod", ".plfsrf", ".plftmp", ".pla", ".plftda"
                    CommandMode_bIsCommandMode = True
                    plfall_Oeffnen(My.Application.CommandLineArgs(0), True)
                    VP.ToolBar.Visible = True
                    VP.CoordinateSystemIcon.Visible = True
                    VP.ViewCubeIcon.Visible = True
                    VP.Invalidate()
                    Set_Standard_View(False)
            End Select
        Else
            plfall_ShowDummy()
            Set_Standard_View(False)
        End If

        WindowState = FormWindowState.Maximized
        Me.BringToFront()
        ' Both quick-start calls can run: one on the first open with no mode, and one in command
        ' mode with the mode stored for it.
        If plfall_bFirstOpen = True Then
            plfall_ShowQuickStart(eDisplaymode.None, True)
        End If

        If CommandMode_bIsCommandMode = True Then
            If CommandMode_FirstOpenDisplayMode <> eDisplaymode.None Then
                plfall_ShowQuickStart(CommandMode_FirstOpenDisplayMode, True)
            End If
        End If

        ' The anti-aliasing hint is shown at most once, because the settings flag is set right
        ' after the message box. It appears only while anti-aliasing is on and the largest screen
        ' is over 2419200 pixels. For example, 1920 x 1080 = 2073600 shows nothing, while 2560 x
        ' 1440 = 3686400 shows the hint.
        If My.Settings.plfall_bFirstTimeUHDWithAA = False Then
            If plfall_AntiAliasing = True Then
                Dim iBiggestArea As Long = 0
                Dim allScreens() As Screen
                allScreens = Screen.AllScreens
                If Not allScreens Is Nothing AndAlso allScreens.Length > 0 Then
                    Dim iScreenArea As Long
                    For i As Integer = 0 To allScreens.Length - 1
                        ' Width times Height is computed as Integer and then widened to Long. Only
                        ' the largest single screen counts, never the sum of all screens.
                        iScreenArea = allScreens(i).Bounds.Width * allScreens(i).Bounds.Height
                        If iScreenArea > iBiggestArea _
                        Then
                            iBiggestArea = iScreenArea
                        End If
                    Next
                End If

                If iBiggestArea > 2419200.0 _
                Then
                    Dim _Message As String = "Die Kantenglättung ist bei der hohen Auflösung vermutlich nicht erforderlich. Bitte deaktivieren Sie die Kantenglättung in den Einstellungen " & _
                                             "(Allgemein) falls sich Modelle nicht flüssig darstellen lassen." & vbNewLine & _
                                             "" & vbNewLine & _
                                             "Dieser Hinweis wird zukünftig nicht mehr angezeigt."

                    ' The German text is the default and is replaced only when the language is
                    ' English.
                    If plfall_iLanguage = eLanguage.Englisch Then
                        _Message = "Anti-Aliasing is probably not needed with the high resolution. Please deactivate AA in the settings (General) if you're encountering a bad rendering performance." & vbNewLine & _
                        "" & vbNewLine & _
                        "This window will not be shown again."
                    End If

                    MessageBox.Show(_Message, synoBex, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    My.Settings.plfall_bFirstTimeUHDWithAA = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects the names of all video adapters reported by WMI and tells whether one of them is
    ''' discrete. The caller's list variable is replaced by a new list. Null or empty names are
    ''' skipped.
    ''' </summary>
    Private Function plfall_DiscreteGPUExists(ByRef lGPUs As List(Of String)) As Boolean
        lGPUs = New List(Of String)
        Dim moVideoController As Management.ManagementObject
        Dim mocVideoController As Management.ManagementObjectCollection
        Dim mosVideoController As Management.ManagementObjectSearcher

        Dim sName As String
        Dim bDiscreteExistsInList As Boolean = False

        mosVideoController = New Management.ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_VideoController")
        mocVideoController = mosVideoController.Get()
        If Not mocVideoController Is Nothing Then
            For Each moVideoController In mocVideoController
                If Not moVideoController Is Nothing Then
                    sName = CStr(moVideoController.Properties("Name").Value)
                    If Not sName Is Nothing AndAlso sName <> "" Then
                        lGPUs.Add(sName)                                        ' All GPU's are in list "lGPUs".
                    End If
                End If
            Next
        End If

        ' With no adapters, or with one, the result is False. A single adapter's name is still
        ' stored in plfall_DiscreteGraphics.
        If lGPUs.Count = 0 Then
            Return False                                                        ' A problem ?
        ElseIf lGPUs.Count = 1 Then
            plfall_DiscreteGraphics = lGPUs(0)
            Return False                                                        ' Only one GPU. This is not an option.
        Else
            ' Is there something different to Intel HD Graphics ?
            bDiscreteExistsInList = False
            ' With two or more adapters, the first name that contains neither INTEL nor HD
            ' GRAPHICS is stored and True is returned. For example, {"Intel(R) HD Graphics 620",
            ' "X 940MX"} stores "X 940MX". If every name is an Intel one, the result is False.
            For i As Integer = 0 To lGPUs.Count - 1
                If UCase(lGPUs(i)).Contains("INTEL") = False AndAlso UCase(lGPUs(i)).Contains("HD GRAPHICS") = False Then
                    plfall_DiscreteGraphics = lGPUs(i)
                    bDiscreteExistsInList = True
                    Exit For
                End If
            Next

            Return bDiscreteExistsInList
        End If
    End Function

    ''' <summary>
    ''' Toggles the amplification window, which is owned by this form, but only in the plfmod
    ''' display mode.
    ''' </summary>
    Private Sub MENU_plfmod_Amplification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MENU_plfmod_Amplification.Click
        If plfall_iDisplayMode <> eDisplaymode.plfmod Then Exit Sub
        If Form_plfmod_Amplification.Visible = True Then
            Form_plfmod_Amplification.Close()
        Else
            Form_plfmod_Amplification.Show(Me)
        End If
    End Sub

#End Region


#Region " Mesh -- Import / Export"
    ''' <summary>
    ''' Returns the first codec in the GDI+ decoder list whose FormatID equals the format's Guid, or
    ''' Nothing when no codec matches.
    ''' </summary>
    Private Function GetEncoder(ByVal format As Imaging.ImageFormat) As Imaging.ImageCodecInfo
        Dim codecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageDecoders()
        Dim codec As Imaging.ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region " Model Tree "

    ''' <summary>
    ''' Only file drops get the Copy effect. Other data keep the default effect, so the drop is
    ''' refused.
    ''' </summary>
    Private Sub VP_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles VP.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Only the first dropped file is used. Its type comes from the last six characters in upper
    ''' case, so "C:\a\m.plftmp" gives "PLFTMP". Unlike the command line, a dropped .pla file is not
    ''' opened.
    ''' </summary>
    Private Sub VP_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles VP.DragDrop
        Dim myFiles() As String
        myFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If Not myFiles Is Nothing AndAlso myFiles.Length > 0 Then
            Dim sFile As String = myFiles(0)
            ' The length check keeps Strings.Right from taking a whole short name. Files that do
            ' not exist are ignored silently.
            If sFile.Length > 7 AndAlso IO.File.Exists(sFile) = True Then
                Select Case UCase(Strings.Right(sFile, 6))
                    Case "PLFSIM", "PLFMOD", "PLFSRF", "PLFTDA", "PLFTMP"
                        plfall_Oeffnen(sFile, False)
                        VP.ToolBar.Visible = True
                        VP.CoordinateSystemIcon.Visible = True
                        VP.ViewCubeIcon.Visible = True
                        VP.Invalidate()
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash. For "C:\data\model.plfsim", InStrRev gives 8 and
    ''' the length is 20, so Right takes 12 characters and returns "model.plfsim". A name without a
    ''' backslash is returned unchanged, and forward slashes are not treated as separators.
    ''' </summary>
    Private Function plfall_GetFileWithoutDirectory(ByVal sFile As String) As String
        Dim iPosition As Integer = InStrRev(sFile, "\")
        If iPosition > 0 Then
            Dim sFileWithoutDirectory As String = Strings.Right(sFile, sFile.Length - iPosition)
            Return sFileWithoutDirectory
        End If
        Return sFile
    End Function

#End Region

#Region " PowerPoint "
    ''' <summary>
    ''' Renders the coordinate-system icon at size 40 and double scale, crops it to its non-white
    ''' pixels, and copies the result to the clipboard. It is then pasted into the current
    ''' PowerPoint slide at half size in the bottom-left corner. The original icon size is kept in i
    ''' and restored at the end.
    ''' </summary>
    Public Sub plfall_InsertCoordinateSystemToPPT()
        Me.VP.Invalidate()

        Dim BM As Bitmap
        Dim BMCha As Bitmap

        Dim i As Integer = Me.VP.CoordinateSystemIcon.Size
        VP.CoordinateSystemIcon.Size = 40
        VP.CompileUserInterfaceElements()
        Me.VP.Invalidate()

        Dim dFactor As Double = 2
        ' The capture rectangle runs from the viewport's left edge to the icon's right edge and
        ' from the icon's top down to the viewport's bottom. For example, icon bounds X=10, Y=500,
        ' W=80 on a 600-pixel-high viewport give (0, 500, 90, 100).
        Dim rect As Rectangle = VP.CoordinateSystemIcon.GetBounds(VP.Viewports(0))
        rect.Width += rect.X
        rect.X = 0
        rect.Height = VP.Height - rect.Y
        ' dFactor also sets the scaling used after the paste, 1/dFactor, so the shape returns to
        ' screen size.
        BM = VP.RenderToBitmap(rect, dFactor, False, True)

        ' Finds the bounding box of the non-background pixels; ToArgb of -1 is opaque white, which
        ' counts as background. Each row stops at its first non-white pixel from the left, and the
        ' smallest such x becomes xCha. The starting values (left at Width-1, top at Height-1,
        ' right and bottom at 0) let each search only move inward.
        Dim xCha As Integer = BM.Width - 1
        Dim yCha As Integer = 0
        Dim yChaM As Integer = BM.Height - 1
        Dim xMax As Integer = 0
        For y As Integer = 0 To BM.Height - 1
            For x As Integer = 0 To BM.Width - 1
                If BM.GetPixel(x, y).ToArgb <> -1 Then
                    If x < xCha Then
                        xCha = x
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        ' Rightmost non-white pixel over all rows, scanning each row from the right.
        For y As Integer = 0 To BM.Height - 1
            For x As Integer = BM.Width - 1 To 0 Step -1
                If BM.GetPixel(x, y).ToArgb <> -1 Then
                    If x > xMax Then
                        xMax = x
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        ' Topmost non-white pixel over all columns. It is stored in yChaM, while yCha below holds
        ' the bottom.
        For x As Integer = 0 To BM.Width - 1
            For y As Integer = 0 To BM.Height - 1
                If BM.GetPixel(x, y).ToArgb <> -1 Then
                    If y < yChaM Then
                        yChaM = y
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        ' Bottommost non-white pixel over all columns, scanning each column upward.
        For x As Integer = 0 To BM.Width - 1
            For y As Integer = BM.Height - 1 To 0 Step -1
                If BM.GetPixel(x, y).ToArgb <> -1 Then
                    If y > yCha Then
                        yCha = y
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        ' Widens the box by one pixel to the left and top, clamped at 0.
        xCha -= 1
        If xCha < 0 Then xCha = 0
        yChaM -= 1
        If yChaM < 0 Then yChaM = 0


        ' The +2 covers both edge pixels plus a margin. For example, xCha 5 becomes 4, and with
        ' xMax 60 the width is 58, which covers columns 4 to 61.
        BMCha = New Bitmap(xMax - xCha + 2, yCha - yChaM + 2)
        Using gr As Graphics = Graphics.FromImage(BMCha)
            ' The white fill keeps any part of the target that lies beyond the source bitmap
            ' white.
            gr.Clear(Color.White)

            Dim DestinationArea As New Rectangle(0, 0, BMCha.Width, BMCha.Height)
            Dim SourceArea As New Rectangle(xCha, yChaM, BMCha.Width, BMCha.Height)

            gr.DrawImage(BM, DestinationArea, SourceArea, GraphicsUnit.Pixel)
        End Using

        ' The clipboard must hold the image before PasteSpecial below reads it.
        Clipboard.SetImage(BMCha)
        BM.Dispose()

        Dim pptapp As Microsoft.Office.Interop.PowerPoint.Application



        Dim oPres As Microsoft.Office.Interop.PowerPoint.Presentation
        Dim oSlide As Microsoft.Office.Interop.PowerPoint.Slide

        'New Revision  00034 New Code
        Try
            ' Attaches to or starts PowerPoint. If this fails or no presentation is open, the
            ' icon's lighting is switched off and the method returns without pasting, leaving the
            ' image on the clipboard.
            pptapp = CType(CreateObject("Powerpoint.Application"), Microsoft.Office.Interop.PowerPoint.Application)
            pptapp.Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
            oPres = pptapp.ActivePresentation
        Catch ex As System.Exception
            VP.CoordinateSystemIcon.Lighting = False
            VP.Invalidate()
            Return
        End Try

        ' Uses the slide selected in the active window. If that fails, for example while a slide
        ' show is running, it uses the slide shown in the first slide-show window.
        Try
            oSlide = oPres.Slides(CType(pptapp.ActiveWindow.Selection.SlideRange.SlideNumber, Object))
        Catch ex As System.Exception
            oSlide = pptapp.SlideShowWindows(1).View.Slide
        End Try

        ' The image is pasted as a bitmap. The new shape is the last one in the collection, which
        ' is why index Count is used.
        oSlide.Shapes.PasteSpecial(Microsoft.Office.Interop.PowerPoint.PpPasteDataType.ppPasteBitmap, Microsoft.Office.Core.MsoTriState.msoFalse, , , , Microsoft.Office.Core.MsoTriState.msoFalse)
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape = oSlide.Shapes(oSlide.Shapes.Count)

        shp.Left = 0
        ' Scales to 1/dFactor = 0.5 of the original size, anchored at the top-left. Top must be
        ' computed after scaling because Height changes.
        shp.ScaleHeight(CSng((1 / (1 * dFactor))), Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromTopLeft)
        shp.ScaleWidth(CSng((1 / (1 * dFactor))), Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromTopLeft)

        shp.Top = oPres.PageSetup.SlideHeight - shp.Height

        ' Puts the icon back at its earlier size and recompiles the viewport's UI elements so the
        ' screen matches again.
        VP.CoordinateSystemIcon.Size = i
        VP.CompileUserInterfaceElements()
        Me.VP.Invalidate()

    End Sub
#End Region

#Region " frmSide"
    ''' <summary>
    ''' Closes the settings window and stops playback before opening. Unlike the drag-drop and
    ''' command-line paths, it passes an empty file name.
    ''' </summary>
    Private Sub TSMSide_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMSide_Open.Click
        If FormSettings.Visible Then FormSettings.Close()
        Me.VP.ToolBar.Buttons(5).Pushed = False
        ButtonPressed_PlayPause(False)
        plfall_Oeffnen("", False)
        VP.ToolBar.Visible = True
        VP.CoordinateSystemIcon.Visible = True
        VP.ViewCubeIcon.Visible = True
        VP.Invalidate()
    End Sub

    Private Sub TSMSide_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSMSide_Save.Click
        ' A .pla model is only written as a new .plfsim, so the .pla itself is left untouched.
        If plfall_iDisplayMode = eDisplaymode.pla Then TSMSide_SaveAs_Click(Nothing, Nothing) : Exit Sub
        ' The title loses the file name during the save and gets it back only after the writer for
        ' the current mode returns.
        Me.Text = synoBex
        Dim bWriteIsPossible As Boolean = True
        Try
            ' Only checks that the file can be written; it is not truncated, because Write_plfsrf
            ' reads header and body back from it. If the file cannot be opened or the path is
            ' empty, Save As runs instead and nothing else here happens.
            Using writer As New BinaryWriter(File.Open(plfall_sModelFile, FileMode.OpenOrCreate))
            End Using
        Catch ex As Exception
            bWriteIsPossible = False
        End Try
        If bWriteIsPossible = False Then
            TSMSide_SaveAs_Click(Nothing, Nothing)
            Exit Sub
        End If

        ' At most one of these branches matches the display mode. In any other mode nothing is
        ' written, but the title still shows the file.
        If plfall_iDisplayMode = eDisplaymode.plfsim Then plfsim_SaveFile(plfall_sModelFile)
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then Write_plfsrf(plfall_sModelFile)
        If plfall_iDisplayMode = eDisplaymode.plfmod Then Write_plfmod(plfall_sModelFile)
        If plfall_iDisplayMode = eDisplaymode.plftda Then Write_plftda(plfall_sModelFile)
        Me.Text = synoBex & " - " & plfall_sModelFile
    End Sub

#End Region


End Class
