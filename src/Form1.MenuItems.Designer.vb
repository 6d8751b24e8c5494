Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TSM_plfsim_FEMesh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plfsim_FiniteElementColorsOff As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_FiniteElementColorsDisplacement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plfsim_FiniteElementColorsStress As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents TSM_plfsim_UndeformedStructure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeformedStructure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plfsim_ShowEdgesofHiddenParts As ToolStripMenuItem
    Friend WithEvents CMS_plftda As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSM_plftda_VibrationSignals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plftda_Groups As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As ToolStripSeparator
    Friend WithEvents TCM_plftmp_TemperaturSignals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As ToolStripSeparator
    Friend WithEvents TSM_plfsrf_Overview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plfsrf_Forces As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plfsrf_FRFs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plftda_DisplacementPoint As ToolStripMenuItem
    Friend WithEvents TSM_plftda_ConnectingLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_plftda_Faces As ToolStripMenuItem
    Friend WithEvents TSM_plfmod_ShowResults As ToolStripMenuItem
    Friend WithEvents TSM_plfmod_ShowFRF As ToolStripMenuItem
    Friend WithEvents TSM_plfmod_ShowGroups As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As ToolStripSeparator
    Friend WithEvents TSM_plfmod_UndeformedStructure As ToolStripMenuItem
    Friend WithEvents TSM_plfmod_MeasuringPoints As ToolStripMenuItem
    Friend WithEvents TSM_plfmod_MeasuringPointLabels As ToolStripMenuItem
    Friend WithEvents TSM_plfmod_MeasuringPointCoordinates As ToolStripMenuItem
    Friend WithEvents TSM_plfmod_Faces As ToolStripMenuItem
    Friend WithEvents CMS_plfmod As ContextMenuStrip
    Friend WithEvents TSM_plfsrf_NominalToolPosition As ToolStripMenuItem
    Friend WithEvents TSM_plfsrf_ActualToolPosition As ToolStripMenuItem
    Friend WithEvents TSM_plfsrf_CuttingForcesOnTool As ToolStripMenuItem
    Friend WithEvents TSM_plfsrf_CuttingMomentsOnTool As ToolStripMenuItem
    Friend WithEvents TSM_plfsrf_CuttingForcesOnEdges As ToolStripMenuItem
    Friend WithEvents TSM_plfsrf_ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSM_plfsrf_ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TSM_plfsrf_ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TSM_PresentationMode As ToolStripMenuItem
    Friend WithEvents Timer_Rotate As System.Windows.Forms.Timer

End Class
