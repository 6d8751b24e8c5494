' Relabels the main form's tool-tips, menu items and tree items in German or English, and moves
' user preferences between My.Settings and the form's fields. Sprachumstellung rebuilds the
' toolbars and picks one caption set from plfall_iLanguage. It then has each secondary form
' relabel itself. Read_MySettings copies every stored value into a field and turns saved
' window-position strings into positions, while Write_MySettings copies the same fields back key
' for key before saving. Read_MySettings is what sets plfall_iLanguage, so the stored language
' shows on screen only once Sprachumstellung runs after it.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Sprachumstellung"
    ''' <summary>
    ''' Applies the current plfall_iLanguage to every translatable caption on this form and on the
    ''' secondary forms. It reads only that field, so a caller that changes the language must set
    ''' plfall_iLanguage first and then call this method. Nothing here stores the choice;
    ''' Write_MySettings does that.
    ''' </summary>
    Public Sub Sprachumstellung()

        ' Toolbars ersetzen (temporär), damit Dimensionen sich nicht ändern
        Call plfall_Erzeugung_Toolbars(False)

        ' Only eLanguage.Deutsch selects the German texts, and every other value of
        ' plfall_iLanguage falls through to the English branch. Both branches assign the same
        ' controls and properties, so switching either way overwrites every caption of the
        ' previous language. A new translatable control needs an entry in each branch, or it keeps
        ' the text of whichever language was applied last.
        If plfall_iLanguage = eLanguage.Deutsch Then

            ' Toolbar-Beschreibungen
            Me.TSMSide_Open.ToolTipText = "Öffnen"
            Me.TSMSide_Save.ToolTipText = "Speichern"
            Me.TSMSide_SaveAs.ToolTipText = "Speichern unter"
            Me.TSMSide_Settings.ToolTipText = "Einstellungen"
            Me.TSMSide_Exit.ToolTipText = "Beenden"
            ' The three import entries share one tool-tip and also receive a Text caption further
            ' down, so each has two properties to keep in step across both branches.
            Me.TSM_ImportMOD.ToolTipText = "Interne Funktionen"
            Me.TSM_ImportPLA.ToolTipText = "Interne Funktionen"
            Me.TSM_Importplfsrf.ToolTipText = "Interne Funktionen"
            Me.TSM_PresentationMode.ToolTipText = "Präsentationsmodus"

            ' Strukturansicht links oben
            ' plftmp
            Me.TCM_plftmp_TemperaturSignals.Text = "Temperatursignale"
            ' plfsrf
            Me.TSM_plfsrf_FRFs.Text = "Nachgiebigkeitsfrequenzgänge"
            ' ImportPLA and Importplfsrf get the same caption here, and TSM_ImportMOD gets it in
            ' the plfmod group below.
            Me.TSM_ImportPLA.Text = "Konfiguration"
            Me.TSM_Importplfsrf.Text = "Konfiguration"


            'plfsim Variablen der Hauptform
            Me.MENU_plfsim_SetStandardView.Text = "Standardansicht / Bauteile verschieben / Import"
            Me.MENU_plfsrf_SetStandardView.Text = "Standardansicht einrichten"
            Me.MENU_plfsim_AddLines.Text = "Sichtbare Kanten hinzufügen"
            Me.MENU_plfsim_DeleteLines.Text = "Sichtbare Kanten löschen"
            Me.MENU_plfsim_MeasureDistance.Text = "Abstand messen"
            Me.MENU_plfsim_ImportFRF.Text = "Frequenzgänge konfigurieren"
            Me.MENU_plfsim_ChangeFRFSettings.Text = "Auswertefrequenzen festlegen"
            Me.MENU_plfsim_SelfWeight.Text = "Wanderlast konfigurieren"
            Me.MENU_plfsim_MoveVertices.Text = "Knoten verschieben"
            Me.MENU_plfsim_Screenshotbereichfestlegen.Text = "Screenshot-Bereich festlegen"
            Me.MENU_plfmod_ScreenshotBereichFestlegen.Text = "Screenshot-Bereich festlegen"
            Me.MENU_plfsim_ScreenshotBereichErmitteln.Text = "Screenshot-Bereich ermitteln"
            Me.MENU_plfmod_ScreenshotBereichErmitteln.Text = "Screenshot-Bereich ermitteln"
            Me.MENU_plfsrf_Screenshotbereichfestlegen.Text = "Screenshot-Bereich festlegen"
            Me.MENU_plfsim_ErgebnisInvertieren.Text = "Verformungen des aktuellen Ergebnisses invertieren"
            Me.MENU_plfsim_DeleteElements.Text = "Elemente löschen"
            Me.MENU_plfsim_SwitchElementNormals.Text = "Elementnormalen invertieren"
            Me.MENU_plfsim_ChangeResultOrder.Text = "Ergebnisreihenfolge ändern"
            Me.MENU_plfsim_SaveView.Text = "Ansicht speichern"
            Me.MENU_plfsim_RestoreView.Text = "Ansicht laden"
            Me.MENU_plfmod_SaveView.Text = "Ansicht speichern"
            Me.MENU_plfmod_RestoreView.Text = "Ansicht laden"
            Me.MENU_plfsrf_SaveView.Text = "Ansicht speichern"
            Me.MENU_plfsrf_RestoreView.Text = "Ansicht laden"

            'plfmod Variablen der Hauptform
            Me.MENU_plfmod_Amplification.Text = "Individualverstärkung und -phase"
            Me.TSM_ImportMOD.Text = "Konfiguration"
            Me.MENU_plfmod_SetStandardView.Text = "Standardansicht einrichten"
            Me.MENU_plfmod_LinkingFRFResults.Text = "Auswertefrequenzen festlegen"

            'plfsim Variablen der TV
            Me.TSM_plfsim_ShowResults.Text = "Ergebnisse"
            Me.TSM_plfsim_ShowFRF.Text = "Nachgiebigkeitsfrequenzgänge"
            Me.TSM_plfsim_ShowGroups.Text = "Bauteile"
            Me.TSM_plfsim_FEMesh.Text = "Finite-Elemente-Netz"
            Me.TSM_plfsim_DeformedStructure.Text = "Kanten der verformten Struktur"
            Me.TSM_plfsim_UndeformedStructure.Text = "Kanten der unverformten Struktur"
            Me.TSM_plfsim_ShowEdgesofHiddenParts.Text = "Kanten ausgeblendeter Bauteile"
            ' The three colour-scale entries share a "Finite-Elemente-Farbskala:" prefix in
            ' German, whereas the English branch words them as "No Colors", "Colors /
            ' Displacement" and "Colors / Stress".
            Me.TSM_plfsim_FiniteElementColorsOff.Text = "Finite-Elemente-Farbskala: Aus"
            Me.TSM_plfsim_FiniteElementColorsDisplacement.Text = "Finite-Elemente-Farbskala: Verformung"
            Me.TSM_plfsim_FiniteElementColorsStress.Text = "Finite-Elemente-Farbskala: Spannung"

            'plfmod Variablen der TV
            Me.TSM_plfmod_ShowResults.Text = "Ergebnisse"
            ' Here the plfmod and plfsim FRF entries share one German caption, while the English
            ' branch gives them different captions ("Transfer Functions" versus "Frequency
            ' Response Functions").
            Me.TSM_plfmod_ShowFRF.Text = "Nachgiebigkeitsfrequenzgänge"
            Me.TSM_plfmod_ShowGroups.Text = "Bauteile"
            Me.TSM_plfmod_UndeformedStructure.Text = "Unverformte Struktur"
            Me.TSM_plfmod_MeasuringPoints.Text = "Messpunkte"
            Me.TSM_plfmod_MeasuringPointLabels.Text = "Messpunktnummern"
            Me.TSM_plfmod_MeasuringPointCoordinates.Text = "Messpunktkoordinaten"
            Me.TSM_plfmod_Faces.Text = "Flächen"

            'plfsrf
            Me.TSM_plfsrf_Rulers.Text = "Lineale"
            Me.TSM_plfsrf_NominalToolPosition.Text = "Soll-Position Werkzeug"
            Me.TSM_plfsrf_ActualToolPosition.Text = "Ist-Position Werkzeug"
            Me.TSM_plfsrf_CuttingForcesOnTool.Text = "Kräfte auf das Werkzeug"
            Me.TSM_plfsrf_CuttingMomentsOnTool.Text = "Momente auf das Werkzeug"
            Me.TSM_plfsrf_CuttingForcesOnEdges.Text = "Kräfte auf die Schneiden"
            ' Overview and Forces sit with the other plfsrf items here but in a separate group in
            ' the English branch. Each line is an independent assignment, so where it sits has no
            ' effect.
            Me.TSM_plfsrf_Overview.Text = "Übersicht/Animation"
            Me.TSM_plfsrf_Forces.Text = "Kraftverläufe"

            'plftda
            Me.TSM_plftda_Groups.Text = "Bauteile"
            Me.TSM_plftda_VibrationSignals.Text = "Schwingungssignale"
            Me.TSM_plftda_DisplacementPoint.Text = "Verlagerungspunkte"
            Me.TSM_plftda_ConnectingLines.Text = "Verbindungslinien"
            Me.TSM_plftda_Faces.Text = "Flächen"

            'Temperature
            Me.TSM_plftemp_ShowEdges.Text = "Kanten anzeigen"
            Me.TSM_plftemp_Transparency.Text = "Transparenz"

        Else
            ' Toolbar-Beschreibungen
            Me.TSMSide_Open.ToolTipText = "Open"
            ' The English tool-tips follow a different order from the German ones, with
            ' PresentationMode before the import entries. The order of these independent
            ' assignments does not matter.
            Me.TSMSide_Save.ToolTipText = "Save"
            Me.TSMSide_SaveAs.ToolTipText = "Save As"
            Me.TSMSide_Settings.ToolTipText = "Settings"
            Me.TSMSide_Exit.ToolTipText = "Exit"
            Me.TSM_PresentationMode.ToolTipText = "Presentation Mode"
            Me.TSM_ImportMOD.ToolTipText = "Internal Commands"
            Me.TSM_ImportPLA.ToolTipText = "Internal Commands"
            Me.TSM_Importplfsrf.ToolTipText = "Internal Commands"


            'TV-Items

            ' Strukturansicht links oben
            ' plfsrf
            Me.TSM_plfsrf_FRFs.Text = "Frequency Response Functions"

            Me.TSM_ImportPLA.Text = "Configuration"
            Me.TSM_Importplfsrf.Text = "Configuration"


            'nicht gruppiert
            Me.MENU_plfsim_SetStandardView.Text = "Standard View / Move Parts / Import"
            Me.MENU_plfsrf_SetStandardView.Text = "Set Standard View"
            Me.MENU_plfsim_AddLines.Text = "Add Visible Edges"
            Me.MENU_plfsim_DeleteLines.Text = "Delete Visible Edges"
            Me.MENU_plfsim_MeasureDistance.Text = "Measure Distance"
            Me.MENU_plfsim_ImportFRF.Text = "Manage FRFs"
            Me.MENU_plfsim_ChangeFRFSettings.Text = "Define Frequencies"
            Me.MENU_plfsim_SelfWeight.Text = "Manage Self Weight"
            Me.MENU_plfsim_Screenshotbereichfestlegen.Text = "Define Screenshot Area"
            Me.MENU_plfmod_ScreenshotBereichFestlegen.Text = "Define Screenshot Area"
            Me.MENU_plfsrf_Screenshotbereichfestlegen.Text = "Define Screenshot Area"
            Me.MENU_plfsim_ScreenshotBereichErmitteln.Text = "Get Screenshot Area"
            Me.MENU_plfmod_ScreenshotBereichErmitteln.Text = "Get Screenshot Area"
            Me.MENU_plfsim_ErgebnisInvertieren.Text = "Invert Deformation of Active Result"
            Me.MENU_plfsim_ChangeResultOrder.Text = "Change Result Order"
            Me.MENU_plfsim_MoveVertices.Text = "Translate Nodes"
            Me.MENU_plfsim_SaveView.Text = "Save View"
            Me.MENU_plfsim_RestoreView.Text = "Restore View"
            Me.MENU_plfmod_SaveView.Text = "Save View"
            Me.MENU_plfmod_RestoreView.Text = "Restore View"
            Me.MENU_plfsrf_SaveView.Text = "Save View"
            Me.MENU_plfsrf_RestoreView.Text = "Restore View"
            Me.MENU_plfsim_DeleteElements.Text = "Delete Elements"
            Me.MENU_plfsim_SwitchElementNormals.Text = "Invert Element Normals"

            'plfmod
            Me.TSM_ImportMOD.Text = "Configuration"
            Me.MENU_plfmod_SetStandardView.Text = "Set Standard View"
            ' "Define Frequencies" serves both plfmod_LinkingFRFResults and
            ' plfsim_ChangeFRFSettings, just as the German branch gives both "Auswertefrequenzen
            ' festlegen".
            Me.MENU_plfmod_LinkingFRFResults.Text = "Define Frequencies"
            Me.MENU_plfmod_Amplification.Text = "Amplification and Phase"

            'plfsim
            Me.TSM_plfsim_ShowResults.Text = "Results"
            Me.TSM_plfsim_ShowFRF.Text = "Frequency Response Functions"
            Me.TSM_plfsim_ShowGroups.Text = "Components"
            Me.TSM_plfsim_FEMesh.Text = "Finite Element Mesh"
            Me.TSM_plfsim_UndeformedStructure.Text = "Edges of Undeformed Structure"
            Me.TSM_plfsim_DeformedStructure.Text = "Edges of Deformed Structure"
            Me.TSM_plfsim_ShowEdgesofHiddenParts.Text = "Hidden Components' Edges"
            Me.TSM_plfsim_FiniteElementColorsOff.Text = "No Colors"
            Me.TSM_plfsim_FiniteElementColorsDisplacement.Text = "Colors / Displacement"
            Me.TSM_plfsim_FiniteElementColorsStress.Text = "Colors / Stress"

            'plfmod
            Me.TSM_plfmod_ShowResults.Text = "Results"
            Me.TSM_plfmod_ShowFRF.Text = "Transfer Functions"
            Me.TSM_plfmod_ShowGroups.Text = "Components"
            Me.TSM_plfmod_UndeformedStructure.Text = "Undeformed Structure"
            Me.TSM_plfmod_MeasuringPoints.Text = "Measuring Points"
            Me.TSM_plfmod_MeasuringPointLabels.Text = "Measuring Point Labels"
            Me.TSM_plfmod_MeasuringPointCoordinates.Text = "Measuring Point Coordinates"
            Me.TSM_plfmod_Faces.Text = "Faces"

            'plfsrf
            Me.TSM_plfsrf_Rulers.Text = "Rulers"
            Me.TSM_plfsrf_NominalToolPosition.Text = "Nominal Tool Position"
            Me.TSM_plfsrf_ActualToolPosition.Text = "Actual Tool Position"
            Me.TSM_plfsrf_CuttingForcesOnTool.Text = "Cutting Forces on Tool"
            Me.TSM_plfsrf_CuttingMomentsOnTool.Text = "Cutting Moments on Tool"
            Me.TSM_plfsrf_CuttingForcesOnEdges.Text = "Cutting Forces on Edges"

            'plftmp
            Me.TCM_plftmp_TemperaturSignals.Text = "Temperature Signals"

            'Advanced: in TV included
            Me.TSM_plfsrf_Overview.Text = "Overview/Animation"
            ' Together with the line above, these complete the plfsrf captions that the German
            ' branch sets next to Rulers and the tool positions.
            Me.TSM_plfsrf_Forces.Text = "Forces"

            'plftda
            Me.TSM_plftda_Groups.Text = "Components"
            Me.TSM_plftda_VibrationSignals.Text = "Vibration Signals"
            Me.TSM_plftda_DisplacementPoint.Text = "Displacement Points"
            Me.TSM_plftda_ConnectingLines.Text = "Connecting Lines"
            Me.TSM_plftda_Faces.Text = "Faces"

            'Temperature
            Me.TSM_plftemp_ShowEdges.Text = "Show Edges"
            Me.TSM_plftemp_Transparency.Text = "Transparency"

        End If

        'Sprachumstellung FieldForm aufrufen
        FormSettings.Settings_Sprachumstellung()
        ' These calls run after both caption branches. Each secondary form has its own language
        ' method, and the names vary, for example Groups_Spracheinstellung and
        ' plfall_Limits_Sprachumstellung. A newly added form with translatable text is relabelled
        ' only if a call is added to this list.
        FormFRF.FRF_Sprachumstellung()
        Form_Groups.Groups_Spracheinstellung()
        FormForces.Forces_Sprachumstellung()
        plfall_FormDiagramLimits.plfall_Limits_Sprachumstellung()
        FormVibration.Vibration_Sprachumstellung()
        Form_Temperatures.plftemp_Sprachumstellung()

    End Sub
