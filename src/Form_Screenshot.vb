Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports devDept.Geometry

Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' Dialog that works directly on Form1's shared fields. It measures a capture rectangle, which it
''' stores as four border widths on Form1. It renders that part of the viewport into bitmaps and
''' sends them to the clipboard, to PowerPoint slides, or to numbered BMP files that ffmpeg turns
''' into a video. Load changes frame counts and result indices on Form1, and FormClosed puts the
''' frame counts back, so the two handlers belong together.
''' </summary>
Public Class Form_Screenshot
    ''' <summary>
    ''' Frame count Form1 had before this dialog changed it. Load overwrites the initial 8 with
    ''' Form1's value, and FormClosed writes it back.
    ''' </summary>
    Dim iDesiredFrames_Backup As Integer = 8
    Dim iBackupColorTheme As Form1.eColorTheme = Form1.eColorTheme.Dark
    ''' <summary>
    ''' Fills the video option lists from saved settings. When plfsim_FindScreenshotArea is set, it
    ''' measures how far the drawn model reaches and stores Form1's capture borders from that. It
    ''' then rewinds the displayed result and sizes the window.
    ''' </summary>
    Private Sub Form_Screenshot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Form1.Icon
        backup_iFrameNumberMAX = Form1.plfall_iFrameNumberMAX
        iDesiredFrames_Backup = Form1.plfall_iDesiredFrames
        Dim ii As Integer = 0
        Dim jj As Integer = 0
        Dim arr_Found() As Boolean

        'Löschen
        With ComboBox_Videoformat.Items
            .Clear()
            .Add("AVI")
            .Add("MP4")
        End With
        ' Saved settings are indices into the lists just filled: 0 is AVI and 1 is MP4 for the
        ' format, and 0, 1, 2 stand for scale factors 0.5, 1.0, 2.0. Erzeuge_Animation reads them
        ' back with the same meaning.
        ComboBox_Videoformat.SelectedIndex = My.Settings.plfall_Videoformat
        NumericUpDown_Dauer.Value = My.Settings.plfall_VideoDuration
        With ComboBox_Skalierung.Items
            .Clear()
            .Add("0.5")
            .Add("1.0")
            .Add("2.0")
        End With
        ComboBox_Skalierung.SelectedIndex = My.Settings.plfall_VideoScale
        ' Each tool window that is open gets its flag set and is hidden. The block at the end of
        ' Load shows again only those whose flag is set.
        If Form1.plfsim_FindScreenshotArea Then
            If Form_Groups.Visible Then bForm_Groups = True : Form_Groups.Visible = False
            If Form_plfsrf.Visible Then bForm_plfsrf = True : Form_plfsrf.Visible = False
            If Form_Results.Visible Then bForm_Results = True : Form_Results.Visible = False
            If FormForces.Visible Then bForm_Forces = True : FormForces.Visible = False
            If FormFRF.Visible Then bForm_FRF = True : FormFRF.Visible = False
            If FormVibration.Visible Then bForm_Vibration = True : FormVibration.Visible = False
        End If
        ' The area search and the result rewind apply only to these five display modes. plfsrf and
        ' plftmp enter this block, but no render branch in the loop below matches them, so no
        ' pixel is flagged for them.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftmp Then
            If Form1.plfsim_FindScreenshotArea Then

                ' The coordinate icon is hidden while scanning so its pixels do not widen the
                ' found area; it is shown again once the borders are stored.
                Form1.VP.CoordinateSystemIcon.Visible = False
                'Beschleunigen
                Form1.plfall_iDesiredFrames = 8
                ' Counters start from zero for every mode; in self-weight mode the frame number is
                ' set again just before the scan loop starts.
                Form1.plfsim_iSelfWeightFrameNumber = 0
                Form1.plfsim_iSelfWeightInterpolationNumber = 0
                ' A normal simulation is scanned starting from its first result, index 0.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
                    Form1.plfsim_iresult = 0
                End If
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then
                    Form1.plfsim_iSelfWeightFrameNumber = -1
                    Form1.plfsim_iSelfWeightFrameDirection = 1
                    Form1.plfsim_iSelfWeightInterpolationNumber = 0
                End If
                ' Modal results also start from index 0.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Form1.plfmod_iresult = 0

                Dim oBitmap0 As Bitmap
                ' Rendered only to learn the pixel size of the viewport image; the flag array and
                ' all the scans below use this width and height.
                oBitmap0 = Form1.VP.RenderToBitmap(1, False, True)
                Dim iWidth, jjj, iHeight As Integer
                iWidth = oBitmap0.Width
                iHeight = oBitmap0.Height

                ' One flag per pixel in row-major order, index = row × width + column; with width
                ' 800, column 10 of row 16 is index 12810. Flags from every render are combined
                ' and never cleared, so the result is the union of the model's extent over all
                ' results and frames scanned.
                ReDim arr_Found(iWidth * iHeight - 1)
                For ii = 0 To arr_Found.Length - 1 : arr_Found(ii) = False : Next

                Dim iMaxResult As Integer = 0
                ' Loop bound per mode: one pass per result for a normal simulation or for modal
                ' results, while the other modes keep 0 and take a single pass.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then iMaxResult = Form1.pla_arrResults.Length - 1
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then iMaxResult = Form1.plfmod_Results.Length - 1
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then iMaxResult = 0

                ' Self-weight mode replaces the bound with the result count, so the loop makes
                ' Length + 1 passes. Each pass scans one self-weight frame and then advances the
                ' frame number, starting from 0.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then iMaxResult = Form1.pla_arrResults.Length - 0 : Form1.plfsim_iSelfWeightFrameNumber = 0
                ' The area marker is switched off so that the renders being scanned do not include
                ' it.
                Form1.view_bShowScreenshotArea = False
                Form1.VP.Invalidate()
                For ii = 0 To iMaxResult
                    If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
                        ' Two poses are scanned per simulation result: frame 0 here and the middle
                        ' frame below. The flagged area therefore covers both poses.
                        Form1.plfall_iFrameNumber = 0
                        Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iFrameNumberMAX, False, False)
                        Form1.VP.Invalidate()
                        Form1.Refresh()
                        Me.Refresh()
                        Application.DoEvents()
                        Dim oBitmap1 As Bitmap
                        ' Renders into an off-screen bitmap of the viewport size; the Refresh and
                        ' DoEvents calls just before it let the newly chosen result be drawn
                        ' first.
                        oBitmap1 = Form1.VP.Viewports(0).RenderToBitmap(Form1.VP.Size, 1, False, True, False)
                        ' Only every iStepSize-th row is sampled, 8 by default. In each sampled
                        ' row, the first non-white pixel from the left and the first from the
                        ' right are flagged, and each scan stops there. That gives at most two
                        ' flags per row, which is all the border search needs.
                        For jj = 0 To iHeight - 1 Step iStepSize
                            For jjj = 0 To iWidth - 1 Step iStepSize
                                Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next

                            ' The right-hand scan starts at the last column and steps by
                            ' iStepSize. It samples columns width-1, width-9 and so on, not the
                            ' multiples of 8 used from the left.
                            For jjj = iWidth - 1 To 0 Step -1 * iStepSize
                                Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next
                        Next
                        ' Each render is disposed as soon as it has been scanned, because a new
                        ' bitmap is created for every pass and frame.
                        oBitmap1.Dispose()


                        ' Middle frame of the animation; with iFrameNumberMAX = 7 this is (7 + 1)
                        ' / 2 - 1 = 3.
                        Form1.plfall_iFrameNumber = (Form1.plfall_iFrameNumberMAX + 1) / 2 - 1
                        Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iFrameNumberMAX, False, False)
                        Form1.VP.Invalidate()
                        Form1.Refresh()
                        Me.Refresh()
                        Application.DoEvents()
                        Dim oBitmap2 As Bitmap
                        oBitmap2 = Form1.VP.Viewports(0).RenderToBitmap(Form1.VP.Size, 1, False, True, False)
                        For jj = 0 To iHeight - 1 Step iStepSize
                            For jjj = 0 To iWidth - 1 Step iStepSize
                                Dim pixelColor2 As Color = oBitmap2.GetPixel(jjj, jj)
                                If pixelColor2.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next

                            For jjj = iWidth - 1 To 0 Step -1 * iStepSize
                                Dim pixelColor2 As Color = oBitmap2.GetPixel(jjj, jj)
                                If pixelColor2.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next
                        Next
                        oBitmap2.Dispose()
                    End If
                    If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                        ' Modal results are scanned over 9 frames, 0 to 8, with the frame maximum
                        ' temporarily set to 8. The previous maximum is restored after the frame
                        ' loop.
                        Dim iTmp_Backup As Integer = Form1.plfall_iFrameNumberMAX
                        Form1.plfall_iFrameNumberMAX = 8
                        For iFrame = 0 To Form1.plfall_iFrameNumberMAX
                            Form1.plfall_iFrameNumber = iFrame
                            Form1.plfmod_ShowResults_perFrame()
                            Form1.VP.Invalidate()
                            Form1.Refresh()
                            Me.Refresh()
                            Application.DoEvents()
                            Dim oBitmap1 As Bitmap
                            oBitmap1 = Form1.VP.Viewports(0).RenderToBitmap(Form1.VP.Size, 1, False, True, False)
                            For jj = 0 To iHeight - 1 Step iStepSize
                                For jjj = 0 To iWidth - 1 Step iStepSize
                                    Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                    If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                        arr_Found(jj * iWidth + jjj) = True
                                        Exit For
                                    End If
                                Next

                                For jjj = iWidth - 1 To 0 Step -1 * iStepSize
                                    Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                    If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                        arr_Found(jj * iWidth + jjj) = True
                                        Exit For
                                    End If
                                Next
                            Next
                            oBitmap1.Dispose()
                        Next
                        Form1.plfall_iFrameNumberMAX = iTmp_Backup
                    End If
                    ' plftda shows a single state, which is scanned once through the same
                    ' per-frame display call used for modal results.
                    If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
                        Form1.plfmod_ShowResults_perFrame()
                        Form1.VP.Invalidate()
                        Form1.Refresh()
                        Me.Refresh()
                        Application.DoEvents()
                        Dim oBitmap1 As Bitmap
                        oBitmap1 = Form1.VP.Viewports(0).RenderToBitmap(Form1.VP.Size, 1, False, True, False)
                        For jj = 0 To iHeight - 1 Step iStepSize
                            For jjj = 0 To iWidth - 1 Step iStepSize
                                Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next

                            For jjj = iWidth - 1 To 0 Step -1 * iStepSize
                                Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next
                        Next
                        oBitmap1.Dispose()
                    End If
                    ' Self-weight pass: first scan the frame already on screen, then draw the
                    ' frame for the current number and advance that number. The next pass
                    ' therefore scans the following frame.
                    If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then
                        Form1.VP.Invalidate()
                        Form1.Refresh()
                        Me.Refresh()
                        Application.DoEvents()
                        Dim oBitmap1 As Bitmap
                        oBitmap1 = Form1.VP.Viewports(0).RenderToBitmap(Form1.VP.Size, 1, False, True, False)
                        For jj = 0 To iHeight - 1 Step iStepSize
                            For jjj = 0 To iWidth - 1 Step iStepSize
                                Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next

                            For jjj = iWidth - 1 To 0 Step -1 * iStepSize
                                Dim pixelColor1 As Color = oBitmap1.GetPixel(jjj, jj)
                                If pixelColor1.ToArgb() <> Color.White.ToArgb() Then
                                    arr_Found(jj * iWidth + jjj) = True
                                    Exit For
                                End If
                            Next
                        Next
                        oBitmap1.Dispose()
                        Form1.plfsim_ShowSelfWeightFrame(False, False)
                        Form1.plfsim_iSelfWeightFrameNumber = Form1.plfsim_iSelfWeightFrameNumber + 1
                        Form1.VP.Invalidate()
                        Form1.Refresh()
                        Me.Refresh()
                    Else
                        ' The other modes move on to the next result for the next pass; plftda
                        ' stays on its single state.
                        If Form1.plfall_iDisplayMode <> Form1.eDisplaymode.plftda Then Form1.ButtonPressed_NextRes()
                        Form1.VP.Invalidate()
                        Form1.Refresh()
                        Me.Refresh()
                    End If

                Next
                'SW right
                Dim iBorderRight As Integer = iWidth
                'SW left
                Dim iBorderLeft As Integer = iWidth
                'SW down
                Dim iBorderBottom As Integer = iHeight
                'SW up
                Dim iBorderTop As Integer = iHeight
                ' The leftmost flagged column over all rows becomes the left border width.
                For jjj = 0 To iWidth - 1
                    For jj = 0 To iHeight - 1
                        If arr_Found(jj * iWidth + jjj) = True Then
                            If jjj < iBorderLeft Then
                                iBorderLeft = jjj
                            End If
                        End If
                    Next
                Next
                ' The right border becomes width minus the rightmost flagged column. It starts at
                ' width, so the first test reads jjj > 0, and each larger flagged column shrinks
                ' it further. With width 800 and a rightmost flag at column 650, the border is 800
                ' - 650 = 150.
                For jjj = 0 To iWidth - 1
                    For jj = 0 To iHeight - 1
                        If arr_Found(jj * iWidth + jjj) = True Then
                            If jjj > (iWidth - iBorderRight) Then
                                iBorderRight = iWidth - jjj
                            End If
                        End If
                    Next
                Next
                ' The smallest flagged row index becomes iBorderBottom; CaptureScreen uses this
                ' value as the Y start of its render rectangle.
                For jjj = 0 To iWidth - 1
                    For jj = 0 To iHeight - 1
                        If arr_Found(jj * iWidth + jjj) = True Then
                            If jj < iBorderBottom Then
                                iBorderBottom = jj
                            End If
                        End If
                    Next
                Next
                ' iBorderTop becomes height minus the largest flagged row, mirroring the right
                ' border. If no pixel was flagged at all, all four borders keep their start values
                ' of the full width or height.
                For jjj = 0 To iWidth - 1
                    For jj = 0 To iHeight - 1
                        If arr_Found(jj * iWidth + jjj) = True Then
                            If jj > (iHeight - iBorderTop) Then
                                iBorderTop = iHeight - jj
                            End If
                        End If
                    Next
                Next
                ' An 8-pixel margin is kept around the content, and negative results are clamped
                ' to 0. A left border of 100 becomes 92, while one of 5 becomes 0.
                Form1.view_iScreenshot_BorderTop = iBorderTop - 8
                Form1.view_iScreenshot_BorderBottom = iBorderBottom - 8
                Form1.view_iScreenshot_BorderLeft = iBorderLeft - 8
                Form1.view_iScreenshot_BorderRight = iBorderRight - 8
                If Form1.view_iScreenshot_BorderTop < 0 Then Form1.view_iScreenshot_BorderTop = 0
                If Form1.view_iScreenshot_BorderBottom < 0 Then Form1.view_iScreenshot_BorderBottom = 0
                If Form1.view_iScreenshot_BorderLeft < 0 Then Form1.view_iScreenshot_BorderLeft = 0
                If Form1.view_iScreenshot_BorderRight < 0 Then Form1.view_iScreenshot_BorderRight = 0

                Form1.VP.CoordinateSystemIcon.Visible = True
                Form1.VP.Invalidate()
            End If
            ' The marker is shown from here on in all five modes, including when the area search
            ' was skipped.
            Form1.view_bShowScreenshotArea = True
            Form1.VP.Invalidate()

            ' The shown result is rewound: the index is parked at -1 before calling
            ' ButtonPressed_NextRes, the same call the scan loop used to move between results.
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
                Form1.plfsim_iresult = -1
                Form1.ButtonPressed_NextRes()
            End If
            ' Self-weight counters are reset, and plfsim_SelfWeightNextRes is called with the
            ' interpolation number set to -1 and the frame at 0 moving forward.
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then
                Form1.plfsim_iresult = -1
                Form1.plfsim_iSelfWeightFrameNumber = 0
                Form1.plfsim_iSelfWeightFrameDirection = 1
                Form1.plfsim_iSelfWeightInterpolationNumber = -1
                Form1.plfsim_SelfWeightNextRes()
                Form1.VP.Invalidate()
                Form1.Refresh()
                Me.Refresh()
            End If
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                Form1.plfmod_iresult = -1
                Form1.ButtonPressed_NextRes()
            End If

            Form1.VP.Invalidate()
            Form1.Refresh()
            Me.Refresh()
        End If
        ' Only the tool windows that were hidden at the start of Load are shown again.
        If Form1.plfsim_FindScreenshotArea Then
            If bForm_Groups Then Form_Groups.Visible = True
            If bForm_plfsrf Then Form_plfsrf.Visible = True
            If bForm_Results Then Form_Results.Visible = True
            If bForm_Forces Then FormForces.Visible = True
            If bForm_FRF Then FormFRF.Visible = True
            If bForm_Vibration Then FormVibration.Visible = True
        End If

        With Form1
            ' A position stored by FormClosing is reused as it is. Otherwise the form starts
            ' centred on its parent at its minimum size. It is then widened so the OK button plus
            ' plfall_WindowMargin fits, and that size becomes the new minimum.
            If .Position_FormSreenshot.IsValid = True Then
                Me.Width = .Position_FormSreenshot.Width
                Me.Height = .Position_FormSreenshot.Height
                Me.Location = New System.Drawing.Point(.Position_FormSreenshot.Left, .Position_FormSreenshot.Top)
                Me.StartPosition = FormStartPosition.Manual
            Else
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent
                Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + .plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + .plfall_WindowMargin)
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Frame maximum Form1 had when Load ran. FormClosed restores it after Load's scan and
    ''' Erzeuge_Animation have overwritten it.
    ''' </summary>
    Dim backup_iFrameNumberMAX As Integer
    ''' <summary>
    ''' Undoes the frame settings changed by Load and Erzeuge_Animation, then hands control back to
    ''' Form1 through view_Screenshot_End.
    ''' </summary>
    Private Sub Form_Screenshot_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Form1.plfall_iDesiredFrames = iDesiredFrames_Backup
        Form1.plfall_iFrameNumberMAX = backup_iFrameNumberMAX
        Form1.view_Screenshot_End()
    End Sub

    ''' <summary>
    ''' Flags for the three view slots chosen by RB_View1 to RB_View3. GetTargetAreaFromPPT sets a
    ''' flag when it has read a slide picture's crop and placement, and Screenshot applies the
    ''' stored values only while the flag is True.
    ''' </summary>
    Dim View1_bFormatused As Boolean = False
    Dim View2_bFormatused As Boolean = False
    Dim View3_bFormatused As Boolean = False
    ''' <summary>
    ''' Camera slots filled by CB_SaveView_Click. The matching bCameraUsed flag stops RestoreView
    ''' from applying a camera that was never saved.
    ''' </summary>
    Dim View1_Camera As New Camera
    Dim View2_Camera As New Camera
    Dim View3_Camera As New Camera

    Dim View1_bCameraUsed As Boolean = False
    Dim View2_bCameraUsed As Boolean = False
    Dim View3_bCameraUsed As Boolean = False

    Const msoTrue As Integer = -1

    ''' <summary>
    ''' Placement in points and crop values read from a PowerPoint shape, one set per view slot,
    ''' which are copied onto each newly pasted picture.
    ''' </summary>
    Dim View1_dLeft As Double
    Dim View1_dTop As Double
    Dim View1_dWidth As Double
    Dim View1_dHeight As Double
    Dim View1_dCropTop As Double
    Dim View1_dCropBottom As Double
    Dim View1_dCropLeft As Double
    Dim View1_dCropRight As Double
    Dim View2_dLeft As Double
    Dim View2_dTop As Double
    Dim View2_dWidth As Double
    Dim View2_dHeight As Double
    Dim View2_dCropTop As Double
    Dim View2_dCropBottom As Double
    Dim View2_dCropLeft As Double
    Dim View2_dCropRight As Double
    Dim View3_dLeft As Double
    Dim View3_dTop As Double
    Dim View3_dWidth As Double
    Dim View3_dHeight As Double
    Dim View3_dCropTop As Double
    Dim View3_dCropBottom As Double
    Dim View3_dCropLeft As Double
    Dim View3_dCropRight As Double

    Dim bIsTransparent As Boolean
    ''' <summary>
    ''' Set in Load for each tool window hidden during the area search, and read at the end of Load
    ''' to show those windows again.
    ''' </summary>
    Dim bForm_Groups As Boolean = False
    Dim bForm_plfsrf As Boolean = False
    Dim bForm_Results As Boolean = False
    Dim bForm_Forces As Boolean = False
    Dim bForm_FRF As Boolean = False
    Dim bForm_Vibration As Boolean = False
    ''' <summary>
    ''' Pixel stride of the area search in Load, used both down the rows and along the columns.
    ''' </summary>
    Dim iStepSize As Integer = 8

    ''' <summary>
    ''' Renders only the capture rectangle defined by Form1's four border widths into a new bitmap,
    ''' which the caller must dispose. The rectangle is widened to a multiple of iMargin pixels. The
    ''' output size is scaled by dFactor and rounded down to even numbers.
    ''' </summary>
    Public Function CaptureScreen(Optional dFactor As Double = 1) As Bitmap
        Dim iMargin, iWidth, iHeight As Integer
        iWidth = Form1.VP.Width - Form1.view_iScreenshot_BorderLeft - Form1.view_iScreenshot_BorderRight
        iHeight = Form1.VP.Height - Form1.view_iScreenshot_BorderTop - Form1.view_iScreenshot_BorderBottom
        Dim iMarginHorizontal As Integer = 0
        Dim iMarginVertical As Integer = 0
        ' Block size is 16 pixels, or 32 at factor 0.5 so that the halved width is still a
        ' multiple of 16.
        iMargin = 16
        If dFactor = 0.5 Then iMargin = 32
        If dFactor = 2 Then iMargin = 16
        'Horizontal Margin berechnen
        If iWidth Mod iMargin <> 0 Then
            ' The width is rounded up to the next multiple, and the rectangle is shifted left by
            ' half the extra. At factor 0.5 with width 1000: 1000 mod 32 = 8, so the width becomes
            ' 32 × 32 = 1024, the shift is 12, and the output width is 512.
            Dim iWidthTmp As Integer = iWidth
            iWidth = (1 + iWidth \ iMargin) * iMargin
            iMarginHorizontal = (iWidth - iWidthTmp) \ 2
        End If
        'Vertical Margin berechnen
        If iHeight Mod iMargin <> 0 Then
            ' The height is rounded up to a multiple of iMargin in the same way.
            Dim iHeightTmp = iHeight
            iHeight = (1 + iHeight \ iMargin) * iMargin
            iMarginVertical = (iHeight - iHeightTmp) \ 2
        End If
        Dim rc As New RectangleF(Form1.view_iScreenshot_BorderLeft - iMarginHorizontal, Form1.view_iScreenshot_BorderBottom, iWidth, iHeight)
        ' The scaled value is rounded and then cut down to an even number: 1008 × 0.5 = 504 stays
        ' 504, while an odd 505 would become 504.
        iWidth = (CInt(dFactor * iWidth) \ 2) * 2 'Sicherstellung das dFactor ein ganzzahligen Wert ergibt
        iHeight = (CInt(dFactor * iHeight) \ 2) * 2
        Dim sz As New Size(iWidth, iHeight)
        ' The marker and coordinate icon are hidden only for this render and are shown again
        ' before returning.
        Form1.view_bShowScreenshotArea = False
        Form1.VP.CoordinateSystemIcon.Visible = False
        Dim oBitmap As Bitmap = Form1.VP.Viewports(0).RenderToBitmap(rc, sz, 1, False, True, False)
        Form1.view_bShowScreenshotArea = True
        Form1.VP.CoordinateSystemIcon.Visible = True
        Return oBitmap
    End Function

    ''' <summary>
    ''' Pastes the current capture into the active slide and leaves PowerPoint in front.
    ''' </summary>
    Private Sub CB_PPT_Click(sender As Object, e As EventArgs) Handles CB_PPT.Click
        ScreenshotAndDispose(False, False)
    End Sub

    ''' <summary>
    ''' Captures, pastes, and disposes the capture even when Screenshot throws. Screenshot itself
    ''' returns quietly when PowerPoint or a slide cannot be reached.
    ''' </summary>
    Private Sub ScreenshotAndDispose(ByVal bNextPage As Boolean, ByVal bNextResult As Boolean)
        Dim oBmp As Bitmap = CaptureScreen()
        Try
            Screenshot(bNextPage, bNextResult, oBmp)
        Finally
            oBmp.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Puts bmp on the clipboard and pastes it as a non-linked bitmap into a slide. It uses the
    ''' slide of the current selection in PowerPoint's active window, or else the slide shown in the
    ''' first slide show window. It then applies the stored slot format, may add a title, and either
    ''' brings PowerPoint forward or moves on to the next slide.
    ''' </summary>
    Public Sub Screenshot(ByVal bNextPage As Boolean, ByVal bNextResult As Boolean, ByRef bmp As Bitmap)
        Clipboard.SetImage(bmp)
        Dim oShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim objPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
        Dim objSlide As Microsoft.Office.Interop.PowerPoint.Slide
        Dim oPpt As Microsoft.Office.Interop.PowerPoint.Application
        Try
            ' Any failure here, such as no open presentation, ends the call with the image left on
            ' the clipboard.
            oPpt = CreateObject("Powerpoint.Application")
            oPpt.Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
            objPresentation = oPpt.ActivePresentation
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            ' If no slide can be taken from the active window's selection, the slide being shown
            ' in the first slide show window is used. If both fail, the call returns without
            ' pasting.
            objSlide = objPresentation.Slides(oPpt.ActiveWindow.Selection.SlideRange.SlideNumber)
        Catch ex As Exception
            Try
                objSlide = oPpt.SlideShowWindows(1).View.Slide
            Catch ex2 As Exception
                Exit Sub
            End Try
        End Try
        objSlide.Shapes.PasteSpecial(DataType:=Microsoft.Office.Interop.PowerPoint.PpPasteDataType.ppPasteBitmap,
                                     Link:=Microsoft.Office.Core.MsoTriState.msoFalse)
        ' The pasted picture is the last shape in the collection. Sending it behind all other
        ' shapes keeps existing text and labels visible on top.
        oShape = objSlide.Shapes(objSlide.Shapes.Count)
        oShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
        ' When the checked view slot has a stored format, the picture takes that crop and
        ' placement. Repeated pastes therefore land in the same frame on every slide.
        If RB_View1.Checked = True And View1_bFormatused = True Then
            oShape.PictureFormat.CropTop = View1_dCropTop
            oShape.PictureFormat.CropBottom = View1_dCropBottom
            oShape.PictureFormat.CropLeft = View1_dCropLeft
            oShape.PictureFormat.CropRight = View1_dCropRight
            oShape.Left = View1_dLeft
            oShape.Top = View1_dTop
            oShape.Width = View1_dWidth
            oShape.Height = View1_dHeight
        End If
        If RB_View2.Checked = True And View2_bFormatused = True Then
            oShape.PictureFormat.CropTop = View2_dCropTop
            oShape.PictureFormat.CropBottom = View2_dCropBottom
            oShape.PictureFormat.CropLeft = View2_dCropLeft
            oShape.PictureFormat.CropRight = View2_dCropRight
            oShape.Left = View2_dLeft
            oShape.Top = View2_dTop
            oShape.Width = View2_dWidth
            oShape.Height = View2_dHeight
        End If
        If RB_View3.Checked = True And View3_bFormatused = True Then
            oShape.PictureFormat.CropTop = View3_dCropTop
            oShape.PictureFormat.CropBottom = View3_dCropBottom
            oShape.PictureFormat.CropLeft = View3_dCropLeft
            oShape.PictureFormat.CropRight = View3_dCropRight
            oShape.Left = View3_dLeft
            oShape.Top = View3_dTop
            oShape.Width = View3_dWidth
            oShape.Height = View3_dHeight
        End If
        ' For a simulation with colours on, a result whose name ends in HZ (in any letter case)
        ' gets a bold title at the top of the slide: "Schwingungsform bei" followed by the name.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim AndAlso Form1.plfsim_FEColors = True Then
            If Strings.Right(UCase(Form1.pla_arrResults(Form1.plfsim_iresult).Name), 2) = "HZ" Then
                Dim oText As Microsoft.Office.Interop.PowerPoint.Shape
                oText = objSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 133.5, 0, 586.75, 58.37504)
                oText.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                oText.TextFrame.TextRange.Text = "Schwingungsform bei " & Form1.pla_arrResults(Form1.plfsim_iresult).Name
                oText.IncrementTop(0)
                oText.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oText.TextFrame.TextRange.Font.Name = "Arial Narrow"
                oText.TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                oText.TextFrame.TextRange.Font.Size = 20
                oText.TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                oText.TextFrame.TextRange.ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignLeft
                ' Margins are centimetres converted at 28.35 points per cm; for example 0.4 ×
                ' 28.35 = 11.34 pt left and right.
                oText.TextFrame.MarginBottom = 0.2 * 28.35
                oText.TextFrame.MarginTop = 0.13 * 28.35
                oText.TextFrame.MarginRight = 0.4 * 28.35
                oText.TextFrame.MarginLeft = 0.4 * 28.35
                ' An RGB value of 0 gives black text.
                oText.TextFrame.TextRange.Font.Color.RGB = 0
            End If
        End If
        ' Single paste: PowerPoint is brought forward and maximised. Series paste: the next slide,
        ' if there is one, is selected in the editing window, and if selecting fails the slide
        ' show advances instead. On the last slide nothing moves.
        If bNextPage = False Then
            oPpt.Activate()
            oPpt.WindowState = Microsoft.Office.Interop.PowerPoint.PpWindowState.ppWindowMaximized
            oPpt.Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
        Else
            Dim iNextSlide As Integer
            iNextSlide = objSlide.SlideIndex + 1
            If iNextSlide <= objPresentation.Slides.Count Then
                Try
                    objSlide = objPresentation.Slides(iNextSlide)
                    objPresentation.Slides(iNextSlide).Select()
                Catch
                    oPpt.SlideShowWindows(1).View.Next()
                    objSlide = oPpt.SlideShowWindows(1).View.Slide
                End Try
            End If
            ' Optionally steps Form1 on to its next result for the caller's next capture.
            If bNextResult Then Form1.ButtonPressed_NextRes()
        End If
    End Sub
    ''' <summary>
    ''' Reads the crop and placement of the single shape selected in PowerPoint and stores them in
    ''' the checked view slot. With no selection or with several shapes selected, zeros and
    ''' bFormatused = False are stored, which clears that slot's format.
    ''' </summary>
    Public Sub GetTargetAreaFromPPT()
        Dim dCropTop As Double = 0
        Dim dCropBottom As Double = 0
        Dim dCropLeft As Double = 0
        Dim dCropRight As Double = 0
        Dim dLeft As Double = 0
        Dim dTop As Double = 0
        Dim dWidth As Double = 0
        Dim dHeight As Double = 0
        Dim bUsed As Boolean = False
        Dim objPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
        Dim objSlide As Microsoft.Office.Interop.PowerPoint.Slide
        Dim oPpt As Microsoft.Office.Interop.PowerPoint.Application
        Try
            oPpt = CreateObject("Powerpoint.Application")
            objPresentation = oPpt.ActivePresentation
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            objSlide = objPresentation.Slides(oPpt.ActiveWindow.Selection.SlideRange.SlideNumber)
        Catch ex As Exception
            objSlide = oPpt.SlideShowWindows(1).View.Slide
        End Try
        ' Values are read only when the selection is exactly one shape.
        If oPpt.ActiveWindow.Selection.Type <> Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone Then
            If oPpt.ActiveWindow.Selection.ShapeRange.Count = 1 Then
                dCropTop = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).PictureFormat.CropTop
                dCropBottom = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).PictureFormat.CropBottom
                dCropLeft = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).PictureFormat.CropLeft
                dCropRight = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).PictureFormat.CropRight
                dLeft = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).Left
                dTop = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).Top
                dWidth = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).Width
                dHeight = oPpt.ActiveWindow.Selection.ShapeRange.Item(1).Height
                bUsed = True
            End If
        End If
        If RB_View1.Checked Then
            View1_dLeft = dLeft
            View1_dTop = dTop
            View1_dWidth = dWidth
            View1_dHeight = dHeight
            View1_dCropTop = dCropTop
            View1_dCropBottom = dCropBottom
            View1_dCropLeft = dCropLeft
            View1_dCropRight = dCropRight
            View1_bFormatused = bUsed
        End If
        If RB_View2.Checked Then
            View2_dLeft = dLeft
            View2_dTop = dTop
            View2_dWidth = dWidth
            View2_dHeight = dHeight
            View2_dCropTop = dCropTop
            View2_dCropBottom = dCropBottom
            View2_dCropLeft = dCropLeft
            View2_dCropRight = dCropRight
            View2_bFormatused = bUsed
        End If
        If RB_View3.Checked Then
            View3_dLeft = dLeft
            View3_dTop = dTop
            View3_dWidth = dWidth
            View3_dHeight = dHeight
            View3_dCropTop = dCropTop
            View3_dCropBottom = dCropBottom
            View3_dCropLeft = dCropLeft
            View3_dCropRight = dCropRight
            View3_bFormatused = bUsed
        End If
    End Sub
    Private Sub CB_PPTZielbereich_Click(sender As Object, e As EventArgs) Handles CB_PPTZielbereich.Click
        GetTargetAreaFromPPT()
    End Sub

    Private Sub CB_KoordinatensystemPPT_Click(sender As Object, e As EventArgs) Handles CB_CS.Click
        Form1.plfall_InsertCoordinateSystemToPPT()
    End Sub

    ''' <summary>
    ''' Checks write access to the model file's folder by writing a test file there and deleting it.
    ''' When the write fails it shows a localized access-denied message and returns False. A failed
    ''' delete is ignored and does not change the result.
    ''' </summary>
    Private Function DirectoryAccessible() As Boolean
        DirectoryAccessible = True
        Dim strFile As String = Path.Combine(Path.GetDirectoryName(Form1.plfall_sModelFile), "p1l2a3n4l5a6u7f8V9I0E1W2_WritePermissionTest.txt")
        Try
            System.IO.File.WriteAllText(strFile, "Write permission test")
        Catch ex As Exception
            DirectoryAccessible = False
        End Try
        Try
            If System.IO.File.Exists(strFile) Then System.IO.File.Delete(strFile)
        Catch ex As Exception
        End Try
        If DirectoryAccessible = False Then
            If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
                MessageBox.Show("Zugriff verweigert!", Form1.synoBex, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Else
                MessageBox.Show("Access denied!", Form1.synoBex, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If
        End If
    End Function
    ''' <summary>
    ''' Both forms stay disabled while frames are rendered and encoded, so clicks cannot change the
    ''' view in the middle of a video.
    ''' </summary>
    Private Sub CB_Animation_Click(sender As Object, e As EventArgs) Handles CB_Animation.Click
        If DirectoryAccessible() = False Then Exit Sub
        Me.Enabled = False
        Form1.Enabled = False
        Erzeuge_Animation()
        Me.Enabled = True
        Form1.Enabled = True

    End Sub

    ''' <summary>
    ''' Makes one video of the current result. It saves the dialog's options, renders every frame
    ''' into pvanimNNNN.bmp files in the model folder, and runs ffmpeg to build an AVI, optionally
    ''' re-encoding it to MP4. Afterwards it deletes the images. Only plfsim, with or without
    ''' self-weight, and plfmod produce anything.
    ''' </summary>
    Sub Erzeuge_Animation()
        My.Settings.plfall_Videoformat = ComboBox_Videoformat.SelectedIndex
        My.Settings.plfall_VideoDuration = NumericUpDown_Dauer.Value
        My.Settings.plfall_VideoScale = ComboBox_Skalierung.SelectedIndex
        ' The frame count is duration × 30; for example, 4 s gives 120 desired frames and an
        ' iFrameNumberMAX of 119.
        Form1.plfall_iDesiredFrames = My.Settings.plfall_VideoDuration * 30
        Form1.plfall_iFrameNumberMAX = Form1.plfall_iDesiredFrames - 1
        ' The first two terms together cover plfsim in both self-weight states, so the condition
        ' amounts to plfsim or plfmod.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Or (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True) Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            Dim strModelPath, strModelFile, strResultFile, strAviFile, strAviFormat, strShellCommand As String
            Dim iFrameFirst, iErzeugeBilder_Limit, iFrameAver As Integer
            Dim strFrameMax As String
            Dim iFrames As Integer
            ' Splits plfall_sModelFile at the last backslash. The folder keeps its trailing
            ' backslash, and the file name loses everything from its last dot, so dir\model.ext
            ' gives dir\ and model.
            strModelPath = Strings.Left(Form1.plfall_sModelFile, InStrRev(Form1.plfall_sModelFile, "\"))
            strModelFile = Strings.Right(Form1.plfall_sModelFile, Form1.plfall_sModelFile.Length - InStrRev(Form1.plfall_sModelFile, "\"))
            strModelFile = Strings.Left(strModelFile, InStrRev(strModelFile, ".") - 1)
            'Pfad ffmpeg.exe festlegen
            Dim strPathFFMPEG As String = ""
            ' ffmpeg.exe is looked for in the model folder, then the application folder, then one
            ' fixed folder, and the first hit is used. If none has it, a localized message is
            ' shown and no video is made.
            strPathFFMPEG = strModelPath
            If System.IO.File.Exists(strPathFFMPEG + "ffmpeg.exe") = False Then
                strPathFFMPEG = Application.StartupPath & "\"
                If System.IO.File.Exists(strPathFFMPEG + "ffmpeg.exe") = False Then
                    strPathFFMPEG = "D:\01_renlania_Netzlaufwerk\63_synoBex\"
                    If System.IO.File.Exists(strPathFFMPEG + "ffmpeg.exe") = False Then
                        Dim strMsgBox As String
                        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
                            strMsgBox = "ffmpeg.exe befindet sich weder im renlania/VIEW- noch im Modellverzeichnis!"
                        Else
                            strMsgBox = "ffmpeg.exe can not be found in the directory of renlania/VIEW or the model file!"
                        End If
                        MsgBox(strMsgBox, MsgBoxStyle.Exclamation, "renlania/VIEW")
                        Exit Sub
                    End If
                End If
            End If
            Dim strResult As String = ""
            Dim iStringLength As Integer = 0
            Dim iStringLengthMax As Integer = 0
            Dim arr_ResultLength As New List(Of Integer)
            ' Filenamen zusammenbasteln
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
                ' For each result, the number in front of the unit is extracted: trim, turn commas
                ' and dots into underscores, remove spaces, remove HZ, and keep the part before
                ' the first underscore. So "5,2 Hz" gives 5 and "125.0 Hz" gives 125. Numeric
                ' parts record their length and all others record 0.
                For ii = 0 To Form1.pla_arrResults.Length - 1
                    strResult = Trim(Form1.pla_arrResults(ii).Name)
                    strResult = Replace(strResult, ",", "_")
                    strResult = Replace(strResult, ".", "_")
                    strResult = Replace(strResult, " ", "")
                    strResult = Replace(UCase(strResult), "HZ", "")
                    If InStr(strResult, "_") > 0 Then
                        strResult = Strings.Left(strResult, InStr(strResult, "_") - 1)
                    End If
                    iStringLength = 0
                    If IsNumeric(strResult) Then
                        iStringLength = strResult.Length
                        If iStringLength > iStringLengthMax Then
                            iStringLengthMax = iStringLength
                        End If
                    End If
                    arr_ResultLength.Add(iStringLength)
                Next
                ' Lengths become padding counts against the longest one. With 5 and 125 the
                ' longest is 3, so the padding is 2 and 0; results without a number keep 0.
                For ii = 0 To arr_ResultLength.Count - 1
                    If arr_ResultLength(ii) > 0 Then arr_ResultLength(ii) = iStringLengthMax - arr_ResultLength(ii)
                Next
            End If
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                For ii = 0 To Form1.plfmod_Results.Length - 1
                    strResult = Trim(Form1.plfmod_Results(ii).Name)
                    strResult = Replace(strResult, ",", "_")
                    strResult = Replace(strResult, ".", "_")
                    strResult = Replace(strResult, " ", "")
                    strResult = Replace(UCase(strResult), "HZ", "")
                    If InStr(strResult, "_") > 0 Then
                        strResult = Strings.Left(strResult, InStr(strResult, "_") - 1)
                    End If
                    iStringLength = 0
                    If IsNumeric(strResult) Then
                        iStringLength = strResult.Length
                        If iStringLength > iStringLengthMax Then
                            iStringLengthMax = iStringLength
                        End If
                    End If
                    arr_ResultLength.Add(iStringLength)
                Next
                For ii = 0 To arr_ResultLength.Count - 1
                    If arr_ResultLength(ii) > 0 Then arr_ResultLength(ii) = iStringLengthMax - arr_ResultLength(ii)
                Next
            End If
            ' Default image limit: one image per frame index below iFrameNumberMAX.
            strFrameMax = "000"
            iErzeugeBilder_Limit = Form1.plfall_iFrameNumberMAX
            ' Self-weight videos start at frame 0 moving forward. iresult becomes the load case
            ' whose iframe matches the current frame, and iresult2 the one for the next frame. If
            ' nothing matches, iresult keeps its earlier value and iresult2 equals it.
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then
                Form1.plfsim_iSelfWeightFrameNumber = 0
                Form1.plfsim_iSelfWeightFrameDirection = 1
                Form1.plfsim_iSelfWeightInterpolationNumber = 0
                For ii = 0 To Form1.plfsim_SelfWeightLoadCase.Count - 1
                    Dim struc_SelfWeightLoadCase As Form1.struc_SelfWeightLoadCase
                    struc_SelfWeightLoadCase = Form1.plfsim_SelfWeightLoadCase(ii)
                    If struc_SelfWeightLoadCase.iframe = Form1.plfsim_iSelfWeightFrameNumber Then
                        Form1.plfsim_iresult = ii
                    End If
                Next
                Form1.plfsim_iresult2 = Form1.plfsim_iresult
                For ii = 0 To Form1.plfsim_SelfWeightLoadCase.Count - 1
                    Dim struc_SelfWeightLoadCase As Form1.struc_SelfWeightLoadCase
                    struc_SelfWeightLoadCase = Form1.plfsim_SelfWeightLoadCase(ii)
                    If struc_SelfWeightLoadCase.iframe = Form1.plfsim_iSelfWeightFrameNumber + Form1.plfsim_iSelfWeightFrameDirection Then
                        Form1.plfsim_iresult2 = ii
                    End If
                Next
                Form1.plfsim_ShowSelfWeightFrame(False, True)

                Form1.VP.Invalidate()
                Form1.Invalidate()
                Form1.Refresh()
                Me.Invalidate()
                Me.Refresh()
                iFrames = Form1.plfsim_SelfWeightLoadCase.Count
                ' Interpolation steps per load-case gap, chosen from the desired frame count: up
                ' to 8 gives 1, 49 to 64 gives 8, and above 64 gives 10. So 120 desired frames
                ' give 10.
                If Form1.plfall_iDesiredFrames <= 8 Then iFrameAver = 1
                If Form1.plfall_iDesiredFrames > 8 AndAlso Form1.plfall_iDesiredFrames <= 16 Then iFrameAver = 2
                If Form1.plfall_iDesiredFrames > 16 AndAlso Form1.plfall_iDesiredFrames <= 24 Then iFrameAver = 3
                If Form1.plfall_iDesiredFrames > 24 AndAlso Form1.plfall_iDesiredFrames <= 32 Then iFrameAver = 4
                If Form1.plfall_iDesiredFrames > 32 AndAlso Form1.plfall_iDesiredFrames <= 40 Then iFrameAver = 5
                If Form1.plfall_iDesiredFrames > 40 AndAlso Form1.plfall_iDesiredFrames <= 48 Then iFrameAver = 6
                If Form1.plfall_iDesiredFrames > 48 AndAlso Form1.plfall_iDesiredFrames <= 64 Then iFrameAver = 8
                If Form1.plfall_iDesiredFrames > 64 Then iFrameAver = 10

                ' This equals 2 × (iFrames - 1) × iFrameAver: the animation goes forward and back
                ' over every gap between load cases, with iFrameAver steps per gap. Five load
                ' cases with 10 steps give 2 × 4 × 10 = 80 images.
                iErzeugeBilder_Limit = 2 * iFrames - 1 - 1 + 2 * (iFrames - 1) * (iFrameAver - 1)
            End If
            Dim l_iBildnummer As New List(Of Integer)
            ' Modal frames start at plfmod_GetInitialFrame and wrap around at the limit. A limit
            ' of 119 and a start of 100 give 100 to 118, then 0 to 99.
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                'Gucken was dran kommt bei 0
                Dim iFrameNumber As Integer = Form1.plfmod_GetInitialFrame
                'Liste erzeugen
                For kk = 0 To iErzeugeBilder_Limit - 1
                    l_iBildnummer.Add(iFrameNumber)
                    iFrameNumber = iFrameNumber + 1
                    If iFrameNumber > iErzeugeBilder_Limit - 1 Then iFrameNumber = iFrameNumber - iErzeugeBilder_Limit
                Next
            End If
            ' Jetzt kommen die Bilder
            For ii = 0 To iErzeugeBilder_Limit - 1
                ' Image ii shows frame ii. The simulation rebuilds its result buffers for that
                ' frame, modal results take the frame from the wrapped list, and self-weight draws
                ' interpolated frame ii.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
                    Form1.plfall_iFrameNumber = ii
                    Form1.plfsim_CreateVBOResults(Form1.plfall_iFrameNumber)
                End If
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                    Form1.plfall_iFrameNumber = l_iBildnummer(ii)
                    Form1.plfmod_ShowResults_perFrame()
                End If
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then
                    Form1.plfall_iFrameNumber = ii
                    Form1.plfsim_ShowSelfWeightFrame(True, True)
                End If
                ' The forms are repainted before the capture so the new frame is what gets
                ' rendered.
                Form1.VP.Invalidate()
                Form1.Invalidate()
                Form1.Refresh()
                Me.Invalidate()
                Me.Refresh()
                Dim dTmpFactor As Double = 1.0
                ' Scale setting index 0 gives factor 0.5, index 2 gives 2.0, and anything else
                ' gives 1.0.
                If My.Settings.plfall_VideoScale = 0 Then dTmpFactor = 0.5
                If My.Settings.plfall_VideoScale = 2 Then dTmpFactor = 2.0
                Dim oBitmap As Bitmap = CaptureScreen(dTmpFactor)
                ' Four-digit zero padding matches ffmpeg's %04d input pattern: 7 becomes 0007, 42
                ' becomes 0042, 123 becomes 0123. Only indices below 1000 set a new suffix; a
                ' higher index reuses the last suffix set.
                If ii >= 0 And ii < 10 Then strFrameMax = "000" & ii
                If ii >= 10 And ii < 100 Then strFrameMax = "00" & ii
                If ii >= 100 And ii < 1000 Then strFrameMax = "0" & ii
                strResultFile = strModelPath + "pvanim" + strFrameMax + ".bmp"
                oBitmap.Save(strResultFile, System.Drawing.Imaging.ImageFormat.Bmp)
                oBitmap.Dispose()
            Next
            ' The name part of the video file is the current result's name, or a localized
            ' self-weight label. Commas and dots become underscores, and spaces and double quotes
            ' are removed.
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then strResult = Trim(Form1.pla_arrResults(Form1.plfsim_iresult).Name)
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then
                If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
                    strResult = "Eigengewicht"
                Else
                    strResult = "SelfWeight"
                End If
            End If
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then strResult = Trim(Form1.plfmod_Results(Form1.plfmod_iresult).Name)
            strResult = Replace(strResult, ",", "_")
            strResult = Replace(strResult, ".", "_")
            strResult = Replace(strResult, " ", "")
            strResult = Replace(strResult, """", "")
            'Nullen in den Namen einfügen
            iFrameFirst = 0
            ' A name containing HZ gets the current result's padding count as leading zeros, up to
            ' five, so that the names of one model sort as text in frequency order. With padding
            ' 2, "5_2Hz" becomes "005_2Hz".
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
                iFrameFirst = Form1.plfsim_iresult
                If InStr(UCase(strResult), "HZ") > 0 Then
                    If arr_ResultLength(iFrameFirst) = 1 Then
                        strResult = "0" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 2 Then
                        strResult = "00" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 3 Then
                        strResult = "000" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 4 Then
                        strResult = "0000" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 5 Then
                        strResult = "00000" + strResult
                    End If
                End If
            End If
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                iFrameFirst = Form1.plfmod_iresult
                If InStr(UCase(strResult), "HZ") > 0 Then
                    If arr_ResultLength(iFrameFirst) = 1 Then
                        strResult = "0" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 2 Then
                        strResult = "00" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 3 Then
                        strResult = "000" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 4 Then
                        strResult = "0000" + strResult
                    End If
                    If arr_ResultLength(iFrameFirst) = 5 Then
                        strResult = "00000" + strResult
                    End If
                End If
            End If
            ' Any older video with the target name is deleted first, in both formats.
            If System.IO.File.Exists(strModelPath + strModelFile + "_" + strResult + ".avi") Then System.IO.File.Delete(strModelPath + strModelFile + "_" + strResult + ".avi")
            If System.IO.File.Exists(strModelPath + strModelFile + "_" + strResult + ".mp4") Then System.IO.File.Delete(strModelPath + strModelFile + "_" + strResult + ".mp4")
            ' AVI erzeugen
            strAviFormat = "30"
            ' Input frame rate passed to ffmpeg: 30, unless the frame count iFrameNumberMAX + 1 is
            ' one of the values listed.
            iFrames = Form1.plfall_iFrameNumberMAX + 1
            'Optimierung der Aviformatanpasung:
            Select Case iFrames
                Case 8
                    strAviFormat = "8"
                Case 16
                    strAviFormat = "16"
                Case 20
                    strAviFormat = "16"
                Case 24
                    strAviFormat = "20"
                Case 32
                    strAviFormat = "25"
            End Select
            'bitrate berechnen
            Dim iPixels, jPixels, iSum As Integer
            ' The bitrate is chosen from the unscaled capture area. For example, 1000 × 600 =
            ' 600000 pixels is below 1280 × 720 = 921600, giving 12000k.
            iPixels = Form1.VP.Width - Form1.view_iScreenshot_BorderLeft - Form1.view_iScreenshot_BorderRight
            jPixels = Form1.VP.Height - Form1.view_iScreenshot_BorderTop - Form1.view_iScreenshot_BorderBottom
            iSum = iPixels * jPixels

            Dim strBitrate As String = "24000k"
            If iSum >= 0 AndAlso iSum < 1280 * 720 Then strBitrate = "12000k"
            If iSum >= 1280 * 720 AndAlso iSum < 1920 * 1080 Then strBitrate = "18000k"
            If iSum >= 1920 * 1080 AndAlso iSum < 2560 * 1440 Then strBitrate = "32000k"
            If iSum >= 2560 * 1440 AndAlso iSum < 3840 * 2160 Then strBitrate = "48000k"
            If iSum >= 3840 * 2160 Then strBitrate = "64000k"
            'AVI erzeugen
            strAviFile = strModelPath + strModelFile + "_" + strResult + ".avi"
            'Pfad ffmpeg.exe
            strShellCommand = strPathFFMPEG + "ffmpeg.exe -r " + strAviFormat + " -i """ + strModelPath + "pvanim%04d.bmp"" -b:v " + strBitrate + " """ + strAviFile + """"
            ' ffmpeg runs hidden, and Shell waits without a time limit (-1) until it exits. The
            ' images therefore exist for the whole encoding, and the AVI is complete before the
            ' MP4 step starts.
            Shell(strShellCommand, AppWinStyle.Hide, True, -1)
            ' When MP4 is chosen, the AVI is re-encoded with libx264 at CRF 19 and preset slow,
            ' then deleted, leaving only the MP4.
            If My.Settings.plfall_Videoformat = 1 Then
                strShellCommand = strPathFFMPEG + "ffmpeg.exe -i """ + strAviFile + """ -c:v libx264 -crf 19 -preset slow """ + strModelPath + strModelFile + "_" + strResult + ".mp4"""
                Shell(strShellCommand, AppWinStyle.Hide, True, -1)
                'Quellenfile jetzt löschen
                If System.IO.File.Exists(strAviFile) Then System.IO.File.Delete(strAviFile)
            End If
            ' Bild wieder löschen
            For index = 0 To 1000
                ' Indices 0 to 999 name the images, and index 1000 reuses suffix 0999. File.Delete
                ' does not throw for a missing file, so videos with fewer images are fine.
                If index >= 0 And index < 10 Then strFrameMax = "000" & index
                If index >= 10 And index < 100 Then strFrameMax = "00" & index
                If index >= 100 And index < 1000 Then strFrameMax = "0" & index
                strResultFile = strModelPath + "pvanim" + strFrameMax + ".bmp"
                System.IO.File.Delete(strResultFile)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Makes one video per result by selecting each result in turn before calling
    ''' Erzeuge_Animation, which names the file after the current result. Selecting means the main
    ''' view, the results grid row, and the FRF graph if it is open. Self-weight and other modes
    ''' produce nothing here.
    ''' </summary>
    Private Sub CB_Animation_AllResults_Click(sender As Object, e As EventArgs) Handles CB_Animation_AllResults.Click
        If DirectoryAccessible() = False Then Exit Sub
        Me.Enabled = False
        Form1.Enabled = False
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
            Form1.plfall_iFrameNumber = 0
            For ii = 0 To Form1.pla_arrResults.Length - 1
                Form1.plfsim_iresult = ii
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iFrameNumberMAX, False, False)
                Form1.VP.Invalidate()
                Form_Results.DG_Results.ClearSelection()
                Form_Results.DG_Results.Rows(Form1.plfsim_iresult).Selected = True
                If FormFRF.Visible Then FormFRF.Set_Result_to_Graph()
                ' DoEvents lets the newly selected result paint before Erzeuge_Animation starts
                ' capturing.
                Application.DoEvents()
                Erzeuge_Animation()
            Next
        End If
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            Form1.plfall_iFrameNumber = 0
            For ii = 0 To Form1.plfmod_Results.Length - 1
                Form1.plfmod_iresult = ii
                Form1.plfmod_ShowResults_perFrame()
                Form1.VP.Invalidate()
                'Form_Results aktualisieren
                Form_Results.DG_Results.ClearSelection()
                Form_Results.DG_Results.Rows(Form1.plfmod_iresult).Selected = True
                Form1.plfmod_Setze_Status_zu_Ergebnis()
                'Einzelkraftfenster aktualisieren
                If FormFRF.Visible Then FormFRF.Set_Result_to_Graph()

                Application.DoEvents()
                Erzeuge_Animation()
            Next
        End If
        Me.Enabled = True
        Form1.Enabled = True
    End Sub

    ''' <summary>
    ''' Pastes one slide per result, advancing to the next slide after each. For a normal simulation
    ''' two extra slides follow: first without colours, amplification or mesh, then with the mesh.
    ''' After that the saved display settings are restored and the current result is drawn again.
    ''' </summary>
    Private Sub CB_PPTNextResult_Click(sender As Object, e As EventArgs) Handles CB_PPTNextResult.Click
        'Alle Ergebnisse durchwühlen
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = False Then
            Form1.plfall_iFrameNumber = 0
            For ii = 0 To Form1.pla_arrResults.Length - 1
                Form1.plfsim_iresult = ii
                Form_Results.DG_Results.ClearSelection()
                Form_Results.DG_Results.Rows(Form1.plfsim_iresult).Selected = True
                If FormFRF.Visible Then FormFRF.Set_Result_to_Graph()
                Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iFrameNumberMAX, False, False)
                Form1.VP.Invalidate()
                Form1.Refresh()
                Me.Refresh()
                ScreenshotAndDispose(True, False)
            Next
            ' The current colour, amplification and mesh settings are kept here so they can be put
            ' back after the two extra captures.
            Dim bFEColors As Boolean = Form1.plfsim_FEColors
            Dim sngAmplification As Single = Form1.plfsim_sngAmplification
            Dim bFEMesh As Boolean = Form1.plfsim_FEMesh
            Form1.plfsim_FEColors = False
            Form1.plfsim_sngAmplification = 0
            Form1.plfsim_FEMesh = False
            Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iFrameNumberMAX, False, False)
            Form1.VP.Invalidate()
            Form1.Refresh()
            Me.Refresh()
            ' First extra slide: colours off, amplification 0, mesh off.
            ScreenshotAndDispose(True, False)
            Form1.plfsim_FEColors = False
            Form1.plfsim_sngAmplification = 0
            Form1.plfsim_FEMesh = True
            Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iFrameNumberMAX, False, False)
            Form1.VP.Invalidate()
            Form1.Refresh()
            Me.Refresh()
            ' Second extra slide: same as the first but with the mesh shown.
            ScreenshotAndDispose(True, False)
            Form1.plfsim_FEColors = bFEColors
            Form1.plfsim_sngAmplification = sngAmplification
            Form1.plfsim_FEMesh = bFEMesh
            Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iFrameNumberMAX, False, False)
            Form1.VP.Invalidate()
            Form1.Refresh()
            Me.Refresh()
        End If
        ' Self-weight: frames are stepped from 0, with one capture and slide per pass and
        ' pla_arrResults.Length passes in total. The plfall_iDesiredFrames value of 8 set here is
        ' put back by FormClosed.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim And Form1.plfsim_isSelfWeight = True Then
            Form1.plfall_iDesiredFrames = 8
            Form1.plfsim_iSelfWeightFrameNumber = 0
            Form1.plfsim_iSelfWeightInterpolationNumber = 0
            For ii = 0 To Form1.pla_arrResults.Length - 1
                Form1.plfsim_ShowSelfWeightFrame(False, False)
                Form1.plfsim_iSelfWeightFrameNumber = Form1.plfsim_iSelfWeightFrameNumber + 1
                Form1.VP.Invalidate()
                Form1.Refresh()
                Me.Refresh()
                ScreenshotAndDispose(True, False)
            Next
        End If
        ' Modal: each result is selected through plfmod_ResultClicked and then captured onto its
        ' own slide.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            For ii = 0 To Form1.plfmod_Results.Length - 1
                Form1.plfmod_iresult = ii
                Form1.plfmod_ResultClicked(ii)
                Form1.VP.Invalidate()
                Form1.Refresh()
                Me.Refresh()
                ScreenshotAndDispose(True, False)
            Next
        End If
    End Sub


    ''' <summary>
    ''' A middle click hands keyboard focus back to the main form and its viewport.
    ''' </summary>
    Private Sub Form_Screenshot_MouseClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseClick
        If e.Button = MouseButtons.Middle Then
            Form1.Focus()  'activates the form
            Form1.VP.Focus()       'activates the viewport
        End If
    End Sub
    ''' <summary>
    ''' Copies the whole viewport to the clipboard as a raster image of the width and height
    ''' entered, ignoring the capture borders. The marker and coordinate icon are hidden during the
    ''' copy.
    ''' </summary>
    Private Sub CB_HochBitmap_Click(sender As Object, e As EventArgs) Handles CB_HochBitmap.Click
        Form1.view_bShowScreenshotArea = False
        Form1.VP.CoordinateSystemIcon.Visible = False
        Form1.VP.Invalidate()
        Form1.VP.CopyToClipboardRaster(New System.Drawing.Size(Convert.ToInt32(NumericUpDown_Breite.Value), Convert.ToInt32(NumericUpDown_Hoehe.Value)), False, True)
        Form1.view_bShowScreenshotArea = True
        Form1.VP.CoordinateSystemIcon.Visible = True
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Stores the current camera in the checked slot and marks that slot as used.
    ''' </summary>
    Private Sub CB_SaveView_Click(sender As Object, e As EventArgs) Handles CB_SaveView.Click
        If RB_View1.Checked Then
            Form1.VP.SaveView(View1_Camera)
            View1_bCameraUsed = True
        End If
        If RB_View2.Checked Then
            Form1.VP.SaveView(View2_Camera)
            View2_bCameraUsed = True
        End If
        If RB_View3.Checked Then
            Form1.VP.SaveView(View3_Camera)
            View3_bCameraUsed = True
        End If
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Restores the checked slot's camera only if it was saved earlier.
    ''' </summary>
    Private Sub CB_RestoreView_Click(sender As Object, e As EventArgs) Handles CB_RestoreView.Click
        If RB_View1.Checked And View1_bCameraUsed = True Then
            Form1.VP.RestoreView(View1_Camera)
        End If
        If RB_View2.Checked And View2_bCameraUsed = True Then
            Form1.VP.RestoreView(View2_Camera)
        End If
        If RB_View3.Checked And View3_bCameraUsed = True Then
            Form1.VP.RestoreView(View3_Camera)
        End If
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Escape closes the dialog, F11 inserts the coordinate system into PowerPoint, and A, S and B
    ''' jump to tabs 2, 0 and 1. Left and Right move one tab, held within 0 to 2. The letter keys
    ''' return early, so they never fall through to the arrow handling.
    ''' </summary>
    Private Sub Form_Screenshot_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F11 Then Form1.plfall_InsertCoordinateSystemToPPT()
        If e.KeyCode = Keys.A Then TabControl1.SelectedIndex = 2 : Exit Sub
        If e.KeyCode = Keys.S Then TabControl1.SelectedIndex = 0 : Exit Sub
        If e.KeyCode = Keys.B Then TabControl1.SelectedIndex = 1 : Exit Sub
        Dim iTmp As Integer = TabControl1.SelectedIndex
        If e.KeyCode = Keys.Left Then iTmp = iTmp - 1
        If e.KeyCode = Keys.Right Then iTmp = iTmp + 1
        If iTmp < 0 Then iTmp = 0
        If iTmp > 2 Then iTmp = 2
        TabControl1.SelectedIndex = iTmp


    End Sub


    ''' <summary>
    ''' Pastes the capture, trimmed to its non-white content, into the current slide. The picture is
    ''' scaled by the percentage set and placed in the slide's bottom-left corner.
    ''' </summary>
    Private Sub CB_CropPPT_Click(sender As Object, e As EventArgs) Handles CB_CropPPT.Click
        'Screenshot erzeugen
        Dim oScreenshot As Bitmap = CaptureScreen()
        ' After the four scans, iLeft holds the leftmost and iTop the rightmost non-white column,
        ' while iRight holds the topmost and iBottom the lowest non-white row. The start values
        ' let each minimum or maximum search begin from the opposite edge.
        Dim iLeft As Integer = oScreenshot.Width - 1
        Dim iTop As Integer = 0
        Dim iRight As Integer = oScreenshot.Height - 1
        Dim iBottom As Integer = 0
        'left 
        For j = 0 To oScreenshot.Height - 1
            ' Each row is scanned from the left up to its first non-white pixel, and the smallest
            ' such column over all rows is kept.
            For i = 0 To oScreenshot.Width - 1
                Dim pixelColor As Color = oScreenshot.GetPixel(i, j)
                If pixelColor.ToArgb() <> Color.White.ToArgb() Then
                    If i < iLeft Then
                        iLeft = i
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        'top
        For i = 0 To oScreenshot.Height - 1
            ' Each row is scanned from the right, and the largest first-hit column is kept in
            ' iTop.
            For j = oScreenshot.Width - 1 To 0 Step -1
                Dim pixelColor As Color = oScreenshot.GetPixel(j, i)
                If pixelColor.ToArgb() <> Color.White.ToArgb() Then
                    If j > iTop Then
                        iTop = j
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        'right
        For j = 0 To oScreenshot.Width - 1
            ' Each column is scanned from the top, and the smallest first-hit row is kept in
            ' iRight.
            For i = 0 To oScreenshot.Height - 1
                Dim pixelColor As Color = oScreenshot.GetPixel(j, i)
                If pixelColor.ToArgb() <> Color.White.ToArgb() Then
                    If i < iRight Then
                        iRight = i
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        'bottom
        For i = 0 To oScreenshot.Width - 1
            ' Each column is scanned from the bottom, and the largest first-hit row is kept in
            ' iBottom.
            For j = oScreenshot.Height - 1 To 0 Step -1
                Dim pixelColor As Color = oScreenshot.GetPixel(i, j)
                If pixelColor.ToArgb() <> Color.White.ToArgb() Then
                    If j > iBottom Then
                        iBottom = j
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        Next

        ' One pixel of margin is added on the left and at the top, clamped at 0.
        iLeft = iLeft - 1
        If iLeft < 0 Then iLeft = 0
        iRight = iRight - 1
        If iRight < 0 Then iRight = 0

        ' The size spans the content plus that margin. A leftmost column of 50 and a rightmost of
        ' 449 give iLeft 49 and a width of 449 - 49 + 2 = 402. The capture needs at least one
        ' non-white pixel; otherwise width and height come out zero or negative and the Bitmap
        ' constructor throws.
        Dim croppedBitmap As New Bitmap(iTop - iLeft + 2, iBottom - iRight + 2)

        ' Draw craped png into the new image
        Using g As Graphics = Graphics.FromImage(croppedBitmap)
            ' The white background fills any part of the destination that lies beyond the edge of
            ' the source image.
            g.Clear(Color.White)
            Dim destRect = New Rectangle(0, 0, croppedBitmap.Width, croppedBitmap.Height)
            Dim srcRect = New Rectangle(iLeft, iRight, croppedBitmap.Width, croppedBitmap.Height)
            g.DrawImage(oScreenshot, destRect, srcRect, GraphicsUnit.Pixel)
        End Using
        ' The trimmed bitmap goes to the clipboard for the paste below, and the full capture is no
        ' longer needed after that.
        Clipboard.SetImage(croppedBitmap)
        oScreenshot.Dispose()
        Dim oShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim objPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
        Dim objSlide As Microsoft.Office.Interop.PowerPoint.Slide
        Dim oPpt As Microsoft.Office.Interop.PowerPoint.Application
        Try
            oPpt = CreateObject("Powerpoint.Application")
            oPpt.Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
            objPresentation = oPpt.ActivePresentation
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            objSlide = objPresentation.Slides(oPpt.ActiveWindow.Selection.SlideRange.SlideNumber)
        Catch ex As Exception
            objSlide = oPpt.SlideShowWindows(1).View.Slide
        End Try
        objSlide.Shapes.PasteSpecial(DataType:=Microsoft.Office.Interop.PowerPoint.PpPasteDataType.ppPasteBitmap, Link:=Microsoft.Office.Core.MsoTriState.msoFalse)
        oShape = objSlide.Shapes(objSlide.Shapes.Count)
        ' Scaling is relative to the picture's original size and anchored at its top-left corner,
        ' so a value of 50 gives half size.
        oShape.ScaleHeight(NumericUpDown_Scale.Value / 100, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromTopLeft)
        oShape.ScaleWidth(NumericUpDown_Scale.Value / 100, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromTopLeft)
        oShape.Left = 0
        ' The picture is aligned to the slide's bottom-left corner.
        oShape.Top = objPresentation.PageSetup.SlideHeight - oShape.Height


    End Sub


    ''' <summary>
    ''' If the restored size is too small to show the OK button with its margin, the client area is
    ''' enlarged to fit and that size becomes the minimum.
    ''' </summary>
    Private Sub Form_Screenshot_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Me.ClientSize.Width < CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin Or
            Me.ClientSize.Height < CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin Then
            Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If

        CB_OK.Focus()
    End Sub

    ''' <summary>
    ''' Stores the window's position and size in Form1 for the next Load, and saves the video
    ''' options.
    ''' </summary>
    Private Sub Form_Screenshot_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'Position merken

        With Form1
            .Position_FormSreenshot.Left = Me.Location.X
            .Position_FormSreenshot.Top = Me.Location.Y
            .Position_FormSreenshot.Width = Me.Width
            .Position_FormSreenshot.Height = Me.Height
            .Position_FormSreenshot.IsValid = True
        End With
        ' These are the same settings Erzeuge_Animation saves, so a change made in the dialog is
        ' kept even when no video is made.
        My.Settings.plfall_Videoformat = ComboBox_Videoformat.SelectedIndex
        My.Settings.plfall_VideoDuration = NumericUpDown_Dauer.Value
        My.Settings.plfall_VideoScale = ComboBox_Skalierung.SelectedIndex
    End Sub

    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click
        Me.Close()
    End Sub

End Class
