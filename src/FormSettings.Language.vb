' Relabels the settings form for the language stored on Form1. It picks the German texts or, for
' any other language value, the English ones. It applies them to the window title, the tab pages,
' the labels, the check boxes and the radio buttons. It also rebuilds the item lists of four combo
' boxes in that language. Each list is then given back its stored selection from Form1's fields,
' so only the wording changes and the chosen options stay as they were.
Imports devDept.Eyeshot.Translators
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports devDept.Graphics

Partial Public Class FormSettings
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Can be called again after the language changes, because every combo box list is cleared
    ''' before it is refilled. Repeated calls therefore leave each list with its fixed number of
    ''' entries rather than piling up duplicates.
    ''' </summary>
    Public Sub Settings_Sprachumstellung()

        ' Stays True for the whole relabelling. Clearing a list and assigning SelectedIndex raise
        ' SelectedIndexChanged, and handlers that check this flag can tell these programmatic
        ' changes apart from user input.
        bIsLoading = True

        ' Only Deutsch selects German. Every other value of plfall_iLanguage falls through to the
        ' English branch.
        If My.Forms.Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then

            Me.Text = "renlania/VIEW - Einstellungen"
            ' Tab pages are looked up by their Name key, and the spaces around each caption pad
            ' the tab width. A key that matches no page returns Nothing, so the Text assignment
            ' would then fail.
            TCSettings.TabPages("Tab_plfall").Text = "   Allgemein   "
            TCSettings.TabPages("Tab_plfsim").Text = "   Maschinensimulation   "
            TCSettings.TabPages("Tab_plfmod").Text = "   Modalanalyse   "
            TCSettings.TabPages("Tab_plfsrf").Text = "   Zerspansimulation   "
            TCSettings.TabPages("Tab_plftda").Text = "   Zeitbereichsanalyse   "
            TCSettings.TabPages("Tab_plftmp").Text = "   Temperaturen   "

            ' Clear also resets SelectedIndex to -1, so the stored axis has to be reapplied once
            ' the four entries are back.
            With ComboBox_RotationAxis.Items
                .Clear()
                .Add("Modell")
                .Add("X")
                .Add("Y")
                .Add("Z")
            End With

            ' The stored axis is used directly as a list index and must lie in 0..3, or the
            ' ComboBox throws. For example, 0 selects "Modell" and 2 selects "Y".
            ComboBox_RotationAxis.SelectedIndex = My.Forms.Form1.plfall_iRotationAxis

            Label_RotationAxis.Text = "Rotationsachse"
            Label_RotationAngle.Text = "Rotationswinkel [°]"
            Label_RotationTime.Text = "Rotationszeit [s]"

            Label_ColorTheme.Text = "Farbschema"
            Label_Language.Text = "Sprache"
            Label_DefaultNumberofFrames.Text = "Bilderanzahl pro Zyklus"
            RB_Orthogonal.Text = "Orthogonale Projektion"
            RB_Perspective.Text = "Perspektivische Projektion"
            RB_Anaglyph.Text = "Anaglyph 3D"
            CheckBox_Shadows.Text = "Schatten"
            CheckBox_plfsim_FEMesh.Text = "Finite-Elemente-Netz"
            CheckBox_plfsim_FEColors.Text = "Farben"
            CheckBox_plfsim_ShowDeformedStructure.Text = "Kanten der verformten Struktur"
            CheckBox_plfsim_UndeformedStructure.Text = "Kanten der unverformten Struktur"
            CheckBox_plfsim_ShowEdgesWhenHidden.Text = "Kanten ausgeblendeter Bauteile"
            CheckBox_plfsim_OpenWithMeshDecimation.Text = "Dateien automatisch mit Netzreduktion öffnen"
            CheckBox_plfsim_ContourPlot.Text = "Konturplot"
            CheckBox_plfmod_UndeformedStructure.Text = "Unverformte Struktur"
            CheckBox_plfmod_Vertices.Text = "Messpunkte"
            CheckBox_plfmod_Show_VertexLabels.Text = "Messpunktnummern"
            CheckBox_plfmod_PointCoordinates.Text = "Messpunktkoordinaten"
            CheckBox_plfmod_Faces.Text = "Flächen"
            RB_plfmod_NoTransparency.Text = "Keine Transparenz"
            RB_plfmod_Transperency.Text = "Transparenz"
            RB_plfmod_Colors.Text = "Farben"
            CheckBox_plfmod_ContourPlot.Text = "Konturplot"
            Label_Contrast.Text = "Kontrast (0..100)"
            CheckBox_AntiAliasing.Text = "Kantenglättung"
            CheckBox_ShowRulers.Text = "Lineale"
            CheckBox_ShowMesh.Text = "Netz"
            Checkbox_NominalToolPosition.Text = "Soll-Position Werkzeug"
            CheckBox_ActualToolPosition.Text = "Ist-Position Werkzeug"
            CheckBox_CuttingForcesonTool.Text = "Kräfte auf das Werkzeug"
            CheckBox_CuttingMomentsonTool.Text = "Momente auf das Werkzeug"
            CheckBox_CuttingForcesonEdges.Text = "Kräfte auf die Schneiden"
            CheckBox_plftda_DisplacementPoint.Text = "Verlagerungspunkte"
            CheckBox_plftda_Faces.Text = "Flächen"
            CheckBox_plftda_LineTrail.Text = "Linienspur mit"
            RB_plftda_NoTransparency.Text = "Keine Transparenz"
            RB_plftda_Transparency.Text = "Transparenz"
            Label_plftda_Segments.Text = "Segmenten"
            CheckBox_plftda_ConnectingLines.Text = "Verbindungslinien"
            CheckBox_RotationCenter.Text = "Drehen um Bildschirmmitte"

            ' The six entries keep a fixed order in both languages. Indices 0..2 are the linear
            ' scales and 3..5 are their log variants in the same sequence.
            ComboBox_FEAColors.Items.Clear()
            ComboBox_FEAColors.Items.Add("renlania")
            ComboBox_FEAColors.Items.Add("Iso")
            ComboBox_FEAColors.Items.Add("Pastell")
            ComboBox_FEAColors.Items.Add("renlania (log)")
            ComboBox_FEAColors.Items.Add("Iso (log)")
            ComboBox_FEAColors.Items.Add("Pastell (log)")
            ' Unlike the modal list, the machine-simulation scale is applied straight as an index,
            ' so plfsim_iColorScale must be 0..5. A stored 4 selects "Iso (log)", for example.
            ComboBox_FEAColors.SelectedIndex = My.Forms.Form1.plfsim_iColorScale

            ComboBox_plfmod_ColorScales.Items.Clear()
            ComboBox_plfmod_ColorScales.Items.Add("renlania")
            ComboBox_plfmod_ColorScales.Items.Add("renlania (log)")

            ' The German list offers only two entries, so the stored scale is mapped instead of
            ' used as an index. _3_renlania_log selects the log entry (1), and any other stored
            ' value selects plain renlania (0).
            Select Case My.Forms.Form1.plfmod_iColorScale
                Case Form1.eColorScale._3_renlania_log
                    ComboBox_plfmod_ColorScales.SelectedIndex = 1
                Case Else
                    ComboBox_plfmod_ColorScales.SelectedIndex = 0
            End Select

            CheckBox_plftemp_ShowEdges.Text = "Kanten anzeigen"
            Label_plftemp_Transparency.Text = "Transparenz"

            ' Index order Dunkel, Hell, Weiß matches Dark, Light, White in the English branch, so
            ' one stored theme number means the same theme in either language.
            With ComboBox_ColorTheme.Items
                .Clear()
                .Add("Dunkel")
                .Add("Hell")
                .Add("Weiß")
            End With

            ' plfall_ColorTheme must be 0..2. A stored 1 shows "Hell" here and "Light" in English.
            ComboBox_ColorTheme.SelectedIndex = My.Forms.Form1.plfall_ColorTheme

        Else

            ' English branch, used for every language value other than Deutsch. It mirrors the
            ' German assignments control for control, so a control added to one branch needs a
            ' matching line in the other.
            Me.Text = "renlania/VIEW - Settings"
            TCSettings.TabPages("Tab_plfall").Text = "   General   "
            TCSettings.TabPages("Tab_plfsim").Text = "   Machine Simulation   "
            TCSettings.TabPages("Tab_plfmod").Text = "   Modal Analysis   "
            TCSettings.TabPages("Tab_plfsrf").Text = "   Machining Simulation   "
            TCSettings.TabPages("Tab_plftda").Text = "   Time Domain Analysis   "
            TCSettings.TabPages("Tab_plftmp").Text = "   Temperatures   "

            With ComboBox_RotationAxis.Items
                .Clear()
                .Add("Model")
                .Add("X")
                .Add("Y")
                .Add("Z")
            End With

            ' Same 0..3 range rule as the German branch. The entry order Model, X, Y, Z keeps the
            ' stored index meaning the same axis.
            ComboBox_RotationAxis.SelectedIndex = My.Forms.Form1.plfall_iRotationAxis

            Label_RotationAxis.Text = "Rotation Axis"
            Label_RotationAngle.Text = "Rotation Angle [°]"
            Label_RotationTime.Text = "Rotation Time [s]"

            Label_ColorTheme.Text = "Color Theme"
            Label_Language.Text = "Language"
            Label_DefaultNumberofFrames.Text = "Default Number of Frames"
            RB_Orthogonal.Text = "Orthographic Projection"
            RB_Perspective.Text = "Perspective Projection"
            RB_Anaglyph.Text = "Anaglyph 3D"
            CheckBox_Shadows.Text = "Shadows"
            CheckBox_plfsim_FEMesh.Text = "Finite Element Mesh"
            CheckBox_plfsim_FEColors.Text = "Colors"
            CheckBox_plfsim_ShowDeformedStructure.Text = "Edges of Deformed Structure"
            CheckBox_plfsim_OpenWithMeshDecimation.Text = "Automatically Open Files with Mesh Decimation"
            CheckBox_plfsim_ContourPlot.Text = "Contour Plot"
            CheckBox_plfsim_UndeformedStructure.Text = "Edges of Undeformed Structure"
            CheckBox_plfsim_ShowEdgesWhenHidden.Text = "Hidden Components' Edges"
            CheckBox_plfmod_UndeformedStructure.Text = "Undeformed Structure"
            CheckBox_plfmod_Vertices.Text = "Measuring Points"
            CheckBox_plfmod_Show_VertexLabels.Text = "Measuring Point Labels"
            CheckBox_plfmod_PointCoordinates.Text = "Measuring Point Coordinates"
            CheckBox_plfmod_Faces.Text = "Faces"
            RB_plfmod_NoTransparency.Text = "No Transparency"
            RB_plfmod_Transperency.Text = "Transparency"
            RB_plfmod_Colors.Text = "Colors"
            CheckBox_plfmod_ContourPlot.Text = "Contour Plot"
            Label_Contrast.Text = "Contrast (0..100)"
            CheckBox_AntiAliasing.Text = "Anti-Aliasing"
            CheckBox_ShowRulers.Text = "Rulers"
            CheckBox_ShowMesh.Text = "Mesh"
            Checkbox_NominalToolPosition.Text = "Nominal Tool Position"
            CheckBox_ActualToolPosition.Text = "Actual Tool Position"
            CheckBox_CuttingForcesonTool.Text = "Cutting Forces on Tool"
            CheckBox_CuttingMomentsonTool.Text = "Cutting Moments on Tool"
            CheckBox_CuttingForcesonEdges.Text = "Cutting Forces on Edges"
            CheckBox_plftda_DisplacementPoint.Text = "Displacement Points"
            CheckBox_plftda_Faces.Text = "Faces"
            CheckBox_plftda_LineTrail.Text = "Line Trail with"
            RB_plftda_NoTransparency.Text = "No Transparency"
            RB_plftda_Transparency.Text = "Transparency"
            Label_plftda_Segments.Text = "Segments"
            CheckBox_plftda_ConnectingLines.Text = "Connecting Lines"
            CheckBox_RotationCenter.Text = "Rotate around Viewport Center"

            ComboBox_FEAColors.Items.Clear()
            ComboBox_FEAColors.Items.Add("renlania")
            ComboBox_FEAColors.Items.Add("Iso")
            ' Only the pastel entries differ in spelling between the languages. Their positions, 2
            ' and 5, stay the same, so the stored index keeps its meaning.
            ComboBox_FEAColors.Items.Add("Pastel")
            ComboBox_FEAColors.Items.Add("renlania (log)")
            ComboBox_FEAColors.Items.Add("Iso (log)")
            ComboBox_FEAColors.Items.Add("Pastel (log)")
            ' Same 0..5 index rule as the German list. plfsim_iColorScale = 3 selects "renlania
            ' (log)".
            ComboBox_FEAColors.SelectedIndex = My.Forms.Form1.plfsim_iColorScale

            ComboBox_plfmod_ColorScales.Items.Clear()
            ComboBox_plfmod_ColorScales.Items.Add("renlania")
            ComboBox_plfmod_ColorScales.Items.Add("renlania (log)")

            ' The same two entries and mapping as in the German branch, which the handler reads
            ' back: index 1 is the log scale, index 0 the plain one.
            Select Case My.Forms.Form1.plfmod_iColorScale
                Case Form1.eColorScale._3_renlania_log
                    ComboBox_plfmod_ColorScales.SelectedIndex = 1
                Case Else
                    ComboBox_plfmod_ColorScales.SelectedIndex = 0
            End Select

            CheckBox_plftemp_ShowEdges.Text = "Show Edges"
            Label_plftemp_Transparency.Text = "Transparency"

            With ComboBox_ColorTheme.Items
                .Clear()
                .Add("Dark")
                .Add("Light")
                .Add("White")
            End With

            ' Same 0..2 range as the German branch. A stored 2 selects "White".
            ComboBox_ColorTheme.SelectedIndex = My.Forms.Form1.plfall_ColorTheme

        End If

        ' Lowered only after every list has been refilled and reselected, so handlers see user
        ' changes again only once the form is consistent.
        bIsLoading = False

    End Sub

End Class
