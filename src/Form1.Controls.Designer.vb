Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label_TopLeft As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents CMS_plfsrf As ContextMenuStrip
    Friend WithEvents TSM_plfsrf_Rulers As ToolStripMenuItem
    Friend WithEvents CMS_DeleteLines As ContextMenuStrip
    Friend WithEvents TSM_plfsim_DeleteLines_SelectByBox As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeleteLines_SelectByBoxEnclosed As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeleteLines_SelectByPick As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeleteLines_SelectByPolygon As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeleteLines_SelectByPolygonEnclosed As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents TSM_plfsim_DeleteLines_DeleteFlagsfromAll As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents TSM_plfsim_DeleteLines_DisplaySelected As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeleteLines_ShowAll As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeleteLines_DeleteFlagsfromSelection As ToolStripMenuItem
    Friend WithEvents TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay As ToolStripMenuItem
    Friend WithEvents CMS_plftmp As ContextMenuStrip
    Friend WithEvents TSM_plftemp_Transparency As ToolStripMenuItem
    Friend WithEvents TSM_plftemp_Transparency_0 As ToolStripMenuItem
    Friend WithEvents TSM_plftemp_Transparency_20 As ToolStripMenuItem
    Friend WithEvents TSM_plftemp_Transparency_40 As ToolStripMenuItem
    Friend WithEvents TSM_plftemp_Transparency_60 As ToolStripMenuItem
    Friend WithEvents TSM_plftemp_Transparency_80 As ToolStripMenuItem
    Friend WithEvents TSM_plftemp_Transparency_100 As ToolStripMenuItem
    Friend WithEvents TSM_plftemp_ShowEdges As ToolStripMenuItem
    Friend WithEvents VP As MyViewportLayout
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents MenuStrip2 As MenuStrip
    Friend WithEvents TSMSide_Open As ToolStripMenuItem
    Friend WithEvents TSMSide_Save As ToolStripMenuItem
    Friend WithEvents TSMSide_SaveAs As ToolStripMenuItem
    Friend WithEvents TSMSide_Settings As ToolStripMenuItem
    Friend WithEvents TSMSide_Exit As ToolStripMenuItem
    Friend WithEvents Timer1 As Timer
    Friend WithEvents TSM_ImportPLA As ToolStripMenuItem
    Friend WithEvents MENU_plfsim_SetStandardView As ToolStripMenuItem
End Class
