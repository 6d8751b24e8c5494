' Returns the main form and its shared fields to the state they have when no file is open.
' Reset_All works in stages. It sets up the Eyeshot viewport VP, then the menus, and closes any
' child forms that are showing. Next it stops the animation timer and replaces the arrays, lists
' and scalars of the plftda, plfall, pla, plfmod, plfsrf, plfsim and plftemp groups with empty or
' default values. plftemp_ClearTempArray is its helper for the twenty-four temperature structures,
' and a forced garbage collection at the end reclaims the released data at once.
Imports synoBex.Form1.eDisplaymode

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports devDept.Graphics



Partial Public Class Form1
    Inherits Form


    ''' <summary>
    ''' Touches form controls and child forms, so it has to run on the UI thread. Every list or
    ''' dictionary it calls Clear on must already exist, because Clear on a Nothing reference throws
    ''' a NullReferenceException.
    ''' </summary>
    Public Sub Reset_All()


        ' A factor of 1 leaves radii unscaled, so no flattening is in effect until a loaded file
        ' changes it.
        plfsrf_FlattenedRadiusFactor = 1
        ' Drops the model entities held in this field before the viewport layers and the model
        ' arrays below are reset.
        plfmod_Entities.Clear()



        ' With no file loaded there is no FRF data, so this flag starts True and must be cleared
        ' by whatever code loads such data.
        plfmod_bNoFRFData = True


        plfall_bRotationDirection = True
        VP.renderContext.LockShaders(False)
        VP.DisplayMode = displayType.Rendered
        VP.AccurateTransparency = False


        VP.Rendered.ShowEdges = True


        ' Removes all layers from the viewport, so layer set-up has to happen again after the next
        ' load.
        VP.Layers.Clear()

        VP.OrientationMode = CType(1, orientationType)

        ' The four screenshot borders all go to -1, a value no pixel coordinate can take, marking
        ' them as unset.
        view_iScreenshot_BorderLeft = -1
        view_iScreenshot_BorderTop = -1
        view_iScreenshot_BorderRight = -1
        view_iScreenshot_BorderBottom = -1

        Me.Text = synoBex
        VP.ToolBar.Buttons(5).Pushed = False
        VP.ContextMenuStrip = Nothing


        ' Called with all seven flags False, so none of the user buttons it controls is active
        ' after a reset.
        plfall_Activate_UserButtons(False, False, False, False, False, False, False)


        ' Only Settings stays reachable from the side menu; Save and Save As need a loaded file
        ' and are hidden.
        TSMSide_Settings.Visible = True
        TSMSide_Save.Visible = False
        TSMSide_SaveAs.Visible = False


        bDataGridsGetFilled = True
        ' The three import entries are hidden, so the import routes stay unavailable until other
        ' code shows them again.
        TSM_ImportPLA.Visible = False
        TSM_ImportMOD.Visible = False
        TSM_Importplfsrf.Visible = False


        Form_plfsrf.LB_Time.Text = ""
        Form_plfsrf.LB_Frames.Text = ""


        ' The grid rows and the cached height values are reset together, so the saved heights
        ' never describe rows that no longer exist.
        Form_Groups.DG_Groups.Rows.Clear()
        iGroupsHeight = 0
        iGroupsRowHeight = 0
        ' Each child form is closed only when it is visible; hidden forms are left as they are.
        If Form_Groups.Visible = True Then Form_Groups.Close()

        Form_Results.DG_Results.Rows.Clear()
        iResultsHeight = 0
        iResultsRowHeight = 0

        If Form_Results.Visible = True Then Form_Results.Close()


        If FormFRF.Visible = True Then FormFRF.Close()
        FormFRF.Label_DirectFrequency.Text = ""
        If Form_plfsrf.Visible = True Then Form_plfsrf.Close()

        If Form_FRFLinking_plfsim.Visible = True Then Form_FRFLinking_plfsim.Close()

        If Form_Info.Visible = True Then Form_Info.Close()

        If FormImportFRFplfsim.Visible = True Then FormImportFRFplfsim.Close()

        If FormSettings.Visible = True Then FormSettings.Close()

        If plfall_FormDiagramLimits.Visible = True Then plfall_FormDiagramLimits.Close()

        If FormForces.Visible = True Then FormForces.Close()

        If Form_plfsim_MoveResults.Visible = True Then Form_plfsim_MoveResults.Close()


        plftda_iFrameNumber = 0
        ' ReDim x(0) leaves a one-element array whose index 0 holds the type's default value, not
        ' an empty array. UBound is 0 and Length is 1 for every array reset this way, here and
        ' below.
        ReDim plftda_Bauteilknoten(0)
        ReDim plftda_Lines(0)
        ReDim plftda_LineColors(0)
        ReDim plftda_DisplacementPoints(0)
        plftda_iSpeedSlowMotion = 1
        plftda_iSpeed = 1
        plftda_bVertexSelection = False
        plftda_arrVerschiebedaten_Original.Clear()
        plftda_arrMesspunktverlagerungen_Original.Clear()
        plftda_HighlightMeasurementPoint = False

        ' No display mode is active until a file has been read.
        plfall_iDisplayMode = eDisplaymode.None
        plfall_FileName = ""
        plfall_bShowProgress = False

        'Be aware that StandardView is not defined here. StandardView is only loaded once.
        plfall_OrientationMode = 0
        ' The camera rotation, target, distance and zoom values are zeroed here but, per the note
        ' above, are not loaded again here.
        plfall_StandardView_CameraRotationX = 0
        plfall_StandardView_CameraRotationY = 0
        plfall_StandardView_CameraRotationZ = 0
        plfall_StandardView_CameraRotationW = 0
        plfall_StandardView_CameraTargetX = 0
        plfall_StandardView_CameraTargetY = 0
        plfall_StandardView_CameraTargetZ = 0
        plfall_StandardView_CameraDistance = 0
        plfall_StandardView_ZoomOut_Perspective = 0
        plfall_StandardView_ZoomOut_Ortho = 0

        ' Backdated by 1000 ms, so any elapsed-time check against this stamp starts out at least
        ' one second old instead of zero.
        plfall_time1 = DateTime.Now.Subtract(TimeSpan.FromMilliseconds(1000))
        plfall_iFrameNumber = 0
        ' The stored default is accepted only in the range 1..96, otherwise 32 is used. For
        ' example, a default of 48 gives 48 frames with a highest frame index of 47, while 0 or
        ' 120 gives 32 frames and a highest index of 31.
        If plfall_iDefaultNumberofFrames > 0 And plfall_iDefaultNumberofFrames <= 96 Then
            plfall_iDesiredFrames = plfall_iDefaultNumberofFrames
            plfall_iFrameNumberMAX = plfall_iDesiredFrames - 1
        Else
            plfall_iDesiredFrames = 32
            plfall_iFrameNumberMAX = plfall_iDesiredFrames - 1
        End If
        ' The running flag is cleared before Timer1 is stopped, so the flag already reads False
        ' once the timer halts.
        plfall_AnimationRunning = False
        Timer1.Stop()
        plfall_bFileIsRead = False
        ReDim plfall_ResultLinks(0)
        plfall_arrFREQ_Name = ""
        plfall_arrGXXREL_Name = ""
        plfall_arrGYYREL_Name = ""
        plfall_arrGZZREL_Name = ""

        plfall_arrGXXRELPhase_Name = ""
        plfall_arrGYYRELPhase_Name = ""
        plfall_arrGZZRELPhase_Name = ""

        ' The frequency array and the X/Y/Z amplitude and phase arrays shrink to one element each,
        ' matching their names cleared just above.
        ReDim plfall_arrFREQ(0)
        ReDim plfall_arrGXXREL(0)
        ReDim plfall_arrGYYREL(0)
        ReDim plfall_arrGZZREL(0)

        ReDim plfall_arrGXXRELPhase(0)
        ReDim plfall_arrGYYRELPhase(0)
        ReDim plfall_arrGZZRELPhase(0)

        ' The current axis limits and their _default copies get identical values: X from 0 to 200
        ' in steps of 50, and Y from 0.0001 to 1 in steps of 1.
        plfall_FRF_XAxis_min = 0
        plfall_FRF_XAxis_max = 200
        plfall_FRF_XAxis_Interval = 50

        plfall_FRF_YAxis_min = 0.0001
        plfall_FRF_YAxis_max = 1
        plfall_FRF_YAxis_Interval = 1

        plfall_FRF_XAxis_min_default = 0
        plfall_FRF_XAxis_max_default = 200
        plfall_FRF_XAxis_Interval_default = 50
        plfall_FRF_YAxis_min_default = 0.0001
        plfall_FRF_YAxis_max_default = 1
        plfall_FRF_YAxis_Interval_default = 1

        ' The German and English descriptions both state that no file is open.
        plfall_Dateibeschreibung_Deutsch = "Keine Datei geöffnet"
        plfall_Dateibeschreibung_Englisch = "No File opened"
        plfall_SpacePressed = False

        pla_vcountmax = 0
        ReDim pla_Vertices(0)
        ReDim pla_Groups(0)
        ReDim pla_arrVertices(0)
        ReDim pla_arrTriangles(0)

        ReDim pla_arrGroups(0)
        ReDim pla_arrResultData(0)
        ReDim pla_arrStressData(0)

        ReDim pla_arrResults(0)

        ReDim pla_arrEdges(0)
        pla_arrBeams.Clear()
        ReDim pla_arrManuelleLinien(0)
        pla_iLine1 = 0
        pla_iLine2 = 0
        pla_iline3 = 0

        ReDim pla_sSolutions(0)
        ReDim pla_arrCurrentRES(0)
        pla_arrBalkendurchmesser.Clear()
        ReDim pla_EdgesToVertices(0)
        pla_arrRingLinien.Clear()


        plfmod_Maschinenhersteller = ""
        plfmod_Maschinentyp = ""
        plfmod_Maschinennummer = ""
        plfmod_Messdatum = ""


        ReDim plfmod_Bauteile(0)
        ReDim plfmod_Results(0)
        ReDim plfmod_Knoten(0)
        ReDim plfmod_Knoten_Mapping(0)
        ReDim plfmod_Linien(0)
        ReDim plfmod_Triangles(0)
        ReDim plfmod_Triangles_Backup(0)
        ReDim plfmod_Frequenz(0)
        plfmod_Entity_Vertex_Mapping.Clear()
        ReDim plfmod_UFs_Ampl(0)
        ReDim plfmod_UFs_Phase(0)
        ReDim plfmod_Real(0)
        ReDim plfmod_Imag(0)
        ReDim plfmod_Labels(0)

        plfmod_iFrequenz = 0
        ' The amplification starts at 256, the same value that plfsim_sngAmplification receives
        ' further down.
        plfmod_sngAmplification = 256
        plfmod_iresult = 0
        plfmod_dFrequency = 0
        plfmod_DirectFrequencyAnalysis = False
        plfmod_bVertexSelection = False
        ' -1 is outside every zero-based index, so no vertex counts as selected.
        plfmod_SelectedVertexID = -1
        plfmod_FRFSumButOnlySelected = False

        plfmod_FRFatVertex = -1 'Cursor
        ReDim plfmod_Polygone(0)
        ReDim plfmod_Knoten_Point3D(0)
        plfmod_BigTriangles.Clear()
        plfmod_MittlereMaximaleSeitenlaenge = 0
        ReDim plfmod_Normalenmittelung(0)

        plfmod_iNumberofPasses = 0

        plfmod_sngFrequenz = 0

        plfmod_iVertexLabelCoordinates = -1

        plfmod_LabelData.Clear()

        ReDim plfmod_MaximaleDeformationen(0)
        ReDim plfmod_Knoten_Point3D_TextureCoord(0)

        plfmod_bIsOperationalModalAnalysis = False


        plfsrf_bFlattenSurface = False

        ' Releases the resources held by the plfsrf_VBO object before the plfsrf arrays that feed
        ' it are shrunk.
        plfsrf_VBO.Dispose()
        ReDim plfsrf_X_X(0)
        ReDim plfsrf_Y_TH(0)
        ReDim plfsrf_SIN_TH(0)
        ReDim plfsrf_COS_TH(0)
        ReDim plfsrf_Z_DR(0)
        ReDim plfsrf_Z_used(0)
        ReDim plfsrf_Points(0)
        ReDim plfsrf_Points_XYZR(0)

        ReDim plfsrf_VBOVertexData(0)
        ReDim plfsrf_VBOVertexData_CopyArray(0)
        ReDim plfsrf_Normals(0)
        ReDim plfsrf_Walls_CopyArray(0)
        ReDim plfsrf_VBOOutlines(0)

        ReDim plfsrf_VBOForces(0)
        plfsrf_VBOForcePoints.Clear()

        ReDim plfsrf_VBODeformedLines(0)
        ReDim plfsrf_VBOUndeformedLines(0)
        ReDim plfsrf_VBOScale1(0)
        ReDim plfsrf_VBOScale2(0)

        ' The deformation factor starts at 2, between the minimum of 0.001 and the maximum of 100
        ' set next.
        plfsrf_iDeformationFactor = 2
        plfsrf_iminDeformationFactor = 0.001
        plfsrf_iMaxDeformationFactor = 100
        plfsrf_Planfraesen_CropX0 = 0
        plfsrf_Planfraesen_CropX1 = 0
        plfsrf_Planfraesen_CropY0 = 0
        plfsrf_Planfraesen_CropY1 = 0
        plfall_MouseMoveStartzeit = Date.Now

        ' ReDim with upper bound 255 gives 256 zero-filled entries per color channel, indices 0
        ' through 255.
        ReDim plfsrf_Colors_R(255)
        ReDim plfsrf_Colors_G(255)
        ReDim plfsrf_Colors_B(255)

        plfsrf_ZSkalierung = 0

        plfsrf_ZSkalierung_MinZ = 0
        plfsrf_ZSkalierung_MaxZ = 0
        plfsrf_ipt_minabstand = -1
        plfsrf_ifixed1 = -1
        plfsrf_ifixed2 = -1
        plfsrf_iAnzahlVBOSchritte = 0
        plfsrf_iAnzahlVBOSchritte_Rest = 0

        plfsrf_ColorExponent = 1
        plfsrf_Speicherpotenz = 1
        ' Both bounding-box corners sit at the origin, giving a zero-size box until geometry is
        ' loaded.
        plfsrf_BoundingBox_min = New Point3D(0, 0, 0)
        plfsrf_BoundingBox_max = New Point3D(0, 0, 0)

        ReDim plfsrf_Frames(0)
        plfsrf_AnzahlFrames = 0

        plfsrf_HeaderDoubles.Clear()
        plfsrf_HeaderDoublesCount = 0

        plfsrf_Frames_xindex.Clear()
        plfsrf_Frames_xwdh.Clear()
        plfsrf_Frames_yindex.Clear()
        plfsrf_Frames_ywdh.Clear()
        plfsrf_Frames_zvalue.Clear()
        plfsrf_iFrameNumber = 0
        plfsrf_isAnimation = False

        plfsrf_Tool_Center_X = 0
        plfsrf_Tool_Center_Y = 0
        plfsrf_Tool_Center_Z = 0
        plfsrf_Tool_Diameter = 0
        plfsrf_Tool_Height = 0
        plfsrf_Tool_Width = 0
        plfsrf_isloading = True

        plfsrf_bAnimationControl = False

        plfsrf_AnzahlSchneiden = 0
        plfsrf_AnzahlSchneidenpunkte = 0

        plfsrf_Werkzeuggeometrie.Clear()

        plfsrf_wx_soll = 0
        plfsrf_wy_soll = 0
        plfsrf_wz_soll = 0
        plfsrf_tx_soll = 0
        plfsrf_ty_soll = 0
        plfsrf_tz_soll = 0

        plfsrf_wx_ist = 0
        plfsrf_wy_ist = 0
        plfsrf_wz_ist = 0
        plfsrf_tx_ist = 0
        plfsrf_ty_ist = 0
        plfsrf_tz_ist = 0

        plfsrf_bFramehochzaehlen = False

        plfsrf_iSpeed = 1
        plfsrf_iSpeedSlowMotion = 1
        plfsrf_AnzahlFrames = 0

        plfsrf_Schneidentyp.Clear()

        plfsrf_Werkstuecktyp = ""
        plfsrf_Matrizen.Clear()

        ReDim plfsrf_ZSoll(0)
        plfsrf_MinimalerRadius = 0
        plfsrf_MaximalerRadius = 0

        plfsrf_Drehen_jStart = 0
        plfsrf_Drehen_jEnde = 0

        plfsrf_Drehen_Winkeldarstellung = 0
        plfsrf_Drehen_Winkeldarstellung_alterWert = 0
        plfsrf_Drehen_Schnittdarstellung = False

        plfsrf_hasFRF = False

        plfsrf_Drehen_VBOLength_notcut = 0

        plfsrf_Planfraesen_ScaleX_mm = 0
        plfsrf_Planfraesen_ScaleY_mm = 0
        plfsrf_Planfraesen_ScaleXOffset_mm = 0
        plfsrf_Planfraesen_ScaleYOffset_mm = 0
        plfsrf_Scale1Pos.X = 0
        plfsrf_Scale1Pos.Y = 0
        plfsrf_Scale1Pos.Z = 0
        plfsrf_Scale2Pos.X = 0
        plfsrf_Scale2Pos.Y = 0
        plfsrf_Scale2Pos.Z = 0

        ' Selection and drag IDs go to -1, so no entity counts as selected or dragged, and the
        ' mouse-move start points are zeroed.
        plfsrf_SelectedEntityID = -1
        plfsrf_MouseMoveFromXY.X = 0
        plfsrf_MouseMoveFromXY.Y = 0
        plfsrf_MouseMoveFromXY.Z = 0
        plfsrf_DragID = -1
        plfsrf_MouseMoveFromXZ.X = 0
        plfsrf_MouseMoveFromXZ.Y = 0
        plfsrf_MouseMoveFromXZ.Z = 0

        plfsrf_HaveMouse = False

        plfsrf_Runddrehen_Hoehe = 0
        plfsrf_Runddrehen_Durchmesser = 0

        plfsrf_Aussendrehen_ScaleXOffset_mm = 0
        plfsrf_Aussendrehen_ScaleX_mm = 0
        plfsrf_Innendrehen_ScaleXOffset_mm = 0
        plfsrf_Innendrehen_ScaleX_mm = 0
        plfsrf_Aussendurchmesser = 0
        plfsrf_Innendurchmesser = 0
        plfsrf_VBOForcePoints_Start1 = 0
        plfsrf_VBOForcePoints_Start2 = 0
        plfsrf_VBOForcePoints_Start3 = 0
        plfsrf_VBOForcePoints_Ende1 = 0
        plfsrf_VBOForcePoints_Ende2 = 0
        plfsrf_VBOForcePoints_Ende3 = 0
        plfsrf_iQuadsWithoutWalls = 0

        ReDim plfsrf_LineIndices(0)

        plfsrf_Drehzahl = 0
        plfsrf_Zustellung = 0
        plfsrf_Vorschub = 0
        plfsrf_Kraftskalierung = 0
        plfsrf_Momentskalierung = 0

        ReDim byteVorschaudaten(0)

        'from plfsim
        plfsim_ActionMode = eActionMode.None
        plfsim_BoundingBox_min = New Point3D(0, 0, 0)
        plfsim_BoundingBox_max = New Point3D(0, 0, 0)

        ReDim plfsim_VBOvertices(0)
        ReDim plfsim_VBOverticesRESULT(0)
        ReDim plfsim_VBOverticesRESULT_ColorIndex(0)
        ReDim plfsim_VBOverticesSTRESS_ColorTexCoord(0)

        ReDim plfsim_VBOnormals(0)
        ReDim plfsim_VBOtriangles(0)
        ReDim plfsim_VBOTextureCoords(0)
        ReDim plfsim_VBOlines(0)
        ReDim plfsim_VBOlinesFE(0)

        ReDim plfsim_VBOUndeformedLines(0)
        ReDim plfsim_VBOUndeformedLines_AllParts(0)
        ReDim plfsim_VBOAllResults(0)
        plfsim_iMaxEntity = 0
        plfsim_sngAmplification = 256
        ' Copies the fresh value of 256, so the current and old amplification start equal.
        plfsim_sngAmplification_old = plfsim_sngAmplification

        plfsim_iresult = 0
        plfsim_iresult2 = 0

        plfsim_iEntityCountwithoutPoints = 0

        plfsim_SelfWeightLoadCase.Clear()
        plfsim_SelfWeightMoveParts.Clear()
        plfsim_iSelfWeightFrameNumber = 0
        plfsim_iSelfWeightInterpolationNumber = 0
        plfsim_iSelfWeightFrameDirection = 1

        plfsim_SelfWeight_dX = 0
        plfsim_SelfWeight_dY = 0
        plfsim_SelfWeight_dZ = 0
        plfsim_SelfWeight_X0 = 0
        plfsim_SelfWeight_Y0 = 0
        plfsim_SelfWeight_Z0 = 0
        plfsim_SelfWeight_X1 = 0
        plfsim_SelfWeight_Y1 = 0
        plfsim_SelfWeight_Z1 = 0
        plfsim_SelfWeight_DA = 0

        ' The start-entity indices for adding lines, deleting lines, deleting elements and
        ' switching elements all return to 0, and the ID lists that go with them are cleared next.
        plfsim_iAddLines_StartEntity = 0
        plfsim_iDeleteLines_StartEntity = 0
        plfsim_iDeleteElements_StartEntity = 0
        plfsim_iSwitchElements_StartEntity = 0

        plfsim_arrDeleteLines_IDs.Clear()
        plfsim_arrDeleteElements_IDs.Clear()
        plfsim_arrSwitchElements_IDs.Clear()

        plfsim_bPartColorsAreSet = False
        plfsim_arrAddNodes.Clear()

        plfsim_arrManuelleLinien.Clear()

        ReDim plfsim_arrVertexMapping(0)
        ReDim plfsim_arrVertexMappingTriangles(0)
        ReDim plfsim_arrVertexHasEdge(0)
        ReDim plfsim_arrTrianglesOfVertex(0)
        plfsim_AcceptChanges = False
        plfsim_DecimatedNodesPercentage = 0

        plfsim_DecimatedTrianglesPercentage = 0

        plfsim_DecimatedNodeNumber = 0
        plfsim_DecimatedTriangleNumber = 0

        plfsim_bShowStress = False

        plfsim_arrEdgeBeams.Clear()
        plfsim_arrEdgeBeams_Groups.Clear()

        iplfsim_VBOVerticesCount_WithoutBeams = 0

        plfsim_arrResultOrder.Clear()

        plfsim_arrMoveVertices.Clear()

        ' All three measure-distance IDs are -1, so no point is highlighted or picked for a
        ' measurement.
        plfsim_iMeasureDistance_HighlightedID = -1
        plfsim_iMeasureDistance_Point1ID = -1
        plfsim_iMeasureDistance_Point2ID = -1


        ' Called only after the orientation mode and camera fields above have been zeroed, so it
        ' runs against the reset state.
        plfall_Set_Perspective()

        ' The twenty-four temperature structures are released one by one through the helper below,
        ' which sets every downsample level to Nothing.
        plftemp_ClearTempArray(plftemp_Temperature001)
        plftemp_ClearTempArray(plftemp_Temperature002)
        plftemp_ClearTempArray(plftemp_Temperature003)
        plftemp_ClearTempArray(plftemp_Temperature004)
        plftemp_ClearTempArray(plftemp_Temperature005)
        plftemp_ClearTempArray(plftemp_Temperature006)
        plftemp_ClearTempArray(plftemp_Temperature007)
        plftemp_ClearTempArray(plftemp_Temperature008)
        plftemp_ClearTempArray(plftemp_Temperature009)
        plftemp_ClearTempArray(plftemp_Temperature010)
        plftemp_ClearTempArray(plftemp_Temperature011)
        plftemp_ClearTempArray(plftemp_Temperature012)
        plftemp_ClearTempArray(plftemp_Temperature013)
        plftemp_ClearTempArray(plftemp_Temperature014)
        plftemp_ClearTempArray(plftemp_Temperature015)
        plftemp_ClearTempArray(plftemp_Temperature016)
        plftemp_ClearTempArray(plftemp_Temperature017)
        plftemp_ClearTempArray(plftemp_Temperature018)
        plftemp_ClearTempArray(plftemp_Temperature019)
        plftemp_ClearTempArray(plftemp_Temperature020)
        plftemp_ClearTempArray(plftemp_Temperature021)
        plftemp_ClearTempArray(plftemp_Temperature022)
        plftemp_ClearTempArray(plftemp_Temperature023)
        plftemp_ClearTempArray(plftemp_Temperature024)
        ' Zeroing the measurement end time and the added seconds clears the temperature time axis
        ' together with its data.
        plftemp_dMeasurementEndTime = 0
        plftemp_dAddSeconds = 0

        plftemp_bVertexSelection = False
        plftemp_SelectedLabel = -1


        ' The references dropped above only become collectable, so a collection is forced here.
        ' WaitForPendingFinalizers then blocks until finalizers, such as those of disposed
        ' objects, have run, so their memory is reclaimed before control returns to the caller.
        GC.Collect()
        GC.WaitForPendingFinalizers()


    End Sub

    ''' <summary>
    ''' ByRef is needed because the assignments must reach the caller's field; if
    ''' eAllAndDownsampleData is a structure, ByVal would clear only a copy and leave the stored
    ''' data referenced.
    ''' </summary>
    Public Sub plftemp_ClearTempArray(ByRef arr As eAllAndDownsampleData)
        ' Each Data_1_n field is set to Nothing rather than emptied, so the arrays it held can be
        ' collected.
        arr.Data_1_1 = Nothing
        arr.Data_1_4 = Nothing
        arr.Data_1_8 = Nothing
        arr.Data_1_16 = Nothing
        arr.Data_1_32 = Nothing
        arr.Data_1_64 = Nothing
        arr.Data_1_128 = Nothing
        arr.Data_1_256 = Nothing
        arr.Data_1_512 = Nothing
        arr.Data_1_1024 = Nothing
        arr.Data_1_2048 = Nothing
        arr.Data_1_4096 = Nothing
        arr.Data_1_8192 = Nothing
        arr.Data_1_16384 = Nothing
    End Sub


End Class
