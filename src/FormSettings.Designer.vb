Partial Class FormSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.CheckBox_RotationCenter = New System.Windows.Forms.CheckBox()
        Me.RB_Orthogonal = New System.Windows.Forms.RadioButton()
        Me.RB_Anaglyph = New System.Windows.Forms.RadioButton()
        Me.RB_Perspective = New System.Windows.Forms.RadioButton()
        Me.CheckBox_AntiAliasing = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Shadows = New System.Windows.Forms.CheckBox()
        Me.ComboBox_Language = New System.Windows.Forms.ComboBox()
        Me.Label_Language = New System.Windows.Forms.Label()
        Me.Label_DefaultNumberofFrames = New System.Windows.Forms.Label()
        Me.ComboBox_NoFrames = New System.Windows.Forms.ComboBox()
        Me.Tab_plftmp = New System.Windows.Forms.TabPage()
        Me.CheckBox_plftemp_ShowEdges = New System.Windows.Forms.CheckBox()
        Me.Label_plftemp_Transparency = New System.Windows.Forms.Label()
        Me.ComboBox_plftemp_Transparency = New System.Windows.Forms.ComboBox()
        Me.Tab_plftda = New System.Windows.Forms.TabPage()
        Me.CheckBox_plftda_ConnectingLines = New System.Windows.Forms.CheckBox()
        Me.Label_plftda_Segments = New System.Windows.Forms.Label()
        Me.ComboBox_plftda_Segments = New System.Windows.Forms.ComboBox()
        Me.CheckBox_plftda_DisplacementPoint = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plftda_LineTrail = New System.Windows.Forms.CheckBox()
        Me.RB_plftda_Transparency = New System.Windows.Forms.RadioButton()
        Me.RB_plftda_NoTransparency = New System.Windows.Forms.RadioButton()
        Me.CheckBox_plftda_Faces = New System.Windows.Forms.CheckBox()
        Me.Tab_plfsrf = New System.Windows.Forms.TabPage()
        Me.ComboBox_MeshColor = New System.Windows.Forms.ComboBox()
        Me.CheckBox_ShowMesh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_CuttingForcesonEdges = New System.Windows.Forms.CheckBox()
        Me.CheckBox_CuttingMomentsonTool = New System.Windows.Forms.CheckBox()
        Me.CheckBox_CuttingForcesonTool = New System.Windows.Forms.CheckBox()
        Me.CheckBox_ActualToolPosition = New System.Windows.Forms.CheckBox()
        Me.CheckBox_ShowRulers = New System.Windows.Forms.CheckBox()
        Me.Checkbox_NominalToolPosition = New System.Windows.Forms.CheckBox()
        Me.Label_Contrast = New System.Windows.Forms.Label()
        Me.NumericUpDown_ColorExponent = New System.Windows.Forms.NumericUpDown()
        Me.Tab_plfmod = New System.Windows.Forms.TabPage()
        Me.CheckBox_plfmod_ContourPlot = New System.Windows.Forms.CheckBox()
        Me.ComboBox_plfmod_ColorScales = New System.Windows.Forms.ComboBox()
        Me.RB_plfmod_Colors = New System.Windows.Forms.RadioButton()
        Me.CheckBox_plfmod_PointCoordinates = New System.Windows.Forms.CheckBox()
        Me.RB_plfmod_Transperency = New System.Windows.Forms.RadioButton()
        Me.RB_plfmod_NoTransparency = New System.Windows.Forms.RadioButton()
        Me.CheckBox_plfmod_Show_VertexLabels = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfmod_Faces = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfmod_Vertices = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfmod_UndeformedStructure = New System.Windows.Forms.CheckBox()
        Me.Tab_plfsim = New System.Windows.Forms.TabPage()
        Me.CheckBox_plfsim_ContourPlot = New System.Windows.Forms.CheckBox()
        Me.ComboBox_FEAColors = New System.Windows.Forms.ComboBox()
        Me.CheckBox_plfsim_OpenWithMeshDecimation = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfsim_FEColors = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfsim_FEMesh = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfsim_ShowEdgesWhenHidden = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfsim_UndeformedStructure = New System.Windows.Forms.CheckBox()
        Me.CheckBox_plfsim_ShowDeformedStructure = New System.Windows.Forms.CheckBox()
        Me.TCSettings = New System.Windows.Forms.TabControl()
        Me.Tab_plfall = New System.Windows.Forms.TabPage()
        Me.Label_RotationAngle = New System.Windows.Forms.Label()
        Me.NumericUpDown_RotationAngle = New System.Windows.Forms.NumericUpDown()
        Me.Label_RotationTime = New System.Windows.Forms.Label()
        Me.NumericUpDown_RotationTime = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_RotationAxis = New System.Windows.Forms.ComboBox()
        Me.Label_RotationAxis = New System.Windows.Forms.Label()
        Me.Label_ColorTheme = New System.Windows.Forms.Label()
        Me.ComboBox_ColorTheme = New System.Windows.Forms.ComboBox()
        Me.Tab_plftmp.SuspendLayout()
        Me.Tab_plftda.SuspendLayout()
        Me.Tab_plfsrf.SuspendLayout()
        CType(Me.NumericUpDown_ColorExponent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_plfmod.SuspendLayout()
        Me.Tab_plfsim.SuspendLayout()
        Me.TCSettings.SuspendLayout()
        Me.Tab_plfall.SuspendLayout()
        CType(Me.NumericUpDown_RotationAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_RotationTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CB_OK
        '
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(323, 402)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(145, 39)
        Me.CB_OK.TabIndex = 5
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'CheckBox_RotationCenter
        '
        Me.CheckBox_RotationCenter.AutoSize = True
        Me.CheckBox_RotationCenter.Location = New System.Drawing.Point(214, 262)
        Me.CheckBox_RotationCenter.Name = "CheckBox_RotationCenter"
        Me.CheckBox_RotationCenter.Size = New System.Drawing.Size(225, 21)
        Me.CheckBox_RotationCenter.TabIndex = 11
        Me.CheckBox_RotationCenter.Text = "Rotate around Viewport Center"
        Me.CheckBox_RotationCenter.UseVisualStyleBackColor = True
        '
        'RB_Orthogonal
        '
        Me.RB_Orthogonal.AutoSize = True
        Me.RB_Orthogonal.Location = New System.Drawing.Point(12, 207)
        Me.RB_Orthogonal.Name = "RB_Orthogonal"
        Me.RB_Orthogonal.Size = New System.Drawing.Size(112, 21)
        Me.RB_Orthogonal.TabIndex = 6
        Me.RB_Orthogonal.TabStop = True
        Me.RB_Orthogonal.Text = "Orthographic"
        Me.RB_Orthogonal.UseVisualStyleBackColor = True
        '
        'RB_Anaglyph
        '
        Me.RB_Anaglyph.AutoSize = True
        Me.RB_Anaglyph.Location = New System.Drawing.Point(12, 261)
        Me.RB_Anaglyph.Name = "RB_Anaglyph"
        Me.RB_Anaglyph.Size = New System.Drawing.Size(110, 21)
        Me.RB_Anaglyph.TabIndex = 8
        Me.RB_Anaglyph.TabStop = True
        Me.RB_Anaglyph.Text = "Anaglyph 3D"
        Me.RB_Anaglyph.UseVisualStyleBackColor = True
        '
        'RB_Perspective
        '
        Me.RB_Perspective.AutoSize = True
        Me.RB_Perspective.Location = New System.Drawing.Point(12, 234)
        Me.RB_Perspective.Name = "RB_Perspective"
        Me.RB_Perspective.Size = New System.Drawing.Size(103, 21)
        Me.RB_Perspective.TabIndex = 7
        Me.RB_Perspective.TabStop = True
        Me.RB_Perspective.Text = "Perspective"
        Me.RB_Perspective.UseVisualStyleBackColor = True
        '
        'CheckBox_AntiAliasing
        '
        Me.CheckBox_AntiAliasing.AutoSize = True
        Me.CheckBox_AntiAliasing.Checked = True
        Me.CheckBox_AntiAliasing.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_AntiAliasing.Location = New System.Drawing.Point(214, 235)
        Me.CheckBox_AntiAliasing.Name = "CheckBox_AntiAliasing"
        Me.CheckBox_AntiAliasing.Size = New System.Drawing.Size(108, 21)
        Me.CheckBox_AntiAliasing.TabIndex = 10
        Me.CheckBox_AntiAliasing.Text = "Anti-Aliasing"
        Me.CheckBox_AntiAliasing.UseVisualStyleBackColor = True
        '
        'CheckBox_Shadows
        '
        Me.CheckBox_Shadows.AutoSize = True
        Me.CheckBox_Shadows.Checked = True
        Me.CheckBox_Shadows.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Shadows.Location = New System.Drawing.Point(214, 208)
        Me.CheckBox_Shadows.Name = "CheckBox_Shadows"
        Me.CheckBox_Shadows.Size = New System.Drawing.Size(87, 21)
        Me.CheckBox_Shadows.TabIndex = 9
        Me.CheckBox_Shadows.Text = "Shadows"
        Me.CheckBox_Shadows.UseVisualStyleBackColor = True
        '
        'ComboBox_Language
        '
        Me.ComboBox_Language.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Language.Location = New System.Drawing.Point(134, 10)
        Me.ComboBox_Language.Name = "ComboBox_Language"
        Me.ComboBox_Language.Size = New System.Drawing.Size(164, 24)
        Me.ComboBox_Language.TabIndex = 0
        '
        'Label_Language
        '
        Me.Label_Language.AutoSize = True
        Me.Label_Language.Location = New System.Drawing.Point(9, 13)
        Me.Label_Language.Name = "Label_Language"
        Me.Label_Language.Size = New System.Drawing.Size(72, 17)
        Me.Label_Language.TabIndex = 29
        Me.Label_Language.Text = "Language"
        '
        'Label_DefaultNumberofFrames
        '
        Me.Label_DefaultNumberofFrames.AutoSize = True
        Me.Label_DefaultNumberofFrames.Location = New System.Drawing.Point(9, 80)
        Me.Label_DefaultNumberofFrames.Name = "Label_DefaultNumberofFrames"
        Me.Label_DefaultNumberofFrames.Size = New System.Drawing.Size(174, 17)
        Me.Label_DefaultNumberofFrames.TabIndex = 28
        Me.Label_DefaultNumberofFrames.Text = "Default Number of Frames"
        '
        'ComboBox_NoFrames
        '
        Me.ComboBox_NoFrames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_NoFrames.Location = New System.Drawing.Point(214, 76)
        Me.ComboBox_NoFrames.Name = "ComboBox_NoFrames"
        Me.ComboBox_NoFrames.Size = New System.Drawing.Size(84, 24)
        Me.ComboBox_NoFrames.TabIndex = 2
        '
        'Tab_plftmp
        '
        Me.Tab_plftmp.BackColor = System.Drawing.SystemColors.Window
        Me.Tab_plftmp.Controls.Add(Me.CheckBox_plftemp_ShowEdges)
        Me.Tab_plftmp.Controls.Add(Me.Label_plftemp_Transparency)
        Me.Tab_plftmp.Controls.Add(Me.ComboBox_plftemp_Transparency)
        Me.Tab_plftmp.Location = New System.Drawing.Point(4, 66)
        Me.Tab_plftmp.Name = "Tab_plftmp"
        Me.Tab_plftmp.Size = New System.Drawing.Size(450, 298)
        Me.Tab_plftmp.TabIndex = 4
        Me.Tab_plftmp.Text = "   Temperature   "
        '
        'CheckBox_plftemp_ShowEdges
        '
        Me.CheckBox_plftemp_ShowEdges.AutoSize = True
        Me.CheckBox_plftemp_ShowEdges.Location = New System.Drawing.Point(12, 46)
        Me.CheckBox_plftemp_ShowEdges.Name = "CheckBox_plftemp_ShowEdges"
        Me.CheckBox_plftemp_ShowEdges.Size = New System.Drawing.Size(108, 21)
        Me.CheckBox_plftemp_ShowEdges.TabIndex = 2
        Me.CheckBox_plftemp_ShowEdges.Text = "Show Edges"
        Me.CheckBox_plftemp_ShowEdges.UseVisualStyleBackColor = True
        '
        'Label_plftemp_Transparency
        '
        Me.Label_plftemp_Transparency.AutoSize = True
        Me.Label_plftemp_Transparency.Location = New System.Drawing.Point(9, 15)
        Me.Label_plftemp_Transparency.Name = "Label_plftemp_Transparency"
        Me.Label_plftemp_Transparency.Size = New System.Drawing.Size(96, 17)
        Me.Label_plftemp_Transparency.TabIndex = 1
        Me.Label_plftemp_Transparency.Text = "Transparency"
        '
        'ComboBox_plftemp_Transparency
        '
        Me.ComboBox_plftemp_Transparency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_plftemp_Transparency.FormattingEnabled = True
        Me.ComboBox_plftemp_Transparency.Location = New System.Drawing.Point(129, 12)
        Me.ComboBox_plftemp_Transparency.Name = "ComboBox_plftemp_Transparency"
        Me.ComboBox_plftemp_Transparency.Size = New System.Drawing.Size(114, 24)
        Me.ComboBox_plftemp_Transparency.TabIndex = 0
        '
        'Tab_plftda
        '
        Me.Tab_plftda.BackColor = System.Drawing.SystemColors.Window
        Me.Tab_plftda.Controls.Add(Me.CheckBox_plftda_ConnectingLines)
        Me.Tab_plftda.Controls.Add(Me.Label_plftda_Segments)
        Me.Tab_plftda.Controls.Add(Me.ComboBox_plftda_Segments)
        Me.Tab_plftda.Controls.Add(Me.CheckBox_plftda_DisplacementPoint)
        Me.Tab_plftda.Controls.Add(Me.CheckBox_plftda_LineTrail)
        Me.Tab_plftda.Controls.Add(Me.RB_plftda_Transparency)
        Me.Tab_plftda.Controls.Add(Me.RB_plftda_NoTransparency)
        Me.Tab_plftda.Controls.Add(Me.CheckBox_plftda_Faces)
        Me.Tab_plftda.Location = New System.Drawing.Point(4, 66)
        Me.Tab_plftda.Name = "Tab_plftda"
        Me.Tab_plftda.Size = New System.Drawing.Size(450, 298)
        Me.Tab_plftda.TabIndex = 3
        Me.Tab_plftda.Text = "   Time Domain Analysis   "
        '
        'CheckBox_plftda_ConnectingLines
        '
        Me.CheckBox_plftda_ConnectingLines.AutoSize = True
        Me.CheckBox_plftda_ConnectingLines.Checked = True
        Me.CheckBox_plftda_ConnectingLines.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plftda_ConnectingLines.Location = New System.Drawing.Point(9, 65)
        Me.CheckBox_plftda_ConnectingLines.Name = "CheckBox_plftda_ConnectingLines"
        Me.CheckBox_plftda_ConnectingLines.Size = New System.Drawing.Size(139, 21)
        Me.CheckBox_plftda_ConnectingLines.TabIndex = 27
        Me.CheckBox_plftda_ConnectingLines.Text = "Connecting Lines"
        Me.CheckBox_plftda_ConnectingLines.UseVisualStyleBackColor = True
        '
        'Label_plftda_Segments
        '
        Me.Label_plftda_Segments.AutoSize = True
        Me.Label_plftda_Segments.Location = New System.Drawing.Point(238, 38)
        Me.Label_plftda_Segments.Name = "Label_plftda_Segments"
        Me.Label_plftda_Segments.Size = New System.Drawing.Size(71, 17)
        Me.Label_plftda_Segments.TabIndex = 26
        Me.Label_plftda_Segments.Text = "Segments"
        '
        'ComboBox_plftda_Segments
        '
        Me.ComboBox_plftda_Segments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_plftda_Segments.Location = New System.Drawing.Point(141, 35)
        Me.ComboBox_plftda_Segments.Name = "ComboBox_plftda_Segments"
        Me.ComboBox_plftda_Segments.Size = New System.Drawing.Size(90, 24)
        Me.ComboBox_plftda_Segments.TabIndex = 25
        '
        'CheckBox_plftda_DisplacementPoint
        '
        Me.CheckBox_plftda_DisplacementPoint.AutoSize = True
        Me.CheckBox_plftda_DisplacementPoint.Checked = True
        Me.CheckBox_plftda_DisplacementPoint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plftda_DisplacementPoint.Location = New System.Drawing.Point(9, 11)
        Me.CheckBox_plftda_DisplacementPoint.Name = "CheckBox_plftda_DisplacementPoint"
        Me.CheckBox_plftda_DisplacementPoint.Size = New System.Drawing.Size(151, 21)
        Me.CheckBox_plftda_DisplacementPoint.TabIndex = 24
        Me.CheckBox_plftda_DisplacementPoint.Text = "Displacement Point"
        Me.CheckBox_plftda_DisplacementPoint.UseVisualStyleBackColor = True
        '
        'CheckBox_plftda_LineTrail
        '
        Me.CheckBox_plftda_LineTrail.AutoSize = True
        Me.CheckBox_plftda_LineTrail.Checked = True
        Me.CheckBox_plftda_LineTrail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plftda_LineTrail.Location = New System.Drawing.Point(9, 38)
        Me.CheckBox_plftda_LineTrail.Name = "CheckBox_plftda_LineTrail"
        Me.CheckBox_plftda_LineTrail.Size = New System.Drawing.Size(117, 21)
        Me.CheckBox_plftda_LineTrail.TabIndex = 23
        Me.CheckBox_plftda_LineTrail.Text = "Line Trail with"
        Me.CheckBox_plftda_LineTrail.UseVisualStyleBackColor = True
        '
        'RB_plftda_Transparency
        '
        Me.RB_plftda_Transparency.AutoSize = True
        Me.RB_plftda_Transparency.Location = New System.Drawing.Point(9, 146)
        Me.RB_plftda_Transparency.Name = "RB_plftda_Transparency"
        Me.RB_plftda_Transparency.Size = New System.Drawing.Size(177, 21)
        Me.RB_plftda_Transparency.TabIndex = 22
        Me.RB_plftda_Transparency.Text = "Accurate Transparency"
        Me.RB_plftda_Transparency.UseVisualStyleBackColor = True
        '
        'RB_plftda_NoTransparency
        '
        Me.RB_plftda_NoTransparency.AutoSize = True
        Me.RB_plftda_NoTransparency.Location = New System.Drawing.Point(9, 119)
        Me.RB_plftda_NoTransparency.Name = "RB_plftda_NoTransparency"
        Me.RB_plftda_NoTransparency.Size = New System.Drawing.Size(139, 21)
        Me.RB_plftda_NoTransparency.TabIndex = 20
        Me.RB_plftda_NoTransparency.Text = "No Transparency"
        Me.RB_plftda_NoTransparency.UseVisualStyleBackColor = True
        '
        'CheckBox_plftda_Faces
        '
        Me.CheckBox_plftda_Faces.AutoSize = True
        Me.CheckBox_plftda_Faces.Checked = True
        Me.CheckBox_plftda_Faces.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plftda_Faces.Location = New System.Drawing.Point(9, 92)
        Me.CheckBox_plftda_Faces.Name = "CheckBox_plftda_Faces"
        Me.CheckBox_plftda_Faces.Size = New System.Drawing.Size(68, 21)
        Me.CheckBox_plftda_Faces.TabIndex = 19
        Me.CheckBox_plftda_Faces.Text = "Faces"
        Me.CheckBox_plftda_Faces.UseVisualStyleBackColor = True
        '
        'Tab_plfsrf
        '
        Me.Tab_plfsrf.BackColor = System.Drawing.SystemColors.Window
        Me.Tab_plfsrf.Controls.Add(Me.ComboBox_MeshColor)
        Me.Tab_plfsrf.Controls.Add(Me.CheckBox_ShowMesh)
        Me.Tab_plfsrf.Controls.Add(Me.CheckBox_CuttingForcesonEdges)
        Me.Tab_plfsrf.Controls.Add(Me.CheckBox_CuttingMomentsonTool)
        Me.Tab_plfsrf.Controls.Add(Me.CheckBox_CuttingForcesonTool)
        Me.Tab_plfsrf.Controls.Add(Me.CheckBox_ActualToolPosition)
        Me.Tab_plfsrf.Controls.Add(Me.CheckBox_ShowRulers)
        Me.Tab_plfsrf.Controls.Add(Me.Checkbox_NominalToolPosition)
        Me.Tab_plfsrf.Controls.Add(Me.Label_Contrast)
        Me.Tab_plfsrf.Controls.Add(Me.NumericUpDown_ColorExponent)
        Me.Tab_plfsrf.Location = New System.Drawing.Point(4, 66)
        Me.Tab_plfsrf.Name = "Tab_plfsrf"
        Me.Tab_plfsrf.Size = New System.Drawing.Size(450, 298)
        Me.Tab_plfsrf.TabIndex = 2
        Me.Tab_plfsrf.Text = "   Surface Visualization   "
        '
        'ComboBox_MeshColor
        '
        Me.ComboBox_MeshColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_MeshColor.Location = New System.Drawing.Point(86, 36)
        Me.ComboBox_MeshColor.Name = "ComboBox_MeshColor"
        Me.ComboBox_MeshColor.Size = New System.Drawing.Size(125, 24)
        Me.ComboBox_MeshColor.TabIndex = 27
        '
        'CheckBox_ShowMesh
        '
        Me.CheckBox_ShowMesh.AutoSize = True
        Me.CheckBox_ShowMesh.Checked = True
        Me.CheckBox_ShowMesh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_ShowMesh.Location = New System.Drawing.Point(9, 38)
        Me.CheckBox_ShowMesh.Name = "CheckBox_ShowMesh"
        Me.CheckBox_ShowMesh.Size = New System.Drawing.Size(64, 21)
        Me.CheckBox_ShowMesh.TabIndex = 26
        Me.CheckBox_ShowMesh.Text = "Mesh"
        Me.CheckBox_ShowMesh.UseVisualStyleBackColor = True
        '
        'CheckBox_CuttingForcesonEdges
        '
        Me.CheckBox_CuttingForcesonEdges.AutoSize = True
        Me.CheckBox_CuttingForcesonEdges.Checked = True
        Me.CheckBox_CuttingForcesonEdges.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_CuttingForcesonEdges.Location = New System.Drawing.Point(9, 173)
        Me.CheckBox_CuttingForcesonEdges.Name = "CheckBox_CuttingForcesonEdges"
        Me.CheckBox_CuttingForcesonEdges.Size = New System.Drawing.Size(185, 21)
        Me.CheckBox_CuttingForcesonEdges.TabIndex = 23
        Me.CheckBox_CuttingForcesonEdges.Text = "Cutting Forces on Edges"
        Me.CheckBox_CuttingForcesonEdges.UseVisualStyleBackColor = True
        '
        'CheckBox_CuttingMomentsonTool
        '
        Me.CheckBox_CuttingMomentsonTool.AutoSize = True
        Me.CheckBox_CuttingMomentsonTool.Location = New System.Drawing.Point(9, 146)
        Me.CheckBox_CuttingMomentsonTool.Name = "CheckBox_CuttingMomentsonTool"
        Me.CheckBox_CuttingMomentsonTool.Size = New System.Drawing.Size(187, 21)
        Me.CheckBox_CuttingMomentsonTool.TabIndex = 22
        Me.CheckBox_CuttingMomentsonTool.Text = "Cutting Moments on Tool"
        Me.CheckBox_CuttingMomentsonTool.UseVisualStyleBackColor = True
        '
        'CheckBox_CuttingForcesonTool
        '
        Me.CheckBox_CuttingForcesonTool.AutoSize = True
        Me.CheckBox_CuttingForcesonTool.Checked = True
        Me.CheckBox_CuttingForcesonTool.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_CuttingForcesonTool.Location = New System.Drawing.Point(9, 119)
        Me.CheckBox_CuttingForcesonTool.Name = "CheckBox_CuttingForcesonTool"
        Me.CheckBox_CuttingForcesonTool.Size = New System.Drawing.Size(173, 21)
        Me.CheckBox_CuttingForcesonTool.TabIndex = 21
        Me.CheckBox_CuttingForcesonTool.Text = "Cutting Forces on Tool"
        Me.CheckBox_CuttingForcesonTool.UseVisualStyleBackColor = True
        '
        'CheckBox_ActualToolPosition
        '
        Me.CheckBox_ActualToolPosition.AutoSize = True
        Me.CheckBox_ActualToolPosition.Checked = True
        Me.CheckBox_ActualToolPosition.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_ActualToolPosition.Location = New System.Drawing.Point(9, 92)
        Me.CheckBox_ActualToolPosition.Name = "CheckBox_ActualToolPosition"
        Me.CheckBox_ActualToolPosition.Size = New System.Drawing.Size(155, 21)
        Me.CheckBox_ActualToolPosition.TabIndex = 20
        Me.CheckBox_ActualToolPosition.Text = "Actual Tool Position"
        Me.CheckBox_ActualToolPosition.UseVisualStyleBackColor = True
        '
        'CheckBox_ShowRulers
        '
        Me.CheckBox_ShowRulers.AutoSize = True
        Me.CheckBox_ShowRulers.Checked = True
        Me.CheckBox_ShowRulers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_ShowRulers.Location = New System.Drawing.Point(9, 11)
        Me.CheckBox_ShowRulers.Name = "CheckBox_ShowRulers"
        Me.CheckBox_ShowRulers.Size = New System.Drawing.Size(71, 21)
        Me.CheckBox_ShowRulers.TabIndex = 18
        Me.CheckBox_ShowRulers.Text = "Rulers"
        Me.CheckBox_ShowRulers.UseVisualStyleBackColor = True
        '
        'Checkbox_NominalToolPosition
        '
        Me.Checkbox_NominalToolPosition.AutoSize = True
        Me.Checkbox_NominalToolPosition.Checked = True
        Me.Checkbox_NominalToolPosition.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Checkbox_NominalToolPosition.Location = New System.Drawing.Point(9, 65)
        Me.Checkbox_NominalToolPosition.Name = "Checkbox_NominalToolPosition"
        Me.Checkbox_NominalToolPosition.Size = New System.Drawing.Size(167, 21)
        Me.Checkbox_NominalToolPosition.TabIndex = 19
        Me.Checkbox_NominalToolPosition.Text = "Nominal Tool Position"
        Me.Checkbox_NominalToolPosition.UseVisualStyleBackColor = True
        '
        'Label_Contrast
        '
        Me.Label_Contrast.AutoSize = True
        Me.Label_Contrast.Location = New System.Drawing.Point(6, 203)
        Me.Label_Contrast.Name = "Label_Contrast"
        Me.Label_Contrast.Size = New System.Drawing.Size(115, 17)
        Me.Label_Contrast.TabIndex = 25
        Me.Label_Contrast.Text = "Contrast (0..100)"
        '
        'NumericUpDown_ColorExponent
        '
        Me.NumericUpDown_ColorExponent.Location = New System.Drawing.Point(141, 201)
        Me.NumericUpDown_ColorExponent.Name = "NumericUpDown_ColorExponent"
        Me.NumericUpDown_ColorExponent.Size = New System.Drawing.Size(70, 22)
        Me.NumericUpDown_ColorExponent.TabIndex = 24
        Me.NumericUpDown_ColorExponent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_ColorExponent.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Tab_plfmod
        '
        Me.Tab_plfmod.BackColor = System.Drawing.SystemColors.Window
        Me.Tab_plfmod.Controls.Add(Me.CheckBox_plfmod_ContourPlot)
        Me.Tab_plfmod.Controls.Add(Me.ComboBox_plfmod_ColorScales)
        Me.Tab_plfmod.Controls.Add(Me.RB_plfmod_Colors)
        Me.Tab_plfmod.Controls.Add(Me.CheckBox_plfmod_PointCoordinates)
        Me.Tab_plfmod.Controls.Add(Me.RB_plfmod_Transperency)
        Me.Tab_plfmod.Controls.Add(Me.RB_plfmod_NoTransparency)
        Me.Tab_plfmod.Controls.Add(Me.CheckBox_plfmod_Show_VertexLabels)
        Me.Tab_plfmod.Controls.Add(Me.CheckBox_plfmod_Faces)
        Me.Tab_plfmod.Controls.Add(Me.CheckBox_plfmod_Vertices)
        Me.Tab_plfmod.Controls.Add(Me.CheckBox_plfmod_UndeformedStructure)
        Me.Tab_plfmod.Location = New System.Drawing.Point(4, 66)
        Me.Tab_plfmod.Name = "Tab_plfmod"
        Me.Tab_plfmod.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_plfmod.Size = New System.Drawing.Size(450, 298)
        Me.Tab_plfmod.TabIndex = 1
        Me.Tab_plfmod.Text = "   Modal Analysis   "
        '
        'CheckBox_plfmod_ContourPlot
        '
        Me.CheckBox_plfmod_ContourPlot.AutoSize = True
        Me.CheckBox_plfmod_ContourPlot.Location = New System.Drawing.Point(9, 229)
        Me.CheckBox_plfmod_ContourPlot.Name = "CheckBox_plfmod_ContourPlot"
        Me.CheckBox_plfmod_ContourPlot.Size = New System.Drawing.Size(108, 21)
        Me.CheckBox_plfmod_ContourPlot.TabIndex = 32
        Me.CheckBox_plfmod_ContourPlot.Text = "Contour Plot"
        Me.CheckBox_plfmod_ContourPlot.UseVisualStyleBackColor = True
        '
        'ComboBox_plfmod_ColorScales
        '
        Me.ComboBox_plfmod_ColorScales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_plfmod_ColorScales.Items.AddRange(New Object() {"renlania"})
        Me.ComboBox_plfmod_ColorScales.Location = New System.Drawing.Point(85, 199)
        Me.ComboBox_plfmod_ColorScales.Name = "ComboBox_plfmod_ColorScales"
        Me.ComboBox_plfmod_ColorScales.Size = New System.Drawing.Size(155, 24)
        Me.ComboBox_plfmod_ColorScales.TabIndex = 31
        '
        'RB_plfmod_Colors
        '
        Me.RB_plfmod_Colors.AutoSize = True
        Me.RB_plfmod_Colors.Location = New System.Drawing.Point(9, 200)
        Me.RB_plfmod_Colors.Name = "RB_plfmod_Colors"
        Me.RB_plfmod_Colors.Size = New System.Drawing.Size(69, 21)
        Me.RB_plfmod_Colors.TabIndex = 16
        Me.RB_plfmod_Colors.Text = "Colors"
        Me.RB_plfmod_Colors.UseVisualStyleBackColor = True
        '
        'CheckBox_plfmod_PointCoordinates
        '
        Me.CheckBox_plfmod_PointCoordinates.AutoSize = True
        Me.CheckBox_plfmod_PointCoordinates.Location = New System.Drawing.Point(9, 92)
        Me.CheckBox_plfmod_PointCoordinates.Name = "CheckBox_plfmod_PointCoordinates"
        Me.CheckBox_plfmod_PointCoordinates.Size = New System.Drawing.Size(212, 21)
        Me.CheckBox_plfmod_PointCoordinates.TabIndex = 15
        Me.CheckBox_plfmod_PointCoordinates.Text = "Measuring Point Coordinates"
        Me.CheckBox_plfmod_PointCoordinates.UseVisualStyleBackColor = True
        '
        'RB_plfmod_Transperency
        '
        Me.RB_plfmod_Transperency.AutoSize = True
        Me.RB_plfmod_Transperency.Location = New System.Drawing.Point(9, 173)
        Me.RB_plfmod_Transperency.Name = "RB_plfmod_Transperency"
        Me.RB_plfmod_Transperency.Size = New System.Drawing.Size(117, 21)
        Me.RB_plfmod_Transperency.TabIndex = 14
        Me.RB_plfmod_Transperency.Text = "Transparency"
        Me.RB_plfmod_Transperency.UseVisualStyleBackColor = True
        '
        'RB_plfmod_NoTransparency
        '
        Me.RB_plfmod_NoTransparency.AutoSize = True
        Me.RB_plfmod_NoTransparency.Location = New System.Drawing.Point(9, 146)
        Me.RB_plfmod_NoTransparency.Name = "RB_plfmod_NoTransparency"
        Me.RB_plfmod_NoTransparency.Size = New System.Drawing.Size(139, 21)
        Me.RB_plfmod_NoTransparency.TabIndex = 12
        Me.RB_plfmod_NoTransparency.Text = "No Transparency"
        Me.RB_plfmod_NoTransparency.UseVisualStyleBackColor = True
        '
        'CheckBox_plfmod_Show_VertexLabels
        '
        Me.CheckBox_plfmod_Show_VertexLabels.AutoSize = True
        Me.CheckBox_plfmod_Show_VertexLabels.Location = New System.Drawing.Point(9, 65)
        Me.CheckBox_plfmod_Show_VertexLabels.Name = "CheckBox_plfmod_Show_VertexLabels"
        Me.CheckBox_plfmod_Show_VertexLabels.Size = New System.Drawing.Size(178, 21)
        Me.CheckBox_plfmod_Show_VertexLabels.TabIndex = 10
        Me.CheckBox_plfmod_Show_VertexLabels.Text = "Measuring Point Labels"
        Me.CheckBox_plfmod_Show_VertexLabels.UseVisualStyleBackColor = True
        '
        'CheckBox_plfmod_Faces
        '
        Me.CheckBox_plfmod_Faces.AutoSize = True
        Me.CheckBox_plfmod_Faces.Checked = True
        Me.CheckBox_plfmod_Faces.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plfmod_Faces.Location = New System.Drawing.Point(9, 119)
        Me.CheckBox_plfmod_Faces.Name = "CheckBox_plfmod_Faces"
        Me.CheckBox_plfmod_Faces.Size = New System.Drawing.Size(68, 21)
        Me.CheckBox_plfmod_Faces.TabIndex = 11
        Me.CheckBox_plfmod_Faces.Text = "Faces"
        Me.CheckBox_plfmod_Faces.UseVisualStyleBackColor = True
        '
        'CheckBox_plfmod_Vertices
        '
        Me.CheckBox_plfmod_Vertices.AutoSize = True
        Me.CheckBox_plfmod_Vertices.Location = New System.Drawing.Point(9, 38)
        Me.CheckBox_plfmod_Vertices.Name = "CheckBox_plfmod_Vertices"
        Me.CheckBox_plfmod_Vertices.Size = New System.Drawing.Size(139, 21)
        Me.CheckBox_plfmod_Vertices.TabIndex = 9
        Me.CheckBox_plfmod_Vertices.Text = "Measuring Points"
        Me.CheckBox_plfmod_Vertices.UseVisualStyleBackColor = True
        '
        'CheckBox_plfmod_UndeformedStructure
        '
        Me.CheckBox_plfmod_UndeformedStructure.AutoSize = True
        Me.CheckBox_plfmod_UndeformedStructure.Checked = True
        Me.CheckBox_plfmod_UndeformedStructure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plfmod_UndeformedStructure.Location = New System.Drawing.Point(9, 11)
        Me.CheckBox_plfmod_UndeformedStructure.Name = "CheckBox_plfmod_UndeformedStructure"
        Me.CheckBox_plfmod_UndeformedStructure.Size = New System.Drawing.Size(170, 21)
        Me.CheckBox_plfmod_UndeformedStructure.TabIndex = 8
        Me.CheckBox_plfmod_UndeformedStructure.Text = "Undeformed Structure"
        Me.CheckBox_plfmod_UndeformedStructure.UseVisualStyleBackColor = True
        '
        'Tab_plfsim
        '
        Me.Tab_plfsim.BackColor = System.Drawing.SystemColors.Window
        Me.Tab_plfsim.Controls.Add(Me.CheckBox_plfsim_ContourPlot)
        Me.Tab_plfsim.Controls.Add(Me.ComboBox_FEAColors)
        Me.Tab_plfsim.Controls.Add(Me.CheckBox_plfsim_OpenWithMeshDecimation)
        Me.Tab_plfsim.Controls.Add(Me.CheckBox_plfsim_FEColors)
        Me.Tab_plfsim.Controls.Add(Me.CheckBox_plfsim_FEMesh)
        Me.Tab_plfsim.Controls.Add(Me.CheckBox_plfsim_ShowEdgesWhenHidden)
        Me.Tab_plfsim.Controls.Add(Me.CheckBox_plfsim_UndeformedStructure)
        Me.Tab_plfsim.Controls.Add(Me.CheckBox_plfsim_ShowDeformedStructure)
        Me.Tab_plfsim.Location = New System.Drawing.Point(4, 66)
        Me.Tab_plfsim.Name = "Tab_plfsim"
        Me.Tab_plfsim.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_plfsim.Size = New System.Drawing.Size(450, 298)
        Me.Tab_plfsim.TabIndex = 0
        Me.Tab_plfsim.Text = "   Machine Simulation   "
        '
        'CheckBox_plfsim_ContourPlot
        '
        Me.CheckBox_plfsim_ContourPlot.AutoSize = True
        Me.CheckBox_plfsim_ContourPlot.Location = New System.Drawing.Point(9, 65)
        Me.CheckBox_plfsim_ContourPlot.Name = "CheckBox_plfsim_ContourPlot"
        Me.CheckBox_plfsim_ContourPlot.Size = New System.Drawing.Size(108, 21)
        Me.CheckBox_plfsim_ContourPlot.TabIndex = 31
        Me.CheckBox_plfsim_ContourPlot.Text = "Contour Plot"
        Me.CheckBox_plfsim_ContourPlot.UseVisualStyleBackColor = True
        '
        'ComboBox_FEAColors
        '
        Me.ComboBox_FEAColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_FEAColors.Items.AddRange(New Object() {"renlania"})
        Me.ComboBox_FEAColors.Location = New System.Drawing.Point(89, 36)
        Me.ComboBox_FEAColors.Name = "ComboBox_FEAColors"
        Me.ComboBox_FEAColors.Size = New System.Drawing.Size(159, 24)
        Me.ComboBox_FEAColors.TabIndex = 30
        '
        'CheckBox_plfsim_OpenWithMeshDecimation
        '
        Me.CheckBox_plfsim_OpenWithMeshDecimation.AutoSize = True
        Me.CheckBox_plfsim_OpenWithMeshDecimation.Location = New System.Drawing.Point(9, 173)
        Me.CheckBox_plfsim_OpenWithMeshDecimation.Name = "CheckBox_plfsim_OpenWithMeshDecimation"
        Me.CheckBox_plfsim_OpenWithMeshDecimation.Size = New System.Drawing.Size(325, 21)
        Me.CheckBox_plfsim_OpenWithMeshDecimation.TabIndex = 19
        Me.CheckBox_plfsim_OpenWithMeshDecimation.Text = "Automatically Open Files with Mesh Decimation"
        Me.CheckBox_plfsim_OpenWithMeshDecimation.UseVisualStyleBackColor = True
        '
        'CheckBox_plfsim_FEColors
        '
        Me.CheckBox_plfsim_FEColors.AutoSize = True
        Me.CheckBox_plfsim_FEColors.Location = New System.Drawing.Point(9, 38)
        Me.CheckBox_plfsim_FEColors.Name = "CheckBox_plfsim_FEColors"
        Me.CheckBox_plfsim_FEColors.Size = New System.Drawing.Size(70, 21)
        Me.CheckBox_plfsim_FEColors.TabIndex = 18
        Me.CheckBox_plfsim_FEColors.Text = "Colors"
        Me.CheckBox_plfsim_FEColors.UseVisualStyleBackColor = True
        '
        'CheckBox_plfsim_FEMesh
        '
        Me.CheckBox_plfsim_FEMesh.AutoSize = True
        Me.CheckBox_plfsim_FEMesh.Location = New System.Drawing.Point(9, 11)
        Me.CheckBox_plfsim_FEMesh.Name = "CheckBox_plfsim_FEMesh"
        Me.CheckBox_plfsim_FEMesh.Size = New System.Drawing.Size(157, 21)
        Me.CheckBox_plfsim_FEMesh.TabIndex = 17
        Me.CheckBox_plfsim_FEMesh.Text = "Finite Element Mesh"
        Me.CheckBox_plfsim_FEMesh.UseVisualStyleBackColor = True
        '
        'CheckBox_plfsim_ShowEdgesWhenHidden
        '
        Me.CheckBox_plfsim_ShowEdgesWhenHidden.AutoSize = True
        Me.CheckBox_plfsim_ShowEdgesWhenHidden.Location = New System.Drawing.Point(9, 146)
        Me.CheckBox_plfsim_ShowEdgesWhenHidden.Name = "CheckBox_plfsim_ShowEdgesWhenHidden"
        Me.CheckBox_plfsim_ShowEdgesWhenHidden.Size = New System.Drawing.Size(205, 21)
        Me.CheckBox_plfsim_ShowEdgesWhenHidden.TabIndex = 15
        Me.CheckBox_plfsim_ShowEdgesWhenHidden.Text = "Hidden Components' Edges"
        Me.CheckBox_plfsim_ShowEdgesWhenHidden.UseVisualStyleBackColor = True
        '
        'CheckBox_plfsim_UndeformedStructure
        '
        Me.CheckBox_plfsim_UndeformedStructure.AutoSize = True
        Me.CheckBox_plfsim_UndeformedStructure.Checked = True
        Me.CheckBox_plfsim_UndeformedStructure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plfsim_UndeformedStructure.Location = New System.Drawing.Point(9, 92)
        Me.CheckBox_plfsim_UndeformedStructure.Name = "CheckBox_plfsim_UndeformedStructure"
        Me.CheckBox_plfsim_UndeformedStructure.Size = New System.Drawing.Size(230, 21)
        Me.CheckBox_plfsim_UndeformedStructure.TabIndex = 14
        Me.CheckBox_plfsim_UndeformedStructure.Text = "Edges of Undeformed Structure"
        Me.CheckBox_plfsim_UndeformedStructure.UseVisualStyleBackColor = True
        '
        'CheckBox_plfsim_ShowDeformedStructure
        '
        Me.CheckBox_plfsim_ShowDeformedStructure.AutoSize = True
        Me.CheckBox_plfsim_ShowDeformedStructure.Checked = True
        Me.CheckBox_plfsim_ShowDeformedStructure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_plfsim_ShowDeformedStructure.Location = New System.Drawing.Point(9, 119)
        Me.CheckBox_plfsim_ShowDeformedStructure.Name = "CheckBox_plfsim_ShowDeformedStructure"
        Me.CheckBox_plfsim_ShowDeformedStructure.Size = New System.Drawing.Size(214, 21)
        Me.CheckBox_plfsim_ShowDeformedStructure.TabIndex = 12
        Me.CheckBox_plfsim_ShowDeformedStructure.Text = "Edges of Deformed Structure"
        Me.CheckBox_plfsim_ShowDeformedStructure.UseVisualStyleBackColor = True
        '
        'TCSettings
        '
        Me.TCSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TCSettings.Controls.Add(Me.Tab_plfall)
        Me.TCSettings.Controls.Add(Me.Tab_plfsim)
        Me.TCSettings.Controls.Add(Me.Tab_plfmod)
        Me.TCSettings.Controls.Add(Me.Tab_plfsrf)
        Me.TCSettings.Controls.Add(Me.Tab_plftda)
        Me.TCSettings.Controls.Add(Me.Tab_plftmp)
        Me.TCSettings.Location = New System.Drawing.Point(12, 13)
        Me.TCSettings.Multiline = True
        Me.TCSettings.Name = "TCSettings"
        Me.TCSettings.Padding = New System.Drawing.Point(6, 8)
        Me.TCSettings.SelectedIndex = 0
        Me.TCSettings.Size = New System.Drawing.Size(458, 378)
        Me.TCSettings.TabIndex = 6
        '
        'Tab_plfall
        '
        Me.Tab_plfall.BackColor = System.Drawing.SystemColors.Window
        Me.Tab_plfall.Controls.Add(Me.Label_RotationAngle)
        Me.Tab_plfall.Controls.Add(Me.NumericUpDown_RotationAngle)
        Me.Tab_plfall.Controls.Add(Me.Label_RotationTime)
        Me.Tab_plfall.Controls.Add(Me.NumericUpDown_RotationTime)
        Me.Tab_plfall.Controls.Add(Me.ComboBox_RotationAxis)
        Me.Tab_plfall.Controls.Add(Me.Label_RotationAxis)
        Me.Tab_plfall.Controls.Add(Me.Label_ColorTheme)
        Me.Tab_plfall.Controls.Add(Me.ComboBox_ColorTheme)
        Me.Tab_plfall.Controls.Add(Me.CheckBox_RotationCenter)
        Me.Tab_plfall.Controls.Add(Me.RB_Orthogonal)
        Me.Tab_plfall.Controls.Add(Me.RB_Anaglyph)
        Me.Tab_plfall.Controls.Add(Me.Label_Language)
        Me.Tab_plfall.Controls.Add(Me.RB_Perspective)
        Me.Tab_plfall.Controls.Add(Me.CheckBox_AntiAliasing)
        Me.Tab_plfall.Controls.Add(Me.ComboBox_NoFrames)
        Me.Tab_plfall.Controls.Add(Me.CheckBox_Shadows)
        Me.Tab_plfall.Controls.Add(Me.Label_DefaultNumberofFrames)
        Me.Tab_plfall.Controls.Add(Me.ComboBox_Language)
        Me.Tab_plfall.Location = New System.Drawing.Point(4, 66)
        Me.Tab_plfall.Name = "Tab_plfall"
        Me.Tab_plfall.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_plfall.Size = New System.Drawing.Size(450, 308)
        Me.Tab_plfall.TabIndex = 5
        Me.Tab_plfall.Text = "   General   "
        '
        'Label_RotationAngle
        '
        Me.Label_RotationAngle.AutoSize = True
        Me.Label_RotationAngle.Location = New System.Drawing.Point(9, 174)
        Me.Label_RotationAngle.Name = "Label_RotationAngle"
        Me.Label_RotationAngle.Size = New System.Drawing.Size(119, 17)
        Me.Label_RotationAngle.TabIndex = 43
        Me.Label_RotationAngle.Text = "Rotation Angle [°]"
        '
        'NumericUpDown_RotationAngle
        '
        Me.NumericUpDown_RotationAngle.Location = New System.Drawing.Point(214, 172)
        Me.NumericUpDown_RotationAngle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.NumericUpDown_RotationAngle.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_RotationAngle.Name = "NumericUpDown_RotationAngle"
        Me.NumericUpDown_RotationAngle.Size = New System.Drawing.Size(84, 22)
        Me.NumericUpDown_RotationAngle.TabIndex = 5
        Me.NumericUpDown_RotationAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_RotationAngle.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label_RotationTime
        '
        Me.Label_RotationTime.AutoSize = True
        Me.Label_RotationTime.Location = New System.Drawing.Point(9, 144)
        Me.Label_RotationTime.Name = "Label_RotationTime"
        Me.Label_RotationTime.Size = New System.Drawing.Size(115, 17)
        Me.Label_RotationTime.TabIndex = 41
        Me.Label_RotationTime.Text = "Rotation Time [s]"
        '
        'NumericUpDown_RotationTime
        '
        Me.NumericUpDown_RotationTime.Location = New System.Drawing.Point(214, 142)
        Me.NumericUpDown_RotationTime.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.NumericUpDown_RotationTime.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown_RotationTime.Name = "NumericUpDown_RotationTime"
        Me.NumericUpDown_RotationTime.Size = New System.Drawing.Size(84, 22)
        Me.NumericUpDown_RotationTime.TabIndex = 4
        Me.NumericUpDown_RotationTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_RotationTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'ComboBox_RotationAxis
        '
        Me.ComboBox_RotationAxis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_RotationAxis.Location = New System.Drawing.Point(214, 109)
        Me.ComboBox_RotationAxis.Name = "ComboBox_RotationAxis"
        Me.ComboBox_RotationAxis.Size = New System.Drawing.Size(84, 24)
        Me.ComboBox_RotationAxis.TabIndex = 3
        '
        'Label_RotationAxis
        '
        Me.Label_RotationAxis.AutoSize = True
        Me.Label_RotationAxis.Location = New System.Drawing.Point(9, 113)
        Me.Label_RotationAxis.Name = "Label_RotationAxis"
        Me.Label_RotationAxis.Size = New System.Drawing.Size(128, 17)
        Me.Label_RotationAxis.TabIndex = 39
        Me.Label_RotationAxis.Text = "Rotation Axis (F12)"
        '
        'Label_ColorTheme
        '
        Me.Label_ColorTheme.AutoSize = True
        Me.Label_ColorTheme.Location = New System.Drawing.Point(9, 46)
        Me.Label_ColorTheme.Name = "Label_ColorTheme"
        Me.Label_ColorTheme.Size = New System.Drawing.Size(89, 17)
        Me.Label_ColorTheme.TabIndex = 37
        Me.Label_ColorTheme.Text = "Color Theme"
        '
        'ComboBox_ColorTheme
        '
        Me.ComboBox_ColorTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_ColorTheme.Location = New System.Drawing.Point(134, 43)
        Me.ComboBox_ColorTheme.Name = "ComboBox_ColorTheme"
        Me.ComboBox_ColorTheme.Size = New System.Drawing.Size(164, 24)
        Me.ComboBox_ColorTheme.TabIndex = 1
        '
        'FormSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(482, 453)
        Me.Controls.Add(Me.TCSettings)
        Me.Controls.Add(Me.CB_OK)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 500)
        Me.Name = "FormSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "renlania/VIEW - Settings"
        Me.Tab_plftmp.ResumeLayout(False)
        Me.Tab_plftmp.PerformLayout()
        Me.Tab_plftda.ResumeLayout(False)
        Me.Tab_plftda.PerformLayout()
        Me.Tab_plfsrf.ResumeLayout(False)
        Me.Tab_plfsrf.PerformLayout()
        CType(Me.NumericUpDown_ColorExponent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_plfmod.ResumeLayout(False)
        Me.Tab_plfmod.PerformLayout()
        Me.Tab_plfsim.ResumeLayout(False)
        Me.Tab_plfsim.PerformLayout()
        Me.TCSettings.ResumeLayout(False)
        Me.Tab_plfall.ResumeLayout(False)
        Me.Tab_plfall.PerformLayout()
        CType(Me.NumericUpDown_RotationAngle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_RotationTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