#End Region

    ''' <summary>
    ''' Loads each persisted preference into its matching form field and overwrites whatever the
    ''' field held. It changes no control by itself: captions follow the new language only after
    ''' Sprachumstellung, and other displays change only when code elsewhere reads these fields.
    ''' </summary>
    Public Sub Read_MySettings()

        ' Rotation axis, time and angle are kept as three separate keys and are written back in
        ' the same order by Write_MySettings.
        plfall_iRotationAxis = My.Settings.plfall_iRotationAxis

        plfall_iRotationTime = My.Settings.plfall_iRotationTime

        plfall_iRotationAngle = My.Settings.plfall_iRotationAngle

        ' The key is named Language, without the plfall_ prefix the field carries. Any stored
        ' value other than eLanguage.Deutsch yields English captions in Sprachumstellung.
        plfall_iLanguage = My.Settings.Language

        ' This key also lacks the plfall_ prefix of its field; Write_MySettings uses the same
        ' pairing.
        plfall_iDefaultNumberofFrames = My.Settings.DefaultNumberofFrames

        plfall_iProjection = My.Settings.plfall_Projection

        plfsim_FEMesh = My.Settings.plfsim_FEMesh

        plfsim_FEColors = My.Settings.plfsim_FEColors

        ' Field and key names differ here. plfsim_EdgesDeformedStructure is stored under
        ' plfsim_EnableLines, and plfsim_EdgesUndeformedStructure under
        ' plfsim_UndeformedStructure. Renaming either side must keep this mapping identical in
        ' Write_MySettings.
        plfsim_EdgesDeformedStructure = My.Settings.plfsim_EnableLines

        plfsim_EdgesUndeformedStructure = My.Settings.plfsim_UndeformedStructure

        plfsim_bShowEdgesofHiddenParts = My.Settings.plfsim_ShowEdgesofHiddenParts

        plfmod_bShowUndeformedStructure = My.Settings.plfmod_UndeformedStructure

        plfmod_bShowVertices = My.Settings.plfmod_ShowVertices

        plfmod_bShowFaces = My.Settings.plfmod_ShowFaces

        plfmod_bShowVertexLabels = My.Settings.plfmod_ShowVertexLabels

        plfmod_bShowVertexCoordinates = My.Settings.plfmod_ShowVertexCoordinates

        ' Transparency is kept per view: plfmod_TransparentFaces, plftda_iTransparentFaces and,
        ' further down, plftemp_iTransparency are independent keys.
        plfmod_iTransparentFaces = My.Settings.plfmod_TransparentFaces

        plftda_iTransparentFaces = My.Settings.plftda_iTransparentFaces

        plfall_bShadows = My.Settings.plfall_Shadows

        plfall_AntiAliasing = My.Settings.plfall_AntiAliasing

        plfsrf_ShowUndeformedTool = My.Settings.plfsrf_ShowUndeformed

        plfsrf_ShowDeformedTool = My.Settings.plfsrf_ShowDeformed

        plfsrf_CuttingForcesOnTool = My.Settings.plfsrf_CuttingForcesOnTool

        plfsrf_CuttingMomentsOnTool = My.Settings.plfsrf_CuttingMomentsOnTool

        plfsrf_CuttingForcesOnEdges = My.Settings.plfsrf_CuttingForcesOnEdges

        plfsrf_ShowRulers = My.Settings.plfsrf_ShowRulers

        plftda_iNumberofLineSegments = My.Settings.plftda_iNumberOfLineSegments

        plftda_bShowFaces = My.Settings.plftda_ShowFaces

        plftda_bLineTrail = My.Settings.plftda_bLineTrail

        plftda_bDisplacementPoint = My.Settings.plftda_DisplacementPoint

        plftda_bConnectingLines = My.Settings.plftda_bConnectingLines

        ' Key plfsim_AutomaticMeshDecimation feeds plfsim_bAutomaticOpenWithMeshDecimation, and
        ' key plfsrf_Mesh feeds plfsrf_bShowMesh. The same pairings appear in Write_MySettings.
        plfsim_bAutomaticOpenWithMeshDecimation = My.Settings.plfsim_AutomaticMeshDecimation

        plfsrf_bShowMesh = My.Settings.plfsrf_Mesh

        plfsrf_iMeshColor = My.Settings.plfsrf_MeshColor

        plfall_bRotateViewportCenter = My.Settings.plfall_bRotateViewportCenter

        plftemp_iTransparency = My.Settings.plftemp_iTransparency

        plftemp_bShowEdges = My.Settings.plftemp_bShowEdges

        plfsim_bContourPlot = My.Settings.plfsim_bContourPlot

        plfsim_iColorScale = My.Settings.plfsim_iColorScale

        plfmod_bContourPlot = My.Settings.plfmod_bContourPlot

        plfmod_iColorScale = My.Settings.plfmod_iColorScale

        plfall_bCheckDiscreteGPU = My.Settings.plfall_bCheckDiscreteGPU

        ' There is one first-open flag per view plus a global one. They are read here as a block
        ' and written back as the same block, so a flag changed during the session is stored only
        ' when Write_MySettings runs.
        plfsim_bFirstOpen = My.Settings.plfsim_bFirstOpen
        plfmod_bFirstOpen = My.Settings.plfmod_bFirstOpen
        plftda_bFirstOpen = My.Settings.plftda_bFirstOpen
        plfsrf_bFirstOpen = My.Settings.plfsrf_bFirstOpen
        plftmp_bFirstOpen = My.Settings.plftmp_bFirstOpen
        plfall_bFirstOpen = My.Settings.plfall_bFirstOpen

        plfall_dDPISetting = My.Settings.plfall_dDPISetting

        plfall_ColorTheme = My.Settings.plfall_ColorTheme

        ' Window positions are stored as strings and parsed by
        ' ter_ConvertPositionStringToPosition. Write_MySettings produces those strings with
        ' ConvertPositionToPositionString, so the two helpers have to agree on one format for a
        ' position to survive a save and reload.
        Position_FormChangesAccept = ter_ConvertPositionStringToPosition(My.Settings.Position_FormChangesAccept)
        Position_FormEULA = ter_ConvertPositionStringToPosition(My.Settings.Position_FormEULA)
        Position_FormFRFLinking = ter_ConvertPositionStringToPosition(My.Settings.Position_FormFRFLinking)
        Position_FormInfo = ter_ConvertPositionStringToPosition(My.Settings.Position_FormInfo)
        Position_FormplfmodAmplification = ter_ConvertPositionStringToPosition(My.Settings.Position_FormplfmodAmplification)
        Position_FormplfsimMoveResults = ter_ConvertPositionStringToPosition(My.Settings.Position_FormplfsimMoveResults)
        Position_FormplfsimMoveVertices = ter_ConvertPositionStringToPosition(My.Settings.Position_FormplfsimMoveVertices)
        Position_FormplfsimSavePosition = ter_ConvertPositionStringToPosition(My.Settings.Position_FormplfsimSavePosition)
        Position_FormplfsimSelfWeight = ter_ConvertPositionStringToPosition(My.Settings.Position_FormplfsimSelfWeight)
        ' The key and the field both spell Sreenshot this way. My.Settings looks values up by
        ' name, so correcting the spelling on only one side would stop the saved position from
        ' being read back.
        Position_FormSreenshot = ter_ConvertPositionStringToPosition(My.Settings.Position_FormSreenshot)
        Position_FormDiscreteGPU = ter_ConvertPositionStringToPosition(My.Settings.Position_FormDiscreteGPU)
        Position_FormImportFRFplfsim = ter_ConvertPositionStringToPosition(My.Settings.Position_FormImportFRFplfsim)
        Position_FormOpenGL = ter_ConvertPositionStringToPosition(My.Settings.Position_FormOpenGL)
        Position_FormSettings = ter_ConvertPositionStringToPosition(My.Settings.Position_FormSettings)
        Position_FormDiagramLimits = ter_ConvertPositionStringToPosition(My.Settings.Position_FormDiagramLimits)
        Position_FormEditFaces = ter_ConvertPositionStringToPosition(My.Settings.Position_FormEditFaces)

    End Sub

    ''' <summary>
    ''' Mirrors Read_MySettings: the same keys, with the same field-to-key pairings, are filled from
    ''' the form fields and then saved in one step. A preference added to one method needs the
    ''' matching line in the other, or it is either never loaded or never stored.
    ''' </summary>
    Public Sub Write_MySettings()

        My.Settings.plfall_iRotationAxis = plfall_iRotationAxis

        My.Settings.plfall_iRotationTime = plfall_iRotationTime

        My.Settings.plfall_iRotationAngle = plfall_iRotationAngle

        ' Storing the language here lets the next Read_MySettings restore the choice that
        ' Sprachumstellung last applied.
        My.Settings.Language = plfall_iLanguage

        My.Settings.DefaultNumberofFrames = plfall_iDefaultNumberofFrames

        My.Settings.plfall_Projection = plfall_iProjection

        ' The edge and mesh flags are written in a different order from the read side. Every line
        ' is an independent assignment, so the order has no effect.
        My.Settings.plfsim_EnableLines = plfsim_EdgesDeformedStructure

        My.Settings.plfsim_FEMesh = plfsim_FEMesh

        My.Settings.plfsim_FEColors = plfsim_FEColors

        My.Settings.plfsim_UndeformedStructure = plfsim_EdgesUndeformedStructure

        My.Settings.plfsim_ShowEdgesofHiddenParts = plfsim_bShowEdgesofHiddenParts

        My.Settings.plfmod_UndeformedStructure = plfmod_bShowUndeformedStructure

        My.Settings.plfmod_ShowVertices = plfmod_bShowVertices

        My.Settings.plfmod_ShowVertexCoordinates = plfmod_bShowVertexCoordinates

        My.Settings.plfmod_ShowFaces = plfmod_bShowFaces

        My.Settings.plfmod_ShowVertexLabels = plfmod_bShowVertexLabels

        My.Settings.plfmod_TransparentFaces = plfmod_iTransparentFaces

        My.Settings.plftda_iTransparentFaces = plftda_iTransparentFaces

        My.Settings.plfall_Shadows = plfall_bShadows

        My.Settings.plfall_AntiAliasing = plfall_AntiAliasing

        My.Settings.plfsrf_ShowUndeformed = plfsrf_ShowUndeformedTool

        My.Settings.plfsrf_ShowDeformed = plfsrf_ShowDeformedTool

        My.Settings.plfsrf_CuttingForcesOnTool = plfsrf_CuttingForcesOnTool

        My.Settings.plfsrf_CuttingMomentsOnTool = plfsrf_CuttingMomentsOnTool

        My.Settings.plfsrf_CuttingForcesOnEdges = plfsrf_CuttingForcesOnEdges

        My.Settings.plfsrf_ShowRulers = plfsrf_ShowRulers

        My.Settings.plftda_iNumberOfLineSegments = plftda_iNumberofLineSegments

        My.Settings.plftda_ShowFaces = plftda_bShowFaces

        My.Settings.plftda_bLineTrail = plftda_bLineTrail

        My.Settings.plftda_DisplacementPoint = plftda_bDisplacementPoint

        My.Settings.plftda_bConnectingLines = plftda_bConnectingLines

        My.Settings.plfsim_AutomaticMeshDecimation = plfsim_bAutomaticOpenWithMeshDecimation

        My.Settings.plfsrf_Mesh = plfsrf_bShowMesh

        My.Settings.plfsrf_MeshColor = plfsrf_iMeshColor

        My.Settings.plfall_bRotateViewportCenter = plfall_bRotateViewportCenter

        My.Settings.plftemp_iTransparency = plftemp_iTransparency

        My.Settings.plftemp_bShowEdges = plftemp_bShowEdges

        My.Settings.plfsim_bContourPlot = plfsim_bContourPlot

        My.Settings.plfsim_iColorScale = plfsim_iColorScale

        My.Settings.plfmod_bContourPlot = plfmod_bContourPlot

        My.Settings.plfmod_iColorScale = plfmod_iColorScale

        My.Settings.plfall_bCheckDiscreteGPU = plfall_bCheckDiscreteGPU

        My.Settings.plfsim_bFirstOpen = plfsim_bFirstOpen
        My.Settings.plfmod_bFirstOpen = plfmod_bFirstOpen
        My.Settings.plftda_bFirstOpen = plftda_bFirstOpen
        My.Settings.plfsrf_bFirstOpen = plfsrf_bFirstOpen
        My.Settings.plftmp_bFirstOpen = plftmp_bFirstOpen
        My.Settings.plfall_bFirstOpen = plfall_bFirstOpen

        My.Settings.plfall_dDPISetting = plfall_dDPISetting

        My.Settings.plfall_ColorTheme = plfall_ColorTheme

        ' Each position is turned back into the string form that
        ' ter_ConvertPositionStringToPosition parses in Read_MySettings.
        My.Settings.Position_FormChangesAccept = ConvertPositionToPositionString(Position_FormChangesAccept)

        My.Settings.Position_FormEULA = ConvertPositionToPositionString(Position_FormEULA)

        My.Settings.Position_FormFRFLinking = ConvertPositionToPositionString(Position_FormFRFLinking)

        My.Settings.Position_FormInfo = ConvertPositionToPositionString(Position_FormInfo)

        My.Settings.Position_FormplfmodAmplification = ConvertPositionToPositionString(Position_FormplfmodAmplification)

        My.Settings.Position_FormplfsimMoveResults = ConvertPositionToPositionString(Position_FormplfsimMoveResults)

        My.Settings.Position_FormplfsimMoveVertices = ConvertPositionToPositionString(Position_FormplfsimMoveVertices)

        My.Settings.Position_FormplfsimSavePosition = ConvertPositionToPositionString(Position_FormplfsimSavePosition)

        My.Settings.Position_FormplfsimSelfWeight = ConvertPositionToPositionString(Position_FormplfsimSelfWeight)

        My.Settings.Position_FormSreenshot = ConvertPositionToPositionString(Position_FormSreenshot)

        My.Settings.Position_FormDiscreteGPU = ConvertPositionToPositionString(Position_FormDiscreteGPU)

        My.Settings.Position_FormImportFRFplfsim = ConvertPositionToPositionString(Position_FormImportFRFplfsim)

        My.Settings.Position_FormOpenGL = ConvertPositionToPositionString(Position_FormOpenGL)

        My.Settings.Position_FormSettings = ConvertPositionToPositionString(Position_FormSettings)

        My.Settings.Position_FormDiagramLimits = ConvertPositionToPositionString(Position_FormDiagramLimits)

        My.Settings.Position_FormEditFaces = ConvertPositionToPositionString(Position_FormEditFaces)

        ' Until this call, the assignments above change only the in-memory settings object. Save
        ' writes them to the user's settings store, so a later Read_MySettings, including one in a
        ' new session, finds them.
        My.Settings.Save()

    End Sub

End Class
