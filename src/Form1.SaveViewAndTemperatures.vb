' Saves and restores the 3D viewport's camera and display settings in a small binary view file,
' and draws temperature sensors as colored spheres with labels over an optional STL model. The
' view file holds a fixed header string followed by doubles, so plfall_SaveView and
' plfall_RestoreView must write and read the same fields in the same order. For temperatures,
' plftemp_Init_Colors fills the color lookup tables and plftemp_GetSTLFileFromStream sets the
' sphere radius. plftemp_AddSensorsToVPGeo(False) then builds the spheres. After that,
' plftemp_SetCrossTemperaturesInVPGeo samples each channel at the current time into
' plftemp_CurrentTemperatures and recolors the existing spheres through
' plftemp_AddSensorsToVPGeo(True).
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports System.Math
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices

Imports System.Windows.Forms.DataVisualization.Charting

Imports devDept
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Menü  ... KLICK-Prozeduren für die Menues"

    ''' <summary>
    ''' Writes a length-prefixed header string, then 15 doubles: the camera rotation quaternion (X,
    ''' Y, Z, W), the target point, the distance, both zoom-out factors, the orientation mode, the
    ''' three amplification or deformation values and the color exponent. Non-double settings go
    ''' through CDbl so that every value after the header is an 8-byte double, which is what
    ''' plfall_RestoreView reads back. If the dialog is cancelled, nothing is written.
    ''' </summary>
    Public Sub plfall_SaveView()

        Dim SaveFileDialog As New SaveFileDialog
        Dim sstr As String = ""
        ' The empty name means the dialog opens with no file name already filled in.
        SaveFileDialog.FileName = sstr

        ' Only the label of the "all files" filter entry changes with the UI language; the
        ' view-file pattern is the same in both.
        If plfall_iLanguage = eLanguage.Deutsch Then
            SaveFileDialog.Filter = "renlania/VIEW (*.plfview)|*.plfview| Alle Dateien (*.*)|*.*"
        Else
            SaveFileDialog.Filter = "renlania/VIEW (*.plfview)|*.plfview| All Files (*.*)|*.*"
        End If

        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            sstr = SaveFileDialog.FileName
            ' FileMode.Create replaces an existing file of the same name completely.
            Using br = New BinaryWriter(File.Open(sstr, FileMode.Create))  ' Open the file.
                br.Write("renlania GmbH plfview 2015")

                ' The order from here on is the file format; any change here needs the same change
                ' in plfall_RestoreView.
                br.Write(VP.Camera.Rotation.X)
                br.Write(VP.Camera.Rotation.Y)
                br.Write(VP.Camera.Rotation.Z)
                br.Write(VP.Camera.Rotation.W)

                br.Write(VP.Camera.Target.X)
                br.Write(VP.Camera.Target.Y)
                br.Write(VP.Camera.Target.Z)

                br.Write(VP.Camera.Distance)

                br.Write(CDbl(plfall_StandardView_ZoomOut_Perspective))
                br.Write(CDbl(plfall_StandardView_ZoomOut_Ortho))

                br.Write(CDbl(plfall_OrientationMode))

                br.Write(CDbl(plfsim_sngAmplification))
                br.Write(CDbl(plfmod_sngAmplification))
                br.Write(CDbl(plfsrf_iDeformationFactor))

                br.Write(CDbl(plfsrf_ColorExponent))

                br.Close()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Reads a file written by plfall_SaveView and applies it to the viewport. If the header string
    ''' does not match, the rest of the file is ignored and no setting changes. After the values are
    ''' applied, the camera is rebuilt, the view is re-fitted to the scene and zoomed out by the
    ''' restored factors. In simulation mode the animation is also stopped and the first frame is
    ''' shown again.
    ''' </summary>
    Public Sub plfall_RestoreView()

        Dim OpenFileDialog As New OpenFileDialog
        Dim sstr As String = ""
        OpenFileDialog.FileName = sstr

        If plfall_iLanguage = eLanguage.Deutsch Then
            OpenFileDialog.Filter = "renlania/VIEW (*.plfview)|*.plfview| Alle Dateien (*.*)|*.*"
        Else
            OpenFileDialog.Filter = "renlania/VIEW (*.plfview)|*.plfview| All Files (*.*)|*.*"
        End If

        Dim sversion As String

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            sstr = OpenFileDialog.FileName
            ' A missing file returns before any reader is opened.
            If File.Exists(sstr) = False Then
                Return
            End If
            Using br = New BinaryReader(File.Open(sstr, FileMode.Open, FileAccess.Read))
                sversion = br.ReadString
                ' Only files with the exact header written by plfall_SaveView are accepted; any
                ' other file leaves the current view untouched.
                If sversion = "renlania GmbH plfview 2015" Then
                    ' Reads the fields in exactly the write order: 4 rotation, 3 target, 1
                    ' distance, then the 7 settings doubles. A shorter file throws from ReadDouble
                    ' partway through, and the fields read before that stay applied.
                    VP.Camera.Rotation.X = br.ReadDouble
                    VP.Camera.Rotation.Y = br.ReadDouble
                    VP.Camera.Rotation.Z = br.ReadDouble
                    VP.Camera.Rotation.W = br.ReadDouble

                    VP.Camera.Target.X = br.ReadDouble
                    VP.Camera.Target.Y = br.ReadDouble
                    VP.Camera.Target.Z = br.ReadDouble

                    VP.Camera.Distance = br.ReadDouble

                    plfall_StandardView_ZoomOut_Perspective = br.ReadDouble
                    plfall_StandardView_ZoomOut_Ortho = br.ReadDouble

                    plfall_OrientationMode = br.ReadDouble
                    plfsim_sngAmplification = br.ReadDouble
                    plfmod_sngAmplification = br.ReadDouble
                    plfsrf_iDeformationFactor = br.ReadDouble
                    plfsrf_ColorExponent = br.ReadDouble

                    ' Only the values 0 and 1 are mapped; any other stored value updates the field
                    ' but leaves VP.OrientationMode as it was.
                    If plfall_OrientationMode = 0 Then
                        VP.OrientationMode = orientationType.MouseCenteredAndCameraTarget
                    End If
                    If plfall_OrientationMode = 1 Then
                        VP.OrientationMode = orientationType.MouseCentered
                    End If

                    ' The camera's derived position and matrices are rebuilt from the rotation,
                    ' target and distance that were just assigned; without this the old view would
                    ' keep drawing.
                    VP.Camera.UpdateLocation()
                    VP.Camera.UpdateMatrices()

                    ' The re-fit only runs when the scene has entities. In the surface display
                    ' mode, viewport 0 is fitted with the accurate perspective fit; the other
                    ' modes first adjust the near and far planes and then use the plain ZoomFit.
                    ' In both branches the zoom-out factor is chosen by the current projection
                    ' mode.
                    If plfall_iDisplayMode = eDisplaymode.plfsrf Then
                        If VP.Entities.Count > 0 Then
                            VP.Viewports(0).ZoomFit(False, Camera.perspectiveFitType.Accurate)
                            If VP.Camera.ProjectionMode = projectionType.Perspective Then
                                VP.ZoomOut(plfall_StandardView_ZoomOut_Perspective)
                            Else
                                VP.ZoomOut(plfall_StandardView_ZoomOut_Ortho)
                            End If
                        End If
                    Else
                        If VP.Entities.Count > 0 Then
                            VP.AdjustNearAndFarPlanes()
                            VP.ZoomFit()
                            If VP.Camera.ProjectionMode = projectionType.Perspective Then
                                VP.ZoomOut(plfall_StandardView_ZoomOut_Perspective)
                            Else
                                VP.ZoomOut(plfall_StandardView_ZoomOut_Ortho)
                            End If
                        End If
                    End If

                    VP.Invalidate()

                    ' In simulation mode, any running animation is stopped, toolbar button 5 is
                    ' released, the frame counter is reset and the current result is shown again
                    ' starting from frame 0.
                    If plfall_iDisplayMode = eDisplaymode.plfsim Then
                        plfall_AnimationRunning = False
                        VP.ToolBar.Buttons(5).Pushed = False
                        plfall_iFrameNumber = 0
                        Me.plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
                    End If

                End If

            End Using


        End If


    End Sub

    ''' <summary>
    ''' The Save and Restore View items in the surface, simulation and model menus all route to the
    ''' same two shared procedures, so the file format is the same in every mode.
    ''' </summary>
    Private Sub MENU_plfsrf_SaveView_Click(sender As Object, e As EventArgs) Handles MENU_plfsrf_SaveView.Click
        ' SaveView
        Call plfall_SaveView()
    End Sub

    Private Sub MENU_plfsrf_RestoreView_Click(sender As Object, e As EventArgs) Handles MENU_plfsrf_RestoreView.Click
        ' RestoreView
        Call plfall_RestoreView()
    End Sub

    Private Sub MENU_plfsim_RestoreView_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_RestoreView.Click
        ' RestoreView
        Call plfall_RestoreView()
    End Sub

    Private Sub MENU_plfsim_SaveView_Click(sender As Object, e As EventArgs) Handles MENU_plfsim_SaveView.Click
        ' SaveView
        Call plfall_SaveView()
    End Sub

    Private Sub MENU_plfmod_RestoreView_Click(sender As Object, e As EventArgs) Handles MENU_plfmod_RestoreView.Click
        ' RestoreView
        Call plfall_RestoreView()
    End Sub

    Private Sub MENU_plfmod_SaveView_Click(sender As Object, e As EventArgs) Handles MENU_plfmod_SaveView.Click
        ' SaveView
        Call plfall_SaveView()

    End Sub


#End Region ' ... KLICK-Prozeduren für die Menues

#Region "Temperaturmodul"

    ''' <summary>
    ''' Loads the STL bytes held in plftemp_STLData into the viewport as a background model and
    ''' derives the sensor sphere radius from the model's size. plftemp_bSTLModelIsImported is
    ''' cleared first and set again only when exactly one entity was read. plftemp_AddSensorsToVPGeo
    ''' relies on this flag to find the spheres.
    ''' </summary>
    Public Sub plftemp_GetSTLFileFromStream()
        ' Datei wird eingelesen

        plftemp_bSTLModelIsImported = False
        ' Data shorter than plfsrf_Punktgroesse bytes is treated as no model; the flag stays
        ' False.
        If plftemp_STLData.Length < plfsrf_Punktgroesse Then
            Exit Sub
        End If

        Dim ex As ReadSTL
        Dim ms As MemoryStream = New MemoryStream(plftemp_STLData)  ' The stream can be any type such as FileStream, MemoryStream or UnmanagedMemoryStream.


        ' VP.DoWork runs the reader on the stream, and the read entities are then taken from
        ' ex.Entities.
        ex = New ReadSTL(ms)
        VP.DoWork(ex)

        If ex IsNot Nothing Then
            ' A result with zero or several entities is not added to the scene, so the flag stays
            ' False and the radius keeps its previous value.
            If ex.Entities.Length = 1 Then
                ex.Entities(0).Selectable = False
                ' The model is added here, before the sensor spheres, so while the flag is True it
                ' is the first entity. The color-only update in plftemp_AddSensorsToVPGeo depends
                ' on that order. The alpha plftemp_Transparency lets the spheres inside show
                ' through.
                ex.AddToScene(VP, "Geometry", Color.FromArgb(plftemp_Transparency, 240, 240, 240))

                plftemp_GetCoordinateFromSTL(ex.Entities(0))
                plftemp_bSTLModelIsImported = True
                ' rmax is the largest bounding-box extent of the model. Example: extents of 200,
                ' 100 and 50 give rmax = 200, so the radius is 200 / 40 = 5. A flat or empty box
                ' (rmax = 0) falls back to a radius of 10.
                Dim rmax As Double = 0.0
                If Abs(ex.Entities(0).BoxMax.X - ex.Entities(0).BoxMin.X) > rmax Then
                    rmax = Abs(ex.Entities(0).BoxMax.X - ex.Entities(0).BoxMin.X)
                End If
                If Abs(ex.Entities(0).BoxMax.Y - ex.Entities(0).BoxMin.Y) > rmax Then
                    rmax = Abs(ex.Entities(0).BoxMax.Y - ex.Entities(0).BoxMin.Y)
                End If
                If Abs(ex.Entities(0).BoxMax.Z - ex.Entities(0).BoxMin.Z) > rmax Then
                    rmax = Abs(ex.Entities(0).BoxMax.Z - ex.Entities(0).BoxMin.Z)
                End If
                If rmax > 0.0 Then
                    plftemp_dSphereRadius = rmax / 40.0
                Else
                    plftemp_dSphereRadius = 10.0
                End If

            End If
            '****************************
        End If

    End Sub

    Public Sub plftemp_GetCoordinateFromSTL(ByRef ent As Entity)
        Dim lCorner As New List(Of Point3D)

        If ent Is Nothing Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Draws or updates one sphere and two labels for each sensor whose bUse is set. With False,
    ''' all entities on the "Temperatures" layer are removed and the spheres are created again in
    ''' the colors from plftemp_Colors. With True, only the colors of the existing spheres change,
    ''' each mapped from its current temperature. The labels are always rebuilt. The nth used sensor
    ''' takes plftemp_CurrentTemperatures(n) and plftemp_Colors(n), where n counts only used sensors
    ''' and not list positions.
    ''' </summary>
    Public Sub plftemp_AddSensorsToVPGeo(ByVal bOnlyChangeColor As Boolean)
        Dim i, il As Integer
        Dim iColorCount As Integer

        iColorCount = 0
        il = 0
        Dim luf As Integer = 0
        Dim rtemp As Double = 0
        Dim col As Color = Color.Black

        VP.Entities.ClearSelection()

        If bOnlyChangeColor = False Then
            ' alle Sensoren löschen
            If VP.Entities.Count > 0 Then
                ' The loop runs backwards so that RemoveAt does not shift entities that have not
                ' been checked yet.
                For i = VP.Entities.Count - 1 To 0 Step -1
                    If VP.Entities(i).LayerName = "Temperatures" Then
                        VP.Entities.RemoveAt(i)
                    End If
                Next i
            End If

            iColorCount = 0
            ' neu erzeugen
            If plftemp_lSensors.Count > 0 Then

                Dim msphere As Mesh
                ' Spheres are added in sensor-list order, skipping unused sensors. The color-only
                ' branch relies on this order to find each sphere by its index.
                For i = 0 To plftemp_lSensors.Count - 1

                    If plftemp_lSensors(i).bUse = True Then

                        ' Kugel erzeugen
                        msphere = Mesh.CreateSphere(plftemp_dSphereRadius, plftemp_iSphereSlices, plftemp_iSphereSlices, Mesh.natureType.Smooth)
                        msphere.Selectable = False

                        ' Verschieben
                        msphere.Translate(plftemp_lSensors(i).X, plftemp_lSensors(i).Y, plftemp_lSensors(i).Z)
                        ' in den Entitie Container einfügen
                        col = plftemp_Colors(iColorCount)
                        VP.Entities.Add(msphere, "Temperatures", col)
                        iColorCount += 1

                    End If
                Next
            End If



        End If

        ' This branch assumes the entity list holds only the model (if imported) followed by the
        ' spheres. The nth used sensor is then entity n, or entity n + 1 when the STL model sits
        ' at index 0. Indices outside the entity list are skipped.
        If bOnlyChangeColor = True Then
            '**********************************
            iColorCount = 0
            ' change all color
            If plftemp_lSensors.Count > 0 Then

                For i = 0 To plftemp_lSensors.Count - 1
                    If plftemp_lSensors(i).bUse = True Then
                        ' Ohne CAD model 
                        If plftemp_bSTLModelIsImported = False Then
                            il = iColorCount

                        Else
                            'STL file is Imported
                            il = iColorCount + 1
                        End If
                        If il >= 0 AndAlso il <= VP.Entities.Count - 1 Then
                            ' Temperaturdifferenz  bestimmten von 0 bis 255
                            rtemp = plftemp_CurrentTemperatures(iColorCount)
                            If plftemp_TemperatureMax - plftemp_TemperatureMin > 0.0 Then
                                luf = (rtemp - plftemp_TemperatureMin) / (plftemp_TemperatureMax - plftemp_TemperatureMin) * 255.0
                                If luf < 0 Then
                                    luf = 0
                                End If
                                If luf > 255 Then
                                    luf = 255
                                End If
                            Else
                                luf = 0
                            End If
                            col = Color.FromArgb(plftemp_TempColorsR(luf), plftemp_TempColorsG(luf), plftemp_TempColorsB(luf))
                            VP.Entities(il).Color = col
                        End If
                        iColorCount += 1
                    End If
                Next
            End If
        End If

        Dim TempValues As New List(Of OutlinedText)

        ' All labels in the viewport are cleared, including any that other code added, and only
        ' the sensor labels are added again.
        VP.Labels.Clear()

        iColorCount = 0

        Dim TempLabel As New OutlinedText(0, 0, 0, "", Font, plftemp_SphereColor, Color.Black, ContentAlignment.BottomCenter)
        Dim NumberLabel As New OutlinedText(0, 0, 0, "", Font, plftemp_SphereColor, Color.Black, ContentAlignment.BottomCenter)
        TempLabel.Selectable = False
        NumberLabel.Selectable = False
        Dim al As ContentAlignment = ContentAlignment.BottomCenter
        Dim bShowAllLables As Boolean = False

        If plftemp_lSensors.Count > 0 Then
            For i = 0 To plftemp_lSensors.Count - 1

                If plftemp_lSensors(i).bUse = True Then


                    ' Temperaturdifferenz  bestimmten von 0 bis 255
                    rtemp = plftemp_CurrentTemperatures(iColorCount)

                    ' Single-digit sensor numbers are padded to two digits; for example, 7 becomes
                    ' "07".
                    Dim s_sensor As String = CStr(plftemp_lSensors(i).iNumber)
                    If s_sensor.Length = 1 Then
                        s_sensor = "0" & s_sensor
                    End If

                    If plftemp_TemperatureMax - plftemp_TemperatureMin > 0.0 Then
                        luf = (rtemp - plftemp_TemperatureMin) / (plftemp_TemperatureMax - plftemp_TemperatureMin) * 255.0
                        If luf < 0 Then
                            luf = 0
                        End If
                        If luf > 255 Then
                            luf = 255
                        End If
                    Else
                        luf = 0
                    End If

                    col = Color.FromArgb(plftemp_TempColorsR(luf), plftemp_TempColorsG(luf), plftemp_TempColorsB(luf))

                    Dim ita As ContentAlignment = ContentAlignment.MiddleCenter
                    ita = ContentAlignment.BottomCenter
                    '*********************************************
                    Dim temp2 As New OutlinedText(plftemp_lSensors(i).X, plftemp_lSensors(i).Y, plftemp_lSensors(i).Z, Format(rtemp, "0.0") & "°C", plftemp_Font, col, Color.Black, ContentAlignment.TopCenter)
                    temp2.Selectable = False
                    TempValues.Add(temp2)

                    Dim temp As New OutlinedText(plftemp_lSensors(i).X, plftemp_lSensors(i).Y, plftemp_lSensors(i).Z, s_sensor, plftemp_Font, col, Color.Black, ita)
                    temp.Selectable = False
                    TempValues.Add(temp)
                    iColorCount += 1

                End If

            Next
            If bShowAllLables = True Then
                TempLabel.Selectable = False
                TempValues.Add(TempLabel)
                NumberLabel.Selectable = False
                TempValues.Add(NumberLabel)
            End If

            If TempValues.Count > 0 Then
                VP.Labels.AddRange(TempValues)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Converts the elapsed offset plftemp_dAddSeconds into an absolute time from
    ''' plftemp_MeasurementStartTime and shows its date and time in the temperatures form. It then
    ''' samples all 24 channels at that offset. Indices 0 to 23 must line up with the order of the
    ''' used sensors, because plftemp_AddSensorsToVPGeo reads them by counting used sensors.
    ''' Finally, it recolors the existing spheres without rebuilding them.
    ''' </summary>
    Public Sub plftemp_SetCrossTemperaturesInVPGeo()

        Dim sngTime As Double
        Dim dtc As DateTime
        Dim sMeasurementTime As String = ""
        sngTime = plftemp_dAddSeconds

        dtc = plftemp_MeasurementStartTime.AddSeconds(plftemp_dAddSeconds)
        sMeasurementTime = dtc.ToString("d") & " " & dtc.ToString("T")

        ' The "d" and "T" format strings produce the short date and the long time in the current
        ' culture.
        Form_Temperatures.LB_Date.Text = plftemp_MeasurementStartTime.AddSeconds(sngTime).ToString("d")
        Form_Temperatures.LB_Time.Text = plftemp_MeasurementStartTime.AddSeconds(sngTime).ToString("T")

        plftemp_CurrentTemperatures(0) = GetTemperatureFromArray(plftemp_Temperature001, sngTime)
        plftemp_CurrentTemperatures(1) = GetTemperatureFromArray(plftemp_Temperature002, sngTime)
        plftemp_CurrentTemperatures(2) = GetTemperatureFromArray(plftemp_Temperature003, sngTime)
        plftemp_CurrentTemperatures(3) = GetTemperatureFromArray(plftemp_Temperature004, sngTime)
        plftemp_CurrentTemperatures(4) = GetTemperatureFromArray(plftemp_Temperature005, sngTime)
        plftemp_CurrentTemperatures(5) = GetTemperatureFromArray(plftemp_Temperature006, sngTime)
        plftemp_CurrentTemperatures(6) = GetTemperatureFromArray(plftemp_Temperature007, sngTime)
        plftemp_CurrentTemperatures(7) = GetTemperatureFromArray(plftemp_Temperature008, sngTime)
        plftemp_CurrentTemperatures(8) = GetTemperatureFromArray(plftemp_Temperature009, sngTime)
        plftemp_CurrentTemperatures(9) = GetTemperatureFromArray(plftemp_Temperature010, sngTime)
        plftemp_CurrentTemperatures(10) = GetTemperatureFromArray(plftemp_Temperature011, sngTime)
        plftemp_CurrentTemperatures(11) = GetTemperatureFromArray(plftemp_Temperature012, sngTime)
        plftemp_CurrentTemperatures(12) = GetTemperatureFromArray(plftemp_Temperature013, sngTime)
        plftemp_CurrentTemperatures(13) = GetTemperatureFromArray(plftemp_Temperature014, sngTime)
        plftemp_CurrentTemperatures(14) = GetTemperatureFromArray(plftemp_Temperature015, sngTime)
        plftemp_CurrentTemperatures(15) = GetTemperatureFromArray(plftemp_Temperature016, sngTime)
        plftemp_CurrentTemperatures(16) = GetTemperatureFromArray(plftemp_Temperature017, sngTime)
        plftemp_CurrentTemperatures(17) = GetTemperatureFromArray(plftemp_Temperature018, sngTime)
        plftemp_CurrentTemperatures(18) = GetTemperatureFromArray(plftemp_Temperature019, sngTime)
        plftemp_CurrentTemperatures(19) = GetTemperatureFromArray(plftemp_Temperature020, sngTime)
        plftemp_CurrentTemperatures(20) = GetTemperatureFromArray(plftemp_Temperature021, sngTime)
        plftemp_CurrentTemperatures(21) = GetTemperatureFromArray(plftemp_Temperature022, sngTime)
        plftemp_CurrentTemperatures(22) = GetTemperatureFromArray(plftemp_Temperature023, sngTime)
        plftemp_CurrentTemperatures(23) = GetTemperatureFromArray(plftemp_Temperature024, sngTime)

        ' True only recolors spheres and rebuilds labels, so plftemp_AddSensorsToVPGeo(False) must
        ' have created the spheres before this is called.
        plftemp_AddSensorsToVPGeo(True)

    End Sub

    ''' <summary>
    ''' Returns the temperature of the sample whose index Get_Index_of_Time finds for dTime, using
    ''' only the Data_1_1 series. A missing or empty series returns -200.0, which then falls below
    ''' plftemp_TemperatureMin in the color scaling and gets color index 0.
    ''' </summary>
    Public Function GetTemperatureFromArray(ByRef arrAllAndDownsample As eAllAndDownsampleData, dTime As Double) As Double
        Dim arr As List(Of eTemperature) = New List(Of eTemperature)
        arr = arrAllAndDownsample.Data_1_1

        If arr Is Nothing Then
            Return -200.0
        End If
        If arr.Count = 0 Then
            Return -200.0
        End If

        ' The index is clamped into the list so that arr(ilf) cannot go out of range.
        Dim ilf As Integer = Get_Index_of_Time(arr, dTime)
        If ilf < 0 Then
            ilf = 0
        End If
        If ilf > arr.Count - 1 Then
            ilf = arr.Count - 1
        End If
        Return arr(ilf).Temperature
    End Function

    ''' <summary>
    ''' Halves the range [low, high] until its ends are less than 2 apart and returns the lower end.
    ''' Example with Times 0, 10, 20, 30, 40 and dTime 25: i=2 (20 &lt; 25) gives low=2 and i=3; 30
    ''' ≥ 25 gives high=3 and i=2; the gap is now 1, so it returns 2. A single-element list returns
    ''' 0 on the first pass. If the range has not closed after 33 passes, the loop stops and -1 is
    ''' clamped to 0.
    ''' </summary>
    Public Function Get_Index_of_Time(ByRef arr As List(Of eTemperature), ByRef dTime As Double) As Integer
        ' im arr muss nach Time sortiert sein
        Dim iMidle As Integer = -1
        Dim i_intervall_low As Integer
        Dim i_intervall_high As Integer

        Dim i As Integer
        Dim i_loop As Integer = 0
        ' Binary search in sorted array
        If arr IsNot Nothing Then
            If arr.Count > 0 Then
                i_intervall_low = 0
                i_intervall_high = arr.Count - 1
                i = (i_intervall_low + i_intervall_high) \ 2
                Do Until iMidle <> -1
                    ' A midpoint at or after dTime becomes the new upper bound; otherwise it
                    ' becomes the new lower bound. A midpoint that equals dTime is kept inside the
                    ' range.
                    If arr(i).Time >= dTime Then
                        ' dann nur die untere hälfte verwenden
                        i_intervall_low = i_intervall_low
                        i_intervall_high = i

                        ' die neu teilen
                        i = (i_intervall_low + i_intervall_high) \ 2
                        If Abs(i_intervall_low - i_intervall_high) < 2 Then
                            iMidle = i
                        End If


                    Else
                        ' dann nur die obere hälfte verwenden
                        i_intervall_low = i
                        i_intervall_high = i_intervall_high
                        ' die neu teilen
                        i = (i_intervall_low + i_intervall_high) \ 2
                        If Abs(i_intervall_low - i_intervall_high) < 2 Then
                            iMidle = i
                        End If
                    End If
                    i_loop += 1
                    If i_loop > 32 Then Exit Do
                Loop
            End If
        End If
        ' The result is clamped to 0 through Count-1, and a list of Nothing gives 0.
        If Not arr Is Nothing Then
            If iMidle > arr.Count - 1 Then
                iMidle = arr.Count - 1
            End If
            If iMidle < 0 Then
                iMidle = 0
            End If
        Else
            iMidle = 0
        End If


        Return iMidle
    End Function

    ''' <summary>
    ''' Fills two color tables by linear interpolation between anchor colors. The legend tables run
    ''' black, blue, red, orange over indices 0 to 255. The temperature tables run blue, cyan,
    ''' green, yellow, red over the same range. Every table must therefore hold at least 256
    ''' entries. Each call also appends the start and end indices of the four temperature segments
    ''' to plftemp_TempColorsSteps.
    ''' </summary>
    Public Sub plftemp_Init_Colors()

        Dim dR1 As Double = 0.0
        Dim dG1 As Double = 0.0
        Dim dB1 As Double = 0.0

        Dim dR2 As Double = 0.0
        Dim dG2 As Double = 0.0
        Dim dB2 As Double = 0.0

        Dim r As Double

        Dim i As Integer
        Dim j, k As Integer

        ' Legende  schwarz bis blau
        dR1 = 0
        dG1 = 0
        dB1 = 0
        dR2 = 0
        dG2 = 60
        dB2 = 200

        i = 0
        j = 45

        ' Each channel is c1 + (k - i) × (c2 - c1) / j. Neighboring segments share a boundary
        ' index, and both write the same anchor color there. Because all anchors lie between 0 and
        ' 255, the clamps only take effect if an anchor is changed to a value outside that range.
        For k = i To i + j
            ' 0 bis 45 durchlaufen
            r = dR1 + ((k - i) * (dR2 - dR1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsR(k) = r
            '***************************************************************************************************
            r = dG1 + ((k - i) * (dG2 - dG1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsG(k) = r
            '***************************************************************************************************
            r = dB1 + ((k - i) * (dB2 - dB1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsB(k) = r
            '***************************************************************************************************
        Next k

        ' Legende  blau bis rot
        i = i + j
        dR1 = dR2
        dG1 = dG2
        dB1 = dB2

        dR2 = 200
        dG2 = 0
        dB2 = 0

        i = 45
        j = 105
        For k = i To i + j
            ' 45 bis 150 durchlaufen
            r = dR1 + ((k - i) * (dR2 - dR1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsR(k) = r
            '***************************************************************************************************
            r = dG1 + ((k - i) * (dG2 - dG1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsG(k) = r
            '***************************************************************************************************
            r = dB1 + ((k - i) * (dB2 - dB1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsB(k) = r
            '***************************************************************************************************
        Next k

        ' Legende  rot bis orange
        i = i + j
        dR1 = dR2
        dG1 = dG2
        dB1 = dB2

        dR2 = 255
        dG2 = 153
        dB2 = 0

        i = 150
        j = 105
        For k = i To i + j
            ' 150 bis 255 durchlaufen
            r = dR1 + ((k - i) * (dR2 - dR1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsR(k) = r
            '***************************************************************************************************
            r = dG1 + ((k - i) * (dG2 - dG1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsG(k) = r
            '***************************************************************************************************
            r = dB1 + ((k - i) * (dB2 - dB1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_LegendColorsB(k) = r
            '***************************************************************************************************
        Next k

        i = i + j

        'Temperature colors
        'Temperature colors for linearcross
        dR1 = 0.0
        dG1 = 0.0
        dB1 = 255.0

        dR2 = 0.0
        dG2 = 255.0
        dB2 = 255.0

        ' Temperature index 0 (the coldest reading or below) is pure blue. Color index 255 (the
        ' hottest) is pure red, set by the last segment.
        i = 0
        j = 65
        ' The start and end of each segment are appended in pairs, so a second call doubles the
        ' entries instead of replacing them.
        plftemp_TempColorsSteps.Add(0)
        plftemp_TempColorsSteps.Add(65)
        For k = i To i + j

            '***************************************************************************************************
            r = dR1 + ((k - i) * (dR2 - dR1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsR(k) = r
            '***************************************************************************************************
            r = dG1 + ((k - i) * (dG2 - dG1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsG(k) = r
            '***************************************************************************************************
            r = dB1 + ((k - i) * (dB2 - dB1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsB(k) = r
            '***************************************************************************************************
        Next k

        ' türkis bis grün
        i = i + j
        dR1 = dR2
        dG1 = dG2
        dB1 = dB2

        dR2 = 0
        dG2 = 255
        dB2 = 0

        i = 65
        j = 65
        plftemp_TempColorsSteps.Add(65)
        plftemp_TempColorsSteps.Add(130)
        For k = i To i + j
            '***************************************************************************************************
            r = dR1 + ((k - i) * (dR2 - dR1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsR(k) = r
            '***************************************************************************************************
            r = dG1 + ((k - i) * (dG2 - dG1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsG(k) = r
            '***************************************************************************************************
            r = dB1 + ((k - i) * (dB2 - dB1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsB(k) = r
            '***************************************************************************************************

        Next k

        ' grün bis gelb
        i = i + j
        dR1 = dR2
        dG1 = dG2
        dB1 = dB2

        dR2 = 255
        dG2 = 255
        dB2 = 0


        i = 130
        j = 65
        plftemp_TempColorsSteps.Add(130)
        plftemp_TempColorsSteps.Add(195)
        For k = i To i + j
            '***************************************************************************************************
            r = dR1 + ((k - i) * (dR2 - dR1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsR(k) = r
            '***************************************************************************************************
            r = dG1 + ((k - i) * (dG2 - dG1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsG(k) = r
            '***************************************************************************************************
            r = dB1 + ((k - i) * (dB2 - dB1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsB(k) = r
            '***************************************************************************************************
        Next k

        i = i + j
        dR1 = dR2
        dG1 = dG2
        dB1 = dB2

        dR2 = 255
        dG2 = 0
        dB2 = 0

        ' The last segment is 60 steps long instead of 65, so that it ends exactly at index 255,
        ' the highest index the temperature scaling produces.
        i = 195
        j = 60
        plftemp_TempColorsSteps.Add(195)
        plftemp_TempColorsSteps.Add(255)
        For k = i To i + j
            '***************************************************************************************************
            r = dR1 + ((k - i) * (dR2 - dR1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsR(k) = r
            '***************************************************************************************************
            r = dG1 + ((k - i) * (dG2 - dG1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsG(k) = r
            '***************************************************************************************************
            r = dB1 + ((k - i) * (dB2 - dB1) / j)
            If r > 255 Then r = 255
            If r < 0 Then r = 0
            plftemp_TempColorsB(k) = r
            '***************************************************************************************************
        Next k

        i = i + j

    End Sub

#End Region ' Temperaturmodul

End Class
