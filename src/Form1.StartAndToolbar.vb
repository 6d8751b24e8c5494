' Main-form startup for the Eyeshot viewport VP. Form1_Load reads settings, sizes the viewport's
' buttons, icons and fonts from the screen DPI and form font, and picks the language on first
' start. It then builds the 13-button viewport toolbar with plfall_Erzeugung_Toolbars(True), whose
' click handlers forward to the ButtonPressed_ routines. plfall_iDisplayMode and plfall_iLanguage
' decide both the tooltip texts and which branch of the deformation routines runs. The toolbar is
' addressed by fixed indices, and the deformation routines read the Pushed state of index 5, so
' the toolbar must be built before those handlers can fire.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.CodeDom
Imports System.Security.Permissions
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Globalization
Imports System.Drawing.Imaging
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Hauptformular
#Region "Variables"
    'Programmversion
    'DPI-Settings
    'Fensterpositionen
    'Standardeinstellungen für das Dialogfeld
    'Views
    Private Const iFormMinimumWidth As Integer = 800
    Private Const iFormMinimumHeight As Integer = 600
    'plfsim-Variablen
    'plfsrf-Variablen
    'pla-Variablen
    'plfmod-Variablen
#End Region

#Region "Allgemeine Subs und Funktionen"
    ''' <summary>
    ''' Fills the 256-entry R, G and B tables with one gray ramp from plfsrf_MinColor to
    ''' plfsrf_MaxColor, so each table needs valid indices 0 to 255; iPotenz bends the curve, with 1
    ''' linear and higher values keeping low indices near the minimum.
    ''' </summary>
    Public Sub plfsrf_Farbskala(ByVal iPotenz As Integer)
        Dim sngMin_Value As Double
        Dim sngMax_Value As Double
        Dim sngFarbe As Double

        sngMin_Value = plfsrf_MinColor
        sngMax_Value = plfsrf_MaxColor

        For i = 0 To 255
            ' Because 1 ^ iPotenz is always 1, the value is (Max - Min) * (i/255)^iPotenz + Min;
            ' for example Min 0, Max 1, iPotenz 2, i 128 gives about 0.252, and i 255 always gives
            ' Max.
            sngFarbe = (sngMax_Value - sngMin_Value) / (1 ^ iPotenz) * (i / 255) ^ iPotenz + sngMin_Value
            ' The same value goes into all three channels, so every entry is a shade of gray.
            plfsrf_Colors_R(i) = sngFarbe
            plfsrf_Colors_G(i) = sngFarbe
            plfsrf_Colors_B(i) = sngFarbe
        Next
    End Sub
#Region "Start und Grundeinstellungen"
    ''' <summary>
    ''' Startup order matters here: settings are read first, because the DPI check, the rotation
    ''' centre and the display flags below all use values present after Read_MySettings.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Grundeinstellungen werden geladen und ausgeführt
        Read_MySettings()
        plfall_Progressbar = VP.myProgr
        plfall_SetBackgroundAndStyle(False)
        ' The rotation centre comes from a stored flag: the viewport centre when it is True,
        ' otherwise the point under the cursor when rotation starts.
        If plfall_bRotateViewportCenter Then
            VP.Rotate.RotationCenter = rotationCenterType.ViewportCenter
        Else
            VP.Rotate.RotationCenter = rotationCenterType.CapturePoint
        End If
        Me.WindowState = FormWindowState.Maximized

        'DPI für Icon und Toolbarelemente einlesen
        Using g As Graphics = Me.CreateGraphics
            ' Margin is 12 pixels per started 125 DPI. At 96 DPI, 96/125 rounds up to 1, giving
            ' 12; at 144 DPI it rounds up to 2, giving 24. The \2 followed by *2 keeps the result
            ' even, and the next line keeps it at least 12.
            plfall_WindowMargin = 2 * (CInt(Math.Ceiling(g.DpiX / 125) * 12) \ 2)
            If plfall_WindowMargin < 12 Then plfall_WindowMargin = 12
            ' Only a DPI that differs from the stored plfall_dDPISetting invalidates the saved
            ' window positions; storing the new DPI means a later start at the same DPI keeps
            ' them.
            If g.DpiX <> plfall_dDPISetting Then
                'Positionen der Fenster ungültig setzen, damit sie neu berechnet werden
                plfall_dDPISetting = g.DpiX
                Me.Position_FormChangesAccept.IsValid = False
                Me.Position_FormEULA.IsValid = False
                Me.Position_FormFRFLinking.IsValid = False
                Me.Position_FormInfo.IsValid = False
                Me.Position_FormplfmodAmplification.IsValid = False
                Me.Position_FormplfsimMoveResults.IsValid = False
                Me.Position_FormplfsimMoveVertices.IsValid = False
                Me.Position_FormplfsimSavePosition.IsValid = False
                Me.Position_FormplfsimSelfWeight.IsValid = False
                Me.Position_FormSreenshot.IsValid = False
                Me.Position_FormDiscreteGPU.IsValid = False
                Me.Position_FormImportFRFplfsim.IsValid = False
                Me.Position_FormOpenGL.IsValid = False
                Me.Position_FormSettings.IsValid = False
                Me.Position_FormDiagramLimits.IsValid = False
                Me.Position_FormEditFaces.IsValid = False
            End If
        End Using
        Dim iFormWidth As Integer = Me.Width
        Dim iButtonWidth As Integer = 48
        If iFormWidth > iFormMinimumHeight Then iButtonWidth = iFormWidth * 0.030208333333333334
        ' Button size is the form font size relative to 7.8 points, times 56 pixels, scaled by
        ' DPI/125 and converted to Integer. A 7.8 pt font at 125 DPI gives 56; at 96 DPI it gives
        ' about 43.
        iButtonWidth = Me.Font.Size / 7.8 * 56 * (plfall_dDPISetting / 125)
        'Schriftgröße der Toolbars und des Koordinatenkreuzes
        'Vorgabe = 40 Pixel, max. 100 Pixel
        If iButtonWidth < 40 Then iButtonWidth = 40
        ' The 40 to 100 clamp also bounds the view cube, which is drawn at four times this size
        ' (160 to 400 pixels).
        If iButtonWidth > 100 Then iButtonWidth = 100
        VP.ButtonStyle.Size = iButtonWidth
        VP.ViewCubeIcon.Size = iButtonWidth * 4
        VP.CoordinateSystemIcon.Size = iButtonWidth
        'Schriftgröße der Anzeige
        VP.MyFont = New System.Drawing.Font(Me.Font.Name, CInt(1.5 * Me.Font.Size))
        VP.Font = New System.Drawing.Font(Me.Font.Name, Me.Font.Size)
        VP.CoordinateSystemIcon.LabelFont = New System.Drawing.Font(Me.Font.Name, CInt(1.2 * Me.Font.Size))
        'Alle Eyeshot-Userinterfaces neu erstellen
        VP.CompileUserInterfaceElements()
        VP.Invalidate()

        'Start-Parameter werden geladen
        'Beim ersten Start Sprache nach Betriebssystem
        If My.Settings.bFirstStart Then
            ' UCase makes the comparison independent of letter case; every culture other than
            ' German falls to English.
            If UCase(CultureInfo.CurrentCulture.ThreeLetterISOLanguageName) = "DEU" Then
                plfall_iLanguage = eLanguage.Deutsch
            Else
                plfall_iLanguage = eLanguage.Englisch
            End If
            ' Clearing the flag means later starts keep whatever language is already stored
            ' instead of probing the system again.
            My.Settings.bFirstStart = False
        End If

        ' The mode is set to None before the toolbar is built, so the toolbar starts with only the
        ' view tooltips (standard view, zoom, pan, rotate) filled and all result-related tooltips
        ' empty.
        plfall_iDisplayMode = eDisplaymode.None
        Timer1.Interval = plfsrf_Punktgroesse 'Timer initialisieren, aber ausgeschaltet

        'Toolbar erzeugen
        plfall_Erzeugung_Toolbars(True)
        Sprachumstellung()
        Reset_All()

        With Me
            .MinimumSize = New System.Drawing.Size(800, 600)

            'DEBUG-Menüelemente einstellen
            Me.TSM_ImportPLA.Visible = False


            'invisible Menüleiste unten mit Hauptmenüeinträgen deaktivieren
            Me.TSMSide_Settings.Visible = True
            Me.TSMSide_SaveAs.Visible = False
            Me.TSMSide_Save.Visible = False

            'Menüleiste oben ausblenden
            Me.TSM_ImportMOD.Visible = False
            Me.TSM_ImportPLA.Visible = False
            Me.TSM_Importplfsrf.Visible = False

            'plfsim-Tab deaktivieren
            FormSettings.TCSettings.TabPages("Tab_plfsim").Enabled = False

            'plfmod-Tab deaktivieren
            FormSettings.TCSettings.TabPages("Tab_plfmod").Enabled = False

            'plfsrf-Tab deaktivieren
            FormSettings.TCSettings.TabPages("Tab_plfsrf").Enabled = False

            'plftda-Tab deaktivieren
            FormSettings.TCSettings.TabPages("Tab_plftda").Enabled = False

            'plftmp-Tab deaktivieren
            FormSettings.TCSettings.TabPages("Tab_plftmp").Enabled = False

            'Ansicht setzen
            plfall_Set_Perspective()

            'Checkboxen in den Einstellungen setzen
            FormSettings.bIsLoading = True
            ' Both loading flags are held True while the checkboxes are set from the stored
            ' display options, so code that reads these flags can tell these assignments from user
            ' clicks; they are cleared before plftemp_Init_Colors runs.
            plfall_CMSisLoading = True

            FormSettings.CheckBox_plfsim_ShowDeformedStructure.Checked = plfsim_EdgesDeformedStructure
            FormSettings.CheckBox_plfsim_UndeformedStructure.Checked = plfsim_EdgesUndeformedStructure

            FormSettings.CheckBox_plfmod_Vertices.Checked = plfmod_bShowVertices
            FormSettings.CheckBox_plfmod_Faces.Checked = plfmod_bShowFaces

            FormSettings.CheckBox_plftda_Faces.Checked = plftda_bShowFaces

            FormSettings.CheckBox_plfmod_Show_VertexLabels.Checked = plfmod_bShowVertexLabels
            FormSettings.CheckBox_plfmod_UndeformedStructure.Checked = plfmod_bShowUndeformedStructure
            FormSettings.CheckBox_plfmod_PointCoordinates.Checked = plfmod_bShowVertexCoordinates

            'SplitContainer1
            SplitContainer1.SplitterWidth = 1
            SplitContainer1.BorderStyle = BorderStyle.None
            SplitContainer1.IsSplitterFixed = True

            FormSettings.bIsLoading = False
            plfall_CMSisLoading = False
            plftemp_Init_Colors()
        End With
    End Sub
    ''' <summary>
    ''' Replaces the whole scene with a placeholder: a 100-unit cube plus a flat ring around it,
    ''' both unselectable and drawn shaded with black edges of thickness 2.
    ''' </summary>
    Public Sub plfall_ShowDummy()
        VP.Entities.Clear()
        VP.Shaded.ShowInternalWires = False
        VP.Shaded.EdgeColorMethod = edgeColorMethodType.SingleColor
        VP.Shaded.EdgeColor = System.Drawing.Color.Black
        VP.Shaded.ShadowMode = shadowType.None
        ' Accurate transparency is turned on because both entities get colors with alpha below 255
        ' whenever plftda_Graustufe or the 180 alpha is used.
        VP.AccurateTransparency = True
        VP.DisplayMode = displayType.Shaded
        VP.Shaded.EdgeThickness = 2

        Dim drawingColor As System.Drawing.Color

        ' The cube is 100 units along each axis; its colour is chosen next.
        Dim myBox As devDept.Eyeshot.Entities.Mesh = devDept.Eyeshot.Entities.Mesh.CreateBox(100, 100, 100, Mesh.natureType.Smooth)
        myBox.Selectable = False
        myBox.LineWeight = 1
        myBox.LineWeightMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity
        ' The dark theme gets a white cube whose alpha comes from plftda_Graustufe; every other
        ' theme overrides it with black at alpha 180.
        drawingColor = System.Drawing.Color.FromArgb(Form1.plftda_Graustufe, 255, 255, 255)
        If Me.plfall_ColorTheme <> eColorTheme.Dark Then
            drawingColor = System.Drawing.Color.FromArgb(180, 0, 0, 0)
        End If

        VP.Entities.Add(myBox, drawingColor)


        ' Both circles share the centre (50,50,0), the middle of a 100 by 100 footprint starting
        ' at the origin, so the ring is 35 units wide and surrounds the cube.
        Dim myCircleOut As New Circle(New Point3D(50, 50, 0), 120)
        Dim myCircleIn As New Circle(New Point3D(50, 50, 0), 85)
        ' Reversing the inner circle gives it the opposite orientation to the outer one, so the
        ' region treats it as a hole and the result is a ring rather than a full disc.
        myCircleIn.Reverse()
        Dim myRegion As New devDept.Eyeshot.Entities.Region(myCircleOut, myCircleIn)
        ' The region is tessellated with an angular tolerance of pi/20 (9 degrees) per segment.
        Dim myMesh As Mesh = myRegion.ConvertToMesh(Math.PI / 20)
        myMesh.Selectable = False
        myMesh.LineWeight = 1
        myMesh.LineWeightMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity
        VP.Entities.Add(myMesh, System.Drawing.Color.FromArgb(Form1.plftda_Graustufe, 80, 80, 80))
    End Sub

    ''' <summary>
    ''' With bOnLoad True, builds the whole toolbar and attaches its click handlers. With False,
    ''' only rewrites the tooltips for the current display mode and language, so a change of mode or
    ''' language is followed by a call with False.
    ''' </summary>
    Public Sub plfall_Erzeugung_Toolbars(ByVal bOnLoad As Boolean)
        Dim strPrevRes As String = ""
        Dim strPlayPause As String = ""
        Dim strNextRes As String = ""
        Dim strMoreFrames As String = ""
        Dim strFewerFrames As String = ""
        Dim strMoreDef As String = ""
        Dim strLessDef As String = ""
        Dim strStandardView As String = ""
        Dim strZoom As String = ""
        Dim strPan As String = ""
        Dim strRotate As String = ""
        Dim strPresentationMode As String

        ' The presentation-mode text defaults to German and switches only for eLanguage.Englisch.
        ' The other texts are English for any language other than Deutsch.
        strPresentationMode = "Präsentationsmodus beenden"
        If plfall_iLanguage = eLanguage.Englisch Then strPresentationMode = "End Presentation Mode"

        ' This block also matches plftda, but the plftda block below runs afterwards and
        ' overwrites every text, so its own wording wins.
        If plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim Or plfall_iDisplayMode = eDisplaymode.plfmod Or plfall_iDisplayMode = eDisplaymode.plftda Then
            If plfall_iLanguage = eLanguage.Deutsch Then
                strPrevRes = "Vorheriges Ergebnis"
                strPlayPause = "Animation Starten/Beenden"
                strNextRes = "Nächstes Ergebnis"
                strMoreFrames = "Bilderanzahl pro Zyklus vergrößern"
                strFewerFrames = "Bilderanzahl pro Zyklus verringern"
                strMoreDef = "Verformungsfaktor vergrößern"
                strLessDef = "Verformungsfaktor verringern"
                strStandardView = "Standardansicht"
                strZoom = "Zoomen"
                strPan = "Verschieben"
                strRotate = "Drehen"
            Else
                strPrevRes = "Previous Result"
                strPlayPause = "Animation Start/Stop"
                strNextRes = "Next Result"
                strMoreFrames = "Increase Number of Frames per Cycle"
                strFewerFrames = "Decrease Number of Frames per Cycle"
                strMoreDef = "Increase Deformation Factor"
                strLessDef = "Decrease Deformation Factor"
                strStandardView = "Standard View"
                strZoom = "Zoom"
                strPan = "Pan"
                strRotate = "Rotate"
            End If
        End If
        ' For plftda the outer buttons step to the first and last animation step and the frame
        ' buttons change playback speed rather than frames per cycle.
        If plfall_iDisplayMode = eDisplaymode.plftda Then
            If plfall_iLanguage = eLanguage.Deutsch Then
                strPrevRes = "Erster Animationsschritt"
                strPlayPause = "Animation Starten/Beenden"
                strNextRes = "Letzter Animationsschritt"
                strMoreFrames = "Wiedergabegeschwindigkeit erhöhen"
                strFewerFrames = "Wiedergabegeschwindigkeit verringern"
                strMoreDef = "Verformungsfaktor vergrößern"
                strLessDef = "Verformungsfaktor verringern"
                strStandardView = "Standardansicht"
                strZoom = "Zoomen"
                strPan = "Verschieben"
                strRotate = "Drehen"
            Else
                strPrevRes = "First Animation Step"
                strPlayPause = "Animation Start/Stop"
                strNextRes = "Last Animation Step"
                strMoreFrames = "Increase Playback Speed"
                strFewerFrames = "Decrease Playback Speed"
                strMoreDef = "Increase Deformation Factor"
                strLessDef = "Decrease Deformation Factor"
                strStandardView = "Standard View"
                strZoom = "Zoom"
                strPan = "Pan"
                strRotate = "Rotate"
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            If plfall_iLanguage = eLanguage.Deutsch Then
                strPrevRes = "Erster Simulationsschritt"
                strPlayPause = "Animation Starten/Beenden"
                strNextRes = "Letzter Simulationsschritt"
                strMoreFrames = "Wiedergabegeschwindigkeit erhöhen"
                strFewerFrames = "Wiedergabegeschwindigkeit verringern"
                strMoreDef = "Verformungsfaktor vergrößern"
                strLessDef = "Verformungsfaktor verringern"
                strStandardView = "Standardansicht"
                strZoom = "Zoomen"
                strPan = "Verschieben"
                strRotate = "Drehen"
            Else
                strPrevRes = "First Simulation Step"
                strPlayPause = "Animation Start/Stop"
                strNextRes = "Last Simulation Step"
                strMoreFrames = "Increase Playback Speed"
                strFewerFrames = "Decrease Playback Speed"
                strMoreDef = "Increase Deformation Factor"
                strLessDef = "Decrease Deformation Factor"
                strStandardView = "Standard View"
                strZoom = "Zoom"
                strPan = "Pan"
                strRotate = "Rotate"
            End If
        End If
        ' plftmp has no deformation, so both deformation tooltips stay empty.
        If plfall_iDisplayMode = eDisplaymode.plftmp Then
            If plfall_iLanguage = eLanguage.Deutsch Then
                strPrevRes = "Erster Animationsschritt"
                strPlayPause = "Animation Starten/Beenden"
                strNextRes = "Letzter Animationsschritt"
                strMoreFrames = "Wiedergabegeschwindigkeit erhöhen"
                strFewerFrames = "Wiedergabegeschwindigkeit verringern"
                strMoreDef = ""
                strLessDef = ""
                strStandardView = "Standardansicht"
                strZoom = "Zoomen"
                strPan = "Verschieben"
                strRotate = "Drehen"
            Else
                strPrevRes = "First Animation Step"
                strPlayPause = "Animation Start/Stop"
                strNextRes = "Last Animation Step"
                strMoreFrames = "Increase Playback Speed"
                strFewerFrames = "Decrease Playback Speed"
                strMoreDef = ""
                strLessDef = ""
                strStandardView = "Standard View"
                strZoom = "Zoom"
                strPan = "Pan"
                strRotate = "Rotate"
            End If
        End If

        ' With no data loaded, only the four view buttons get texts; the result buttons keep the
        ' empty defaults.
        If plfall_iDisplayMode = eDisplaymode.None Then
            If plfall_iLanguage = eLanguage.Deutsch Then
                strStandardView = "Standardansicht"
                strZoom = "Zoomen"
                strPan = "Verschieben"
                strRotate = "Drehen"
            Else
                strStandardView = "Standard View"
                strZoom = "Zoom"
                strPan = "Pan"
                strRotate = "Rotate"
            End If
        End If

        'Toolbar neu erzeugen
        If bOnLoad Then
            ' The array holds 13 entries, indices 0 to 12. The click handlers, the tooltip code
            ' and the deformation routines (index 5 = play/pause toggle) all depend on this exact
            ' order.
            Dim myButtons(12) As devDept.Eyeshot.ToolBarButton

            Dim bmpForward As Bitmap = My.Resources.synoBex2017_Forward
            Dim bmpBackward As Bitmap = My.Resources.synoBex2017_Backward
            Dim bmpPlayPause As Bitmap = My.Resources.synoBex2017_PlayPause
            Dim bmpMoreFrames As Bitmap = My.Resources.synoBex2017_MoreFrames
            Dim bmpFewerFrames As Bitmap = My.Resources.synoBex2017_FewerFrames
            Dim bmpMoreDef As Bitmap = My.Resources.synoBex2017_MoreDeformation
            Dim bmpLessDef As Bitmap = My.Resources.synoBex2017_LessDeformation
            Dim bmpStandardView As Bitmap = My.Resources.synoBex2017_Home
            Dim bmpPresentationMode As Bitmap = My.Resources.Icon_Toolbar_Close64x64

            'Buttons belegen
            myButtons(0) = New ToolBarButton(bmpStandardView, "StandardView", strStandardView, ToolBarButton.styleType.PushButton, True)
            ' Indices 3, 4 and 5 of the current toolbar are reused as zoom, pan and rotate, so the
            ' toolbar must have at least six buttons here. A second call with True would read
            ' rotate, PrevRes and PlayPause from the rebuilt list, so True is valid only for the
            ' first build.
            myButtons(1) = VP.ToolBar.Buttons(3)
            myButtons(2) = VP.ToolBar.Buttons(4)
            myButtons(3) = VP.ToolBar.Buttons(5)

            myButtons(4) = New ToolBarButton(bmpBackward, "PrevRes", strPrevRes, ToolBarButton.styleType.PushButton, True)
            myButtons(5) = New ToolBarButton(bmpPlayPause, "PlayPause", strPlayPause, ToolBarButton.styleType.ToggleButton, True)
            myButtons(6) = New ToolBarButton(bmpForward, "NextRes", strNextRes, ToolBarButton.styleType.PushButton, True)
            myButtons(7) = New ToolBarButton(bmpMoreFrames, "MoreSteps", strMoreFrames, ToolBarButton.styleType.PushButton, True)
            myButtons(8) = New ToolBarButton(bmpFewerFrames, "FewerSteps", strFewerFrames, ToolBarButton.styleType.PushButton, True)
            myButtons(9) = New ToolBarButton(bmpMoreDef, "MoreDeformation", strMoreDef, ToolBarButton.styleType.PushButton, True)
            myButtons(10) = New ToolBarButton(bmpLessDef, "LessDeformation", strLessDef, ToolBarButton.styleType.PushButton, True)
            ' Index 11 is a separator and receives neither a handler nor a tooltip.
            myButtons(11) = New ToolBarButton(Nothing, "Sep", "", ToolBarButton.styleType.Separator, False)
            myButtons(12) = New ToolBarButton(bmpPresentationMode, "EndPresentationMode", strPresentationMode, ToolBarButton.styleType.PushButton, False)

            ' The new button list replaces the old one before the compile step, and the handlers
            ' are attached afterwards to the buttons of this new list.
            VP.ToolBar.Buttons = New ToolBarButtonList(VP.ToolBar, myButtons)
            VP.CompileUserInterfaceElements()

            'Sub zum Buttonclick zuweisen
            AddHandler VP.ToolBar.Buttons(0).Click, AddressOf Toolbar_StandardView_ClickEventHandler
            ' Handlers are attached only in the bOnLoad branch; the False branch leaves them
            ' alone, so repeated tooltip updates don't attach duplicate handlers.
            AddHandler VP.ToolBar.Buttons(4).Click, AddressOf Toolbar_PrevRes_ClickEventHandler
            AddHandler VP.ToolBar.Buttons(5).Click, AddressOf Toolbar_PlayPause_ClickEventHandler
            AddHandler VP.ToolBar.Buttons(6).Click, AddressOf Toolbar_NextRes_ClickEventHandler
            AddHandler VP.ToolBar.Buttons(7).Click, AddressOf Toolbar_MoreSteps_ClickEventHandler
            AddHandler VP.ToolBar.Buttons(8).Click, AddressOf Toolbar_FewerSteps_ClickEventHandler
            AddHandler VP.ToolBar.Buttons(9).Click, AddressOf Toolbar_MoreDeformation_ClickEventHandler
            AddHandler VP.ToolBar.Buttons(10).Click, AddressOf Toolbar_LessDeformation_ClickEventHandler
            AddHandler VP.ToolBar.Buttons(12).Click, AddressOf Toolbar_EndPresentationMode_ClickEventHandler

            'Texte einsetzen (Navigationsleiste)
            VP.ToolBar.Buttons(1).ToolTipText = strZoom
            VP.ToolBar.Buttons(2).ToolTipText = strPan
            VP.ToolBar.Buttons(3).ToolTipText = strRotate

        Else
            'Texte der ToolbarButtons anpassen
            VP.ToolBar.Buttons(0).ToolTipText = strStandardView
            VP.ToolBar.Buttons(1).ToolTipText = strZoom
            VP.ToolBar.Buttons(2).ToolTipText = strPan
            VP.ToolBar.Buttons(3).ToolTipText = strRotate
            VP.ToolBar.Buttons(4).ToolTipText = strPrevRes
            VP.ToolBar.Buttons(5).ToolTipText = strPlayPause
            VP.ToolBar.Buttons(6).ToolTipText = strNextRes
            VP.ToolBar.Buttons(7).ToolTipText = strMoreFrames
            VP.ToolBar.Buttons(8).ToolTipText = strFewerFrames
            VP.ToolBar.Buttons(9).ToolTipText = strMoreDef
            VP.ToolBar.Buttons(10).ToolTipText = strLessDef
            VP.ToolBar.Buttons(12).ToolTipText = strPresentationMode
            ' The tooltips become visible only after the user-interface elements are compiled
            ' again.
            VP.CompileUserInterfaceElements()
        End If
    End Sub
    ''' <summary>
    ''' Acts only in plfmod mode. plfmod_iresult must be a valid index into plfmod_Results,
    ''' otherwise the name lookup throws.
    ''' </summary>
    Public Sub plfmod_Setze_Status_zu_Ergebnis()
        Dim sErgebnis As String = ""
        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            If plfall_iLanguage = eLanguage.Deutsch Then
                sErgebnis = "Ergebnis: "
            Else
                sErgebnis = "Result: "
            End If
            ' Trim removes padding around the stored result name before it is appended after the
            ' language prefix.
            sErgebnis = sErgebnis & Trim(plfmod_Results(plfmod_iresult).Name)
            'Ergebnis: PLF-Ergebnis_000.irf
            If Form_plfmod_Amplification.Visible Then
                Form_plfmod_Amplification.plfmod_Amplification_UpdateForm()
            End If
        End If
    End Sub
#End Region

#Region "Toolbar Eventhandler "
    ''' <summary>
    ''' These handlers only forward the click to the matching routine; attachment by index happens
    ''' in plfall_Erzeugung_Toolbars.
    ''' </summary>
    Public Sub Toolbar_StandardView_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        plfall_StandardView()
    End Sub
    Public Sub Toolbar_PrevRes_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonPressed_PrevRes()
    End Sub
    Public Sub Toolbar_PlayPause_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Button 5 is a toggle, so Pushed already holds the state after this click: True starts
        ' the animation and False stops it.
        ButtonPressed_PlayPause(VP.ToolBar.Buttons(5).Pushed)
    End Sub
    Public Sub Toolbar_NextRes_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonPressed_NextRes()
    End Sub
    Public Sub Toolbar_FewerSteps_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonPressed_FewerSteps()
    End Sub
    Public Sub Toolbar_MoreSteps_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonPressed_MoreSteps()
    End Sub
    Public Sub Toolbar_MoreDeformation_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonPressed_MoreDeformation()
    End Sub
    Public Sub Toolbar_LessDeformation_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonPressed_LessDeformation()
    End Sub
    Public Sub Toolbar_EndPresentationMode_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ter_PresentationMode_End()
    End Sub
#End Region

#Region "Verformungsfaktor"
    Public Sub ButtonPressed_LessDeformation()
        If plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim Then
            ' The same guard is used in both pla and plfsim mode, comparing plfsim_iresult with
            ' the upper bound of pla_arrResults; past that bound nothing changes.
            If plfsim_iresult > UBound(pla_arrResults) Then Exit Sub
            ' Halving approaches but never reaches zero for a positive value: 4 becomes 2, then 1,
            ' then 0.5. The copy in plfsim_sngAmplification_old keeps the two values equal.
            plfsim_sngAmplification = plfsim_sngAmplification / 2
            plfsim_sngAmplification_old = plfsim_sngAmplification
            ' While the animation runs, the result is redrawn from frame 0 with
            ' plfall_iDesiredFrames frames; otherwise a single static frame is drawn.
            If VP.ToolBar.Buttons(5).Pushed Then
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
            Else
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' The fixed indices are reset to -1 before the range checks, so they end up at -1 even
            ' when the change is clamped.
            plfsrf_iDeformationFactor -= 1
            plfsrf_ifixed1 = -1
            plfsrf_ifixed2 = -1
            ' An out-of-range factor is clamped and the routine exits without rebuilding the VBO
            ' or redrawing. For example, 1 becomes 0, is set back to 1 and the scene stays as it
            ' was.
            If plfsrf_iDeformationFactor > plfsrf_iMaxDeformationFactor Then
                plfsrf_iDeformationFactor = plfsrf_iMaxDeformationFactor
                Exit Sub
            End If
            If plfsrf_iDeformationFactor < 1 Then
                plfsrf_iDeformationFactor = 1
                Exit Sub
            End If
            ' In range, the vertex buffer is rebuilt with the new factor and the viewport is
            ' redrawn.
            plfsrf_CreateVBO(False)
            VP.Invalidate()
        End If
        If plfall_iDisplayMode = eDisplaymode.plfmod Or plfall_iDisplayMode = eDisplaymode.plftda Then
            ' An exact 1 drops straight to 0, so the sequence 4, 2, 1, 0 reaches zero. Any other
            ' value is halved, for example 0.5 becomes 0.25.
            If plfmod_sngAmplification = 1 Then
                plfmod_sngAmplification = 0
            Else
                plfmod_sngAmplification = plfmod_sngAmplification / 2
            End If
            ' Only a value that was already negative can fail this check, and it is raised to 0.
            If plfmod_sngAmplification < 0 Then plfmod_sngAmplification = 0
            ' Only plfmod restarts at its initial frame; plftda keeps the current frame number and
            ' just redraws.
            If plfall_iDisplayMode = eDisplaymode.plfmod Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
            End If
            plfmod_ShowResults_perFrame()
            VP.Invalidate()
        End If
    End Sub
    Public Sub ButtonPressed_MoreDeformation()
        If plfall_iDisplayMode = eDisplaymode.pla Or plfall_iDisplayMode = eDisplaymode.plfsim Then
            If plfsim_iresult > UBound(pla_arrResults) Then Exit Sub
            ' Doubling zero stays zero, so the next line jumps from 0 to 1. This mirrors the step
            ' from 1 to 0 in ButtonPressed_LessDeformation.
            plfsim_sngAmplification = plfsim_sngAmplification * 2
            If plfsim_sngAmplification = 0 Then plfsim_sngAmplification = 1
            plfsim_sngAmplification_old = plfsim_sngAmplification
            If VP.ToolBar.Buttons(5).Pushed Then
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, plfall_iDesiredFrames, True, False)
            Else
                plfall_iFrameNumber = 0
                plfsim_Mesh_Show_Result(plfsim_iresult, 1, False, False)
            End If
        End If
        If plfall_iDisplayMode = eDisplaymode.plfsrf Then
            ' Increases by one step; the fixed indices are reset to -1 whether or not the new
            ' value is accepted.
            plfsrf_iDeformationFactor += 1
            plfsrf_ifixed1 = -1
            plfsrf_ifixed2 = -1
            ' Above the maximum, the factor is clamped and the routine exits without a redraw. For
            ' example, with a maximum of 10, a factor of 10 becomes 11, is set back to 10 and
            ' nothing is rebuilt.
            If plfsrf_iDeformationFactor > plfsrf_iMaxDeformationFactor Then
                plfsrf_iDeformationFactor = plfsrf_iMaxDeformationFactor
                Exit Sub
            End If
            ' A negative factor is set to 0.001 and the routine exits, again without rebuilding
            ' the VBO.
            If plfsrf_iDeformationFactor < 0 Then
                plfsrf_iDeformationFactor = 0.001
                Exit Sub
            End If
            plfsrf_CreateVBO(False)
            VP.Invalidate()
        End If
        If plfall_iDisplayMode = eDisplaymode.plfmod Or plfall_iDisplayMode = eDisplaymode.plftda Then
            ' Zero becomes 1 on the next line, and the plfmod-only frame reset and redraw follow
            ' just as in ButtonPressed_LessDeformation.
            plfmod_sngAmplification = plfmod_sngAmplification * 2
            If plfmod_sngAmplification = 0 Then plfmod_sngAmplification = 1
            If plfall_iDisplayMode = eDisplaymode.plfmod Then
                plfall_iFrameNumber = plfmod_GetInitialFrame()
            End If
            plfmod_ShowResults_perFrame()
            VP.Invalidate()
        End If
    End Sub
#End Region

#End Region

End Class
