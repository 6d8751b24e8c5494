Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Language() As Integer
            Get
                Return CType(Me("Language"),Integer)
            End Get
            Set
                Me("Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("48")>  _
        Public Property DefaultNumberofFrames() As Integer
            Get
                Return CType(Me("DefaultNumberofFrames"),Integer)
            End Get
            Set
                Me("DefaultNumberofFrames") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsim_EnableLines() As Boolean
            Get
                Return CType(Me("plfsim_EnableLines"),Boolean)
            End Get
            Set
                Me("plfsim_EnableLines") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfmod_UndeformedStructure() As Boolean
            Get
                Return CType(Me("plfmod_UndeformedStructure"),Boolean)
            End Get
            Set
                Me("plfmod_UndeformedStructure") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfmod_ShowVertices() As Boolean
            Get
                Return CType(Me("plfmod_ShowVertices"),Boolean)
            End Get
            Set
                Me("plfmod_ShowVertices") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfmod_ShowFaces() As Boolean
            Get
                Return CType(Me("plfmod_ShowFaces"),Boolean)
            End Get
            Set
                Me("plfmod_ShowFaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfmod_ShowVertexLabels() As Boolean
            Get
                Return CType(Me("plfmod_ShowVertexLabels"),Boolean)
            End Get
            Set
                Me("plfmod_ShowVertexLabels") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property plfmod_TransparentFaces() As Integer
            Get
                Return CType(Me("plfmod_TransparentFaces"),Integer)
            End Get
            Set
                Me("plfmod_TransparentFaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfall_Shadows() As Boolean
            Get
                Return CType(Me("plfall_Shadows"),Boolean)
            End Get
            Set
                Me("plfall_Shadows") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfall_AntiAliasing() As Boolean
            Get
                Return CType(Me("plfall_AntiAliasing"),Boolean)
            End Get
            Set
                Me("plfall_AntiAliasing") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property bFirstStart() As Boolean
            Get
                Return CType(Me("bFirstStart"),Boolean)
            End Get
            Set
                Me("bFirstStart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsrf_ShowUndeformed() As Boolean
            Get
                Return CType(Me("plfsrf_ShowUndeformed"),Boolean)
            End Get
            Set
                Me("plfsrf_ShowUndeformed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsrf_ShowRulers() As Boolean
            Get
                Return CType(Me("plfsrf_ShowRulers"),Boolean)
            End Get
            Set
                Me("plfsrf_ShowRulers") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsrf_ShowDeformed() As Boolean
            Get
                Return CType(Me("plfsrf_ShowDeformed"),Boolean)
            End Get
            Set
                Me("plfsrf_ShowDeformed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsrf_CuttingForcesOnTool() As Boolean
            Get
                Return CType(Me("plfsrf_CuttingForcesOnTool"),Boolean)
            End Get
            Set
                Me("plfsrf_CuttingForcesOnTool") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfsrf_CuttingMomentsOnTool() As Boolean
            Get
                Return CType(Me("plfsrf_CuttingMomentsOnTool"),Boolean)
            End Get
            Set
                Me("plfsrf_CuttingMomentsOnTool") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsrf_CuttingForcesOnEdges() As Boolean
            Get
                Return CType(Me("plfsrf_CuttingForcesOnEdges"),Boolean)
            End Get
            Set
                Me("plfsrf_CuttingForcesOnEdges") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfmod_ShowVertexCoordinates() As Boolean
            Get
                Return CType(Me("plfmod_ShowVertexCoordinates"),Boolean)
            End Get
            Set
                Me("plfmod_ShowVertexCoordinates") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsim_UndeformedStructure() As Boolean
            Get
                Return CType(Me("plfsim_UndeformedStructure"),Boolean)
            End Get
            Set
                Me("plfsim_UndeformedStructure") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsim_ShowEdgesofHiddenParts() As Boolean
            Get
                Return CType(Me("plfsim_ShowEdgesofHiddenParts"),Boolean)
            End Get
            Set
                Me("plfsim_ShowEdgesofHiddenParts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfsim_FEMesh() As Boolean
            Get
                Return CType(Me("plfsim_FEMesh"),Boolean)
            End Get
            Set
                Me("plfsim_FEMesh") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsim_FEColors() As Boolean
            Get
                Return CType(Me("plfsim_FEColors"),Boolean)
            End Get
            Set
                Me("plfsim_FEColors") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property plftda_iTransparentFaces() As Integer
            Get
                Return CType(Me("plftda_iTransparentFaces"),Integer)
            End Get
            Set
                Me("plftda_iTransparentFaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("128")>  _
        Public Property plftda_iNumberOfLineSegments() As Integer
            Get
                Return CType(Me("plftda_iNumberOfLineSegments"),Integer)
            End Get
            Set
                Me("plftda_iNumberOfLineSegments") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plftda_ShowFaces() As Boolean
            Get
                Return CType(Me("plftda_ShowFaces"),Boolean)
            End Get
            Set
                Me("plftda_ShowFaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plftda_bLineTrail() As Boolean
            Get
                Return CType(Me("plftda_bLineTrail"),Boolean)
            End Get
            Set
                Me("plftda_bLineTrail") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plftda_DisplacementPoint() As Boolean
            Get
                Return CType(Me("plftda_DisplacementPoint"),Boolean)
            End Get
            Set
                Me("plftda_DisplacementPoint") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plftda_bConnectingLines() As Boolean
            Get
                Return CType(Me("plftda_bConnectingLines"),Boolean)
            End Get
            Set
                Me("plftda_bConnectingLines") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property plfall_Projection() As Integer
            Get
                Return CType(Me("plfall_Projection"),Integer)
            End Get
            Set
                Me("plfall_Projection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfsim_AutomaticMeshDecimation() As Boolean
            Get
                Return CType(Me("plfsim_AutomaticMeshDecimation"),Boolean)
            End Get
            Set
                Me("plfsim_AutomaticMeshDecimation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfsrf_Mesh() As Boolean
            Get
                Return CType(Me("plfsrf_Mesh"),Boolean)
            End Get
            Set
                Me("plfsrf_Mesh") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property plfsrf_MeshColor() As Integer
            Get
                Return CType(Me("plfsrf_MeshColor"),Integer)
            End Get
            Set
                Me("plfsrf_MeshColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfall_bRotateViewportCenter() As Boolean
            Get
                Return CType(Me("plfall_bRotateViewportCenter"),Boolean)
            End Get
            Set
                Me("plfall_bRotateViewportCenter") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property plfsim_iColorScale() As Integer
            Get
                Return CType(Me("plfsim_iColorScale"),Integer)
            End Get
            Set
                Me("plfsim_iColorScale") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property plftemp_iTransparency() As Integer
            Get
                Return CType(Me("plftemp_iTransparency"),Integer)
            End Get
            Set
                Me("plftemp_iTransparency") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plftemp_bShowEdges() As Boolean
            Get
                Return CType(Me("plftemp_bShowEdges"),Boolean)
            End Get
            Set
                Me("plftemp_bShowEdges") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfsim_bContourPlot() As Boolean
            Get
                Return CType(Me("plfsim_bContourPlot"),Boolean)
            End Get
            Set
                Me("plfsim_bContourPlot") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfmod_bContourPlot() As Boolean
            Get
                Return CType(Me("plfmod_bContourPlot"),Boolean)
            End Get
            Set
                Me("plfmod_bContourPlot") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property plfmod_iColorScale() As Integer
            Get
                Return CType(Me("plfmod_iColorScale"),Integer)
            End Get
            Set
                Me("plfmod_iColorScale") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfall_bCheckDiscreteGPU() As Boolean
            Get
                Return CType(Me("plfall_bCheckDiscreteGPU"),Boolean)
            End Get
            Set
                Me("plfall_bCheckDiscreteGPU") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsim_bFirstOpen() As Boolean
            Get
                Return CType(Me("plfsim_bFirstOpen"),Boolean)
            End Get
            Set
                Me("plfsim_bFirstOpen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfmod_bFirstOpen() As Boolean
            Get
                Return CType(Me("plfmod_bFirstOpen"),Boolean)
            End Get
            Set
                Me("plfmod_bFirstOpen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plftda_bFirstOpen() As Boolean
            Get
                Return CType(Me("plftda_bFirstOpen"),Boolean)
            End Get
            Set
                Me("plftda_bFirstOpen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfsrf_bFirstOpen() As Boolean
            Get
                Return CType(Me("plfsrf_bFirstOpen"),Boolean)
            End Get
            Set
                Me("plfsrf_bFirstOpen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plftmp_bFirstOpen() As Boolean
            Get
                Return CType(Me("plftmp_bFirstOpen"),Boolean)
            End Get
            Set
                Me("plftmp_bFirstOpen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property plfall_bFirstOpen() As Boolean
            Get
                Return CType(Me("plfall_bFirstOpen"),Boolean)
            End Get
            Set
                Me("plfall_bFirstOpen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormChangesAccept() As String
            Get
                Return CType(Me("Position_FormChangesAccept"),String)
            End Get
            Set
                Me("Position_FormChangesAccept") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormEULA() As String
            Get
                Return CType(Me("Position_FormEULA"),String)
            End Get
            Set
                Me("Position_FormEULA") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormFRFLinking() As String
            Get
                Return CType(Me("Position_FormFRFLinking"),String)
            End Get
            Set
                Me("Position_FormFRFLinking") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormInfo() As String
            Get
                Return CType(Me("Position_FormInfo"),String)
            End Get
            Set
                Me("Position_FormInfo") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormplfmodAmplification() As String
            Get
                Return CType(Me("Position_FormplfmodAmplification"),String)
            End Get
            Set
                Me("Position_FormplfmodAmplification") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormplfsimMoveResults() As String
            Get
                Return CType(Me("Position_FormplfsimMoveResults"),String)
            End Get
            Set
                Me("Position_FormplfsimMoveResults") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormplfsimMoveVertices() As String
            Get
                Return CType(Me("Position_FormplfsimMoveVertices"),String)
            End Get
            Set
                Me("Position_FormplfsimMoveVertices") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormplfsimSavePosition() As String
            Get
                Return CType(Me("Position_FormplfsimSavePosition"),String)
            End Get
            Set
                Me("Position_FormplfsimSavePosition") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormplfsimSelfWeight() As String
            Get
                Return CType(Me("Position_FormplfsimSelfWeight"),String)
            End Get
            Set
                Me("Position_FormplfsimSelfWeight") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormSreenshot() As String
            Get
                Return CType(Me("Position_FormSreenshot"),String)
            End Get
            Set
                Me("Position_FormSreenshot") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormDiscreteGPU() As String
            Get
                Return CType(Me("Position_FormDiscreteGPU"),String)
            End Get
            Set
                Me("Position_FormDiscreteGPU") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormImportFRFplfsim() As String
            Get
                Return CType(Me("Position_FormImportFRFplfsim"),String)
            End Get
            Set
                Me("Position_FormImportFRFplfsim") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormOpenGL() As String
            Get
                Return CType(Me("Position_FormOpenGL"),String)
            End Get
            Set
                Me("Position_FormOpenGL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormSettings() As String
            Get
                Return CType(Me("Position_FormSettings"),String)
            End Get
            Set
                Me("Position_FormSettings") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormDiagramLimits() As String
            Get
                Return CType(Me("Position_FormDiagramLimits"),String)
            End Get
            Set
                Me("Position_FormDiagramLimits") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Position_FormEditFaces() As String
            Get
                Return CType(Me("Position_FormEditFaces"),String)
            End Get
            Set
                Me("Position_FormEditFaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property plfall_dDPISetting() As Double
            Get
                Return CType(Me("plfall_dDPISetting"),Double)
            End Get
            Set
                Me("plfall_dDPISetting") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property plfall_ColorTheme() As Integer
            Get
                Return CType(Me("plfall_ColorTheme"),Integer)
            End Get
            Set
                Me("plfall_ColorTheme") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property plfall_Videoformat() As Integer
            Get
                Return CType(Me("plfall_Videoformat"),Integer)
            End Get
            Set
                Me("plfall_Videoformat") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property plfall_VideoDuration() As Double
            Get
                Return CType(Me("plfall_VideoDuration"),Double)
            End Get
            Set
                Me("plfall_VideoDuration") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property plfall_VideoScale() As Integer
            Get
                Return CType(Me("plfall_VideoScale"),Integer)
            End Get
            Set
                Me("plfall_VideoScale") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property plfall_iRotationAxis() As Integer
            Get
                Return CType(Me("plfall_iRotationAxis"),Integer)
            End Get
            Set
                Me("plfall_iRotationAxis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property plfall_iRotationTime() As Integer
            Get
                Return CType(Me("plfall_iRotationTime"),Integer)
            End Get
            Set
                Me("plfall_iRotationTime") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property plfall_iRotationAngle() As Integer
            Get
                Return CType(Me("plfall_iRotationAngle"),Integer)
            End Get
            Set
                Me("plfall_iRotationAngle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property plfall_bFirstTimeUHDWithAA() As Boolean
            Get
                Return CType(Me("plfall_bFirstTimeUHDWithAA"),Boolean)
            End Get
            Set
                Me("plfall_bFirstTimeUHDWithAA") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.synoBex.My.MySettings
            Get
                Return Global.synoBex.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
