' Declares the designer-marked fields of the main Windows Forms window. It holds the menu and
' context-menu items, bound with WithEvents, and a large pool of form-level state grouped by name
' prefixes such as plfall, plfsim, plfmod, plftda, plfsrf, plftemp, pla, view and ter. No methods
' are declared here, so everything these declarations define is storage and its access level:
' Protected Friend (assembly and subclasses), Private (Form1 only), Public, or Private by default
' for the unqualified Const values. Fields with an initializer or New get their value when the
' form instance is constructed. The rest start at their type defaults: 0, False, Nothing or
' DateTime.MinValue.
Imports System.Runtime.InteropServices
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports devDept.Graphics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents means a handler wired with a Handles clause follows the field. Assigning a
    ''' different ToolStripMenuItem detaches the old item's events and attaches the new one's, so
    ''' these fields should only be reassigned where that rebinding is wanted. The MENU_plfsim_,
    ''' MENU_plfsrf_ and MENU_plfmod_ prefixes match the module prefixes used by the state fields
    ''' further down.
    ''' </summary>
    Friend WithEvents MENU_plfsim_RestoreView As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_SaveView As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents MENU_plfsim_ErgebnisInvertieren As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_ChangeResultOrder As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents MENU_plfsim_AddLines As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_DeleteLines As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents MENU_plfsim_MeasureDistance As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_MoveVertices As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_DeleteElements As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_SwitchElementNormals As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents MENU_plfsim_SelfWeight As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MENU_plfsim_ImportFRF As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_ChangeFRFSettings As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents MENU_plfsim_Screenshotbereichfestlegen As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_ScreenshotBereichErmitteln As ToolStripMenuItem
    ''' <summary>
    ''' TSM_Importplfsrf and TSM_ImportMOD do not carry the MENU_ prefix but are declared the same
    ''' way, so they take part in Handles wiring exactly like the MENU_ items around them.
    ''' </summary>
    Friend WithEvents TSM_Importplfsrf As ToolStripMenuItem
    Friend WithEvents MENU_plfsrf_SetStandardView As ToolStripMenuItem
    Friend WithEvents MENU_plfsrf_Screenshotbereichfestlegen As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As ToolStripSeparator
    Friend WithEvents MENU_plfsrf_RestoreView As ToolStripMenuItem
    Friend WithEvents MENU_plfsrf_SaveView As ToolStripMenuItem
    Friend WithEvents TSM_ImportMOD As ToolStripMenuItem
    Friend WithEvents MENU_plfmod_SetStandardView As ToolStripMenuItem
    Friend WithEvents MENU_plfmod_RestoreView As ToolStripMenuItem
    Friend WithEvents MENU_plfmod_SaveView As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents MENU_plfmod_LinkingFRFResults As ToolStripMenuItem
    Friend WithEvents MENU_plfmod_Amplification As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents MENU_plfmod_ScreenshotBereichFestlegen As ToolStripMenuItem
    Friend WithEvents MENU_plfmod_ScreenshotBereichErmitteln As ToolStripMenuItem
    ''' <summary>
    ''' CMS_plfsim is a ContextMenuStrip, separate from the menu items above. The three
    ''' TSM_plfsim_Show items after it share their names with the Boolean fields
    ''' TSM_plfsim_ShowResultsChecked, TSM_plfsim_ShowFRFChecked and TSM_plfsim_ShowGroupsChecked
    ''' declared further down.
    ''' </summary>
    Friend WithEvents CMS_plfsim As ContextMenuStrip
    Friend WithEvents TSM_plfsim_ShowResults As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_ShowFRF As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_ShowGroups As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator

#Region "Globale Variablen"


    ''' <summary>
    ''' StatusText has no initializer and starts as Nothing rather than an empty string, so reading
    ''' a member such as Length on it before assignment throws NullReferenceException;
    ''' bkundenversion starts False.
    ''' </summary>
    Protected Friend bkundenversion As Boolean
    Protected Friend synoBex As String = "synoBex"
    Protected Friend StatusText As String


    'Allgemeine Programmsettings
    Protected Friend plfall_dDPISetting As Double
    ''' <summary>
    ''' The rotation settings have no initializer: axis, time and angle are 0 and
    ''' plfall_bRotationDirection is False until something assigns them, so 0 is also what is seen
    ''' before any settings are loaded.
    ''' </summary>
    Protected Friend plfall_WindowMargin As Integer
    Protected Friend plfall_iRotationAxis As Integer
    Protected Friend plfall_iRotationTime As Integer
    Protected Friend plfall_iRotationAngle As Integer
    Protected Friend plfall_bRotationDirection As Boolean

    'Unterscheidung nach TSM_plfsim_DeleteLines_ wurde für die Umschaltung von Menüeinträgen im plfsim_DeleteLines_Menü eingeführt

    Private TSM_plfsim_DeleteLines_SelectByBoxChecked As Boolean
    ''' <summary>
    ''' The five DeleteLines selection flags (box, box enclosed, pick, polygon, polygon enclosed)
    ''' are independent Booleans. Keeping only one of them True at a time is left to whatever code
    ''' sets them.
    ''' </summary>
    Private TSM_plfsim_DeleteLines_SelectByBoxEnclosedChecked As Boolean
    Private TSM_plfsim_DeleteLines_SelectByPickChecked As Boolean
    Private TSM_plfsim_DeleteLines_SelectByPolygonChecked As Boolean
    Private TSM_plfsim_DeleteLines_SelectByPolygonEnclosedChecked As Boolean
    ''' <summary>
    ''' These ...Checked flags are stored apart from the menu items' own Checked properties.
    ''' Changing one does not change the other, so a menu tick and its flag only agree where code
    ''' copies between them.
    ''' </summary>
    Private TSM_plftda_VibrationSignalsChecked As Boolean
    Private TSM_plftda_GroupsChecked As Boolean
    Private TSM_plftda_DisplacementPointChecked As Boolean
    Private TSM_plftda_ConnectingLinesChecked As Boolean
    Private TSM_plftda_FacesChecked As Boolean

    Private TSM_plfsrf_OverviewChecked As Boolean
    Private TSM_plfsrf_ForcesChecked As Boolean
    Private TSM_plfsrf_FRFsChecked As Boolean
    Private TSM_plfsrf_NominalToolPositionChecked As Boolean
    Private TSM_plfsrf_ActualToolPositionChecked As Boolean
    Private TSM_plfsrf_CuttingForcesOnToolChecked As Boolean
    Private TSM_plfsrf_CuttingMomentsOnToolChecked As Boolean
    Private TSM_plfsrf_CuttingForcesOnEdgesChecked As Boolean
    Private TSM_plfsrf_RulersChecked As Boolean

    Private TSM_plfmod_ShowResultsChecked As Boolean
    Private TSM_plfmod_ShowFRFChecked As Boolean
    Private TSM_plfmod_ShowGroupsChecked As Boolean
    Private TSM_plfmod_UndeformedStructureChecked As Boolean
    Private TSM_plfmod_MeasuringPointsChecked As Boolean
    Private TSM_plfmod_MeasuringPointLabelsChecked As Boolean
    Private TSM_plfmod_MeasuringPointCoordinatesChecked As Boolean
    Private TSM_plfmod_FacesChecked As Boolean

    Private TCM_plftmp_TemperaturSignalsChecked As Boolean

    Private TSM_plftemp_ShowEdgesChecked As Boolean
    ''' <summary>
    ''' Six transparency flags cover the levels 0, 20, 40, 60, 80 and 100 in steps of 20. The level
    ''' is also held as plftemp_iTransparency (type eTransparency) and as the Byte
    ''' plftemp_Transparency, so these are three separate pieces of storage.
    ''' </summary>
    Private TSM_plftemp_Transparency_0Checked As Boolean
    Private TSM_plftemp_Transparency_20Checked As Boolean
    Private TSM_plftemp_Transparency_40Checked As Boolean
    Private TSM_plftemp_Transparency_60Checked As Boolean
    Private TSM_plftemp_Transparency_80Checked As Boolean
    Private TSM_plftemp_Transparency_100Checked As Boolean

    Private TSM_plfsim_ShowResultsChecked As Boolean
    Private TSM_plfsim_ShowFRFChecked As Boolean
    Private TSM_plfsim_ShowGroupsChecked As Boolean
    Private TSM_plfsim_FEMeshChecked As Boolean
    ''' <summary>
    ''' The three FiniteElementColors flags name the Off, Displacement and Stress choices as
    ''' independent Booleans. plfsim_bhasStressValues further down is a separate field from the
    ''' Stress flag.
    ''' </summary>
    Private TSM_plfsim_FiniteElementColorsOffChecked As Boolean
    Private TSM_plfsim_FiniteElementColorsDisplacementChecked As Boolean
    Private TSM_plfsim_FiniteElementColorsStressChecked As Boolean
    Private TSM_plfsim_UndeformedStructureChecked As Boolean
    Private TSM_plfsim_DeformedStructureChecked As Boolean
    Private TSM_plfsim_ShowEdgesofHiddenPartsChecked As Boolean

    ''' <summary>
    ''' Each Position_Form field is an eFormPositionAndSize, one per dialog named in its suffix,
    ''' holding that type's default until assigned.
    ''' </summary>
    Protected Friend Position_FormChangesAccept As eFormPositionAndSize
    Protected Friend Position_FormEULA As eFormPositionAndSize
    Protected Friend Position_FormFRFLinking As eFormPositionAndSize
    Protected Friend Position_FormInfo As eFormPositionAndSize
    Protected Friend Position_FormplfmodAmplification As eFormPositionAndSize
    Protected Friend Position_FormplfsimMoveResults As eFormPositionAndSize
    Protected Friend Position_FormplfsimMoveVertices As eFormPositionAndSize
    Protected Friend Position_FormplfsimSavePosition As eFormPositionAndSize
    Protected Friend Position_FormplfsimSelfWeight As eFormPositionAndSize
    Protected Friend Position_FormSreenshot As eFormPositionAndSize
    Protected Friend Position_FormDiscreteGPU As eFormPositionAndSize
    Protected Friend Position_FormImportFRFplfsim As eFormPositionAndSize
    Protected Friend Position_FormOpenGL As eFormPositionAndSize
    Protected Friend Position_FormSettings As eFormPositionAndSize
    Protected Friend Position_FormDiagramLimits As eFormPositionAndSize
    Protected Friend Position_FormEditFaces As eFormPositionAndSize

    ''' <summary>
    ''' plfall_ColorTheme has the same eColorTheme type as view_iBackupColorTheme near the end, so a
    ''' theme value can be stored in one and later put back into the other.
    ''' </summary>
    Protected Friend plfall_ColorTheme As eColorTheme
    'Allgemeine Konstanten
    Const plfsim_Flaechenwinkel As Double = 29.9 'Differenz der Normalen zweier benachbarter Dreiecke
    ''' <summary>
    ''' Like plfsim_Flaechenwinkel above it, this Const has no access modifier, which inside a class
    ''' makes it Private, so only Form1 sees these values. Both are Double, and 29.9 stays just
    ''' below 30.
    ''' </summary>
    Const plfsim_ToleranzVertexEbene As Double = 0.1

    ''' <summary>
    ''' Color.FromArgb with three arguments builds a fully opaque colour (alpha 255) from red, green
    ''' and blue. Each value must lie between 0 and 255, or the call throws ArgumentException while
    ''' the form is being constructed.
    ''' </summary>
    Protected Friend renlania_Orange As Color = Color.FromArgb(255, 153, 0)
    ''' <summary>
    ''' The synoBex colours come as top/bottom pairs, one pair per theme. In the dark pair the top
    ''' (80 per channel) is brighter than the bottom (30). In the light pair the bottom (White, 255
    ''' per channel) is brighter than the top (227, 229, 232).
    ''' </summary>
    Protected Friend synoBex_TopColor_Dark As Color = Color.FromArgb(80, 80, 80)
    Protected Friend synoBex_BottomColor_Dark As Color = Color.FromArgb(30, 30, 30)
    Protected Friend synoBex_TopColor_Light As Color = Color.FromArgb(227, 229, 232)
    Protected Friend synoBex_BottomColor_Light As Color = Color.White

    ''' <summary>
    ''' The grid and row heights start at 0, so any layout computed from iGroupsHeight or
    ''' iResultsHeight before they are assigned sees zero-height areas; bDataGridsGetFilled starts
    ''' False.
    ''' </summary>
    Protected Friend bDataGridsGetFilled As Boolean
    Protected Friend iGroupsHeight As Integer
    Protected Friend iResultsHeight As Integer
    Protected Friend iGroupsRowHeight As Integer
    Protected Friend iResultsRowHeight As Integer

    Protected Friend bLastMouseClickRight As Boolean

    ''' <summary>
    ''' plfall_Progressbar is of the MyProgressBar type and stays Nothing until a bar is assigned.
    ''' plfall_lGPUs, by contrast, is created empty with the form and can be added to at once.
    ''' </summary>
    Protected Friend plfall_Progressbar As MyProgressBar

    'Für die Überprüfung der vorhandenen Grafikkarten
    Protected Friend plfall_lGPUs As New List(Of String)
    ''' <summary>
    ''' plfall_DiscreteGraphics starts as Nothing and plfall_bCheckDiscreteGPU as False.
    ''' </summary>
    Protected Friend plfall_DiscreteGraphics As String
    Protected Friend plfall_bCheckDiscreteGPU As Boolean

    'First Open
    Protected Friend plfall_bFirstOpen As Boolean
    ''' <summary>
    ''' There is one FirstOpen flag per prefix (plfall, plfsim, plfmod, plftda, plfsrf, plftmp). All
    ''' start False, so a True value only appears after code sets it.
    ''' </summary>
    Protected Friend plfsim_bFirstOpen As Boolean
    Protected Friend plfmod_bFirstOpen As Boolean
    Protected Friend plftda_bFirstOpen As Boolean
    Protected Friend plfsrf_bFirstOpen As Boolean
    Protected Friend plftmp_bFirstOpen As Boolean

    ''' <summary>
    ''' plftemp_Font is created once with the form: Tahoma at size 8.25 in the default unit of
    ''' points. A Font holds a GDI handle, which stays alive as long as this field keeps the object.
    ''' </summary>
    Protected Friend plftemp_Font As New System.Drawing.Font("Tahoma", 8.25)
    ''' <summary>
    ''' plftemp_iMaxNumberOfSensors starts at 24. That equals the number of plftemp_Temperature001
    ''' to plftemp_Temperature024 fields and the 24 slots of plftemp_Colors(23) and
    ''' plftemp_CurrentTemperatures(23). Those arrays are allocated at that size, so raising the
    ''' value past 24 without resizing them makes index 24 and above throw IndexOutOfRangeException.
    ''' </summary>
    Protected Friend plftemp_iMaxNumberOfSensors As Integer = 24
    ''' <summary>
    ''' A DateTime field without an initializer starts at DateTime.MinValue. For example, Now minus
    ''' plftemp_MeasurementStartTime before assignment gives a very large span, not zero.
    ''' </summary>
    Protected Friend plftemp_MeasurementStartTime As DateTime

    ''' <summary>
    ''' Both temperature bounds start at 0.0, so Max minus Min is 0 until they are set. Dividing a
    ''' Double by it gives Infinity or NaN rather than an exception.
    ''' </summary>
    Protected Friend plftemp_TemperatureMin As Double
    Protected Friend plftemp_TemperatureMax As Double
    Protected Friend plftemp_dMeasurementEndTime As Double
    Protected Friend plftemp_sCrossMessage As String

    ''' <summary>
    ''' An array declared with (255) has upper bound 255 and therefore 256 elements, indices 0 to
    ''' 255, so any Byte value can index these tables directly. R, G and B are separate arrays, so
    ''' one colour is built by reading all three at the same index.
    ''' </summary>
    Protected Friend plftemp_LegendColorsR(255) As Byte
    Protected Friend plftemp_LegendColorsG(255) As Byte
    Protected Friend plftemp_LegendColorsB(255) As Byte

    ''' <summary>
    ''' Same 256-slot layout as the legend tables. plftemp_TempColorsSteps beside them is a List(Of
    ''' Integer) created empty, not a fixed-size array.
    ''' </summary>
    Protected Friend plftemp_TempColorsR(255) As Byte
    Protected Friend plftemp_TempColorsG(255) As Byte
    Protected Friend plftemp_TempColorsB(255) As Byte
    Protected Friend plftemp_TempColorsSteps As New List(Of Integer)

    Protected Friend plftemp_bSTLModelIsImported As Boolean
    Protected Friend plftemp_iTransparency As eTransparency

    ''' <summary>
    ''' plftemp_LastMouseUpdateTime starts at DateTime.MinValue, so on the first comparison the time
    ''' since the last update is huge and any minimum-interval test passes at once.
    ''' </summary>
    Protected Friend plftemp_LastMouseUpdateTime As DateTime
    ''' <summary>
    ''' plftemp_STLData is an unsized Byte array and stays Nothing until assigned, so its Length can
    ''' only be read after data is stored. plftemp_bSTLModelIsImported is a separate flag that
    ''' starts False.
    ''' </summary>
    Protected Friend plftemp_STLData() As Byte
    ''' <summary>
    ''' The sphere settings start differently: radius 0.0, plftemp_iSphereSlices 16 and
    ''' plftemp_SphereColor White.
    ''' </summary>
    Protected Friend plftemp_dSphereRadius As Double
    Protected Friend plftemp_iSphereSlices As Integer = 16
    ''' <summary>
    ''' plftemp_Transparency is a Byte, limited to 0..255, and starts at 0. Storing a larger Integer
    ''' in it throws OverflowException under the default checked integer conversions.
    ''' </summary>
    Protected Friend plftemp_Transparency As Byte
    Protected Friend plftemp_SphereColor As Color = Color.White
    Protected Friend plftemp_dAddSeconds As Double
    Protected Friend plftemp_bVertexSelection As Boolean
    ''' <summary>
    ''' plftemp_iSensorNumber starts at 1, while the 24-slot sensor arrays are zero-based (0 to 23).
    ''' Wherever a sensor number is used as an index into those arrays, number n corresponds to slot
    ''' n - 1.
    ''' </summary>
    Protected Friend plftemp_SelectedLabel As Integer
    Protected Friend plftemp_bShowEdges As Boolean
    Protected Friend plftemp_iSensorNumber As Integer = 1
    Protected Friend plftemp_dTimeStep As Double

    ''' <summary>
    ''' The 24 eAllAndDownsampleData values are separate named fields rather than an array, so
    ''' choosing one by sensor number needs an explicit mapping from each number to its field.
    ''' </summary>
    Protected Friend plftemp_Temperature001 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature002 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature003 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature004 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature005 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature006 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature007 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature008 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature009 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature010 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature011 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature012 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature013 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature014 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature015 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature016 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature017 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature018 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature019 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature020 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature021 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature022 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature023 As eAllAndDownsampleData
    Protected Friend plftemp_Temperature024 As eAllAndDownsampleData

    ''' <summary>
    ''' plftemp_Colors and plftemp_CurrentTemperatures have 24 elements each. plftemp_lSensors is a
    ''' List created empty, so its Count is independent of that 24.
    ''' </summary>
    Protected Friend plftemp_Colors(23) As Color
    Protected Friend plftemp_lSensors As New List(Of eSensor)
    Protected Friend plftemp_CurrentTemperatures(23) As Double
    ''' <summary>
    ''' plftda_Graustufe is a Private Const Integer of 220, fixed at compile time and visible only
    ''' inside Form1.
    ''' </summary>
    Private Const plftda_Graustufe As Integer = 220

    ''' <summary>
    ''' The plftda counters start at 0, and the unsized arrays plftda_Lines, plftda_LineColors and
    ''' plftda_DisplacementPoints stay Nothing until assigned. plftda_Bauteilknoten is an array of
    ''' List(Of Integer); after the array is sized, each element is still Nothing until a list is
    ''' created for it.
    ''' </summary>
    Protected Friend plftda_iNumberofLineSegments As Integer
    Protected Friend plftda_iFrameNumber As Integer

    Protected Friend plftda_Bauteilknoten() As List(Of Integer)
    Protected Friend plftda_Lines() As Single
    Protected Friend plftda_LineColors() As Byte 'Linienfarben
    Protected Friend plftda_DisplacementPoints() As Single
    ''' <summary>
    ''' plftda_vboLines is Private and created with the form, so it is a live plftda_VBOSegmentLines
    ''' object from construction on, reachable only inside Form1.
    ''' </summary>
    Private plftda_vboLines As New plftda_VBOSegmentLines

    Protected Friend plftda_bShowFaces As Boolean
    Protected Friend plftda_bLineTrail As Boolean
    Protected Friend plftda_bDisplacementPoint As Boolean

    ''' <summary>
    ''' plftda_iSpeed and plftda_iSpeedSlowMotion start at 0, like the plfsrf speed pair further
    ''' down.
    ''' </summary>
    Protected Friend plftda_iSpeedSlowMotion As Integer
    Protected Friend plftda_iSpeed As Integer

    Protected Friend plftda_bVertexSelection As Boolean
    ''' <summary>
    ''' plftda_SelectedVertexID starts at 0, which is also a valid array index, so the value 0
    ''' cannot by itself mean that nothing is selected.
    ''' </summary>
    Protected Friend plftda_SelectedVertexID As Integer
    Protected Friend plftda_bConnectingLines As Boolean
    ''' <summary>
    ''' Both lists are created empty. One holds Byte values (0..65535 does not fit; only 0..255) and
    ''' the other UShort values (0..65535), and converting a value outside those ranges while adding
    ''' throws OverflowException.
    ''' </summary>
    Protected Friend plftda_arrVerschiebedaten_Original As New List(Of Byte)
    Protected Friend plftda_arrMesspunktverlagerungen_Original As New List(Of UShort)
    Protected Friend plftda_HighlightMeasurementPoint As Boolean
    Protected Friend plftda_dSchwingungsamplitude As Double

    Protected Friend plftda_Result As struc_plftda_Result

    ''' <summary>
    ''' plfall_texColors is an unsized Color array and stays Nothing until assigned.
    ''' </summary>
    Protected Friend plfall_texColors() As Color
    Protected Friend plfall_bShowProgress As Boolean  'Flag zur Anzeige des Fortschritts der Datei
    Protected Friend plfall_bRotateViewportCenter As Boolean  'Flag zum drehen der VP-Ansicht im Rotationsmodus

    Protected Friend plfall_bPPTBackground As Boolean

    Protected Friend plfall_iDisplayMode As eDisplaymode  'Flag für den Flächenmodus (Holz oder PPT-Hintergrund)
    Protected Friend plfall_iDefaultNumberofFrames As Integer  'Standardwert der Anzahl der Schritte im Hin- bzw. Rücklauf
    Protected Friend plfall_iLanguage As eLanguage
    Protected Friend plfall_bShadows As Boolean
    Protected Friend plfall_AntiAliasing As Boolean
    Protected Friend plfall_sModelFile As String
    Protected Friend plfall_iProjection As eProjection
    ''' <summary>
    ''' plfall_CycleTime is the only plfall Integer setting in this block with a non-zero start
    ''' (2000); the others around it start at 0.
    ''' </summary>
    Protected Friend plfall_CycleTime As Integer = 2000
    Protected Friend plfall_OrientationMode As Integer
    Protected Friend plfall_FileName As String
    ''' <summary>
    ''' There is one zoom-out value for perspective and one for orthographic projection. Both start
    ''' at 0.
    ''' </summary>
    Protected Friend plfall_StandardView_ZoomOut_Perspective As Integer
    Protected Friend plfall_StandardView_ZoomOut_Ortho As Integer
    'Für die Laufzeitberechnung
    Protected Friend plfall_time1 As DateTime
    ''' <summary>
    ''' plfall_iFrameNumber, plfall_iFrameNumberMAX and plfall_iDesiredFrames all start at 0;
    ''' plfall_AnimationRunning and plfall_bFileIsRead start False.
    ''' </summary>
    Protected Friend plfall_iFrameNumber As Integer
    Protected Friend plfall_iFrameNumberMAX As Integer
    Protected Friend plfall_iDesiredFrames As Integer
    Protected Friend plfall_AnimationRunning As Boolean
    Protected Friend plfall_bFileIsRead As Boolean

    'Für die Ergebnisverknüpfung
    Protected Friend plfall_ResultLinks() As plfall_ResultLink
    ''' <summary>
    ''' Each series is held as a name string plus a Double array: FREQ, GXXREL, GYYREL and GZZREL,
    ''' with matching Phase names and arrays. All start as Nothing.
    ''' </summary>
    Protected Friend plfall_arrFREQ_Name As String
    Protected Friend plfall_arrGXXREL_Name As String
    Protected Friend plfall_arrGYYREL_Name As String
    Protected Friend plfall_arrGZZREL_Name As String
    'Phase Deaktiviert 02.06.2022
    Protected Friend plfall_arrGXXRELPhase_Name As String
    Protected Friend plfall_arrGYYRELPhase_Name As String
    Protected Friend plfall_arrGZZRELPhase_Name As String

    ''' <summary>
    ''' The value arrays are unsized, so their lengths come from whatever first assigns them.
    ''' Nothing in these declarations forces plfall_arrFREQ and the G arrays to the same length.
    ''' </summary>
    Protected Friend plfall_arrFREQ() As Double
    Protected Friend plfall_arrGXXREL() As Double
    Protected Friend plfall_arrGYYREL() As Double
    Protected Friend plfall_arrGZZREL() As Double

    'Phase Deaktiviert 02.06.2022
    Protected Friend plfall_arrGXXRELPhase() As Double
    Protected Friend plfall_arrGYYRELPhase() As Double
    Protected Friend plfall_arrGZZRELPhase() As Double

    ''' <summary>
    ''' Each live axis limit (min, max and interval for X and Y) has a _default twin of the same
    ''' Double type. The live values can therefore change while the default copies keep their own
    ''' values. All twelve start at 0.0.
    ''' </summary>
    Protected Friend plfall_FRF_XAxis_min As Double
    Protected Friend plfall_FRF_XAxis_max As Double
    Protected Friend plfall_FRF_XAxis_Interval As Double

    Protected Friend plfall_FRF_YAxis_min As Double
    Protected Friend plfall_FRF_YAxis_max As Double
    Protected Friend plfall_FRF_YAxis_Interval As Double

    Protected Friend plfall_FRF_XAxis_min_default As Double
    Protected Friend plfall_FRF_XAxis_max_default As Double
    Protected Friend plfall_FRF_XAxis_Interval_default As Double

    Protected Friend plfall_FRF_YAxis_min_default As Double
    Protected Friend plfall_FRF_YAxis_max_default As Double
    Protected Friend plfall_FRF_YAxis_Interval_default As Double

    ''' <summary>
    ''' The German and English description strings and plfall_Dateikennung start as Nothing.
    ''' </summary>
    Protected Friend plfall_Dateibeschreibung_Deutsch As String
    Protected Friend plfall_Dateibeschreibung_Englisch As String
    Protected Friend plfall_Dateikennung As String


    ''' <summary>
    ''' The standard-view camera is stored as rotation components X, Y, Z and W, three target
    ''' coordinates and a distance. All are Double and 0.0 before assignment.
    ''' </summary>
    Protected Friend plfall_StandardView_CameraRotationX As Double
    Protected Friend plfall_StandardView_CameraRotationY As Double
    Protected Friend plfall_StandardView_CameraRotationZ As Double
    Protected Friend plfall_StandardView_CameraRotationW As Double

    Protected Friend plfall_StandardView_CameraTargetX As Double
    Protected Friend plfall_StandardView_CameraTargetY As Double
    Protected Friend plfall_StandardView_CameraTargetZ As Double
    Protected Friend plfall_StandardView_CameraDistance As Double

    ''' <summary>
    ''' plfall_SpacePressed and plfall_CMSisLoading start False.
    ''' </summary>
    Protected Friend plfall_SpacePressed As Boolean
    Protected Friend plfall_CMSisLoading As Boolean

    Protected Friend plfall_MouseMoveStartzeit As DateTime

    ''' <summary>
    ''' plfsim_ActionMode holds an eActionMode value, and plfsim_iSlices starts at 6.
    ''' </summary>
    Protected Friend plfsim_ActionMode As eActionMode
    Protected Friend plfsim_iSlices As Integer = 6
    ''' <summary>
    ''' plfsim_arrEdgeMapping is an array of List(Of Integer); sizing the array creates only Nothing
    ''' slots, so each list must be created before it is used.
    ''' </summary>
    Protected Friend plfsim_arrEdgeMapping() As List(Of Integer)
    Protected Friend plfsim_bContourPlot As Boolean
    Protected Friend plfsim_iColorScale As eColorScale
    ''' <summary>
    ''' plfsim_ColorTexture1D, like plfmod_ColorTexture1D further down, is a TextureBase reference
    ''' and stays Nothing until a texture is assigned.
    ''' </summary>
    Protected Friend plfsim_ColorTexture1D As TextureBase

    Protected Friend plfsim_iNumberOfContourColors As Integer

    ''' <summary>
    ''' The mesh decimation settings are two flags, two percentages as Double and two target counts
    ''' as Integer, all zero or False at start.
    ''' </summary>
    Protected Friend plfsim_OpenWithMeshDecimation As Boolean
    Protected Friend plfsim_bAutomaticOpenWithMeshDecimation As Boolean
    Protected Friend plfsim_DecimatedNodesPercentage As Double
    Protected Friend plfsim_DecimatedTrianglesPercentage As Double
    Protected Friend plfsim_DecimatedNodeNumber As Integer
    Protected Friend plfsim_DecimatedTriangleNumber As Integer

    ''' <summary>
    ''' Among the line and colour settings in this block, only plfsim_iLineThickness has an
    ''' initializer (1); the edge and colour flags all start False.
    ''' </summary>
    Protected Friend plfsim_EdgesDeformedStructure As Boolean
    Protected Friend plfsim_EdgesUndeformedStructure As Boolean
    Protected Friend plfsim_FEMesh As Boolean
    Protected Friend plfsim_FEColors As Boolean
    Protected Friend plfsim_bPartColorsAreSet As Boolean
    Protected Friend plfsim_bTextureCoordsAreSet As Boolean
    Protected Friend plfsim_iLineThickness As Integer = 1

    ''' <summary>
    ''' The bounding-box fields are declared without New and hold Point3D's default until assigned.
    ''' plfsrf_Scale1Pos and the plfsrf mouse-move points further down, by contrast, are created
    ''' with the form.
    ''' </summary>
    Protected Friend plfsim_BoundingBox_min As Point3D
    Protected Friend plfsim_BoundingBox_max As Point3D

    'VBO Arrays kombinieren
    Protected Friend plfsim_VBOvertices() As Single
    ''' <summary>
    ''' The vertex, normal and texture buffers are Single arrays and the triangle and line index
    ''' buffers are Integer arrays. All start as Nothing, and their sizes come from whatever assigns
    ''' them.
    ''' </summary>
    Protected Friend plfsim_VBOverticesRESULT() As Single
    Protected Friend plfsim_VBOverticesRESULT_ColorIndex() As Single
    Protected Friend plfsim_VBOverticesSTRESS_ColorTexCoord() As Single
    Protected Friend plfsim_VBOnormals() As Single
    Protected Friend plfsim_VBOtriangles() As Integer 'Right Hand, CW
    Protected Friend plfsim_VBOTextureCoords() As Single

    Protected Friend plfsim_VBOlines() As Integer 'Für die Grenzlinien des verformten Bauteils
    Protected Friend plfsim_VBOlinesFE() As Integer 'Für Finite Elemente
    Protected Friend plfsim_VBOUndeformedLines() As Single
    Protected Friend plfsim_VBOUndeformedLines_AllParts() As Single 'Für Darstellung aller Bauteile aus dem Innenraum
    Protected Friend plfsim_VBOAllResults() As Single

    Protected Friend plfsim_iMaxEntity As Integer  'max. Entity, also max. Bauteil
    Protected Friend plfsim_sngAmplification As Single
    Protected Friend plfsim_sngAmplification_old As Single
    ''' <summary>
    ''' plfsim_iresult and plfsim_iresult2 are separate Integers, both starting at 0.
    ''' </summary>
    Protected Friend plfsim_iresult As Integer
    Protected Friend plfsim_iresult2 As Integer
    Protected Friend plfsim_iEntityCountwithoutPoints As Integer  'Anzahl der Bauteile ohne Messpunkte
    Protected Friend plfsim_bShowEdgesofHiddenParts As Boolean

    Protected Friend plfsim_isSelfWeight As Boolean
    Protected Friend plfsim_bhasStressValues As Boolean

    ''' <summary>
    ''' Both self-weight lists are created empty and keep independent Counts. Pairing a load case
    ''' with a move-part flag by index only works while both lists have the same length.
    ''' </summary>
    Protected Friend plfsim_SelfWeightLoadCase As New List(Of struc_SelfWeightLoadCase)
    Protected Friend plfsim_SelfWeightMoveParts As New List(Of Boolean)
    ''' <summary>
    ''' The self-weight frame number, interpolation number and frame direction are Integers that
    ''' start at 0.
    ''' </summary>
    Protected Friend plfsim_iSelfWeightFrameNumber As Integer
    Protected Friend plfsim_iSelfWeightInterpolationNumber As Integer
    Protected Friend plfsim_iSelfWeightFrameDirection As Integer
    Protected Friend plfsim_SelfWeight_dX As Single  'Zur Ermittlung der Endposition beim Selbstgewicht
    Protected Friend plfsim_SelfWeight_dY As Single
    Protected Friend plfsim_SelfWeight_dZ As Single
    Protected Friend plfsim_SelfWeight_X0 As Single 'Startposition (die wiederholt angefahrt werden soll)
    Protected Friend plfsim_SelfWeight_Y0 As Single
    Protected Friend plfsim_SelfWeight_Z0 As Single
    Protected Friend plfsim_SelfWeight_X1 As Single 'Endposition (die im Selbstgewicht eingenommen werden soll)
    Protected Friend plfsim_SelfWeight_Y1 As Single
    Protected Friend plfsim_SelfWeight_Z1 As Single
    ''' <summary>
    ''' plfsim_SelfWeight_DA is a Single that starts at 0, like the self-weight coordinates above
    ''' it.
    ''' </summary>
    Protected Friend plfsim_SelfWeight_DA As Single

    ''' <summary>
    ''' There is one StartEntity Integer each for AddLines, DeleteLines, DeleteElements and
    ''' SwitchElements, all starting at 0. The three ID lists below them are created empty.
    ''' </summary>
    Protected Friend plfsim_iAddLines_StartEntity As Integer
    Protected Friend plfsim_iDeleteLines_StartEntity As Integer
    Protected Friend plfsim_iDeleteElements_StartEntity As Integer
    Protected Friend plfsim_iSwitchElements_StartEntity As Integer

    Protected Friend plfsim_arrDeleteLines_IDs As New List(Of Integer)
    Protected Friend plfsim_arrDeleteElements_IDs As New List(Of Integer)
    Protected Friend plfsim_arrSwitchElements_IDs As New List(Of Integer)

    ''' <summary>
    ''' The plfsim colour scale is three 256-slot Byte arrays, indices 0 to 255, laid out the same
    ''' way as the plftemp and plfmod tables.
    ''' </summary>
    Protected Friend plfsim_FarbskalaR(255) As Byte
    Protected Friend plfsim_FarbskalaG(255) As Byte
    Protected Friend plfsim_FarbskalaB(255) As Byte
    ''' <summary>
    ''' These three buffer holders are Private and created with the form, each of its own type:
    ''' VBOMesh, VBOSIMLines and VBOSIMUndeformedLines.
    ''' </summary>
    Private plfsim_vboMesh As New VBOMesh
    Private plfsim_vboMeshLines As New VBOSIMLines
    Private plfsim_vboMeshUndeformedLines As New VBOSIMUndeformedLines

    Protected Friend plfsim_FindScreenshotArea As Boolean  'Flag, ob der Bereich für Screenshot angezeigt werden soll
    ''' <summary>
    ''' plfsim_arrAddNodes and plfsim_arrManuelleLinien start as empty lists.
    ''' </summary>
    Protected Friend plfsim_arrAddNodes As New List(Of Integer)
    Protected Friend plfsim_arrManuelleLinien As New List(Of plfsim_ManuelleLinie)  'Für "AddLines" und "DeleteLines"

    ''' <summary>
    ''' The two backups hold a Single and an enum value, so each is a copy. Later changes to the
    ''' live amplification or projection fields do not alter them.
    ''' </summary>
    Protected Friend plfsim_sngAmplification_Backup As Single
    Protected Friend plfsim_iProjection_Backup As eProjection

    Protected Friend plfsim_arrVertexMapping() As List(Of Integer)  'Für Edges hinzufügen   'Vertex Mapping, Angabe aller Dreiecke mit projizierten 2D-Koordinaten, die diesen Vertex enthalten
    ''' <summary>
    ''' plfsim_arrVertexMappingTriangles and plfsim_arrTrianglesOfVertex are arrays of List(Of
    ''' Integer) whose slots are Nothing once sized. plfsim_arrVertexHasEdge is a Boolean array
    ''' whose slots start False once sized.
    ''' </summary>
    Protected Friend plfsim_arrVertexMappingTriangles() As List(Of Integer)
    Protected Friend plfsim_arrVertexHasEdge() As Boolean
    Protected Friend plfsim_arrTrianglesOfVertex() As List(Of Integer)

    ''' <summary>
    ''' plfsim_AcceptChanges and plfsim_bShowStress start False.
    ''' </summary>
    Protected Friend plfsim_AcceptChanges As Boolean
    Protected Friend plfsim_bShowStress As Boolean

    Protected Friend plfsim_arrEdgeBeams As New List(Of Integer)  'Liste der Edges, die eine Linie darzustellen beginnen
    Protected Friend plfsim_arrEdgeBeams_Groups As New List(Of Integer)  'Liste der Edges, die eine Linie darzustellen beginnen
    ''' <summary>
    ''' iplfsim_VBOVerticesCount_WithoutBeams starts at 0; plfsim_bSelfWeightWithRotation starts
    ''' False.
    ''' </summary>
    Protected Friend iplfsim_VBOVerticesCount_WithoutBeams As Integer
    Protected Friend plfsim_bSelfWeightWithRotation As Boolean

    ''' <summary>
    ''' plfsim_arrResultOrder and plfsim_arrMoveVertices start as empty lists.
    ''' </summary>
    Protected Friend plfsim_arrResultOrder As New List(Of Integer)
    Protected Friend plfsim_arrMoveVertices As New List(Of Integer)

    Protected Friend plfsim_iMeasureDistance_HighlightedID As Integer  'Für die Ermittlung der zu bemessenden Punkte
    ''' <summary>
    ''' Both measure-distance point IDs start at 0, the same as a valid index, so these values alone
    ''' cannot show that no point was picked.
    ''' </summary>
    Protected Friend plfsim_iMeasureDistance_Point1ID As Integer
    Protected Friend plfsim_iMeasureDistance_Point2ID As Integer

    Protected Friend plfsrf_bFlattenSurface As Boolean  'True: Fläche wird verebnet; False: Fläche bleibt zylindrisch

    ''' <summary>
    ''' plfsrf_bShowMesh starts False and plfsrf_iMeshColor at 0.
    ''' </summary>
    Protected Friend plfsrf_bShowMesh As Boolean
    Protected Friend plfsrf_iMeshColor As Integer

    ''' <summary>
    ''' These form-size limits are Private Consts. Height runs from 260 to 480 and width from 360 to
    ''' 720; the width maximum is exactly twice its minimum.
    ''' </summary>
    Const FormTopLeft_MinimumHeight As Integer = 260
    Const FormTopLeft_MaximumHeight As Integer = 480
    Const FormTopLeft_MinimumWidth As Integer = 360
    Const FormTopLeft_MaximumWidth As Integer = 720

    ''' <summary>
    ''' plfsrf_Punktgroesse (10) and plfsrf_Linienstaerke (2) are Protected Friend Consts. Unlike
    ''' the Private Consts above, they can be read anywhere in the assembly, and as constants they
    ''' are substituted at compile time.
    ''' </summary>
    Protected Friend Const plfsrf_Punktgroesse As Integer = 10
    Protected Friend Const plfsrf_Linienstaerke As Integer = 2

    ''' <summary>
    ''' plfsrf_VBO is a Private SRFMesh created with the form.
    ''' </summary>
    Private plfsrf_VBO As New SRFMesh

    Protected Friend plfsrf_FlattenedRadiusFactor As Double   'Berechnung über mit durchmesser/ZuletzerWert (0/X)

    'Koordinatenarrays
    Protected Friend plfsrf_X_X As Single()
    ''' <summary>
    ''' The coordinate and angle arrays are unsized Single arrays and stay Nothing until assigned.
    ''' </summary>
    Protected Friend plfsrf_Y_TH As Single()
    'Winkelfunktionsarrays
    Protected Friend plfsrf_SIN_TH As Single()
    Protected Friend plfsrf_COS_TH As Single()
    'Neues Z-Array, um die Daten in Form einer einzigen Iso-Ebene zu speichern
    Protected Friend plfsrf_Z_DR As Single()
    ''' <summary>
    ''' plfsrf_Z_used is a Boolean array whose slots start False once sized.
    ''' </summary>
    Protected Friend plfsrf_Z_used As Boolean()

    ''' <summary>
    ''' plfsrf_Points and plfsrf_Points_XYZR are Single arrays that start as Nothing.
    ''' </summary>
    Protected Friend plfsrf_Points As Single()
    Protected Friend plfsrf_Points_XYZR As Single()

    ''' <summary>
    ''' The vertex arrays hold plfsrf_Vertex elements and the line, force and scale arrays hold
    ''' Single values. plfsrf_VBOForcePoints is the only list in this block and is created empty.
    ''' </summary>
    Protected Friend plfsrf_VBOVertexData() As plfsrf_Vertex
    Protected Friend plfsrf_VBOVertexData_CopyArray() As plfsrf_Vertex
    Protected Friend plfsrf_VBOOutlines() As Single
    Protected Friend plfsrf_VBODeformedLines() As Single
    Protected Friend plfsrf_VBOUndeformedLines() As Single
    Protected Friend plfsrf_VBOForces() As Single
    Protected Friend plfsrf_VBOForcePoints As New List(Of Single)
    Protected Friend plfsrf_VBOScale1() As Single
    Protected Friend plfsrf_VBOScale2() As Single

    ''' <summary>
    ''' plfsrf_Normals holds plfsrf_Normal elements and starts as Nothing.
    ''' </summary>
    Protected Friend plfsrf_Normals() As plfsrf_Normal
    Protected Friend plfsrf_Walls_CopyArray() As plfsrf_Vertex  '(X, Y, Z, byteColor, X-Flatten, Y-Flatten)

    ''' <summary>
    ''' These three deformation factors are declared as Single, so they carry fractional values. All
    ''' start at 0.
    ''' </summary>
    Protected Friend plfsrf_iDeformationFactor As Single
    Protected Friend plfsrf_iminDeformationFactor As Single
    Protected Friend plfsrf_iMaxDeformationFactor As Single
    ''' <summary>
    ''' Each of these lines declares two Integers that share the type written after the last name.
    ''' Together they give X0/X1 and Y0/Y1 crop bounds, all starting at 0.
    ''' </summary>
    Protected Friend plfsrf_Planfraesen_CropX0, plfsrf_Planfraesen_CropX1 As Integer
    Protected Friend plfsrf_Planfraesen_CropY0, plfsrf_Planfraesen_CropY1 As Integer

    ''' <summary>
    ''' plfsrf_ZSkalierung is a Single, while its MinZ and MaxZ bounds are Double.
    ''' </summary>
    Protected Friend plfsrf_ZSkalierung As Single

    Protected Friend plfsrf_ZSkalierung_MinZ As Double
    Protected Friend plfsrf_ZSkalierung_MaxZ As Double

    Protected Friend plfsrf_ipt_minabstand As Integer
    'Geschätzte Grenzen der von SPUR verdeckten Punkte bzw. Ränder
    Protected Friend plfsrf_ifixed1 As Integer
    ''' <summary>
    ''' plfsrf_ifixed1 and plfsrf_ifixed2 both start at 0.
    ''' </summary>
    Protected Friend plfsrf_ifixed2 As Integer

    ''' <summary>
    ''' plfsrf_iAnzahlVBOSchritte and plfsrf_iAnzahlVBOSchritte_Rest both start at 0.
    ''' </summary>
    Protected Friend plfsrf_iAnzahlVBOSchritte As Integer
    Protected Friend plfsrf_iAnzahlVBOSchritte_Rest As Integer

    ''' <summary>
    ''' Unlike the 256-slot plfsim and plfmod tables, the plfsrf colour arrays are unsized and stay
    ''' Nothing until assigned.
    ''' </summary>
    Protected Friend plfsrf_Colors_R() As Byte
    Protected Friend plfsrf_Colors_G() As Byte
    Protected Friend plfsrf_Colors_B() As Byte

    Protected Friend plfsrf_BoundingBox_min As Point3D
    Protected Friend plfsrf_BoundingBox_max As Point3D

    ''' <summary>
    ''' plfsrf_MinColor starts at 0 and plfsrf_MaxColor at 255, so together they span the full Byte
    ''' range until changed. plfsrf_ColorExponent starts at 0.
    ''' </summary>
    Protected Friend plfsrf_ColorExponent As Integer
    Protected Friend plfsrf_MinColor As Byte
    Protected Friend plfsrf_MaxColor As Byte = 255
    Protected Friend plfsrf_Speicherpotenz As Double  'Je höher Speicherpotenz, umso öfter wird SRF-Bild gespeichert

    Protected Friend plfsrf_isAnimation As Boolean

    ''' <summary>
    ''' plfsrf_isForces and plfsrf_hasFRF start False, plfsrf_iFrameNumber starts at 0, and
    ''' plfsrf_Frames is Nothing until assigned.
    ''' </summary>
    Protected Friend plfsrf_isForces As Boolean
    Protected Friend plfsrf_hasFRF As Boolean
    Protected Friend plfsrf_iFrameNumber As Integer
    Protected Friend plfsrf_Frames() As plfsrf_sFrame
    Protected Friend plfsrf_AnzahlFrames As Integer
    ''' <summary>
    ''' The four frame index and repeat lists store Short values, limited to -32768..32767, and the
    ''' z values are Single. All five lists start empty and keep separate Counts, so entries that
    ''' belong together must be added to each list in step.
    ''' </summary>
    Protected Friend plfsrf_Frames_xindex As New List(Of Short)
    Protected Friend plfsrf_Frames_xwdh As New List(Of Short)
    Protected Friend plfsrf_Frames_yindex As New List(Of Short)
    Protected Friend plfsrf_Frames_ywdh As New List(Of Short)
    Protected Friend plfsrf_Frames_zvalue As New List(Of Single)
    ''' <summary>
    ''' plfsrf_isloading and plfsrf_bAnimationControl start False.
    ''' </summary>
    Protected Friend plfsrf_isloading As Boolean

    Protected Friend plfsrf_bAnimationControl As Boolean

    Protected Friend plfsrf_BoundingBoxFactor As Double
    ''' <summary>
    ''' Tool centre, diameter, height and width are Doubles at 0.0 before assignment.
    ''' plfsrf_Werkzeuggeometrie is a List of Point3D created empty.
    ''' </summary>
    Protected Friend plfsrf_Tool_Center_X As Double
    Protected Friend plfsrf_Tool_Center_Y As Double
    Protected Friend plfsrf_Tool_Center_Z As Double
    Protected Friend plfsrf_Tool_Diameter As Double
    Protected Friend plfsrf_Tool_Height As Double
    Protected Friend plfsrf_Tool_Width As Double
    Protected Friend plfsrf_AnzahlSchneiden As Integer
    Protected Friend plfsrf_AnzahlSchneidenpunkte As Integer
    Protected Friend plfsrf_ShowUndeformedTool As Boolean
    Protected Friend plfsrf_ShowDeformedTool As Boolean
    Protected Friend plfsrf_CuttingForcesOnTool As Boolean
    Protected Friend plfsrf_CuttingMomentsOnTool As Boolean
    Protected Friend plfsrf_CuttingForcesOnEdges As Boolean
    Protected Friend plfsrf_bFramehochzaehlen As Boolean
    Protected Friend plfsrf_Werkzeuggeometrie As New List(Of Point3D)
    Protected Friend plfsrf_iSpeed As Integer
    Protected Friend plfsrf_iSpeedSlowMotion As Integer
    ''' <summary>
    ''' The six _soll and six _ist values pair up by name (wx, wy, wz, tx, ty, tz). All are Double
    ''' and start at 0.0.
    ''' </summary>
    Protected Friend plfsrf_wx_soll As Double
    Protected Friend plfsrf_wy_soll As Double
    Protected Friend plfsrf_wz_soll As Double
    Protected Friend plfsrf_tx_soll As Double
    Protected Friend plfsrf_ty_soll As Double
    Protected Friend plfsrf_tz_soll As Double
    Protected Friend plfsrf_wx_ist As Double
    Protected Friend plfsrf_wy_ist As Double
    Protected Friend plfsrf_wz_ist As Double
    Protected Friend plfsrf_tx_ist As Double
    Protected Friend plfsrf_ty_ist As Double
    Protected Friend plfsrf_tz_ist As Double
    ''' <summary>
    ''' plfsrf_Schneidentyp and plfsrf_Matrizen are created empty, while plfsrf_Werkstuecktyp is a
    ''' String that starts as Nothing.
    ''' </summary>
    Protected Friend plfsrf_Schneidentyp As New List(Of String)
    Protected Friend plfsrf_Werkstuecktyp As String
    Protected Friend plfsrf_Matrizen As New List(Of Double)
    ''' <summary>
    ''' plfsrf_ZSoll is an unsized Single array, and plfsrf_Verfahren holds an eplfsrfVerfahren
    ''' value.
    ''' </summary>
    Protected Friend plfsrf_ZSoll As Single()
    Protected Friend plfsrf_Verfahren As eplfsrfVerfahren
    Protected Friend plfsrf_MinimalerRadius As Single
    Protected Friend plfsrf_MaximalerRadius As Single
    ''' <summary>
    ''' The turning start and end indices and both angle display values start at 0. Because
    ''' Winkeldarstellung and its _alterWert twin start equal, they compare equal until one of them
    ''' changes.
    ''' </summary>
    Protected Friend plfsrf_Drehen_jStart As Integer
    Protected Friend plfsrf_Drehen_jEnde As Integer
    Protected Friend plfsrf_Drehen_Winkeldarstellung As Integer
    Protected Friend plfsrf_Drehen_Winkeldarstellung_alterWert As Integer
    Protected Friend plfsrf_Drehen_Schnittdarstellung As Boolean
    Protected Friend plfsrf_Runddrehen_Hoehe As Double
    Protected Friend plfsrf_Runddrehen_Durchmesser As Double
    Protected Friend plfsrf_Drehen_VBOLength_notcut As Integer

    ''' <summary>
    ''' The millimetre scale offsets and sizes are Integers, so they hold whole millimetres only.
    ''' The outer and inner diameters that follow are Double.
    ''' </summary>
    Protected Friend plfsrf_Planfraesen_ScaleXOffset_mm As Integer
    Protected Friend plfsrf_Planfraesen_ScaleYOffset_mm As Integer
    Protected Friend plfsrf_Planfraesen_ScaleX_mm As Integer
    Protected Friend plfsrf_Planfraesen_ScaleY_mm As Integer
    Protected Friend plfsrf_Aussendrehen_ScaleXOffset_mm As Integer
    Protected Friend plfsrf_Aussendrehen_ScaleX_mm As Integer
    Protected Friend plfsrf_Innendrehen_ScaleXOffset_mm As Integer
    Protected Friend plfsrf_Innendrehen_ScaleX_mm As Integer
    Protected Friend plfsrf_Plandrehen_ScaleXOffset_mm As Integer
    Protected Friend plfsrf_Plandrehen_ScaleX_mm As Integer
    Protected Friend plfsrf_Aussendurchmesser As Double
    Protected Friend plfsrf_Innendurchmesser As Double

    'Für das "Lineal"
    Protected Friend plfsrf_ShowRulers As Boolean
    ''' <summary>
    ''' plfsrf_Scale1Pos and plfsrf_Scale2Pos are created with New, so they exist as Point3D objects
    ''' from construction. plfsrf_BoundingBox_min and _max, by contrast, are declared without New.
    ''' </summary>
    Protected Friend plfsrf_Scale1Pos As New Point3D
    Protected Friend plfsrf_Scale2Pos As New Point3D

    'Für die Mauspositionierung und der Messung der Maße
    Protected Friend plfsrf_SelectedEntityID As Integer
    Protected Friend plfsrf_MouseMoveFromXY As New Point3D
    Protected Friend plfsrf_MouseMoveFromXZ As New Point3D
    ''' <summary>
    ''' plfsrf_DragID starts at 0 and plfsrf_HaveMouse starts False.
    ''' </summary>
    Protected Friend plfsrf_DragID As Integer
    Protected Friend plfsrf_HaveMouse As Boolean

    'Für die Kraftpfeile
    Protected Friend plfsrf_istep As Integer = 1
    ''' <summary>
    ''' The three start and three end indices for force points all start at 0, while plfsrf_istep
    ''' above them starts at 1.
    ''' </summary>
    Protected Friend plfsrf_VBOForcePoints_Start1 As Integer
    Protected Friend plfsrf_VBOForcePoints_Start2 As Integer
    Protected Friend plfsrf_VBOForcePoints_Start3 As Integer
    Protected Friend plfsrf_VBOForcePoints_Ende1 As Integer
    Protected Friend plfsrf_VBOForcePoints_Ende2 As Integer
    Protected Friend plfsrf_VBOForcePoints_Ende3 As Integer


    'Für die Speicherung der Schnittparameter
    Protected Friend plfsrf_Drehzahl As Double
    Protected Friend plfsrf_Zustellung As Double
    Protected Friend plfsrf_Vorschub As Double
    Protected Friend plfsrf_Kraftskalierung As Double
    Protected Friend plfsrf_Momentskalierung As Double
    ''' <summary>
    ''' byteVorschaudaten is a Byte array that stays Nothing until assigned, and it does not carry
    ''' the plfsrf_ prefix used by the fields around it.
    ''' </summary>
    Protected Friend byteVorschaudaten As Byte()

    ''' <summary>
    ''' plfsrf_HeaderDoubles starts empty, while plfsrf_HeaderDoublesCount is a separate Integer
    ''' starting at 0. The stored count and the list's Count only agree where code sets both
    ''' together.
    ''' </summary>
    Protected Friend plfsrf_HeaderDoubles As New List(Of Double)
    Protected Friend plfsrf_HeaderDoublesCount As Integer

    Protected Friend plfsrf_iQuadsWithoutWalls As Integer

    Protected Friend plfsrf_LineIndices As Integer()

    ''' <summary>
    ''' pla_bAutoSaveMode starts False.
    ''' </summary>
    Protected Friend pla_bAutoSaveMode As Boolean


    ''' <summary>
    ''' Both pla tolerances are Private Const Doubles of 0.1, the same value as
    ''' plfsim_ToleranzVertexEbene.
    ''' </summary>
    Const pla_cToleranz_ManuelleLinien As Double = 0.1
    Const pla_cToleranz_Edges As Double = 0.1

    ''' <summary>
    ''' pla_vcountmax starts at 0.
    ''' </summary>
    Protected Friend pla_vcountmax As Integer

    ''' <summary>
    ''' The pla arrays hold vertices, groups, triangles, results and stress data, each in its own
    ''' element type, and all start as Nothing. pla_arrStressData is a Byte array, so each entry
    ''' lies in 0..255; pla_arrBeams is the one list here and is created empty.
    ''' </summary>
    Protected Friend pla_Vertices() As pla_Vertex
    Protected Friend pla_Groups() As pla_Group

    Protected Friend pla_arrVertices() As Single
    Protected Friend pla_arrTriangles() As Integer
    Protected Friend pla_arrGroups() As pla_arrGroup
    Protected Friend pla_arrResultData() As Single
    Protected Friend pla_arrStressData() As Byte
    Protected Friend pla_arrResults() As pla_arrResult

    Protected Friend pla_arrEdges() As Integer
    Protected Friend pla_arrBeams As New List(Of Integer)

    Protected Friend pla_arrManuelleLinien() As pla_ManuelleLinie

    ''' <summary>
    ''' pla_iLine1, pla_iLine2 and pla_iline3 start at 0.
    ''' </summary>
    Protected Friend pla_iLine1 As Integer
    Protected Friend pla_iLine2 As Integer
    Protected Friend pla_iline3 As Integer

    ''' <summary>
    ''' pla_sSolutions is a String array that stays Nothing until assigned.
    ''' </summary>
    Protected Friend pla_sSolutions() As String

    Protected Friend pla_arrCurrentRES() As Single

    ''' <summary>
    ''' pla_arrBalkendurchmesser starts as an empty list.
    ''' </summary>
    Protected Friend pla_arrBalkendurchmesser As New List(Of Double)

    ''' <summary>
    ''' plfall_SelectedVertexID and plfall_OldSelectedVertexID both start at 0, so they compare
    ''' equal before either changes.
    ''' </summary>
    Protected Friend plfall_SelectedVertexID As Integer
    Protected Friend plfall_OldSelectedVertexID As Integer
    ''' <summary>
    ''' pla_EdgesToVertices is an array of List(Of Integer) whose slots are Nothing once sized;
    ''' pla_arrRingLinien is a list created empty.
    ''' </summary>
    Protected Friend pla_EdgesToVertices() As List(Of Integer)
    Protected Friend pla_arrRingLinien As New List(Of Integer)
    ''' <summary>
    ''' plfmod_ZulaessigerFaktorvorDreiecksauteilung is a Protected Friend Const Integer of 2,
    ''' visible across the assembly.
    ''' </summary>
    Protected Friend Const plfmod_ZulaessigerFaktorvorDreiecksauteilung As Integer = 2

    ''' <summary>
    ''' The plfmod machine and date strings start as Nothing, and plfmod_bNoFRFData starts False.
    ''' </summary>
    Protected Friend plfmod_bNoFRFData As Boolean
    Protected Friend plfmod_Maschinenhersteller As String
    Protected Friend plfmod_Maschinentyp As String
    Protected Friend plfmod_Maschinennummer As String
    Protected Friend plfmod_Messdatum As String
    ''' <summary>
    ''' The plfmod model arrays (groups, labels, results, nodes, node mapping, lines and triangles)
    ''' stay Nothing until assigned. plfmod_Entity_Vertex_Mapping is the one list in this block and
    ''' starts empty.
    ''' </summary>
    Protected Friend plfmod_Bauteile() As plfmod_sGruppe
    Protected Friend plfmod_Labels() As plfmod_Label
    Protected Friend plfmod_Results() As plfmod_Result
    Protected Friend plfmod_Knoten() As plfmod_sKnoten
    Protected Friend plfmod_Knoten_Mapping() As Integer
    Protected Friend plfmod_Linien() As plfmod_sLinie
    Protected Friend plfmod_Triangles() As plfmod_sTriangle
    ''' <summary>
    ''' Arrays are reference types, so assigning plfmod_Triangles to plfmod_Triangles_Backup makes
    ''' both fields share one array object rather than copying it.
    ''' </summary>
    Protected Friend plfmod_Triangles_Backup() As plfmod_sTriangle
    Protected Friend plfmod_Frequenz() As Single
    Protected Friend plfmod_Entity_Vertex_Mapping As New List(Of Integer)
    ''' <summary>
    ''' The amplitude, phase, real and imaginary arrays are Single and start as Nothing.
    ''' </summary>
    Protected Friend plfmod_UFs_Ampl() As Single
    Protected Friend plfmod_UFs_Phase() As Single
    Protected Friend plfmod_Real() As Single
    Protected Friend plfmod_Imag() As Single

    ''' <summary>
    ''' plfmod_iFrequenz is an Integer, plfmod_sngFrequenz a Single and plfmod_dFrequency a Double,
    ''' so the three are separate storage.
    ''' </summary>
    Protected Friend plfmod_iFrequenz As Integer
    Protected Friend plfmod_sngFrequenz As Single
    Protected Friend plfmod_sngAmplification As Single
    Protected Friend plfmod_iresult As Integer
    Protected Friend plfmod_dFrequency As Double

    ''' <summary>
    ''' All plfmod display flags here start False. plfmod_iTransparentFaces and
    ''' plftda_iTransparentFaces share the eTransparentFaces type but are separate fields.
    ''' </summary>
    Protected Friend plfmod_bShowUndeformedStructure As Boolean
    Protected Friend plfmod_bShowVertices As Boolean
    Protected Friend plfmod_bShowVertexLabels As Boolean
    Protected Friend plfmod_bShowVertexCoordinates As Boolean
    Protected Friend plfmod_bShowFaces As Boolean
    Protected Friend plfmod_iTransparentFaces As eTransparentFaces
    Protected Friend plftda_iTransparentFaces As eTransparentFaces
    Protected Friend plfmod_DirectFrequencyAnalysis As Boolean
    ''' <summary>
    ''' plfmod_SelectedVertexID starts at 0, a valid index; plfmod_FRFSumButOnlySelected starts
    ''' False.
    ''' </summary>
    Protected Friend plfmod_bVertexSelection As Boolean
    Protected Friend plfmod_SelectedVertexID As Integer
    Protected Friend plfmod_FRFSumButOnlySelected As Boolean

    Protected Friend plfmod_FRFatVertex As Integer
    ''' <summary>
    ''' plfmod_Polygone, plfmod_Knoten_Point3D and plfmod_VBOData are Nothing until assigned, while
    ''' plfmod_vboMesh below is Private and created with the form.
    ''' </summary>
    Protected Friend plfmod_Polygone() As plfmod_Polygon
    Protected Friend plfmod_Knoten_Point3D() As Point3D
    Protected Friend plfmod_VBOData() As plfmod_Vertex

    Private plfmod_vboMesh As New plfmod_VBOMesh

    'für das Dreiecks-Smoothing
    Protected Friend plfmod_BigTriangles As New List(Of plfmod_BigTriangle)
    ''' <summary>
    ''' plfmod_BigTriangles starts empty, and plfmod_Normalenmittelung is an array of List(Of
    ''' Integer) whose slots are Nothing once sized.
    ''' </summary>
    Protected Friend plfmod_MittlereMaximaleSeitenlaenge As Double
    Protected Friend plfmod_Normalenmittelung() As List(Of Integer) 'Mapping der Dreiecke zu den Punkten
    ''' <summary>
    ''' plfmod_iNumberofPasses, plfmod_iVBOEntity and plfmod_iVertexLabelCoordinates start at 0.
    ''' </summary>
    Protected Friend plfmod_iNumberofPasses As Integer
    Protected Friend plfmod_iVBOEntity As Integer
    Protected Friend plfmod_iVertexLabelCoordinates As Integer

    ''' <summary>
    ''' plfmod_LabelData starts as an empty List(Of String).
    ''' </summary>
    Protected Friend plfmod_LabelData As New List(Of String)
    Protected Friend plfmod_MaximaleDeformationen() As Double  'Maximaldeformation je Bauteil in der aktuellen Richtung
    Protected Friend plfmod_Knoten_Point3D_TextureCoord() As Single  'wird nur beim Import ermittelt
    ''' <summary>
    ''' plfmod_bIsOperationalModalAnalysis starts False.
    ''' </summary>
    Protected Friend plfmod_bIsOperationalModalAnalysis As Boolean

    '20220923
    Private plfmod_Entities As New List(Of devDept.Eyeshot.Entities.Entity)
    ''' <summary>
    ''' plfmod_bContourPlot starts False and plfmod_iNumberOfContourColors starts at 0, in the same
    ''' field layout as the plfsim contour block.
    ''' </summary>
    Protected Friend plfmod_bContourPlot As Boolean
    Protected Friend plfmod_iColorScale As eColorScale
    Protected Friend plfmod_ColorTexture1D As TextureBase

    Protected Friend plfmod_iNumberOfContourColors As Integer

    ''' <summary>
    ''' The plfmod colour scale is three 256-slot Byte arrays, indices 0 to 255.
    ''' </summary>
    Protected Friend plfmod_FarbskalaR(255) As Byte
    Protected Friend plfmod_FarbskalaG(255) As Byte
    Protected Friend plfmod_FarbskalaB(255) As Byte

    ''' <summary>
    ''' Framemittel and Framemax are the only Public fields in this class, so code outside the
    ''' assembly can read and write them.
    ''' </summary>
    Public Framemittel As Double
    Public Framemax As Double

    ''' <summary>
    ''' CommandMode_FirstOpenDisplayMode is set explicitly to eDisplaymode.None, while
    ''' CommandMode_bIsCommandMode starts False.
    ''' </summary>
    Private CommandMode_FirstOpenDisplayMode As eDisplaymode = eDisplaymode.None
    Private CommandMode_bIsCommandMode As Boolean

    ''' <summary>
    ''' ter_BackupContextMenuStrip holds a reference to a ContextMenuStrip, not a copy, so later
    ''' changes to that strip show through it.
    ''' </summary>
    Private ter_BackupContextMenuStrip As ContextMenuStrip
    Private ter_bPresentationModeBackupFullscreen As Boolean
    Private ter_bFullscreen As Boolean

    ''' <summary>
    ''' FormWindowState is an enum and Rectangle a Structure, so these backups hold copies taken
    ''' when they are assigned. Later moves or resizes of the form do not alter them.
    ''' </summary>
    Private ter_WindowStateBackup As FormWindowState
    Private ter_BoundsBackup As Rectangle


    ''' <summary>
    ''' The four screenshot borders start at 0, while view_iScreenshot_InitialBorder starts at 100.
    ''' </summary>
    Protected Friend view_iScreenshot_BorderLeft As Integer
    Protected Friend view_iScreenshot_BorderTop As Integer
    Protected Friend view_iScreenshot_BorderRight As Integer
    Protected Friend view_iScreenshot_BorderBottom As Integer
    Protected Friend view_iScreenshot_InitialBorder As Integer = 100

    Protected Friend view_bShowScreenshotArea As Boolean
    Protected Friend view_iBackupColorTheme As eColorTheme
    ''' <summary>
    ''' view_MouseDownLocation is a Point structure, so it holds a copy of a location and starts at
    ''' (0, 0); view_bMouseDown starts False.
    ''' </summary>
    Protected Friend view_bMouseDown As Boolean
    Protected Friend view_MouseDownLocation As Point
    Protected Friend view_iLineUnderMouse As Integer
    ''' <summary>
    ''' view_iRotationAngleIndex starts at 0 and view_lRotationAngles starts empty. Reading
    ''' view_lRotationAngles(view_iRotationAngleIndex) before any angle is added therefore throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private view_iRotationAngleIndex As Integer
    Private view_lRotationAngles As New List(Of Double)
    Private view_bRotationIsRunning As Boolean
    ''' <summary>
    ''' view_RotationAxis is declared without New, so it holds Vector3D's default until assigned;
    ''' view_bRotationIsRunning starts False.
    ''' </summary>
    Private view_RotationAxis As Vector3D

#End Region
End Class
