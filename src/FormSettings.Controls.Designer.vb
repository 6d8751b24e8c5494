Partial Class FormSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents CB_OK As System.Windows.Forms.Button
    Friend WithEvents CheckBox_AntiAliasing As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Shadows As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_Language As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Language As System.Windows.Forms.Label
    Friend WithEvents Label_DefaultNumberofFrames As System.Windows.Forms.Label
    Friend WithEvents ComboBox_NoFrames As System.Windows.Forms.ComboBox
    Friend WithEvents RB_Anaglyph As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Perspective As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Orthogonal As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_RotationCenter As System.Windows.Forms.CheckBox
    Friend WithEvents TCSettings As System.Windows.Forms.TabControl
    Friend WithEvents Tab_plfsim As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox_plfsim_ContourPlot As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_FEAColors As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_plfsim_OpenWithMeshDecimation As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfsim_FEColors As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfsim_FEMesh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfsim_ShowEdgesWhenHidden As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfsim_UndeformedStructure As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfsim_ShowDeformedStructure As System.Windows.Forms.CheckBox
    Friend WithEvents Tab_plfmod As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox_plfmod_ContourPlot As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_plfmod_ColorScales As System.Windows.Forms.ComboBox
    Friend WithEvents RB_plfmod_Colors As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_plfmod_PointCoordinates As System.Windows.Forms.CheckBox
    Friend WithEvents RB_plfmod_Transperency As System.Windows.Forms.RadioButton
    Friend WithEvents RB_plfmod_NoTransparency As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_plfmod_Show_VertexLabels As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfmod_Faces As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfmod_Vertices As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plfmod_UndeformedStructure As System.Windows.Forms.CheckBox
    Friend WithEvents Tab_plfsrf As System.Windows.Forms.TabPage
    Friend WithEvents ComboBox_MeshColor As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_ShowMesh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_CuttingForcesonEdges As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_CuttingMomentsonTool As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_CuttingForcesonTool As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ActualToolPosition As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ShowRulers As System.Windows.Forms.CheckBox

End Class
