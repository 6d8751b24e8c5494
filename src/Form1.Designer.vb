Partial Class Form1
    Inherits System.Windows.Forms.Form

    'WICHTIG: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim CancelToolBarButton1 As devDept.Eyeshot.CancelToolBarButton = New devDept.Eyeshot.CancelToolBarButton("Cancel", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ProgressBar1 As devDept.Eyeshot.ProgressBar = New devDept.Eyeshot.ProgressBar(devDept.Eyeshot.ProgressBar.styleType.Circular, 0, "Idle", System.Drawing.Color.Black, System.Drawing.Color.Transparent, System.Drawing.Color.Green, 1.0R, True, CancelToolBarButton1, False, 0.1R, True)
        Dim BackgroundSettings1 As devDept.Graphics.BackgroundSettings = New devDept.Graphics.BackgroundSettings(devDept.Graphics.backgroundStyleType.LinearGradient, System.Drawing.Color.FromArgb(245, 245, 245), System.Drawing.Color.White, System.Drawing.Color.FromArgb(227, 229, 232), 0.75R, Nothing, devDept.Graphics.colorThemeType.Auto, 0.3R)
        Dim Camera1 As devDept.Eyeshot.Camera = New devDept.Eyeshot.Camera(New devDept.Geometry.Point3D(0R, 0R, 50.0R), 600.0R, New devDept.Geometry.Quaternion(0.08682408883346517R, 0.15038373318043533R, 0.492403876506104R, 0.8528685319524434R), devDept.Graphics.projectionType.Perspective, 50.0R, 4.329998721720867R, False, 0.001R)
        Dim HomeToolBarButton1 As devDept.Eyeshot.HomeToolBarButton = New devDept.Eyeshot.HomeToolBarButton("Home", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim MagnifyingGlassToolBarButton1 As devDept.Eyeshot.MagnifyingGlassToolBarButton = New devDept.Eyeshot.MagnifyingGlassToolBarButton("Magnifying Glass", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ZoomWindowToolBarButton1 As devDept.Eyeshot.ZoomWindowToolBarButton = New devDept.Eyeshot.ZoomWindowToolBarButton("Zoom Window", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ZoomToolBarButton1 As devDept.Eyeshot.ZoomToolBarButton = New devDept.Eyeshot.ZoomToolBarButton("Zoom", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim PanToolBarButton1 As devDept.Eyeshot.PanToolBarButton = New devDept.Eyeshot.PanToolBarButton("Pan", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim RotateToolBarButton1 As devDept.Eyeshot.RotateToolBarButton = New devDept.Eyeshot.RotateToolBarButton("Rotate", devDept.Eyeshot.ToolBarButton.styleType.ToggleButton, True, True)
        Dim ZoomFitToolBarButton1 As devDept.Eyeshot.ZoomFitToolBarButton = New devDept.Eyeshot.ZoomFitToolBarButton("Zoom Fit", devDept.Eyeshot.ToolBarButton.styleType.PushButton, True, True)
        Dim ToolBar1 As devDept.Eyeshot.ToolBar = New devDept.Eyeshot.ToolBar(devDept.Eyeshot.ToolBar.positionType.HorizontalTopCenter, True, New devDept.Eyeshot.ToolBarButton() {HomeToolBarButton1, MagnifyingGlassToolBarButton1, ZoomWindowToolBarButton1, ZoomToolBarButton1, PanToolBarButton1, RotateToolBarButton1, ZoomFitToolBarButton1})
        Dim Grid1 As devDept.Eyeshot.Grid = New devDept.Eyeshot.Grid(New devDept.Geometry.Point3D(-100.0R, -100.0R, 0R), New devDept.Geometry.Point3D(100.0R, 100.0R, 0R), 5.0R, New devDept.Geometry.Plane(New devDept.Geometry.Point3D(0R, 0R, 0R), New devDept.Geometry.Vector3D(0R, 0R, 1.0R)), System.Drawing.Color.FromArgb(127, 128, 128, 128), System.Drawing.Color.FromArgb(127, 32, 32, 32), System.Drawing.Color.FromArgb(127, 32, 32, 32), False, True, False, False, 10, 100, 5, System.Drawing.Color.FromArgb(127, 90, 90, 90), System.Drawing.Color.Transparent, False, System.Drawing.Color.FromArgb(12, 0, 0, 255))
        Dim RotateSettings1 As devDept.Eyeshot.RotateSettings = New devDept.Eyeshot.RotateSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.None), 10.0R, True, 1.0R, devDept.Eyeshot.rotationType.Trackball, devDept.Eyeshot.rotationCenterType.CursorLocation, New devDept.Geometry.Point3D(0R, 0R, 0R), False)
        Dim ZoomSettings1 As devDept.Eyeshot.ZoomSettings = New devDept.Eyeshot.ZoomSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Shift), 25, True, devDept.Eyeshot.zoomStyleType.AtCursorLocation, False, 1.0R, System.Drawing.Color.DeepSkyBlue, devDept.Eyeshot.Camera.perspectiveFitType.Accurate, False, 10, True)
        Dim PanSettings1 As devDept.Eyeshot.PanSettings = New devDept.Eyeshot.PanSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Ctrl), 25, True)
        Dim NavigationSettings1 As devDept.Eyeshot.NavigationSettings = New devDept.Eyeshot.NavigationSettings(devDept.Eyeshot.Camera.navigationType.Examine, New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Left, devDept.Eyeshot.modifierKeys.None), New devDept.Geometry.Point3D(-1000.0R, -1000.0R, -1000.0R), New devDept.Geometry.Point3D(1000.0R, 1000.0R, 1000.0R), 8.0R, 50.0R, 50.0R)
        Dim SavedViewsManager1 As devDept.Eyeshot.Viewport.SavedViewsManager = New devDept.Eyeshot.Viewport.SavedViewsManager(8)
        Dim Viewport1 As devDept.Eyeshot.Viewport = New devDept.Eyeshot.Viewport(New System.Drawing.Point(0, 0), New System.Drawing.Size(713, 433), BackgroundSettings1, Camera1, New devDept.Eyeshot.ToolBar() {ToolBar1}, devDept.Eyeshot.displayType.Rendered, True, False, False, False, New devDept.Eyeshot.Grid() {Grid1}, False, RotateSettings1, ZoomSettings1, PanSettings1, NavigationSettings1, SavedViewsManager1, devDept.Eyeshot.viewType.Trimetric)
        Dim CoordinateSystemIcon1 As devDept.Eyeshot.CoordinateSystemIcon = New devDept.Eyeshot.CoordinateSystemIcon(System.Drawing.Color.Black, System.Drawing.Color.FromArgb(80, 80, 80), System.Drawing.Color.FromArgb(80, 80, 80), System.Drawing.Color.OrangeRed, "Origin", "X", "Y", "Z", True, devDept.Eyeshot.coordinateSystemPositionType.BottomLeft, 37, False)
        Dim OriginSymbol1 As devDept.Eyeshot.OriginSymbol = New devDept.Eyeshot.OriginSymbol(10, devDept.Eyeshot.originSymbolStyleType.Ball, System.Drawing.Color.Black, System.Drawing.Color.Red, System.Drawing.Color.Green, System.Drawing.Color.Blue, "Origin", "X", "Y", "Z", True, Nothing, False)
        Dim ViewCubeIcon1 As devDept.Eyeshot.ViewCubeIcon = New devDept.Eyeshot.ViewCubeIcon(devDept.Eyeshot.coordinateSystemPositionType.TopRight, True, System.Drawing.Color.FromArgb(138, 43, 226), True, "FRONT", "BACK", "LEFT", "RIGHT", "TOP", "BOTTOM", System.Drawing.Color.FromArgb(240, 77, 77, 77), System.Drawing.Color.FromArgb(240, 77, 77, 77), System.Drawing.Color.FromArgb(240, 77, 77, 77), System.Drawing.Color.FromArgb(240, 77, 77, 77), System.Drawing.Color.FromArgb(240, 77, 77, 77), System.Drawing.Color.FromArgb(240, 77, 77, 77), "S"c, "N"c, "W"c, "E"c, True, System.Drawing.Color.White, System.Drawing.Color.Black, 120, True, True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label_TopLeft = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.VP = New synoBex.MyViewportLayout()
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip()
        Me.TSMSide_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMSide_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMSide_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_ImportPLA = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_SetStandardView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_RestoreView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_SaveView = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfsim_ErgebnisInvertieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_ChangeResultOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfsim_AddLines = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_DeleteLines = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfsim_MeasureDistance = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_MoveVertices = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_DeleteElements = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_SwitchElementNormals = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfsim_SelfWeight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfsim_ImportFRF = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_ChangeFRFSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfsim_Screenshotbereichfestlegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsim_ScreenshotBereichErmitteln = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Importplfsrf = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsrf_SetStandardView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsrf_Screenshotbereichfestlegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfsrf_RestoreView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfsrf_SaveView = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_ImportMOD = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfmod_SetStandardView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfmod_RestoreView = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfmod_SaveView = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfmod_LinkingFRFResults = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfmod_Amplification = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.MENU_plfmod_ScreenshotBereichFestlegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MENU_plfmod_ScreenshotBereichErmitteln = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_PresentationMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMSide_Settings = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMSide_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CMS_plfsrf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_plfsrf_Overview = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_Forces = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_FRFs = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfsrf_NominalToolPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_ActualToolPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfsrf_CuttingForcesOnTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_CuttingMomentsOnTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_CuttingForcesOnEdges = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsrf_ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfsrf_Rulers = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS_DeleteLines = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_plfsim_DeleteLines_SelectByBox = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeleteLines_SelectByBoxEnclosed = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeleteLines_SelectByPick = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeleteLines_SelectByPolygon = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeleteLines_SelectByPolygonEnclosed = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfsim_DeleteLines_DisplaySelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeleteLines_ShowAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS_plftmp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TCM_plftmp_TemperaturSignals = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plftemp_Transparency = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftemp_Transparency_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftemp_Transparency_20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftemp_Transparency_40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftemp_Transparency_60 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftemp_Transparency_80 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftemp_Transparency_100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftemp_ShowEdges = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.CMS_plfsim = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_plfsim_ShowResults = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_ShowFRF = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_ShowGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfsim_FEMesh = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_FiniteElementColorsOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_FiniteElementColorsDisplacement = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_FiniteElementColorsStress = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfsim_UndeformedStructure = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_DeformedStructure = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfsim_ShowEdgesofHiddenParts = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS_plftda = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_plftda_VibrationSignals = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftda_Groups = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plftda_DisplacementPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftda_ConnectingLines = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plftda_Faces = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfmod_ShowResults = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfmod_ShowFRF = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfmod_ShowGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_plfmod_UndeformedStructure = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfmod_MeasuringPoints = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfmod_MeasuringPointLabels = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfmod_MeasuringPointCoordinates = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_plfmod_Faces = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS_plfmod = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Timer_Rotate = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.VP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip2.SuspendLayout()
        Me.CMS_plfsrf.SuspendLayout()
        Me.CMS_DeleteLines.SuspendLayout()
        Me.CMS_plftmp.SuspendLayout()
        Me.CMS_plfsim.SuspendLayout()
        Me.CMS_plftda.SuspendLayout()
        Me.CMS_plfmod.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_TopLeft
        '
        Me.Label_TopLeft.AutoSize = True
        Me.Label_TopLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_TopLeft.Location = New System.Drawing.Point(0, 0)
        Me.Label_TopLeft.Name = "Label_TopLeft"
        Me.Label_TopLeft.Size = New System.Drawing.Size(57, 17)
        Me.Label_TopLeft.TabIndex = 9
        Me.Label_TopLeft.Text = "TopLeft"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(782, 433)
        Me.Panel1.TabIndex = 10
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.VP)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel2.Controls.Add(Me.MenuStrip2)
        Me.SplitContainer1.Panel2MinSize = 48
        Me.SplitContainer1.Size = New System.Drawing.Size(782, 433)
        Me.SplitContainer1.SplitterDistance = 713
        Me.SplitContainer1.TabIndex = 1
        '
        'VP
        '
        Me.VP.AllowDrop = True
        Me.VP.Cursor = System.Windows.Forms.Cursors.Default
        Me.VP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VP.FastZPR = False
        Me.VP.Location = New System.Drawing.Point(0, 0)
        Me.VP.Name = "VP"
        Me.VP.ProgressBar = ProgressBar1
        Me.VP.SelectionFilterMode = devDept.Eyeshot.selectionFilterType.WholeAssembly
        Me.VP.Size = New System.Drawing.Size(713, 433)
        Me.VP.TabIndex = 0
        Me.VP.Text = "MyViewportLayout1"
        Me.VP.ViewportBorder = New devDept.Eyeshot.BorderSettings(System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(130, Byte), Integer)), 0, False)
        CoordinateSystemIcon1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Viewport1.CoordinateSystemIcon = CoordinateSystemIcon1
        Viewport1.Legends = New devDept.Eyeshot.Legend(-1) {}
        OriginSymbol1.LabelFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Viewport1.OriginSymbol = OriginSymbol1
        ViewCubeIcon1.Font = Nothing
        ViewCubeIcon1.InitialRotation = New devDept.Geometry.Quaternion(0R, 0R, 0R, 1.0R)
        Viewport1.ViewCubeIcon = ViewCubeIcon1
        Me.VP.Viewports.Add(Viewport1)
        Me.VP.WaitCursorMode = devDept.Eyeshot.waitCursorType.No
        '
        'MenuStrip2
        '
        Me.MenuStrip2.BackColor = System.Drawing.Color.White
        Me.MenuStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MenuStrip2.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMSide_Open, Me.TSMSide_Save, Me.TSMSide_SaveAs, Me.TSM_ImportPLA, Me.TSM_Importplfsrf, Me.TSM_ImportMOD, Me.TSM_PresentationMode, Me.TSMSide_Settings, Me.TSMSide_Exit})
        Me.MenuStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.MenuStrip2.Location = New System.Drawing.Point(0, 99)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.MenuStrip2.ShowItemToolTips = True
        Me.MenuStrip2.Size = New System.Drawing.Size(65, 334)
        Me.MenuStrip2.TabIndex = 3
        Me.MenuStrip2.Text = "MenuStrip2"
        '
        'TSMSide_Open
        '
        Me.TSMSide_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMSide_Open.Image = CType(resources.GetObject("TSMSide_Open.Image"), System.Drawing.Image)
        Me.TSMSide_Open.Name = "TSMSide_Open"
        Me.TSMSide_Open.Padding = New System.Windows.Forms.Padding(0)
        Me.TSMSide_Open.Size = New System.Drawing.Size(64, 36)
        Me.TSMSide_Open.ToolTipText = "Open"
        '
        'TSMSide_Save
        '
        Me.TSMSide_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMSide_Save.Image = CType(resources.GetObject("TSMSide_Save.Image"), System.Drawing.Image)
        Me.TSMSide_Save.Name = "TSMSide_Save"
        Me.TSMSide_Save.Size = New System.Drawing.Size(64, 36)
        Me.TSMSide_Save.Text = "ToolStripMenuItem1"
        '
        'TSMSide_SaveAs
        '
        Me.TSMSide_SaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMSide_SaveAs.Image = CType(resources.GetObject("TSMSide_SaveAs.Image"), System.Drawing.Image)
        Me.TSMSide_SaveAs.Name = "TSMSide_SaveAs"
        Me.TSMSide_SaveAs.Size = New System.Drawing.Size(64, 36)
        Me.TSMSide_SaveAs.Text = "ToolStripMenuItem1"
        '
        'TSM_ImportPLA
        '
        Me.TSM_ImportPLA.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSM_ImportPLA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MENU_plfsim_SetStandardView, Me.MENU_plfsim_RestoreView, Me.MENU_plfsim_SaveView, Me.ToolStripSeparator3, Me.MENU_plfsim_ErgebnisInvertieren, Me.MENU_plfsim_ChangeResultOrder, Me.ToolStripSeparator9, Me.MENU_plfsim_AddLines, Me.MENU_plfsim_DeleteLines, Me.ToolStripSeparator11, Me.MENU_plfsim_MeasureDistance, Me.MENU_plfsim_MoveVertices, Me.MENU_plfsim_DeleteElements, Me.MENU_plfsim_SwitchElementNormals, Me.ToolStripSeparator2, Me.MENU_plfsim_SelfWeight, Me.ToolStripSeparator1, Me.MENU_plfsim_ImportFRF, Me.MENU_plfsim_ChangeFRFSettings, Me.ToolStripSeparator8, Me.MENU_plfsim_Screenshotbereichfestlegen, Me.MENU_plfsim_ScreenshotBereichErmitteln})
        Me.TSM_ImportPLA.Image = CType(resources.GetObject("TSM_ImportPLA.Image"), System.Drawing.Image)
        Me.TSM_ImportPLA.Name = "TSM_ImportPLA"
        Me.TSM_ImportPLA.Size = New System.Drawing.Size(64, 36)
        Me.TSM_ImportPLA.Text = "Konfiguration pla"
        '
        'MENU_plfsim_SetStandardView
        '
        Me.MENU_plfsim_SetStandardView.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_SetStandardView.Name = "MENU_plfsim_SetStandardView"
        Me.MENU_plfsim_SetStandardView.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_SetStandardView.Text = "Set Standard View"
        '
        'MENU_plfsim_RestoreView
        '
        Me.MENU_plfsim_RestoreView.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_RestoreView.Name = "MENU_plfsim_RestoreView"
        Me.MENU_plfsim_RestoreView.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_RestoreView.Text = "Ansicht laden"
        '
        'MENU_plfsim_SaveView
        '
        Me.MENU_plfsim_SaveView.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_SaveView.Name = "MENU_plfsim_SaveView"
        Me.MENU_plfsim_SaveView.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_SaveView.Text = "Ansicht speichern"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator3.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(415, 6)
        '
        'MENU_plfsim_ErgebnisInvertieren
        '
        Me.MENU_plfsim_ErgebnisInvertieren.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_ErgebnisInvertieren.Name = "MENU_plfsim_ErgebnisInvertieren"
        Me.MENU_plfsim_ErgebnisInvertieren.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_ErgebnisInvertieren.Text = "Verformungen des aktuellen Ergebnisses invertieren"
        '
        'MENU_plfsim_ChangeResultOrder
        '
        Me.MENU_plfsim_ChangeResultOrder.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_ChangeResultOrder.Name = "MENU_plfsim_ChangeResultOrder"
        Me.MENU_plfsim_ChangeResultOrder.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_ChangeResultOrder.Text = "Change Result Order"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator9.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(415, 6)
        '
        'MENU_plfsim_AddLines
        '
        Me.MENU_plfsim_AddLines.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_AddLines.Name = "MENU_plfsim_AddLines"
        Me.MENU_plfsim_AddLines.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_AddLines.Text = "plfsim Add Lines"
        '
        'MENU_plfsim_DeleteLines
        '
        Me.MENU_plfsim_DeleteLines.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_DeleteLines.Name = "MENU_plfsim_DeleteLines"
        Me.MENU_plfsim_DeleteLines.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_DeleteLines.Text = "Delete Lines"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator11.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(415, 6)
        '
        'MENU_plfsim_MeasureDistance
        '
        Me.MENU_plfsim_MeasureDistance.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_MeasureDistance.Name = "MENU_plfsim_MeasureDistance"
        Me.MENU_plfsim_MeasureDistance.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_MeasureDistance.Text = "Measure Distance"
        '
        'MENU_plfsim_MoveVertices
        '
        Me.MENU_plfsim_MoveVertices.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_MoveVertices.Name = "MENU_plfsim_MoveVertices"
        Me.MENU_plfsim_MoveVertices.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_MoveVertices.Text = "Move Vertices"
        '
        'MENU_plfsim_DeleteElements
        '
        Me.MENU_plfsim_DeleteElements.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_DeleteElements.Name = "MENU_plfsim_DeleteElements"
        Me.MENU_plfsim_DeleteElements.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_DeleteElements.Text = "Delete Elements"
        '
        'MENU_plfsim_SwitchElementNormals
        '
        Me.MENU_plfsim_SwitchElementNormals.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_SwitchElementNormals.Name = "MENU_plfsim_SwitchElementNormals"
        Me.MENU_plfsim_SwitchElementNormals.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_SwitchElementNormals.Text = "Switch Element Normals"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator2.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(415, 6)
        '
        'MENU_plfsim_SelfWeight
        '
        Me.MENU_plfsim_SelfWeight.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_SelfWeight.Name = "MENU_plfsim_SelfWeight"
        Me.MENU_plfsim_SelfWeight.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_SelfWeight.Text = "Manage Self Weight"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator1.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(415, 6)
        '
        'MENU_plfsim_ImportFRF
        '
        Me.MENU_plfsim_ImportFRF.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_ImportFRF.Name = "MENU_plfsim_ImportFRF"
        Me.MENU_plfsim_ImportFRF.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_ImportFRF.Text = "Manage FRF"
        '
        'MENU_plfsim_ChangeFRFSettings
        '
        Me.MENU_plfsim_ChangeFRFSettings.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_ChangeFRFSettings.Name = "MENU_plfsim_ChangeFRFSettings"
        Me.MENU_plfsim_ChangeFRFSettings.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_ChangeFRFSettings.Text = "Linking FRF / RESULTS"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator8.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(415, 6)
        '
        'MENU_plfsim_Screenshotbereichfestlegen
        '
        Me.MENU_plfsim_Screenshotbereichfestlegen.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_Screenshotbereichfestlegen.Name = "MENU_plfsim_Screenshotbereichfestlegen"
        Me.MENU_plfsim_Screenshotbereichfestlegen.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_Screenshotbereichfestlegen.Text = "Screenshot-Bereich festlegen"
        '
        'MENU_plfsim_ScreenshotBereichErmitteln
        '
        Me.MENU_plfsim_ScreenshotBereichErmitteln.BackColor = System.Drawing.Color.White
        Me.MENU_plfsim_ScreenshotBereichErmitteln.Name = "MENU_plfsim_ScreenshotBereichErmitteln"
        Me.MENU_plfsim_ScreenshotBereichErmitteln.Size = New System.Drawing.Size(418, 24)
        Me.MENU_plfsim_ScreenshotBereichErmitteln.Text = "Screenshot-Bereich ermitteln"
        '
        'TSM_Importplfsrf
        '
        Me.TSM_Importplfsrf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSM_Importplfsrf.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MENU_plfsrf_SetStandardView, Me.MENU_plfsrf_Screenshotbereichfestlegen, Me.ToolStripSeparator13, Me.MENU_plfsrf_RestoreView, Me.MENU_plfsrf_SaveView})
        Me.TSM_Importplfsrf.Image = CType(resources.GetObject("TSM_Importplfsrf.Image"), System.Drawing.Image)
        Me.TSM_Importplfsrf.Name = "TSM_Importplfsrf"
        Me.TSM_Importplfsrf.Size = New System.Drawing.Size(64, 36)
        Me.TSM_Importplfsrf.Text = "Konfiguration plfsrf"
        '
        'MENU_plfsrf_SetStandardView
        '
        Me.MENU_plfsrf_SetStandardView.BackColor = System.Drawing.Color.White
        Me.MENU_plfsrf_SetStandardView.Name = "MENU_plfsrf_SetStandardView"
        Me.MENU_plfsrf_SetStandardView.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfsrf_SetStandardView.Text = "Set Standard View"
        '
        'MENU_plfsrf_Screenshotbereichfestlegen
        '
        Me.MENU_plfsrf_Screenshotbereichfestlegen.BackColor = System.Drawing.Color.White
        Me.MENU_plfsrf_Screenshotbereichfestlegen.Name = "MENU_plfsrf_Screenshotbereichfestlegen"
        Me.MENU_plfsrf_Screenshotbereichfestlegen.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfsrf_Screenshotbereichfestlegen.Text = "Screenshot-Bereich festlegen"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator13.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(267, 6)
        '
        'MENU_plfsrf_RestoreView
        '
        Me.MENU_plfsrf_RestoreView.BackColor = System.Drawing.Color.White
        Me.MENU_plfsrf_RestoreView.Name = "MENU_plfsrf_RestoreView"
        Me.MENU_plfsrf_RestoreView.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfsrf_RestoreView.Text = "Ansicht laden"
        '
        'MENU_plfsrf_SaveView
        '
        Me.MENU_plfsrf_SaveView.BackColor = System.Drawing.Color.White
        Me.MENU_plfsrf_SaveView.Name = "MENU_plfsrf_SaveView"
        Me.MENU_plfsrf_SaveView.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfsrf_SaveView.Text = "Ansicht speichern"
        '
        'TSM_ImportMOD
        '
        Me.TSM_ImportMOD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSM_ImportMOD.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MENU_plfmod_SetStandardView, Me.MENU_plfmod_RestoreView, Me.MENU_plfmod_SaveView, Me.ToolStripSeparator4, Me.MENU_plfmod_LinkingFRFResults, Me.MENU_plfmod_Amplification, Me.ToolStripSeparator10, Me.MENU_plfmod_ScreenshotBereichFestlegen, Me.MENU_plfmod_ScreenshotBereichErmitteln})
        Me.TSM_ImportMOD.Image = CType(resources.GetObject("TSM_ImportMOD.Image"), System.Drawing.Image)
        Me.TSM_ImportMOD.Name = "TSM_ImportMOD"
        Me.TSM_ImportMOD.Size = New System.Drawing.Size(64, 36)
        Me.TSM_ImportMOD.Text = "Konfiguration mod"
        '
        'MENU_plfmod_SetStandardView
        '
        Me.MENU_plfmod_SetStandardView.BackColor = System.Drawing.Color.White
        Me.MENU_plfmod_SetStandardView.Name = "MENU_plfmod_SetStandardView"
        Me.MENU_plfmod_SetStandardView.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfmod_SetStandardView.Text = "Set Standard View"
        '
        'MENU_plfmod_RestoreView
        '
        Me.MENU_plfmod_RestoreView.BackColor = System.Drawing.Color.White
        Me.MENU_plfmod_RestoreView.Name = "MENU_plfmod_RestoreView"
        Me.MENU_plfmod_RestoreView.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfmod_RestoreView.Text = "Ansicht laden"
        '
        'MENU_plfmod_SaveView
        '
        Me.MENU_plfmod_SaveView.BackColor = System.Drawing.Color.White
        Me.MENU_plfmod_SaveView.Name = "MENU_plfmod_SaveView"
        Me.MENU_plfmod_SaveView.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfmod_SaveView.Text = "Ansicht speichern"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator4.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(267, 6)
        '
        'MENU_plfmod_LinkingFRFResults
        '
        Me.MENU_plfmod_LinkingFRFResults.BackColor = System.Drawing.Color.White
        Me.MENU_plfmod_LinkingFRFResults.Name = "MENU_plfmod_LinkingFRFResults"
        Me.MENU_plfmod_LinkingFRFResults.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfmod_LinkingFRFResults.Text = "Defining Results"
        '
        'MENU_plfmod_Amplification
        '
        Me.MENU_plfmod_Amplification.BackColor = System.Drawing.Color.White
        Me.MENU_plfmod_Amplification.Name = "MENU_plfmod_Amplification"
        Me.MENU_plfmod_Amplification.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfmod_Amplification.Text = "Amplification and Phase"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.BackColor = System.Drawing.Color.White
        Me.ToolStripSeparator10.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(267, 6)
        '
        'MENU_plfmod_ScreenshotBereichFestlegen
        '
        Me.MENU_plfmod_ScreenshotBereichFestlegen.BackColor = System.Drawing.Color.White
        Me.MENU_plfmod_ScreenshotBereichFestlegen.Name = "MENU_plfmod_ScreenshotBereichFestlegen"
        Me.MENU_plfmod_ScreenshotBereichFestlegen.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfmod_ScreenshotBereichFestlegen.Text = "Screenshot-Bereich festlegen"
        '
        'MENU_plfmod_ScreenshotBereichErmitteln
        '
        Me.MENU_plfmod_ScreenshotBereichErmitteln.BackColor = System.Drawing.Color.White
        Me.MENU_plfmod_ScreenshotBereichErmitteln.Name = "MENU_plfmod_ScreenshotBereichErmitteln"
        Me.MENU_plfmod_ScreenshotBereichErmitteln.Size = New System.Drawing.Size(270, 24)
        Me.MENU_plfmod_ScreenshotBereichErmitteln.Text = "Screenshot-Bereich ermitteln"
        '
        'TSM_PresentationMode
        '
        Me.TSM_PresentationMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSM_PresentationMode.Image = My.Resources.Resources.Icon_PresentationMode
        Me.TSM_PresentationMode.Name = "TSM_PresentationMode"
        Me.TSM_PresentationMode.Size = New System.Drawing.Size(64, 36)
        Me.TSM_PresentationMode.Text = "ToolStripMenuItem1"
        '
        'TSMSide_Settings
        '
        Me.TSMSide_Settings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMSide_Settings.Image = CType(resources.GetObject("TSMSide_Settings.Image"), System.Drawing.Image)
        Me.TSMSide_Settings.Name = "TSMSide_Settings"
        Me.TSMSide_Settings.Size = New System.Drawing.Size(64, 36)
        Me.TSMSide_Settings.Text = "ToolStripMenuItem1"
        '
        'TSMSide_Exit
        '
        Me.TSMSide_Exit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMSide_Exit.Image = CType(resources.GetObject("TSMSide_Exit.Image"), System.Drawing.Image)
        Me.TSMSide_Exit.Name = "TSMSide_Exit"
        Me.TSMSide_Exit.Size = New System.Drawing.Size(64, 36)
        Me.TSMSide_Exit.Text = "ToolStripMenuItem1"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 2000
        Me.ToolTip1.ReshowDelay = 100
        '
        'CMS_plfsrf
        '
        Me.CMS_plfsrf.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_plfsrf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_plfsrf_Overview, Me.TSM_plfsrf_Forces, Me.TSM_plfsrf_FRFs, Me.TSM_plfsrf_ToolStripSeparator1, Me.TSM_plfsrf_NominalToolPosition, Me.TSM_plfsrf_ActualToolPosition, Me.TSM_plfsrf_ToolStripSeparator2, Me.TSM_plfsrf_CuttingForcesOnTool, Me.TSM_plfsrf_CuttingMomentsOnTool, Me.TSM_plfsrf_CuttingForcesOnEdges, Me.TSM_plfsrf_ToolStripSeparator3, Me.TSM_plfsrf_Rulers})
        Me.CMS_plfsrf.Name = "CMS_plfsim"
        Me.CMS_plfsrf.Size = New System.Drawing.Size(237, 238)
        '
        'TSM_plfsrf_Overview
        '
        Me.TSM_plfsrf_Overview.Name = "TSM_plfsrf_Overview"
        Me.TSM_plfsrf_Overview.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_Overview.Text = "Overview"
        '
        'TSM_plfsrf_Forces
        '
        Me.TSM_plfsrf_Forces.Name = "TSM_plfsrf_Forces"
        Me.TSM_plfsrf_Forces.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_Forces.Text = "Forces"
        '
        'TSM_plfsrf_FRFs
        '
        Me.TSM_plfsrf_FRFs.Name = "TSM_plfsrf_FRFs"
        Me.TSM_plfsrf_FRFs.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_FRFs.Text = "FRFs"
        '
        'TSM_plfsrf_ToolStripSeparator1
        '
        Me.TSM_plfsrf_ToolStripSeparator1.Name = "TSM_plfsrf_ToolStripSeparator1"
        Me.TSM_plfsrf_ToolStripSeparator1.Size = New System.Drawing.Size(233, 6)
        '
        'TSM_plfsrf_NominalToolPosition
        '
        Me.TSM_plfsrf_NominalToolPosition.Name = "TSM_plfsrf_NominalToolPosition"
        Me.TSM_plfsrf_NominalToolPosition.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_NominalToolPosition.Text = "NominalToolPosition"
        '
        'TSM_plfsrf_ActualToolPosition
        '
        Me.TSM_plfsrf_ActualToolPosition.Name = "TSM_plfsrf_ActualToolPosition"
        Me.TSM_plfsrf_ActualToolPosition.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_ActualToolPosition.Text = "ActualToolPosition"
        '
        'TSM_plfsrf_ToolStripSeparator2
        '
        Me.TSM_plfsrf_ToolStripSeparator2.Name = "TSM_plfsrf_ToolStripSeparator2"
        Me.TSM_plfsrf_ToolStripSeparator2.Size = New System.Drawing.Size(233, 6)
        '
        'TSM_plfsrf_CuttingForcesOnTool
        '
        Me.TSM_plfsrf_CuttingForcesOnTool.Name = "TSM_plfsrf_CuttingForcesOnTool"
        Me.TSM_plfsrf_CuttingForcesOnTool.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_CuttingForcesOnTool.Text = "CuttingForcesOnTool"
        '
        'TSM_plfsrf_CuttingMomentsOnTool
        '
        Me.TSM_plfsrf_CuttingMomentsOnTool.Name = "TSM_plfsrf_CuttingMomentsOnTool"
        Me.TSM_plfsrf_CuttingMomentsOnTool.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_CuttingMomentsOnTool.Text = "CuttingMomentsOnTool"
        '
        'TSM_plfsrf_CuttingForcesOnEdges
        '
        Me.TSM_plfsrf_CuttingForcesOnEdges.Name = "TSM_plfsrf_CuttingForcesOnEdges"
        Me.TSM_plfsrf_CuttingForcesOnEdges.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_CuttingForcesOnEdges.Text = "CuttingForcesOnEdges"
        '
        'TSM_plfsrf_ToolStripSeparator3
        '
        Me.TSM_plfsrf_ToolStripSeparator3.Name = "TSM_plfsrf_ToolStripSeparator3"
        Me.TSM_plfsrf_ToolStripSeparator3.Size = New System.Drawing.Size(233, 6)
        '
        'TSM_plfsrf_Rulers
        '
        Me.TSM_plfsrf_Rulers.Name = "TSM_plfsrf_Rulers"
        Me.TSM_plfsrf_Rulers.Size = New System.Drawing.Size(236, 24)
        Me.TSM_plfsrf_Rulers.Text = "Rulers"
        '
        'CMS_DeleteLines
        '
        Me.CMS_DeleteLines.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_DeleteLines.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_plfsim_DeleteLines_SelectByBox, Me.TSM_plfsim_DeleteLines_SelectByBoxEnclosed, Me.TSM_plfsim_DeleteLines_SelectByPick, Me.TSM_plfsim_DeleteLines_SelectByPolygon, Me.TSM_plfsim_DeleteLines_SelectByPolygonEnclosed, Me.ToolStripSeparator6, Me.TSM_plfsim_DeleteLines_DeleteFlagsfromAll, Me.TSM_plfsim_DeleteLines_DeleteFlagsfromSelection, Me.ToolStripSeparator7, Me.TSM_plfsim_DeleteLines_DisplaySelected, Me.TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay, Me.TSM_plfsim_DeleteLines_ShowAll})
        Me.CMS_DeleteLines.Name = "CMS_DeleteLines"
        Me.CMS_DeleteLines.Size = New System.Drawing.Size(320, 256)
        '
        'TSM_plfsim_DeleteLines_SelectByBox
        '
        Me.TSM_plfsim_DeleteLines_SelectByBox.Name = "TSM_plfsim_DeleteLines_SelectByBox"
        Me.TSM_plfsim_DeleteLines_SelectByBox.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_SelectByBox.Text = "Select by Box"
        '
        'TSM_plfsim_DeleteLines_SelectByBoxEnclosed
        '
        Me.TSM_plfsim_DeleteLines_SelectByBoxEnclosed.Name = "TSM_plfsim_DeleteLines_SelectByBoxEnclosed"
        Me.TSM_plfsim_DeleteLines_SelectByBoxEnclosed.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_SelectByBoxEnclosed.Text = "Select by Box Enclosed"
        '
        'TSM_plfsim_DeleteLines_SelectByPick
        '
        Me.TSM_plfsim_DeleteLines_SelectByPick.Name = "TSM_plfsim_DeleteLines_SelectByPick"
        Me.TSM_plfsim_DeleteLines_SelectByPick.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_SelectByPick.Text = "Select by Pick"
        '
        'TSM_plfsim_DeleteLines_SelectByPolygon
        '
        Me.TSM_plfsim_DeleteLines_SelectByPolygon.Name = "TSM_plfsim_DeleteLines_SelectByPolygon"
        Me.TSM_plfsim_DeleteLines_SelectByPolygon.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_SelectByPolygon.Text = "Select by Polygon"
        '
        'TSM_plfsim_DeleteLines_SelectByPolygonEnclosed
        '
        Me.TSM_plfsim_DeleteLines_SelectByPolygonEnclosed.Name = "TSM_plfsim_DeleteLines_SelectByPolygonEnclosed"
        Me.TSM_plfsim_DeleteLines_SelectByPolygonEnclosed.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_SelectByPolygonEnclosed.Text = "Select by Polygon Enclosed"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(316, 6)
        '
        'TSM_plfsim_DeleteLines_DeleteFlagsfromAll
        '
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromAll.Name = "TSM_plfsim_DeleteLines_DeleteFlagsfromAll"
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromAll.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromAll.Text = "Remove Delete Flags from All"
        '
        'TSM_plfsim_DeleteLines_DeleteFlagsfromSelection
        '
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromSelection.Name = "TSM_plfsim_DeleteLines_DeleteFlagsfromSelection"
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromSelection.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_DeleteFlagsfromSelection.Text = "Remove Delete Flags from Selection"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(316, 6)
        '
        'TSM_plfsim_DeleteLines_DisplaySelected
        '
        Me.TSM_plfsim_DeleteLines_DisplaySelected.Name = "TSM_plfsim_DeleteLines_DisplaySelected"
        Me.TSM_plfsim_DeleteLines_DisplaySelected.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_DisplaySelected.Text = "Display Selected"
        '
        'TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay
        '
        Me.TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay.Name = "TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay"
        Me.TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay.Text = "Remove Selected from Display"
        '
        'TSM_plfsim_DeleteLines_ShowAll
        '
        Me.TSM_plfsim_DeleteLines_ShowAll.Name = "TSM_plfsim_DeleteLines_ShowAll"
        Me.TSM_plfsim_DeleteLines_ShowAll.Size = New System.Drawing.Size(319, 24)
        Me.TSM_plfsim_DeleteLines_ShowAll.Text = "Display All"
        '
        'CMS_plftmp
        '
        Me.CMS_plftmp.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_plftmp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TCM_plftmp_TemperaturSignals, Me.ToolStripSeparator20, Me.TSM_plftemp_Transparency, Me.TSM_plftemp_ShowEdges})
        Me.CMS_plftmp.Name = "CMS_Temperature"
        Me.CMS_plftmp.Size = New System.Drawing.Size(194, 82)
        '
        'TCM_plftmp_TemperaturSignals
        '
        Me.TCM_plftmp_TemperaturSignals.BackColor = System.Drawing.SystemColors.Window
        Me.TCM_plftmp_TemperaturSignals.Name = "TCM_plftmp_TemperaturSignals"
        Me.TCM_plftmp_TemperaturSignals.Size = New System.Drawing.Size(193, 24)
        Me.TCM_plftmp_TemperaturSignals.Text = "Temperatursignal"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(190, 6)
        '
        'TSM_plftemp_Transparency
        '
        Me.TSM_plftemp_Transparency.BackColor = System.Drawing.SystemColors.Window
        Me.TSM_plftemp_Transparency.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_plftemp_Transparency_0, Me.TSM_plftemp_Transparency_20, Me.TSM_plftemp_Transparency_40, Me.TSM_plftemp_Transparency_60, Me.TSM_plftemp_Transparency_80, Me.TSM_plftemp_Transparency_100})
        Me.TSM_plftemp_Transparency.Name = "TSM_plftemp_Transparency"
        Me.TSM_plftemp_Transparency.Size = New System.Drawing.Size(193, 24)
        Me.TSM_plftemp_Transparency.Text = "Transparency"
        '
        'TSM_plftemp_Transparency_0
        '
        Me.TSM_plftemp_Transparency_0.Name = "TSM_plftemp_Transparency_0"
        Me.TSM_plftemp_Transparency_0.Size = New System.Drawing.Size(114, 24)
        Me.TSM_plftemp_Transparency_0.Text = "0%"
        '
        'TSM_plftemp_Transparency_20
        '
        Me.TSM_plftemp_Transparency_20.Name = "TSM_plftemp_Transparency_20"
        Me.TSM_plftemp_Transparency_20.Size = New System.Drawing.Size(114, 24)
        Me.TSM_plftemp_Transparency_20.Text = "20%"
        '
        'TSM_plftemp_Transparency_40
        '
        Me.TSM_plftemp_Transparency_40.Name = "TSM_plftemp_Transparency_40"
        Me.TSM_plftemp_Transparency_40.Size = New System.Drawing.Size(114, 24)
        Me.TSM_plftemp_Transparency_40.Text = "40%"
        '
        'TSM_plftemp_Transparency_60
        '
        Me.TSM_plftemp_Transparency_60.Name = "TSM_plftemp_Transparency_60"
        Me.TSM_plftemp_Transparency_60.Size = New System.Drawing.Size(114, 24)
        Me.TSM_plftemp_Transparency_60.Text = "60%"
        '
        'TSM_plftemp_Transparency_80
        '
        Me.TSM_plftemp_Transparency_80.Name = "TSM_plftemp_Transparency_80"
        Me.TSM_plftemp_Transparency_80.Size = New System.Drawing.Size(114, 24)
        Me.TSM_plftemp_Transparency_80.Text = "80%"
        '
        'TSM_plftemp_Transparency_100
        '
        Me.TSM_plftemp_Transparency_100.Name = "TSM_plftemp_Transparency_100"
        Me.TSM_plftemp_Transparency_100.Size = New System.Drawing.Size(114, 24)
        Me.TSM_plftemp_Transparency_100.Text = "100%"
        '
        'TSM_plftemp_ShowEdges
        '
        Me.TSM_plftemp_ShowEdges.BackColor = System.Drawing.SystemColors.Window
        Me.TSM_plftemp_ShowEdges.Name = "TSM_plftemp_ShowEdges"
        Me.TSM_plftemp_ShowEdges.Size = New System.Drawing.Size(193, 24)
        Me.TSM_plftemp_ShowEdges.Text = "Show Edges"
        '
        'Timer1
        '
        '
        'CMS_plfsim
        '
        Me.CMS_plfsim.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_plfsim.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_plfsim_ShowResults, Me.TSM_plfsim_ShowFRF, Me.TSM_plfsim_ShowGroups, Me.ToolStripSeparator5, Me.TSM_plfsim_FEMesh, Me.TSM_plfsim_FiniteElementColorsOff, Me.TSM_plfsim_FiniteElementColorsDisplacement, Me.TSM_plfsim_FiniteElementColorsStress, Me.ToolStripSeparator12, Me.TSM_plfsim_UndeformedStructure, Me.TSM_plfsim_DeformedStructure, Me.TSM_plfsim_ShowEdgesofHiddenParts})
        Me.CMS_plfsim.Name = "CMS_plfsim"
        Me.CMS_plfsim.Size = New System.Drawing.Size(324, 256)
        '
        'TSM_plfsim_ShowResults
        '
        Me.TSM_plfsim_ShowResults.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_ShowResults.Name = "TSM_plfsim_ShowResults"
        Me.TSM_plfsim_ShowResults.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_ShowResults.Text = "Results"
        '
        'TSM_plfsim_ShowFRF
        '
        Me.TSM_plfsim_ShowFRF.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_ShowFRF.Name = "TSM_plfsim_ShowFRF"
        Me.TSM_plfsim_ShowFRF.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_ShowFRF.Text = "Frequency Response Functions"
        '
        'TSM_plfsim_ShowGroups
        '
        Me.TSM_plfsim_ShowGroups.BackColor = System.Drawing.SystemColors.Window
        Me.TSM_plfsim_ShowGroups.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_ShowGroups.Name = "TSM_plfsim_ShowGroups"
        Me.TSM_plfsim_ShowGroups.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_ShowGroups.Text = "Groups"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(320, 6)
        '
        'TSM_plfsim_FEMesh
        '
        Me.TSM_plfsim_FEMesh.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_FEMesh.Name = "TSM_plfsim_FEMesh"
        Me.TSM_plfsim_FEMesh.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_FEMesh.Text = "Finite Element Mesh"
        '
        'TSM_plfsim_FiniteElementColorsOff
        '
        Me.TSM_plfsim_FiniteElementColorsOff.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_FiniteElementColorsOff.Name = "TSM_plfsim_FiniteElementColorsOff"
        Me.TSM_plfsim_FiniteElementColorsOff.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_FiniteElementColorsOff.Text = "Finite Element Colors Off"
        '
        'TSM_plfsim_FiniteElementColorsDisplacement
        '
        Me.TSM_plfsim_FiniteElementColorsDisplacement.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_FiniteElementColorsDisplacement.Name = "TSM_plfsim_FiniteElementColorsDisplacement"
        Me.TSM_plfsim_FiniteElementColorsDisplacement.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_FiniteElementColorsDisplacement.Text = "Finite Element Colors / Displacement"
        '
        'TSM_plfsim_FiniteElementColorsStress
        '
        Me.TSM_plfsim_FiniteElementColorsStress.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_FiniteElementColorsStress.Name = "TSM_plfsim_FiniteElementColorsStress"
        Me.TSM_plfsim_FiniteElementColorsStress.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_FiniteElementColorsStress.Text = "Finite Element Colors / Stress"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(320, 6)
        '
        'TSM_plfsim_UndeformedStructure
        '
        Me.TSM_plfsim_UndeformedStructure.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_UndeformedStructure.Name = "TSM_plfsim_UndeformedStructure"
        Me.TSM_plfsim_UndeformedStructure.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_UndeformedStructure.Text = "Edges of Undeformed Structure"
        '
        'TSM_plfsim_DeformedStructure
        '
        Me.TSM_plfsim_DeformedStructure.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_DeformedStructure.Name = "TSM_plfsim_DeformedStructure"
        Me.TSM_plfsim_DeformedStructure.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_DeformedStructure.Text = "Edges of Deformed Structure"
        '
        'TSM_plfsim_ShowEdgesofHiddenParts
        '
        Me.TSM_plfsim_ShowEdgesofHiddenParts.Image = My.Resources.Resources.Icon32x32_Checkmark
        Me.TSM_plfsim_ShowEdgesofHiddenParts.Name = "TSM_plfsim_ShowEdgesofHiddenParts"
        Me.TSM_plfsim_ShowEdgesofHiddenParts.Size = New System.Drawing.Size(323, 24)
        Me.TSM_plfsim_ShowEdgesofHiddenParts.Text = "Hidden Components' Edges"
        '
        'CMS_plftda
        '
        Me.CMS_plftda.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_plftda.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_plftda_VibrationSignals, Me.TSM_plftda_Groups, Me.ToolStripSeparator17, Me.TSM_plftda_DisplacementPoint, Me.TSM_plftda_ConnectingLines, Me.TSM_plftda_Faces})
        Me.CMS_plftda.Name = "CMS_plftda"
        Me.CMS_plftda.Size = New System.Drawing.Size(207, 130)
        '
        'TSM_plftda_VibrationSignals
        '
        Me.TSM_plftda_VibrationSignals.Name = "TSM_plftda_VibrationSignals"
        Me.TSM_plftda_VibrationSignals.Size = New System.Drawing.Size(206, 24)
        Me.TSM_plftda_VibrationSignals.Text = "Vibration Signals"
        '
        'TSM_plftda_Groups
        '
        Me.TSM_plftda_Groups.Name = "TSM_plftda_Groups"
        Me.TSM_plftda_Groups.Size = New System.Drawing.Size(206, 24)
        Me.TSM_plftda_Groups.Text = "Groups"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(203, 6)
        '
        'TSM_plftda_DisplacementPoint
        '
        Me.TSM_plftda_DisplacementPoint.Name = "TSM_plftda_DisplacementPoint"
        Me.TSM_plftda_DisplacementPoint.Size = New System.Drawing.Size(206, 24)
        Me.TSM_plftda_DisplacementPoint.Text = "Displacement Point"
        '
        'TSM_plftda_ConnectingLines
        '
        Me.TSM_plftda_ConnectingLines.Name = "TSM_plftda_ConnectingLines"
        Me.TSM_plftda_ConnectingLines.Size = New System.Drawing.Size(206, 24)
        Me.TSM_plftda_ConnectingLines.Text = "Connecting Lines"
        '
        'TSM_plftda_Faces
        '
        Me.TSM_plftda_Faces.Name = "TSM_plftda_Faces"
        Me.TSM_plftda_Faces.Size = New System.Drawing.Size(206, 24)
        Me.TSM_plftda_Faces.Text = "Faces"
        '
        'TSM_plfmod_ShowResults
        '
        Me.TSM_plfmod_ShowResults.Name = "TSM_plfmod_ShowResults"
        Me.TSM_plfmod_ShowResults.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_ShowResults.Text = "Results"
        '
        'TSM_plfmod_ShowFRF
        '
        Me.TSM_plfmod_ShowFRF.Name = "TSM_plfmod_ShowFRF"
        Me.TSM_plfmod_ShowFRF.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_ShowFRF.Text = "Frequency Response Functions"
        '
        'TSM_plfmod_ShowGroups
        '
        Me.TSM_plfmod_ShowGroups.BackColor = System.Drawing.SystemColors.Window
        Me.TSM_plfmod_ShowGroups.Name = "TSM_plfmod_ShowGroups"
        Me.TSM_plfmod_ShowGroups.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_ShowGroups.Text = "Groups"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(275, 6)
        '
        'TSM_plfmod_UndeformedStructure
        '
        Me.TSM_plfmod_UndeformedStructure.Name = "TSM_plfmod_UndeformedStructure"
        Me.TSM_plfmod_UndeformedStructure.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_UndeformedStructure.Text = "UndeformedStructure"
        '
        'TSM_plfmod_MeasuringPoints
        '
        Me.TSM_plfmod_MeasuringPoints.Name = "TSM_plfmod_MeasuringPoints"
        Me.TSM_plfmod_MeasuringPoints.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_MeasuringPoints.Text = "MeasuringPoints"
        '
        'TSM_plfmod_MeasuringPointLabels
        '
        Me.TSM_plfmod_MeasuringPointLabels.Name = "TSM_plfmod_MeasuringPointLabels"
        Me.TSM_plfmod_MeasuringPointLabels.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_MeasuringPointLabels.Text = "MeasuringPointLabels"
        '
        'TSM_plfmod_MeasuringPointCoordinates
        '
        Me.TSM_plfmod_MeasuringPointCoordinates.Name = "TSM_plfmod_MeasuringPointCoordinates"
        Me.TSM_plfmod_MeasuringPointCoordinates.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_MeasuringPointCoordinates.Text = "MeasuringPointCoordinates"
        '
        'TSM_plfmod_Faces
        '
        Me.TSM_plfmod_Faces.Name = "TSM_plfmod_Faces"
        Me.TSM_plfmod_Faces.Size = New System.Drawing.Size(278, 24)
        Me.TSM_plfmod_Faces.Text = "Faces"
        '
        'CMS_plfmod
        '
        Me.CMS_plfmod.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_plfmod.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_plfmod_ShowResults, Me.TSM_plfmod_ShowFRF, Me.TSM_plfmod_ShowGroups, Me.ToolStripSeparator14, Me.TSM_plfmod_UndeformedStructure, Me.TSM_plfmod_MeasuringPoints, Me.TSM_plfmod_MeasuringPointLabels, Me.TSM_plfmod_MeasuringPointCoordinates, Me.TSM_plfmod_Faces})
        Me.CMS_plfmod.Name = "CMS_plfmod"
        Me.CMS_plfmod.Size = New System.Drawing.Size(279, 202)
        '
        'Timer_Rotate
        '
        Me.Timer_Rotate.Interval = 30
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(782, 433)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label_TopLeft)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(Form1.iFormMinimumWidth, Form1.FormTopLeft_MaximumHeight)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "renlania/VIEW"
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.VP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.CMS_plfsrf.ResumeLayout(False)
        Me.CMS_DeleteLines.ResumeLayout(False)
        Me.CMS_plftmp.ResumeLayout(False)
        Me.CMS_plfsim.ResumeLayout(False)
        Me.CMS_plftda.ResumeLayout(False)
        Me.CMS_plfmod.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
