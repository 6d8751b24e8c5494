''' <summary>
''' Plots three response curves against frequency from arrays held on Form1 (series 0 to 2), puts
''' marker points on them at the frequencies of Form1's result links (series 3 to 5), and draws a
''' two-point vertical bar (series 6) for direct frequency analysis. Mouse moves find the marker
''' nearest the cursor and enlarge it, and a left click locks that marker and makes its result the
''' active one on Form1 and in the Form_Results grid. Zooming runs across the zoom menu, MouseDown,
''' MouseMove, Paint and MouseUp, which write new limits to Form1 and reapply them. The hover and
''' lock index pairs use -1 for none, and plfall_ZeichneFRF resets them all before the marker series
''' are rebuilt so no stale point index is used.
''' </summary>
Public Class FormFRF
    ''' <summary>
    ''' While True the three mouse handlers return at once; it is set during Load and again on
    ''' FormClosing.
    ''' </summary>
    Private bIsLoading As Boolean = True
    ''' <summary>
    ''' These five flags only choose the checkmark or empty image in CMS_FRF_Opening; the click
    ''' handlers keep the three part-scope flags and the two mode flags each mutually exclusive.
    ''' </summary>
    Private AlleTeileToolStripMenuItemChecked As Boolean = True
    Private EingeblendeteTeileToolStripMenuItemChecked As Boolean = False
    Private PunktToolStripMenuItemChecked As Boolean = False
    Private ModeShapesToolStripMenuItemChecked As Boolean = True
    Private DirectFrequencyAnalysisToolStripMenuItemChecked As Boolean = False

    Public bShowMeasuringPointLabels_Saved As Boolean
    ''' <summary>
    ''' Series and point index of the marker enlarged by the previous hover, kept so it can be
    ''' shrunk back to size 8 when the cursor moves to another marker.
    ''' </summary>
    Public last_iSeries_min As Integer = -1
    Public last_iIndex_min As Integer = -1
    ''' <summary>
    ''' Smallest scaled cursor-to-marker distance from the last hover search; the huge start value
    ''' lets the first marker examined always win.
    ''' </summary>
    Public dabstand_min As Double = 1.0E+20
    ''' <summary>
    ''' Marker nearest the cursor from the last hover search, as series 3, 4 or 5 and a point index;
    ''' MouseDown locks exactly this pair.
    ''' </summary>
    Public iSeries_min As Integer = -1
    Public iIndex_min As Integer = -1
    ''' <summary>
    ''' Result name shown on the hovered marker, filled by MouseMove from the matching result link;
    ''' MouseDown locks nothing while it is empty.
    ''' </summary>
    Public sResultName As String = ""
    ''' <summary>
    ''' Marker of the active result, drawn at size 16 with border width 2 and the result name as its
    ''' label.
    ''' </summary>
    Public iSeries_locked As Integer = -1
    Public iIndex_locked As Integer = -1
    Public sResultName_locked As String = ""
    ''' <summary>
    ''' Locked marker of the previous selection, shrunk back to normal before a new marker is
    ''' locked.
    ''' </summary>
    Public last_iSeries_locked As Integer = -1
    Public last_iIndex_locked As Integer = -1

    ''' <summary>
    ''' Time stamp used to throttle MouseMove: a hover search runs only 100 ms after the last
    ''' completed one, a rectangle redraw only after 50 ms.
    ''' </summary>
    Public StartZeit As DateTime
    ''' <summary>
    ''' Zoom-to-selection mode, set by the zoom menu item and cleared by a left MouseUp or by
    ''' pressing any other button.
    ''' </summary>
    Public bZoomenaufAuswahl As Boolean = False
    ''' <summary>
    ''' True from a left MouseDown in zoom mode until MouseUp; MouseMove only updates the selection
    ''' rectangle while it is set.
    ''' </summary>
    Private bHaveMouse As Boolean
    Private bMoveRectangle As Boolean
    ''' <summary>
    ''' Drag start and last drawn corner in mouse coordinates, -1 meaning unset; MouseUp applies a
    ''' zoom only when ptLast.X is not -1, that is after at least one drawn rectangle.
    ''' </summary>
    Public ptOriginal As Point
    Public ptLast As Point
    ''' <summary>
    ''' Screen-coordinate form of the normalized selection rectangle, filled by
    ''' MyDrawReversibleRectangle.
    ''' </summary>
    Private rc As Rectangle
    ''' <summary>
    ''' Normalized corners of the selection rectangle (top-left and bottom-right); ChartFRF_Paint
    ''' draws from them and the mouse-up path turns them into axis values.
    ''' </summary>
    Dim ex1 As Integer
    Dim ey1 As Integer
    Dim ex2 As Integer
    Dim ey2 As Integer
    ''' <summary>
    ''' True between plfmod_VertexPick_Start and plfmod_VertexPick_End; the Show_FRF methods check
    ''' it to end a pending pick first.
    ''' </summary>
    Private b_Pickhasbeenstarted As Boolean = False
    ''' <summary>
    ''' Form1 display settings saved by plfmod_VertexPick_Start and written back by
    ''' plfmod_VertexPick_End.
    ''' </summary>
    Private b_old_Animationrunning As Boolean
    Private i_old_FrameNumber As Integer
    Private b_old_ShowVertices As Boolean
    Private b_old_ShowVertexLabels As Boolean
    Private sng_old_Deformation As Single

    ''' <summary>
    ''' Sets axis titles and menu texts for German or for the other language; the Y title depends on
    ''' display mode, and in plfmod on whether operational modal analysis is set, which drops the
    ''' µm/N unit for a dimensionless one.
    ''' </summary>
    Public Sub FRF_Sprachumstellung()

        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            Select Case Form1.plfall_iDisplayMode
                Case Form1.eDisplaymode.plfmod
                    If Form1.plfmod_bIsOperationalModalAnalysis = False Then
                        ChartFRF.ChartAreas(0).AxisY.Title = "Übertragungsfunktion [µm/N]"
                    Else
                        ChartFRF.ChartAreas(0).AxisY.Title = "Übertragungsfunktion [-]"
                    End If
                Case Else
                    ChartFRF.ChartAreas(0).AxisY.Title = "Nachgiebigkeit [µm/N]"
            End Select
            ChartFRF.ChartAreas(0).AxisX.Title = "Frequenz [Hz]"
            AlleTeileToolStripMenuItem.Text = "Summe der Übertragungsfunktionen aller Bauteile"
            EingeblendeteTeileToolStripMenuItem.Text = "Summe der Übertragungsfunktionen der eingeblendeten Bauteile"
            PunktToolStripMenuItem.Text = "Übertragungsfunktion an einem Messpunkt"
            ModeShapesToolStripMenuItem.Text = "Schwingungformanalyse"
            DirectFrequencyAnalysisToolStripMenuItem.Text = "Direkte Frequenzanalyse"
            TSM_FRF_ZoomIn.Text = "Auf Auswahl zoomen" 'Zoom In to Selection
            TSM_FRF_Standard.Text = "Standardeinstellung der Achsen" 'Zoom In to Standard
            TSM_FRF_FormatAxes.Text = "Achsen formatieren"

        Else
            ChartFRF.ChartAreas(0).AxisX.Title = "Frequency [Hz]"
            Select Case Form1.plfall_iDisplayMode
                Case Form1.eDisplaymode.plfmod
                    If Form1.plfmod_bIsOperationalModalAnalysis = False Then
                        ChartFRF.ChartAreas(0).AxisY.Title = "Transfer Function [µm/N]"
                    Else
                        ChartFRF.ChartAreas(0).AxisY.Title = "Transfer Function [-]"
                    End If
                Case Else
                    ChartFRF.ChartAreas(0).AxisY.Title = "Flexibility [µm/N]"
            End Select
            AlleTeileToolStripMenuItem.Text = "TF Sum of All Components"
            EingeblendeteTeileToolStripMenuItem.Text = "TF Sum of Visible Components"
            PunktToolStripMenuItem.Text = "TF at Measuring Point"
            ModeShapesToolStripMenuItem.Text = "Mode Shape Analysis"
            DirectFrequencyAnalysisToolStripMenuItem.Text = "Direct Frequency Analysis"

            TSM_FRF_ZoomIn.Text = "Zoom In to Selection" 'Zoom In to Selection
            TSM_FRF_Standard.Text = "Zoom In to Standard" 'Zoom In to Standard
            TSM_FRF_FormatAxes.Text = "Format Axes"
        End If

        ' The part-scope and analysis-mode menu items and both separators only apply to plfmod; in
        ' every other display mode their text is emptied and they are hidden, leaving the zoom and
        ' axis items.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
            EingeblendeteTeileToolStripMenuItem.Visible = True
            AlleTeileToolStripMenuItem.Visible = True
            PunktToolStripMenuItem.Visible = True
            ModeShapesToolStripMenuItem.Visible = True
            DirectFrequencyAnalysisToolStripMenuItem.Visible = True
            ToolStripSeparator1.Visible = True
            ToolStripSeparator2.Visible = True
        Else
            EingeblendeteTeileToolStripMenuItem.Text = ""
            AlleTeileToolStripMenuItem.Text = ""
            PunktToolStripMenuItem.Text = ""
            ModeShapesToolStripMenuItem.Text = ""
            DirectFrequencyAnalysisToolStripMenuItem.Text = ""
            EingeblendeteTeileToolStripMenuItem.Visible = False
            AlleTeileToolStripMenuItem.Visible = False
            PunktToolStripMenuItem.Visible = False
            ModeShapesToolStripMenuItem.Visible = False
            DirectFrequencyAnalysisToolStripMenuItem.Visible = False
            ToolStripSeparator1.Visible = False
            ToolStripSeparator2.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Disables the form and sets bIsLoading so no mouse handler touches half-built series; the
    ''' order matters because titles and zoom state are reset before the curves are computed and
    ''' drawn.
    ''' </summary>
    Private Sub FormFRF_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        bIsLoading = True
        Me.Enabled = False

        FRF_Sprachumstellung()
        bZoomenaufAuswahl = False
        ' Unset drag corners, so a stale ptLast cannot trigger a zoom on the first MouseUp.
        ptLast.X = -1
        ptLast.Y = -1
        ptOriginal.X = -1
        ptOriginal.Y = -1
        b_Pickhasbeenstarted = False
        ' Returns at once outside plfmod; there the chart shows whatever arrays Form1 already
        ' holds.
        plfmod_Show_FRF_of_all_Parts()
        plfall_ZeichneFRF()

        Me.Enabled = True
        bIsLoading = False
    End Sub

    ''' <summary>
    ''' Rebuilds curves and markers and then re-marks the active result; callers use it after the
    ''' curve arrays or the analysis mode change.
    ''' </summary>
    Public Sub plfall_ZeichneFRF()
        '----------------------------------------------------------------------------------------------------------
        '-- Aktualisiert die Darstellung der Nachgiebigkeiten und stellt Punkte ein
        '----------------------------------------------------------------------------------------------------------


        dabstand_min = 1.0E+20
        ' All highlight indices go back to -1 because Zeichne_FRF_REL clears series 3 to 5 and an
        ' old index could point past the new point count.
        last_iSeries_min = -1
        last_iIndex_min = -1

        iSeries_min = -1
        iIndex_min = -1

        iSeries_locked = -1
        iIndex_locked = -1

        last_iSeries_locked = -1
        last_iIndex_locked = -1

        ' The marker series get the chart background behind their labels and the X-axis title
        ' font, so hover and lock labels match the axis text.
        ChartFRF.Series(3).LabelBackColor = ChartFRF.BackColor
        ChartFRF.Series(3).Font = ChartFRF.ChartAreas(0).AxisX.TitleFont

        ChartFRF.Series(4).LabelBackColor = ChartFRF.BackColor
        ChartFRF.Series(4).Font = ChartFRF.ChartAreas(0).AxisX.TitleFont


        ChartFRF.Series(5).LabelBackColor = ChartFRF.BackColor
        ChartFRF.Series(5).Font = ChartFRF.ChartAreas(0).AxisX.TitleFont

        ' Restarting the timer keeps MouseMove from running a hover search within 100 ms of the
        ' redraw.
        StartZeit = System.DateTime.Now
        Zeichne_FRF_REL()

        Set_Result_to_Graph()


    End Sub
    ''' <summary>
    ''' Marks the marker of the active result: finds the active result's name on Form1, looks for
    ''' result links with that name, and among markers at their frequencies locks the one with the
    ''' highest Y value.
    ''' </summary>
    Public Sub Set_Result_to_Graph()
        'erster funktionsteil: welches result ist aktiv?
        Dim bx, by, bz As Boolean
        Dim d As Double
        Dim ix, iy As Integer
        Dim sResult As String = ""

        ' In display modes other than pla, plfsim and plfmod sResult stays empty, so no link name
        ' can match.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then

            sResult = Form1.pla_arrResults(Form1.plfsim_iresult).Name
            sResultName = sResult
        End If
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then

            sResult = Form1.plfmod_Results(Form1.plfmod_iresult).Name
            sResultName = sResult
        End If


        ' In plfsrf mode all marker series and the frequency bar are switched off, as that mode
        ' has no result links to show.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then
            ChartFRF.Series(3).Enabled = False
            ChartFRF.Series(4).Enabled = False
            ChartFRF.Series(5).Enabled = False
            ChartFRF.Series(6).Enabled = False
        End If

        ' Direct frequency analysis in plfmod uses series 3 to 5 for the bar markers instead, so
        ' result markers are only matched in the other cases.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Or (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod And Not Form1.plfmod_DirectFrequencyAnalysis) Then


            iy = -1
            ix = -1

            ' The loop starts at index 1, so a single-entry link array has nothing to match and
            ' entry 0 is never used as a link.
            If Form1.plfall_ResultLinks.Length > 1 Then
                Dim i As Integer
                For i = 1 To Form1.plfall_ResultLinks.Length - 1

                    Dim a As Form1.plfall_ResultLink
                    a = New Form1.plfall_ResultLink
                    a = Form1.plfall_ResultLinks(i)


                    ' Names are compared trimmed and upper-cased, so "mode 1 " and "MODE 1" match.
                    If (Trim(UCase(a.ResultName)) = Trim(UCase(sResult))) Then
                        Dim h As Double
                        ' h is shared by all matching links and all three series, so the overall
                        ' highest Y wins; with strict greater-than a tie keeps the earlier series,
                        ' 3 before 4 before 5.
                        h = -10 ^ 9
                        Dim j, k, l As Integer
                        d = a.Frequency
                        bx = a.bx
                        by = a.by
                        bz = a.bz

                        If bx = True Then
                            If (ChartFRF.Series(3).Points.Count >= 1) Then
                                For j = 0 To ChartFRF.Series(3).Points.Count - 1

                                    ' Markers are placed at the link's own frequency by
                                    ' Zeichne_FRF_REL, so this 1e-6 tolerance only has to absorb
                                    ' rounding, not grid spacing.
                                    If Math.Abs(d - ChartFRF.Series(3).Points(j).XValue) < 0.000001 Then
                                        If ChartFRF.Series(3).Points(j).YValues(0) > h Then
                                            h = ChartFRF.Series(3).Points(j).YValues(0)
                                            iy = 3
                                            ix = j

                                        End If
                                    End If
                                Next
                            End If
                        End If
                        If by = True Then
                            If (ChartFRF.Series(4).Points.Count >= 1) Then
                                For k = 0 To ChartFRF.Series(4).Points.Count - 1

                                    If Math.Abs(d - ChartFRF.Series(4).Points(k).XValue) < 0.000001 Then

                                        If ChartFRF.Series(4).Points(k).YValues(0) > h Then
                                            h = ChartFRF.Series(4).Points(k).YValues(0)
                                            iy = 4
                                            ix = k
                                        End If
                                    End If

                                Next
                            End If
                        End If
                        If bz = True Then
                            If (ChartFRF.Series(5).Points.Count >= 1) Then
                                For l = 0 To ChartFRF.Series(5).Points.Count - 1

                                    If Math.Abs(d - ChartFRF.Series(5).Points(l).XValue) < 0.000001 Then


                                        If ChartFRF.Series(5).Points(l).YValues(0) > h Then
                                            h = ChartFRF.Series(5).Points(l).YValues(0)
                                            iy = 5
                                            ix = l
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    End If
                Next
            End If

            ' Example: a link with bx and by set at 120 Hz and Y values 0.5 in series 3 and 2.0 in
            ' series 4 ends with iy = 4 and ix at that point, so the series 4 marker is locked.
            If Not iy = -1 And Not ix = -1 Then

                'markierung der Punkte-------------------------------------------------------------------------------------------

                If Not iSeries_locked = -1 And Not iIndex_locked = -1 Then


                    ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerSize = 8
                    ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerBorderWidth = 1
                    ChartFRF.Series(iSeries_locked).Points(iIndex_locked).Label = ""
                End If
                If Not last_iSeries_locked = -1 And Not last_iIndex_locked = -1 Then

                    ChartFRF.Series(last_iSeries_locked).Points(last_iIndex_locked).MarkerSize = 8
                    ChartFRF.Series(last_iSeries_locked).Points(last_iIndex_locked).MarkerBorderWidth = 1
                    ChartFRF.Series(last_iSeries_locked).Points(last_iIndex_locked).Label = ""

                End If
                If Not last_iSeries_min = -1 And Not last_iIndex_min = -1 Then

                    ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerSize = 8
                    ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerBorderWidth = 1
                    ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).Label = ""
                End If
                If Not iSeries_min = -1 And Not iIndex_min = -1 Then

                    ChartFRF.Series(iSeries_min).Points(iIndex_min).MarkerSize = 8
                    ChartFRF.Series(iSeries_min).Points(iIndex_min).MarkerBorderWidth = 1
                    ChartFRF.Series(iSeries_min).Points(iIndex_min).Label = ""

                End If
                ' The label text is the result name and its colour is the marker's border colour,
                ' so label and marker read as one.
                iSeries_locked = iy
                iIndex_locked = ix
                sResultName_locked = sResult

                ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerSize = 16
                ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerBorderWidth = 2
                ChartFRF.Series(iSeries_locked).Points(iIndex_locked).Label = sResultName_locked
                ChartFRF.Series(iSeries_locked).Points(iIndex_locked).LabelForeColor = ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerBorderColor

                ' Recorded as the previous lock so the next click or redraw can shrink it again.
                last_iSeries_locked = iy
                last_iIndex_locked = ix
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the X limits and interval from Form1 onto the chart; the Y interval is fixed at 1 and
    ''' Form1.plfall_FRF_YAxis_Interval is not read here.
    ''' </summary>
    Public Sub plfall_FRF_Set_Axes()


        ChartFRF.ChartAreas(0).AxisX.Minimum = Form1.plfall_FRF_XAxis_min
        ChartFRF.ChartAreas(0).AxisX.Maximum = Form1.plfall_FRF_XAxis_max
        ChartFRF.ChartAreas(0).AxisX.MajorGrid.Interval = Form1.plfall_FRF_XAxis_Interval
        ChartFRF.ChartAreas(0).AxisX.Interval = Form1.plfall_FRF_XAxis_Interval

        ChartFRF.ChartAreas(0).AxisY.Minimum = Form1.plfall_FRF_YAxis_min
        ChartFRF.ChartAreas(0).AxisY.Maximum = Form1.plfall_FRF_YAxis_max
        ' Elsewhere the form treats Y pixel positions as base-10 exponents, so a step of 1 is one
        ' decade.
        ChartFRF.ChartAreas(0).AxisY.MajorGrid.Interval = 1
        ChartFRF.ChartAreas(0).AxisY.Interval = 1

        ChartFRF.ChartAreas(0).RecalculateAxesScale()


    End Sub
    ''' <summary>
    ''' Refills curve series 0 to 2 from Form1's frequency array and the three value arrays, then,
    ''' outside direct frequency analysis, rebuilds marker series 3 to 5 from the result links.
    ''' </summary>
    Public Sub Zeichne_FRF_REL()

        ChartFRF.Series(0).Points.Clear()
        ChartFRF.Series(1).Points.Clear()
        ChartFRF.Series(2).Points.Clear()


        ' With no frequency array name the curves stay empty and the marker series keep their old
        ' points.
        If Form1.plfall_arrFREQ_Name = "" Then
            Exit Sub
        End If
        Dim d1 As Double
        ' A direction is drawn only when its array name is set; the name becomes the series name
        ' and its legend entry, and an empty name hides the legend entry.
        If Form1.plfall_arrGXXREL_Name <> "" Then
            ChartFRF.Series(0).Name = Form1.plfall_arrGXXREL_Name
            plfall_FRF_Set_Axes()
            ' The loop runs to the value array's upper bound and indexes plfall_arrFREQ with the
            ' same i, so the frequency array must be at least as long.
            For i As Integer = 0 To UBound(Form1.plfall_arrGXXREL)
                ChartFRF.Series(0).Points.AddXY(Form1.plfall_arrFREQ(i), Form1.plfall_arrGXXREL(i))
            Next
            ChartFRF.Series(0).IsVisibleInLegend = True
        Else
            ChartFRF.Series(0).IsVisibleInLegend = False
        End If

        If Form1.plfall_arrGYYREL_Name <> "" Then
            ChartFRF.Series(1).Name = Form1.plfall_arrGYYREL_Name
            plfall_FRF_Set_Axes()
            For i As Integer = 0 To UBound(Form1.plfall_arrGYYREL)
                ChartFRF.Series(1).Points.AddXY(Form1.plfall_arrFREQ(i), Form1.plfall_arrGYYREL(i))
            Next
            ChartFRF.Series(1).IsVisibleInLegend = True
        Else
            ChartFRF.Series(1).IsVisibleInLegend = False
        End If

        If Form1.plfall_arrGZZREL_Name <> "" Then
            ChartFRF.Series(2).Name = Form1.plfall_arrGZZREL_Name
            plfall_FRF_Set_Axes()
            For i As Integer = 0 To UBound(Form1.plfall_arrGZZREL)
                ChartFRF.Series(2).Points.AddXY(Form1.plfall_arrFREQ(i), Form1.plfall_arrGZZREL(i))
            Next
            ChartFRF.Series(2).IsVisibleInLegend = True
        Else
            ChartFRF.Series(2).IsVisibleInLegend = False
        End If

        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Or (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod And Not Form1.plfmod_DirectFrequencyAnalysis) Then

            ChartFRF.Series(3).Points.Clear()
            ChartFRF.Series(4).Points.Clear()
            ChartFRF.Series(5).Points.Clear()

            ' For each link and each direction flag, the curve value at the frequency sample
            ' nearest the link frequency gives the marker height, while the marker keeps the link
            ' frequency as X. Example: link at 101.3 Hz, samples at 100 and 102 Hz: differences
            ' 1.3 and 0.7, so the value at 102 Hz is used and the marker sits at X = 101.3.
            If Form1.plfall_ResultLinks.Length > 1 Then
                Dim f As Integer

                For f = 1 To Form1.plfall_ResultLinks.Length - 1
                    Dim sd As Form1.plfall_ResultLink
                    sd = New Form1.plfall_ResultLink
                    sd = Form1.plfall_ResultLinks(f)

                    If sd.bx = True Then
                        ' The huge start distance makes the first sample always accepted; with
                        ' strict less-than a tie keeps the earlier sample.
                        Dim db As Double = 10 ^ 12
                        Dim e1 As Integer

                        For e1 = 0 To UBound(Form1.plfall_arrFREQ)
                            If Math.Abs(sd.Frequency - Form1.plfall_arrFREQ(e1)) < db Then
                                db = Math.Abs(sd.Frequency - Form1.plfall_arrFREQ(e1))
                                d1 = Form1.plfall_arrGXXREL(e1)
                            End If

                        Next
                        ChartFRF.Series(3).Points.AddXY(sd.Frequency, d1)

                    End If
                    If sd.by = True Then
                        Dim db As Double = 10 ^ 12
                        Dim f1 As Integer

                        For f1 = 0 To UBound(Form1.plfall_arrFREQ)
                            If Math.Abs(sd.Frequency - Form1.plfall_arrFREQ(f1)) < db Then
                                db = Math.Abs(sd.Frequency - Form1.plfall_arrFREQ(f1))
                                d1 = Form1.plfall_arrGYYREL(f1)
                            End If

                        Next
                        ChartFRF.Series(4).Points.AddXY(sd.Frequency, d1)
                    End If
                    If sd.bz = True Then
                        Dim db As Double = 10 ^ 12
                        Dim g1 As Integer
                        For g1 = 0 To UBound(Form1.plfall_arrFREQ)
                            If Math.Abs(sd.Frequency - Form1.plfall_arrFREQ(g1)) < db Then
                                db = Math.Abs(sd.Frequency - Form1.plfall_arrFREQ(g1))
                                d1 = Form1.plfall_arrGZZREL(g1)
                            End If

                        Next
                        ChartFRF.Series(5).Points.AddXY(sd.Frequency, d1)
                    End If
                Next
            End If
        End If
        ' Axis scale is recomputed after all point changes so the markers and curves fit the
        ' current limits.
        ChartFRF.ChartAreas(0).RecalculateAxesScale()
    End Sub

    ''' <summary>
    ''' Handles three cases: a non-left click cancels zoom mode, outside zoom mode right opens the
    ''' context menu and left selects a result or moves the frequency bar, and in zoom mode left
    ''' starts the selection drag.
    ''' </summary>
    Private Sub ChartFRF_MouseDown(sender As Object, e As MouseEventArgs) Handles ChartFRF.MouseDown
        If bIsLoading = True Then Exit Sub
        If bZoomenaufAuswahl = True And e.Button <> Windows.Forms.MouseButtons.Left Then
            ' Releases the cursor clip set by the zoom menu item and restores the normal cursor.
            System.Windows.Forms.Cursor.Clip = Rectangle.Empty
            Me.Cursor = Cursors.Default
            bZoomenaufAuswahl = False
        End If
        If bZoomenaufAuswahl = False Then

            If e.Button = Windows.Forms.MouseButtons.Right Then
                CMS_FRF.Show(ChartFRF, e.X, e.Y)
                Exit Sub
            End If
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Or (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod And Not Form1.plfmod_DirectFrequencyAnalysis) Then
                    'Auswahl des Resultats 
                    If iSeries_min >= 0 And iIndex_min >= 0 And Not sResultName = "" Then 'gibt es überhaupt einen resultatnamen?

                        iSeries_locked = iSeries_min
                        iIndex_locked = iIndex_min
                        sResultName_locked = sResultName

                        ' Previous lock and hover are shrunk and forgotten first, so only the
                        ' newly locked marker is enlarged.
                        If Not last_iSeries_locked = -1 And Not last_iIndex_locked = -1 Then


                            ChartFRF.Series(last_iSeries_locked).Points(last_iIndex_locked).MarkerSize = 8
                            ChartFRF.Series(last_iSeries_locked).Points(last_iIndex_locked).MarkerBorderWidth = 1
                            ChartFRF.Series(last_iSeries_locked).Points(last_iIndex_locked).Label = ""

                            last_iSeries_locked = -1
                            last_iIndex_locked = -1

                        End If
                        If Not last_iSeries_min = -1 And Not last_iIndex_min = -1 Then

                            ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerSize = 8
                            ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerBorderWidth = 1
                            ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).Label = ""

                            last_iSeries_min = -1
                            last_iIndex_min = -1
                        End If


                        ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerSize = 16
                        ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerBorderWidth = 2
                        ChartFRF.Series(iSeries_locked).Points(iIndex_locked).Label = sResultName_locked
                        ChartFRF.Series(iSeries_locked).Points(iIndex_locked).LabelForeColor = ChartFRF.Series(iSeries_locked).Points(iIndex_locked).MarkerBorderColor


                        ' The result is found by trimmed, case-insensitive name; the Form_Results
                        ' grid row with the same index is selected, which relies on the rows
                        ' following the result array order.
                        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then
                            For i As Integer = 0 To UBound(Form1.pla_arrResults)
                                If Trim(UCase(sResultName_locked)) = Trim(UCase(Form1.pla_arrResults(i).Name)) Then

                                    Form1.plfsim_iresult = i


                                    Form_Results.DG_Results.ClearSelection()
                                    Form_Results.DG_Results.Rows(Form1.plfsim_iresult).Selected = True

                                    ' Animation is stopped; if toolbar button 5 of Form1.VP is
                                    ' pushed the result is shown over plfall_iDesiredFrames frames
                                    ' with True, otherwise as one frame with False.
                                    Form1.plfall_AnimationRunning = False
                                    If Form1.VP.ToolBar.Buttons(5).Pushed Then
                                        Form1.plfall_iFrameNumber = 0
                                        Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, Form1.plfall_iDesiredFrames, True, False)
                                    Else
                                        Form1.plfall_iFrameNumber = 0
                                        Form1.plfsim_Mesh_Show_Result(Form1.plfsim_iresult, 1, False, False)
                                    End If

                                End If
                            Next

                        End If
                        ' In plfmod the matching result becomes plfmod_iresult, its grid row is
                        ' selected, its status is set and frame 0 is drawn.
                        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                            For i As Integer = 0 To UBound(Form1.plfmod_Results)
                                If Trim(UCase(sResultName_locked)) = Trim(UCase(Form1.plfmod_Results(i).Name)) Then

                                    Form1.plfmod_iresult = i


                                    Form_Results.DG_Results.ClearSelection()
                                    Form_Results.DG_Results.Rows(Form1.plfmod_iresult).Selected = True
                                    Form1.plfmod_Setze_Status_zu_Ergebnis()

                                    Form1.plfall_iFrameNumber = 0
                                    Form1.plfmod_ShowResults_perFrame()

                                End If
                            Next
                        End If
                        ' Remembered so the next click can return this marker to normal size.
                        last_iSeries_locked = iSeries_locked
                        last_iIndex_locked = iIndex_locked
                    End If

                End If
                ' In direct frequency analysis a left click puts the bar at the clicked frequency.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod And Form1.plfmod_DirectFrequencyAnalysis Then
                    plfmod_Setze_Frequenzbalken(e.X, e.Y)
                End If
            End If
        End If

        ' Starts the drag: the cursor stays inside the form, the start corner is recorded, and
        ' ptLast is unset so the first MouseMove has nothing earlier to replace.
        If bZoomenaufAuswahl = True And e.Button = Windows.Forms.MouseButtons.Left Then
            System.Windows.Forms.Cursor.Clip = Me.Bounds
            bHaveMouse = True
            ptOriginal.X = e.X
            ptOriginal.Y = e.Y
            ptLast.X = -1
            ptLast.Y = -1
        End If


    End Sub

    ''' <summary>
    ''' Turns a mouse position into a frequency and hands it to plfmod_Frequenz_auswaehlen; the
    ''' label goes 4 px right of and 20 px above the pointer, never closer than 2 px to the top or
    ''' left.
    ''' </summary>
    Public Sub plfmod_Setze_Frequenzbalken(ByVal x As Single, ByVal y As Single)
        '--------------------------------------------------------------------------------------------------------------------------------
        '-- Berechnet Setzt den Frequenzbalken in der FRF-Grafik für eine Direkte Frequenzanalyse
        '-- X=Pixelkoordinate im Bildschirm
        '-- Y=Pixelkoordinate im Bildschirm
        '--------------------------------------------------------------------------------------------------------------------------------

        Dim point_graph As Point

        Dim i_screenX As Integer
        Dim i_screenY As Integer

        Dim f_Frequenz As Single


        Label_DirectFrequency.Font = ChartFRF.ChartAreas(0).AxisX.TitleFont

        i_screenX = CInt(x) + 4
        If i_screenX < 2 Then i_screenX = 2
        i_screenY = CInt(y) - 20
        If i_screenY < 2 Then i_screenY = 2
        Label_DirectFrequency.Location = New Point(i_screenX, i_screenY)

        ' Top-left of the chart in the client coordinates of its form; it is subtracted from x
        ' before converting to an axis value.
        point_graph = ChartFRF.FindForm().PointToClient(Me.PointToScreen(ChartFRF.Location))


        ' Clamps the chart-relative x to 1 ... width-1; with a 600 px chart at offset 10, x is
        ' held within 11 ... 609, giving 1 ... 599 after subtraction.
        If x - point_graph.X < 1 Then x = point_graph.X + 1
        If x - point_graph.X > ChartFRF.Width - 1 Then x = point_graph.X + ChartFRF.Width - 1

        Try
            ' If the pixel conversion throws, the highest entry of plfmod_Frequenz is used
            ' instead.
            f_Frequenz = CType(ChartFRF.ChartAreas(0).AxisX.PixelPositionToValue(x - point_graph.X), Single)

        Catch ex As Exception
            f_Frequenz = Form1.plfmod_Frequenz(Form1.plfmod_Frequenz.Length - 1)

        End Try

        plfmod_Frequenz_auswaehlen(f_Frequenz)

    End Sub

    ''' <summary>
    ''' Clamps freq to the X axis range and to at least 1 Hz, in that order, so an axis maximum
    ''' below 1 wins. Example: 0.4 with axis minimum 0 becomes 1, and 123.456 is labelled "123.5
    ''' Hz".
    ''' </summary>
    Public Sub plfmod_Frequenz_auswaehlen(ByVal freq As Single)
        '--------------------------------------------------------------------------------------------------------------------------------
        '-- Wählt die Frequenz für eine direkte Frequenzanalyse aus und setzt die Geschwindigkeitsvektoren an die gewünschten Stelle
        '-- freq: Frequenz
        '--------------------------------------------------------------------------------------------------------------------------------
        If freq < ChartFRF.ChartAreas(0).AxisX.Minimum Then freq = CSng(ChartFRF.ChartAreas(0).AxisX.Minimum)
        If freq < 1 Then freq = 1


        If freq > ChartFRF.ChartAreas(0).AxisX.Maximum Then freq = CSng(ChartFRF.ChartAreas(0).AxisX.Maximum)

        Me.Label_DirectFrequency.Text = Format(freq, "0.0") & " Hz"


        ' The two bar points, 0.001 Hz apart with Y values 1e-8 and 1e6, form an almost vertical
        ' line spanning the plotted range.
        ChartFRF.Series(6).Points(0).XValue = freq
        ChartFRF.Series(6).Points(1).XValue = freq + 0.001
        ChartFRF.Series(6).Points(0).YValues(0) = 10 ^ -8
        ChartFRF.Series(6).Points(1).YValues(0) = 10 ^ 6

        ' The chosen frequency snaps to the nearest entry of plfmod_Frequenz; series 0 is read at
        ' the same index, so its points must line up with that array.
        Form1.plfmod_iFrequenz = plfmod_Finde_Index_zu_Frequenz(freq)

        Form1.plfmod_sngFrequenz = CSng(ChartFRF.Series(0).Points(Form1.plfmod_iFrequenz).XValue) 'Frequenz setzen

        'Geschwindigkeitspfeile setzen:
        ChartFRF.Series(3).Points.Clear()
        ChartFRF.Series(4).Points.Clear()
        ChartFRF.Series(5).Points.Clear()

        ChartFRF.Series(3).Points.AddXY(ChartFRF.Series(0).Points(Form1.plfmod_iFrequenz).XValue, ChartFRF.Series(0).Points(Form1.plfmod_iFrequenz).YValues(0))
        ChartFRF.Series(4).Points.AddXY(ChartFRF.Series(1).Points(Form1.plfmod_iFrequenz).XValue, ChartFRF.Series(1).Points(Form1.plfmod_iFrequenz).YValues(0))
        ChartFRF.Series(5).Points.AddXY(ChartFRF.Series(2).Points(Form1.plfmod_iFrequenz).XValue, ChartFRF.Series(2).Points(Form1.plfmod_iFrequenz).YValues(0))
        ' While an animation runs it redraws itself, so frame 0 is only drawn when it is stopped.
        If Form1.plfall_AnimationRunning = False Then
            Form1.plfall_iFrameNumber = 0
            Form1.plfmod_ShowResults_perFrame()
        End If


    End Sub

    ''' <summary>
    ''' After the X range changes, puts the bar and its label back on the current frequency; only
    ''' acts in plfmod with direct frequency analysis.
    ''' </summary>
    Public Sub Setze_Frequenzbalken_mit_Frequenz()

        Dim i_screenX As Double
        Dim i_screenY As Double

        If Form1.plfall_iDisplayMode <> Form1.eDisplaymode.plfmod Then Exit Sub
        If Form1.plfmod_DirectFrequencyAnalysis = False Then Exit Sub
        ' A frequency outside the new range is replaced by the sample nearest the middle of the
        ' range: for 200 ... 400 Hz and a current 100 Hz, the index nearest 300 Hz is taken.
        If Form1.plfmod_sngFrequenz < ChartFRF.ChartAreas(0).AxisX.Minimum Or _
            Form1.plfmod_sngFrequenz > ChartFRF.ChartAreas(0).AxisX.Maximum Then

            Form1.plfmod_iFrequenz = plfmod_Finde_Index_zu_Frequenz(CSng((ChartFRF.ChartAreas(0).AxisX.Maximum + ChartFRF.ChartAreas(0).AxisX.Minimum) / 2))

        End If

        ' The frequency snaps to the X value of series 0 at the chosen index.
        Form1.plfmod_sngFrequenz = CSng(ChartFRF.Series(0).Points(Form1.plfmod_iFrequenz).XValue) 'Frequenz setzen

        ' The label sits 4 px right of the bar and halfway down the chart, never left of 2 px;
        ' only the X values of the bar points change here, their Y values stay as set before, and
        ' the marker series are not moved.
        i_screenX = ChartFRF.ChartAreas(0).AxisX.ValueToPixelPosition(Form1.plfmod_sngFrequenz) + 4

        i_screenY = ChartFRF.Height / 2

        If i_screenX < 2 Then i_screenX = 2

        Me.Label_DirectFrequency.Text = Format(Form1.plfmod_sngFrequenz, "0.0") & " Hz"
        Me.Label_DirectFrequency.Location = New Point(CInt(i_screenX), CInt(i_screenY))

        ChartFRF.Series(6).Points(0).XValue = Form1.plfmod_sngFrequenz
        ChartFRF.Series(6).Points(1).XValue = Form1.plfmod_sngFrequenz + 0.001

    End Sub

    ''' <summary>
    ''' Linear scan for the entry with the smallest absolute difference; strict less-than keeps the
    ''' first of equal candidates. Example: entries 10, 20, 30 and freq 25 give differences 15, 5,
    ''' 5, so index 1. An empty array returns 0.
    ''' </summary>
    Public Function plfmod_Finde_Index_zu_Frequenz(ByVal freq As Single) As Integer
        '------------------------------------------------------------------------------------------------------------------------------
        '-- Findet den Index zu einer Frequenz in der Frequenzliste (Auswahl mit kleinster Differenz)
        '-- Achtung: Es wird nicht nach optimalem Amplitudenverlauf gesucht
        '------------------------------------------------------------------------------------------------------------------------------

        Dim i As Integer
        Dim index As Integer = -1
        Dim diff As Single = 10.0E+9
        For i = 0 To Form1.plfmod_Frequenz.Length - 1
            If Math.Abs(Form1.plfmod_Frequenz(i) - freq) < diff Then

                diff = Math.Abs(Form1.plfmod_Frequenz(i) - freq)
                index = i
            End If
        Next

        If index = -1 Then index = 0

        If index > Form1.plfmod_Frequenz.Length - 1 Then index = 0

        plfmod_Finde_Index_zu_Frequenz = index

    End Function

    ''' <summary>
    ''' Hover search: throttled to one pass per 100 ms, it maps the cursor and every marker into a
    ''' common scaled space, enlarges the nearest marker when it is close enough, and otherwise
    ''' restores the normal size. In direct frequency analysis a held left button drags the
    ''' frequency bar.
    ''' </summary>
    Private Sub ChartFRF_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartFRF.MouseMove
        If bIsLoading = True Then Exit Sub


        Dim pt As System.Drawing.Point
        Dim abstand As Double
        Dim dx, dy As Double
        Dim rx, ry As Double
        Dim bereich_y As Double


        If bZoomenaufAuswahl = False Then
            If (DateTime.Now - StartZeit).TotalMilliseconds < 100 Then Exit Sub
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Or (Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod And Not Form1.plfmod_DirectFrequencyAnalysis) Then
                rx = -10 ^ 9
                ry = -10 ^ 9
                ' The mouse position is taken relative to the chart; a position beyond its width
                ' or height ends the search.
                pt = ChartFRF.FindForm().PointToClient(Me.PointToScreen(ChartFRF.Location))

                If (e.X - pt.X) > ChartFRF.Width Then Exit Sub
                If (e.Y - pt.Y) > ChartFRF.Height Then Exit Sub
                ' A failed pixel conversion leaves the -1e9 start value.
                Try
                    rx = ChartFRF.ChartAreas(0).AxisX.PixelPositionToValue(e.X - pt.X) 'x-Wert des Mausklicks auf der Scheibe
                Catch ex As Exception
                End Try
                Try
                    ry = ChartFRF.ChartAreas(0).AxisY.PixelPositionToValue(e.Y - pt.Y) 'y-Wert desMausklicks auf der Scheibe
                Catch ex As Exception
                End Try


                ' The Y scale is set so one unit matches one X unit: the X span divided by 100
                ' times the plot's height in percent. Example: X 0 ... 1000 and a plot height of
                ' 80 give 800, so Y 1e-3 ... 1e3 (6 decades) spans 800 units and a point at Y = 1
                ' maps to 800 * 3 / 6 = 400.
                bereich_y = (Form1.plfall_FRF_XAxis_max - Form1.plfall_FRF_XAxis_min) / 100 * ChartFRF.ChartAreas(0).InnerPlotPosition.Height

                ry = bereich_y * ((ry - Math.Log10(Form1.plfall_FRF_YAxis_min)) / (Math.Log10(Form1.plfall_FRF_YAxis_max) - Math.Log10(Form1.plfall_FRF_YAxis_min)))
                If rx = -10 ^ 9 Or ry = -10 ^ 9 Then Exit Sub

                ' Reset so the nearest marker of this pass is found; iSeries_min and iIndex_min
                ' keep their old value if no marker is examined.
                dabstand_min = 1.0E+20


                If (ChartFRF.Series(3).Points.Count >= 1) Then
                    Dim j As Integer
                    For j = 0 To ChartFRF.Series(3).Points.Count - 1
                        dx = ChartFRF.Series(3).Points(j).XValue
                        ' Marker heights go through log10 and the same scale as the cursor, so
                        ' distances are comparable in both directions.
                        dy = Math.Log10(ChartFRF.Series(3).Points(j).YValues(0))
                        dy = bereich_y * ((dy - Math.Log10(Form1.plfall_FRF_YAxis_min)) / (Math.Log10(Form1.plfall_FRF_YAxis_max) - Math.Log10(Form1.plfall_FRF_YAxis_min)))
                        abstand = Math.Sqrt((dx - rx) ^ 2 + (dy - ry) ^ 2)
                        If abstand < dabstand_min Then
                            dabstand_min = abstand

                            iSeries_min = 3
                            iIndex_min = j
                        End If
                    Next
                End If
                If (ChartFRF.Series(4).Points.Count >= 1) Then
                    Dim j As Integer
                    For j = 0 To ChartFRF.Series(4).Points.Count - 1
                        dx = ChartFRF.Series(4).Points(j).XValue
                        dy = Math.Log10(ChartFRF.Series(4).Points(j).YValues(0))
                        dy = bereich_y * ((dy - Math.Log10(Form1.plfall_FRF_YAxis_min)) / (Math.Log10(Form1.plfall_FRF_YAxis_max) - Math.Log10(Form1.plfall_FRF_YAxis_min)))
                        abstand = Math.Sqrt((dx - rx) ^ 2 + (dy - ry) ^ 2)
                        If abstand < dabstand_min Then
                            dabstand_min = abstand
                            iSeries_min = 4
                            iIndex_min = j
                        End If
                    Next
                End If
                If (ChartFRF.Series(5).Points.Count >= 1) Then
                    Dim j As Integer
                    For j = 0 To ChartFRF.Series(5).Points.Count - 1
                        dx = ChartFRF.Series(5).Points(j).XValue
                        dy = Math.Log10(ChartFRF.Series(5).Points(j).YValues(0))
                        dy = bereich_y * ((dy - Math.Log10(Form1.plfall_FRF_YAxis_min)) / (Math.Log10(Form1.plfall_FRF_YAxis_max) - Math.Log10(Form1.plfall_FRF_YAxis_min)))
                        abstand = Math.Sqrt((dx - rx) ^ 2 + (dy - ry) ^ 2)
                        If abstand < dabstand_min Then
                            dabstand_min = abstand
                            iSeries_min = 5
                            iIndex_min = j
                        End If
                    Next
                End If
                ' Nothing is done when no marker exists or the nearest one is already locked,
                ' which keeps the locked marker's size and label.
                If iSeries_min = -1 Or iIndex_min = -1 Then Exit Sub
                If iSeries_min = iSeries_locked And iIndex_min = iIndex_locked Then Exit Sub
                ' The acceptance radius shrinks as the form grows: with a scale of 800 and a form
                ' 800 px wide the cursor must be within 60 scaled units.
                If dabstand_min < 60 * bereich_y / Me.Width Then
                    If last_iSeries_min <> iSeries_min Or last_iIndex_min <> iIndex_min Then


                        ' The previously hovered marker is returned to normal unless it is the
                        ' locked one.
                        If Not (last_iSeries_min = -1) And Not (last_iIndex_min = -1) Then
                            If Not (last_iSeries_min = iSeries_locked) Or Not (last_iIndex_min = iIndex_locked) Then
                                ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerSize = 8
                                ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerBorderWidth = 1
                                ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).Label = ""
                            End If
                        End If

                        ' Hover uses size 16 with border width 1, unlike the width 2 of a lock, so
                        ' the two can be told apart.
                        If Not (iSeries_min = iSeries_locked) Or Not (iIndex_min = iIndex_locked) Then
                            ChartFRF.Series(iSeries_min).Points(iIndex_min).MarkerSize = 16
                            ChartFRF.Series(iSeries_min).Points(iIndex_min).MarkerBorderWidth = 1
                            If Not Form1.plfall_ResultLinks Is Nothing Then
                                If Form1.plfall_ResultLinks.Length >= 1 Then

                                    Dim f As Integer
                                    Dim fr As Double
                                    fr = ChartFRF.Series(iSeries_min).Points(iIndex_min).XValue
                                    ' The label comes from the link whose frequency equals the
                                    ' marker X exactly and whose direction flag matches the series
                                    ' (3 for bx, 4 for by, 5 for bz); that name is what a click
                                    ' will lock.
                                    For f = 0 To UBound(Form1.plfall_ResultLinks)
                                        If Form1.plfall_ResultLinks(f).Frequency = fr Then

                                            ChartFRF.Series(iSeries_min).Points(iIndex_min).LabelForeColor = ChartFRF.Series(iSeries_min).Points(iIndex_min).MarkerBorderColor


                                            If iSeries_min = 3 And Form1.plfall_ResultLinks(f).bx = True Then
                                                ChartFRF.Series(iSeries_min).Points(iIndex_min).Label = Form1.plfall_ResultLinks(f).ResultName
                                                sResultName = Form1.plfall_ResultLinks(f).ResultName
                                            End If
                                            If iSeries_min = 4 And Form1.plfall_ResultLinks(f).by = True Then
                                                ChartFRF.Series(iSeries_min).Points(iIndex_min).Label = Form1.plfall_ResultLinks(f).ResultName
                                                sResultName = Form1.plfall_ResultLinks(f).ResultName
                                            End If
                                            If iSeries_min = 5 And Form1.plfall_ResultLinks(f).bz = True Then
                                                ChartFRF.Series(iSeries_min).Points(iIndex_min).Label = Form1.plfall_ResultLinks(f).ResultName
                                                sResultName = Form1.plfall_ResultLinks(f).ResultName
                                            End If

                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ' Stored so the next pass can shrink this marker when the hover moves
                        ' away.
                        last_iIndex_min = iIndex_min
                        last_iSeries_min = iSeries_min
                    End If


                Else

                    ' Cursor too far from every marker: the current and previous hover markers
                    ' lose their size and label and both pairs go back to -1.
                    If Not iSeries_min = -1 And Not iIndex_min = -1 Then

                        ChartFRF.Series(iSeries_min).Points(iIndex_min).MarkerSize = 8
                        ChartFRF.Series(iSeries_min).Points(iIndex_min).MarkerBorderWidth = 1
                        ChartFRF.Series(iSeries_min).Points(iIndex_min).Label = ""
                        iSeries_min = -1
                        iIndex_min = -1
                    End If


                    If Not last_iSeries_min = -1 And Not last_iIndex_min = -1 Then

                        ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerSize = 8
                        ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).MarkerBorderWidth = 1
                        ChartFRF.Series(last_iSeries_min).Points(last_iIndex_min).Label = ""
                        last_iSeries_min = -1
                        last_iIndex_min = -1

                    End If

                End If

            End If

            If bZoomenaufAuswahl = False Then
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                    If Form1.plfmod_DirectFrequencyAnalysis = True Then
                        If e.Button = Windows.Forms.MouseButtons.Left Then
                            plfmod_Setze_Frequenzbalken(e.X, e.Y)
                        End If
                    End If
                End If

            End If

        End If
        ' Zoom drag: at most one update per 50 ms, and only while the button is held after a
        ' zoom-mode MouseDown.
        If bZoomenaufAuswahl = True Then
            'beginn: Bereich zoomen--------------------------------------------------------------------------------------
            If (DateTime.Now - StartZeit).TotalMilliseconds < 50 Then Exit Sub
            'Punkt für Rechteck aufziehen
            Dim pt2 As Point
            'startkoordinate= ptOriginal.X,ptoriginal.y
            pt2.X = e.X
            pt2.Y = e.Y


            If bHaveMouse Then
                If ptLast.X <> -1 Then
                    ' MyDrawReversibleRectangle with False only stores coordinates, so the later
                    ' call with the current point decides what Paint draws; Invalidate triggers
                    ' that Paint.
                    MyDrawReversibleRectangle(ptOriginal, ptLast, False)

                End If
                ptLast = pt2


                MyDrawReversibleRectangle(ptOriginal, pt2, False)
                StartZeit = System.DateTime.Now

                ChartFRF.Invalidate()
                Exit Sub

            End If
            'ende: Bereich zoomen--------------------------------------------------------------------------------------
        End If
        ' The timer restarts only after a completed pass, so throttling is measured from the last
        ' handled move.
        StartZeit = System.DateTime.Now


    End Sub

    ''' <summary>
    ''' Normalizes two corners into top-left plus positive size, in screen (rc) and in mouse
    ''' coordinates (ex1 ... ey2). With bmouseup True it also turns the rectangle into new axis
    ''' limits rounded to whole decades and grid steps. Example: corners (300,50) and (100,200) give
    ''' ex1 = 100, ey1 = 50, ex2 = 300, ey2 = 200.
    ''' </summary>
    Private Sub MyDrawReversibleRectangle(ByVal p1 As Point, ByVal p2 As Point, ByVal bmouseup As Boolean)
        Dim pt1 As Point = Me.PointToScreen(p1)
        Dim pt2 As Point = Me.PointToScreen(p2)

        Dim rc1 As Rectangle
        If (pt1.X < pt2.X) Then
            rc.X = pt1.X
            rc.Width = pt2.X - pt1.X
            rc1.X = p1.X
            rc1.Width = p2.X - p1.X
        Else
            rc.X = pt2.X
            rc.Width = pt1.X - pt2.X
            rc1.X = p2.X
            rc1.Width = p1.X - p2.X
        End If

        If (pt1.Y < pt2.Y) Then
            rc.Y = pt1.Y
            rc.Height = pt2.Y - pt1.Y
            rc1.Y = p1.Y
            rc1.Height = p2.Y - p1.Y

        Else
            rc.Y = pt2.Y
            rc.Height = pt1.Y - pt2.Y
            rc1.Y = p2.Y
            rc1.Height = p1.Y - p2.Y

        End If

        ex1 = rc1.X
        ey1 = rc1.Y
        ex2 = ex1 + rc1.Width
        ey2 = ey1 + rc1.Height
        If bmouseup = True Then
            'Rechnungen für Achsen der Grafik
            Dim x1, y1, x2, y2 As Double
            x1 = -10 ^ 9
            y1 = -10 ^ 9
            x2 = -10 ^ 9
            y2 = -10 ^ 9

            'Vergleichspunkt = Klickpunkt der Maus auf dem Werteblatt :
            Dim pt As System.Drawing.Point
            pt = ChartFRF.FindForm().PointToClient(Me.PointToScreen(ChartFRF.Location))

            ' A rectangle reaching past the chart's width or height, or smaller than 8 px in
            ' either direction, leaves the axes unchanged.
            If (ex1 - pt.X) > ChartFRF.Width Then Exit Sub
            If (ey1 - pt.Y) > ChartFRF.Height Then Exit Sub
            If (ex2 - pt.X) > ChartFRF.Width Then Exit Sub
            If (ey2 - pt.Y) > ChartFRF.Height Then Exit Sub
            If Math.Abs(ex1 - ex2) < 8 Or Math.Abs(ey1 - ey2) < 8 Then Exit Sub

            x1 = ChartFRF.ChartAreas(0).AxisX.PixelPositionToValue(ex1 - pt.X) 'x-Wert des Mausklicks auf der Scheibe
            ' The Y pixel value is a base-10 exponent, so 10 raised to it gives the data value;
            ' the top edge yields the larger Y, which the ordering below corrects.
            y1 = Math.Pow(10, ChartFRF.ChartAreas(0).AxisY.PixelPositionToValue(ey1 - pt.Y)) 'y-Wert desMausklicks auf der Scheibe

            If x1 = -10 ^ 9 Or y1 = -10 ^ 9 Then Exit Sub

            'Vergleich des x-Wertes mit der Achse : Wenn er z.B. kleiner als x-minimal ist, dann wird der x-Wert gleich dem x-minimal
            If x1 < ChartFRF.ChartAreas(0).AxisX.Minimum Then x1 = ChartFRF.ChartAreas(0).AxisX.Minimum
            If x1 > ChartFRF.ChartAreas(0).AxisX.Maximum Then x1 = ChartFRF.ChartAreas(0).AxisX.Maximum
            If y1 < ChartFRF.ChartAreas(0).AxisY.Minimum Then y1 = ChartFRF.ChartAreas(0).AxisY.Minimum
            If y1 > ChartFRF.ChartAreas(0).AxisY.Maximum Then y1 = ChartFRF.ChartAreas(0).AxisY.Maximum

            x2 = -10 ^ 9
            y2 = -10 ^ 9
            x2 = ChartFRF.ChartAreas(0).AxisX.PixelPositionToValue(ex2 - pt.X) 'x-Wert des Mausklicks auf der Scheibe
            y2 = Math.Pow(10, ChartFRF.ChartAreas(0).AxisY.PixelPositionToValue(ey2 - pt.Y)) 'y-Wert desMausklicks auf der Scheibe

            If x2 = -10 ^ 9 Or y2 = -10 ^ 9 Then Exit Sub

            'Vergleich des x-Wertes mit der Achse : Wenn er z.B. kleiner als x-minimal ist, dann wird der x-Wert gleich dem x-minimal
            If x2 < ChartFRF.ChartAreas(0).AxisX.Minimum Then x2 = ChartFRF.ChartAreas(0).AxisX.Minimum
            If x2 > ChartFRF.ChartAreas(0).AxisX.Maximum Then x2 = ChartFRF.ChartAreas(0).AxisX.Maximum
            If y2 < ChartFRF.ChartAreas(0).AxisY.Minimum Then y2 = ChartFRF.ChartAreas(0).AxisY.Minimum
            If y2 > ChartFRF.ChartAreas(0).AxisY.Maximum Then y2 = ChartFRF.ChartAreas(0).AxisY.Maximum


            'ordnen
            Dim hx, hy As Double
            If x1 < x2 Then
                hx = x1
                hy = x2
            Else
                hx = x2
                hy = x1
            End If
            x1 = hx
            x2 = hy

            If y1 < y2 Then
                hx = y1
                hy = y2
            Else
                hx = y2
                hy = y1
            End If
            y1 = hx
            y2 = hy


            Dim d2 As Integer
            Dim d3 As Double
            Dim d4 As Double
            Dim d5 As Double


            ' The new Y minimum is the largest listed power of ten strictly below y1, between
            ' 1e-12 and 1e6. Example: y1 = 0.003 gives 0.001, and y1 = 0.001 exactly gives 0.0001.
            d4 = 1.0E-12
            If y1 > 1.0E-12 Then d4 = 1.0E-12
            If y1 > 1.0E-11 Then d4 = 1.0E-11
            If y1 > 1.0E-10 Then d4 = 1.0E-10
            If y1 > 0.000000001 Then d4 = 0.000000001
            If y1 > 0.00000001 Then d4 = 0.00000001
            If y1 > 0.0000001 Then d4 = 0.0000001
            If y1 > 0.000001 Then d4 = 0.000001
            If y1 > 0.00001 Then d4 = 0.00001
            If y1 > 0.0001 Then d4 = 0.0001
            If y1 > 0.001 Then d4 = 0.001
            If y1 > 0.01 Then d4 = 0.01
            If y1 > 0.1 Then d4 = 0.1
            If y1 > 1 Then d4 = 1
            If y1 > 10 Then d4 = 10
            If y1 > 100 Then d4 = 100
            If y1 > 1000 Then d4 = 1000
            If y1 > 10000 Then d4 = 10000
            If y1 > 100000 Then d4 = 100000
            If y1 > 1000000 Then d4 = 1000000

            ' The new Y maximum is the next power of ten above y2, capped at 1e6. Example: y2 =
            ' 0.003 gives 0.01; if y2 is 1e-9 or less no test passes and 1e6 remains.
            d3 = 1000000
            If y2 > 0.000000001 Then d3 = 0.00000001
            If y2 > 0.00000001 Then d3 = 0.0000001
            If y2 > 0.0000001 Then d3 = 0.000001
            If y2 > 0.000001 Then d3 = 0.00001
            If y2 > 0.00001 Then d3 = 0.0001
            If y2 > 0.0001 Then d3 = 0.001
            If y2 > 0.001 Then d3 = 0.01
            If y2 > 0.01 Then d3 = 0.1
            If y2 > 0.1 Then d3 = 1
            If y2 > 1 Then d3 = 10
            If y2 > 10 Then d3 = 100
            If y2 > 100 Then d3 = 1000
            If y2 > 1000 Then d3 = 10000
            If y2 > 10000 Then d3 = 100000
            If y2 > 100000 Then d3 = 1000000


            ' The X interval is chosen by span: up to 50 gives 10, up to 100 gives 20, up to 400
            ' gives 50, up to 800 gives 100, up to 1000 gives 200, up to 2000 gives 500, up to
            ' 5000 gives 1000, and larger spans also give 1000. Later tests overwrite earlier ones.
            d5 = x2 - x1
            d2 = 1000
            If d5 <= 2000 Then d2 = 500
            If d5 <= 1000 Then d2 = 200
            If d5 <= 800 Then d2 = 100
            If d5 <= 400 Then d2 = 50
            If d5 <= 200 Then d2 = 50
            If d5 <= 100 Then d2 = 20
            If d5 <= 50 Then d2 = 10


            ' X limits snap outward to multiples of the interval. Example: x1 = 123 and x2 = 377
            ' give a span of 254, interval 50, so 100 ... 400; an x2 already on a multiple still
            ' moves up a full step, 400 becoming 450.
            x1 -= (x1 Mod d2)
            x2 += (d2 - (x2 Mod d2))
            ' The limits go to Form1 before plfall_FRF_Set_Axes reads them back, and the frequency
            ' bar is then moved into the new range.
            Form1.plfall_FRF_XAxis_min = x1
            Form1.plfall_FRF_XAxis_max = x2
            Form1.plfall_FRF_YAxis_min = d4
            Form1.plfall_FRF_YAxis_max = d3
            Form1.plfall_FRF_XAxis_Interval = d2

            plfall_FRF_Set_Axes()

            Setze_Frequenzbalken_mit_Frequenz()

        End If

    End Sub


    ''' <summary>
    ''' Back to result markers: direct analysis is switched off, the bar moves to X = -1 and its
    ''' label is cleared, and plfall_ZeichneFRF rebuilds the result markers; plfmod_iresult is reset
    ''' only after that redraw, so the redraw still marks the previous result.
    ''' </summary>
    Private Sub ModeShapesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModeShapesToolStripMenuItem.Click
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub

        ModeShapesToolStripMenuItemChecked = True
        DirectFrequencyAnalysisToolStripMenuItemChecked = False
        Form1.plfmod_DirectFrequencyAnalysis = False


        ChartFRF.Series(6).Points(0).XValue = -1.0#
        ChartFRF.Series(6).Points(1).XValue = -1.0#
        Label_DirectFrequency.Text = ""
        plfall_ZeichneFRF()
        Form1.plfmod_iresult = 0 'ErzwingeNeuerpfeilsatz
    End Sub

    ''' <summary>
    ''' The bar goes to the resonance frequency of the first plfmod result, so plfmod_Results must
    ''' not be empty; the markers use the index already in Form1.plfmod_iFrequenz, which this
    ''' handler does not change.
    ''' </summary>
    Private Sub DirectFrequencyAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DirectFrequencyAnalysisToolStripMenuItem.Click
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub

        ModeShapesToolStripMenuItemChecked = False
        DirectFrequencyAnalysisToolStripMenuItemChecked = True
        Form1.plfmod_DirectFrequencyAnalysis = True


        ChartFRF.Series(6).Points(0).XValue = Form1.plfmod_Results(0).Resonanzstelle_Hz
        ChartFRF.Series(6).Points(1).XValue = Form1.plfmod_Results(0).Resonanzstelle_Hz + 0.00001

        ChartFRF.Series(3).Points.Clear()
        ChartFRF.Series(4).Points.Clear()
        ChartFRF.Series(5).Points.Clear()

        ChartFRF.Series(3).Points.AddXY(ChartFRF.Series(0).Points(Form1.plfmod_iFrequenz).XValue, ChartFRF.Series(0).Points(Form1.plfmod_iFrequenz).YValues(0))
        ChartFRF.Series(4).Points.AddXY(ChartFRF.Series(1).Points(Form1.plfmod_iFrequenz).XValue, ChartFRF.Series(1).Points(Form1.plfmod_iFrequenz).YValues(0))
        ChartFRF.Series(5).Points.AddXY(ChartFRF.Series(2).Points(Form1.plfmod_iFrequenz).XValue, ChartFRF.Series(2).Points(Form1.plfmod_iFrequenz).YValues(0))
    End Sub
    ''' <summary>
    ''' Prepares vertex picking in plfmod: saves the animation, frame, vertex display and
    ''' amplification settings, then shows the undeformed mesh (amplification 0, frame 0, no
    ''' animation) with vertices and labels and enables selection.
    ''' </summary>
    Public Sub plfmod_VertexPick_Start()
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub

        b_old_Animationrunning = Form1.plfall_AnimationRunning
        i_old_FrameNumber = Form1.plfall_iFrameNumber
        b_old_ShowVertices = Form1.plfmod_bShowVertices
        b_old_ShowVertexLabels = Form1.plfmod_bShowVertexLabels
        sng_old_Deformation = Form1.plfmod_sngAmplification

        b_Pickhasbeenstarted = True

        Form1.plfall_AnimationRunning = False
        Form1.plfall_iFrameNumber = 0

        Form1.plfmod_sngAmplification = 0.0! 'keine Verformung
        Form1.plfmod_bShowVertices = True
        Form1.plfmod_bVertexSelection = True
        Form1.plfmod_bShowVertexLabels = True
        Form1.plfmod_bShowVertexCoordinates = False

        Form1.VP.ShowLabels = True
        Form1.plfmod_SetLabels()
        Form1.plfmod_ShowResults_perFrame()

    End Sub

    ''' <summary>
    ''' Ends vertex picking; it writes back the values saved by plfmod_VertexPick_Start, so that
    ''' method must have run first.
    ''' </summary>
    Public Sub plfmod_VertexPick_End()

        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub
        Form1.plfmod_bVertexSelection = False

        ' With a picked vertex the FRF is computed for the vertex mapped through
        ' plfmod_Entity_Vertex_Mapping and the 3D selection is cleared; without one
        ' plfmod_FRFatVertex goes to -1.
        If Form1.plfmod_SelectedVertexID <> -1 Then
            Dim ivertex As Integer
            ivertex = Form1.plfmod_Entity_Vertex_Mapping(Form1.plfmod_SelectedVertexID)
            Form1.plfmod_FRFSumButOnlySelected = False
            Form1.plfmod_FRFatVertex = ivertex
            Form1.plfmod_Summenfrequenzgang()

            ivertex = Form1.plfmod_Knoten_Mapping(ivertex)
            Form1.VP.Entities.ClearSelection()
        Else
            Form1.plfmod_FRFatVertex = -1
        End If

        Form1.plfmod_bShowVertexLabels = b_old_ShowVertexLabels
        Form1.VP.ShowLabels = b_old_ShowVertexLabels
        Form1.plfmod_bShowVertices = b_old_ShowVertices
        Form1.plfall_AnimationRunning = b_old_Animationrunning
        Form1.plfall_iFrameNumber = i_old_FrameNumber
        Form1.plfmod_sngAmplification = sng_old_Deformation

        ' Cleared before labels and the frame are redrawn with the restored settings, so the
        ' Show_FRF methods will not end the pick a second time.
        b_Pickhasbeenstarted = False
        Form1.plfmod_SetLabels()
        Form1.plfmod_ShowResults_perFrame()


    End Sub

    ''' <summary>
    ''' A pending vertex pick is ended first so the saved display settings come back before the sum
    ''' over all parts is computed.
    ''' </summary>
    Public Sub plfmod_Show_FRF_of_all_Parts()
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub
        If b_Pickhasbeenstarted = True Then
            plfmod_VertexPick_End()
        End If
        Form1.plfmod_FRFSumButOnlySelected = False
        Form1.plfmod_FRFatVertex = -1
        Form1.plfmod_Summenfrequenzgang()

    End Sub

    ''' <summary>
    ''' Like plfmod_Show_FRF_of_all_Parts, but with plfmod_FRFSumButOnlySelected set so the sum only
    ''' covers the parts selected for display.
    ''' </summary>
    Public Sub plfmod_Show_FRF_of_selected_Parts()
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub
        If b_Pickhasbeenstarted = True Then
            plfmod_VertexPick_End()
        End If
        Form1.plfmod_FRFSumButOnlySelected = True
        Form1.plfmod_FRFatVertex = -1
        Form1.plfmod_Summenfrequenzgang()

    End Sub

    ''' <summary>
    ''' The label's pixel position no longer fits the chart after a move, resize or view change, so
    ''' it is blanked until the bar is set again.
    ''' </summary>
    Private Sub ChartFRF_LocationChanged(sender As Object, e As EventArgs) Handles ChartFRF.LocationChanged

        Label_DirectFrequency.Text = ""


    End Sub

    Private Sub ChartFRF_AxisViewChanged(sender As Object, e As System.Windows.Forms.DataVisualization.Charting.ViewEventArgs) Handles ChartFRF.AxisViewChanged

        Label_DirectFrequency.Text = ""

    End Sub

    Private Sub ChartFRF_SizeChanged(sender As Object, e As EventArgs) Handles ChartFRF.SizeChanged

        Label_DirectFrequency.Text = ""

    End Sub

    Private Sub ChartFRF_ClientSizeChanged(sender As Object, e As EventArgs) Handles ChartFRF.ClientSizeChanged


        Label_DirectFrequency.Text = ""


    End Sub

    ''' <summary>
    ''' The three scope items set their checkmark flags mutually exclusively; the checkmark images
    ''' only change when the context menu next opens.
    ''' </summary>
    Private Sub AlleTeileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AlleTeileToolStripMenuItem.Click
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub
        PunktToolStripMenuItemChecked = False
        AlleTeileToolStripMenuItemChecked = True
        EingeblendeteTeileToolStripMenuItemChecked = False
        plfmod_Show_FRF_of_all_Parts()
    End Sub

    Private Sub EingeblendeteTeileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EingeblendeteTeileToolStripMenuItem.Click
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub
        PunktToolStripMenuItemChecked = False
        AlleTeileToolStripMenuItemChecked = False
        EingeblendeteTeileToolStripMenuItemChecked = True
        plfmod_Show_FRF_of_selected_Parts()
    End Sub

    ''' <summary>
    ''' Unlike the other two scope items, this one only starts picking; the FRF is computed when
    ''' plfmod_VertexPick_End runs.
    ''' </summary>
    Private Sub PunktToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PunktToolStripMenuItem.Click
        If Not Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then Exit Sub

        PunktToolStripMenuItemChecked = True
        AlleTeileToolStripMenuItemChecked = False
        EingeblendeteTeileToolStripMenuItemChecked = False
        plfmod_VertexPick_Start()
    End Sub

    ''' <summary>
    ''' Fits the axes to the data: X runs from 0 to the last frequency sample, and Y from the decade
    ''' below the smallest positive value to the decade above the largest.
    ''' </summary>
    Public Sub plfsrf_ZoomAll()


        Dim x1 As Double = -10 ^ 11
        Dim x2 As Double = 10 ^ 11

        If Form1.plfall_arrGXXREL_Name <> "" Then
            ' The arguments are crossed: x2 collects the smallest positive value and x1 the
            ' largest, both across all named arrays.
            Find_MinMax(Form1.plfall_arrGXXREL, x2, x1)
        End If
        If Form1.plfall_arrGYYREL_Name <> "" Then
            Find_MinMax(Form1.plfall_arrGYYREL, x2, x1)
        End If
        If Form1.plfall_arrGZZREL_Name <> "" Then
            Find_MinMax(Form1.plfall_arrGZZREL, x2, x1)
        End If


        ' X achse festlegen--------------------------------------------------------------------------------------------------------------------------
        Dim d1, d3 As Double
        Dim d2 As Double


        d1 = 0.0R 'minimum=0
        ' The last frequency sample is taken as the maximum, which relies on plfall_arrFREQ being
        ' ascending.
        d3 = Form1.plfall_arrFREQ(Form1.plfall_arrFREQ.Length - 1) 'maximum=Max der Frequenz

        ' Same interval table as the zoom path but on the maximum alone. Example: 750 Hz gives
        ' 100; above 5000 Hz no test passes and d2 keeps its default 0.
        If d3 <= 5000 Then d2 = 1000
        If d3 <= 2000 Then d2 = 500
        If d3 <= 1000 Then d2 = 200
        If d3 <= 800 Then d2 = 100
        If d3 <= 400 Then d2 = 50
        If d3 <= 200 Then d2 = 50
        If d3 <= 100 Then d2 = 20
        If d3 <= 50 Then d2 = 10


        'Y achse festlegen -------------------------------------------------------------------------------------------------------------------------
        Dim d4, d5 As Double
        ' The lower Y limit is the largest listed power of ten below the smallest positive value,
        ' from 1e-10 to 10. Example: 0.0042 gives 0.001.
        d4 = 0.0000000001#
        If x2 > 0.0000000001# Then d4 = 0.0000000001#
        If x2 > 0.000000001# Then d4 = 0.000000001#
        If x2 > 0.00000001# Then d4 = 0.00000001#
        If x2 > 0.0000001# Then d4 = 0.0000001#
        If x2 > 0.000001# Then d4 = 0.000001#
        If x2 > 0.00001# Then d4 = 0.00001#
        If x2 > 0.0001# Then d4 = 0.0001#
        If x2 > 0.001# Then d4 = 0.001#
        If x2 > 0.01# Then d4 = 0.01#
        If x2 > 0.1 Then d4 = 0.1#
        If x2 > 1 Then d4 = 1#
        If x2 > 10 Then d4 = 10#

        ' The upper Y limit is the next power of ten above the largest value; example 37 gives
        ' 100, and a maximum of 1e-4 or less keeps 1e8.
        d5 = 100000000.0#
        If x1 > 0.0001# Then d5 = 0.001#
        If x1 > 0.001# Then d5 = 0.01#
        If x1 > 0.01# Then d5 = 0.1#
        If x1 > 0.1 Then d5 = 1#
        If x1 > 1 Then d5 = 10#
        If x1 > 10 Then d5 = 100#
        If x1 > 100 Then d5 = 1000#
        If x1 > 1000 Then d5 = 10000#
        If x1 > 10000 Then d5 = 100000#
        If x1 > 100000 Then d5 = 1000000#
        If x1 > 1000000 Then d5 = 10000000#
        If x1 > 10000000 Then d5 = 100000000#

        Dim d6 As Double
        d6 = 1.0#

        Form1.plfall_FRF_XAxis_min = d1
        Form1.plfall_FRF_XAxis_max = d3
        Form1.plfall_FRF_YAxis_min = d4
        Form1.plfall_FRF_YAxis_max = d5
        Form1.plfall_FRF_XAxis_Interval = d2

        plfall_FRF_Set_Axes()
        Setze_Frequenzbalken_mit_Frequenz()

    End Sub
    ''' <summary>
    ''' Widens smin and smax over arr; they are ByRef, so the caller's extremes accumulate across
    ''' calls, and zero or negative values never lower the minimum.
    ''' </summary>
    Sub Find_MinMax(ByVal arr() As Double, ByRef smin As Double, ByRef smax As Double)
        Dim i As Integer
        For i = 0 To UBound(arr)
            If arr(i) > smax Then smax = arr(i)
            If arr(i) > 0 Then
                If arr(i) < smin Then smin = arr(i)
            End If
        Next
    End Sub

    Private Sub StandardeinstellungFürDieAchsenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_FRF_Standard.Click

        Achsen_Standardeinstellung()

    End Sub

    ''' <summary>
    ''' Restores Form1's default axis limits, applies them and puts the frequency bar back into
    ''' range.
    ''' </summary>
    Public Sub Achsen_Standardeinstellung()


        Form1.plfall_FRF_XAxis_min = Form1.plfall_FRF_XAxis_min_default
        Form1.plfall_FRF_XAxis_max = Form1.plfall_FRF_XAxis_max_default
        Form1.plfall_FRF_XAxis_Interval = Form1.plfall_FRF_XAxis_Interval_default

        Form1.plfall_FRF_YAxis_min = Form1.plfall_FRF_YAxis_min_default
        Form1.plfall_FRF_YAxis_max = Form1.plfall_FRF_YAxis_max_default
        Form1.plfall_FRF_YAxis_Interval = Form1.plfall_FRF_YAxis_Interval_default

        plfall_FRF_Set_Axes()
        Setze_Frequenzbalken_mit_Frequenz()
        ChartFRF.ChartAreas(0).RecalculateAxesScale()

    End Sub


    ''' <summary>
    ''' Arms zoom mode: cross cursor, cursor held inside the form; the next left MouseDown on the
    ''' chart starts the rectangle.
    ''' </summary>
    Private Sub ZoomInToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSM_FRF_ZoomIn.Click

        Me.Cursor = Cursors.Cross
        System.Windows.Forms.Cursor.Clip = Me.Bounds 'begrenzen auf Formular
        bZoomenaufAuswahl = True


    End Sub

    ''' <summary>
    ''' Every left release leaves zoom mode and releases the cursor; a zoom is only applied when a
    ''' rectangle was drawn, using the last drawn corner rather than the release point.
    ''' </summary>
    Private Sub ChartFRF_MouseUp(sender As Object, e As MouseEventArgs) Handles ChartFRF.MouseUp
        If bIsLoading = True Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Left Then
            System.Windows.Forms.Cursor.Clip = Rectangle.Empty
            Me.Cursor = Cursors.Default

            bHaveMouse = False
            If ptLast.X <> -1 Then
                Dim pt As Point
                pt.X = e.X
                pt.Y = e.Y

                MyDrawReversibleRectangle(ptOriginal, ptLast, True)
            End If

            ptLast.X = -1
            ptLast.Y = -1
            ptOriginal.X = -1
            ptOriginal.Y = -1
            bZoomenaufAuswahl = False
            ' Repainting with zoom mode off makes ChartFRF_Paint stop drawing the rectangle.
            ChartFRF.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' While zoom mode is on, draws the selection from ex1 ... ey2 as a 2 px black frame; these
    ''' values are set by MyDrawReversibleRectangle during the drag.
    ''' </summary>
    Private Sub ChartFRF_Paint(sender As Object, e As PaintEventArgs) Handles ChartFRF.Paint
        MyBase.OnPaint(e)

        If bZoomenaufAuswahl = True Then
            Dim ptp As Point
            Dim pn As Pen = New Pen(Color.FromArgb(255, 0, 0, 0))
            pn.Width = 2
            ptp = ChartFRF.FindForm().PointToClient(Me.PointToScreen(ChartFRF.Location))
            e.Graphics.DrawRectangle(pn, ex1, ey1, Math.Abs(ex2 - ex1), Math.Abs(ey2 - ey1))
            pn.Dispose()
        End If

    End Sub

    Private Sub TSM_FRF_FormatAxes_Click(sender As Object, e As EventArgs) Handles TSM_FRF_FormatAxes.Click

        ' Opens the axis limits dialog modally, owned by this form, unless it is already showing.
        If Not plfall_FormDiagramLimits.Visible = True Then
            plfall_FormDiagramLimits.ShowDialog(Me)
            plfall_FormDiagramLimits.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Set so mouse handlers stop acting while the form closes.
    ''' </summary>
    Private Sub FormFRF_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        bIsLoading = True

    End Sub

    ''' <summary>
    ''' Ctrl with plus or minus, on either keyboard part, resizes the form by 10 percent. Growth is
    ''' only allowed while both sides stay below 80 percent of Form1's size: 500 x 400 becomes 550 x
    ''' 440 only if Form1 is wider than 687.5 and taller than 550. Shrinking has no lower limit
    ''' here.
    ''' </summary>
    Private Sub FormFRF_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If (e.KeyCode = Keys.Add Or e.KeyCode = Keys.Oemplus) Then
            ' Modifiers must be Ctrl alone; Ctrl with Shift does not count.
            If e.Modifiers = Keys.Control Then

                Dim h, w As Integer
                w = CInt(Me.Width * 1.1)
                h = CInt(Me.Height * 1.1)

                If w < Form1.Width * 0.8 And h < Form1.Height * 0.8 Then
                    Me.Width = w
                    Me.Height = h
                    ' Form1 is told after each resize so it can update its stored form position.
                    Form1.FormPosition_geaendert()
                End If

            End If
        End If
        If (e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus) Then
            If e.Modifiers = Keys.Control Then
                Me.Width = CInt(Me.Width / 1.1)
                Me.Height = CInt(Me.Height / 1.1)
                Form1.FormPosition_geaendert()

            End If
        End If


    End Sub


    ''' <summary>
    ''' Chooses the checkmark or empty image for each of the five items from its flag every time the
    ''' menu opens.
    ''' </summary>
    Private Sub CMS_FRF_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles CMS_FRF.Opening
        If AlleTeileToolStripMenuItemChecked = True Then
            AlleTeileToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
        Else
            AlleTeileToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
        End If
        If EingeblendeteTeileToolStripMenuItemChecked = True Then
            EingeblendeteTeileToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
        Else
            EingeblendeteTeileToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
        End If
        If PunktToolStripMenuItemChecked = True Then
            PunktToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
        Else
            PunktToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
        End If
        If ModeShapesToolStripMenuItemChecked = True Then
            ModeShapesToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
        Else
            ModeShapesToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
        End If
        If DirectFrequencyAnalysisToolStripMenuItemChecked = True Then
            DirectFrequencyAnalysisToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
        Else
            DirectFrequencyAnalysisToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
        End If

    End Sub

End Class
