' Draws the force curves stored per frame in Form1.plfsrf_Frames into a chart and keeps a vertical
' time bar on it in step with the main window's animation. plfsrf_ZeichneKraftDiagramm fills
' series 0 to 2 from the data set chosen in the context menu. That data set is the tool resultant
' forces, the tool resultant moments, or three distances computed for one edge. It then calls
' plfsrf_SetzeKraftDiagrammGrenzen, which rounds the axes and rebuilds the bar in series 3. Mouse
' handlers either scrub the bar and hand the chosen frame back to Form1, or, after the zoom menu
' item, collect a rectangle that ChartForces_Paint draws and mouse-up turns into new axis limits
' and a new frame range. Menu check marks live in private Boolean fields and become images only
' when the context menu opens. plfsrf_Frames must be set before the form loads, because the load
' handler reads its length directly.
Option Explicit On
Imports System.Windows.Forms.DataVisualization.Charting
Imports synoBex.Form1

Public Class FormForces
  ''' <summary>
  ''' Chooses the Y axis title between force and moment. plfsrf_ZeichneKraftDiagramm assigns it
  ''' again from plfsrf_iKomponente for Planfraesen and for the three Drehen processes, so the value
  ''' a menu handler sets only lasts for other processes.
  ''' </summary>
  Public isMoment As Boolean = False
  ''' <summary>
  ''' Check state for the context menu. Each flag is read only by Forces_ContextMenuStrip1_Opening,
  ''' which turns it into a check-mark or empty image. The three component flags are also copied
  ''' into the Enabled state of series 0 to 2 each time they are toggled.
  ''' </summary>
  Private Forces_Komponente1ToolStripMenuItemChecked As Boolean
  Private Forces_Komponente2ToolStripMenuItemChecked As Boolean
  Private Forces_Komponente3ToolStripMenuItemChecked As Boolean
  Private Forces_KraftresultierendeToolStripMenuItemChecked As Boolean
  Private Forces_MomentenresultierendeToolStripMenuItemChecked As Boolean
  Private Forces_KraefteAufSchneideToolStripMenuItemChecked As Boolean
  ''' <summary>
  ''' One flag per edge menu item. Forces_UncheckAllEdges clears all 25 before a click handler sets
  ''' its own, so at most one edge item carries a check mark.
  ''' </summary>
  Private Schneide1ToolStripMenuItemChecked As Boolean
  Private Schneide2ToolStripMenuItemChecked As Boolean
  Private Schneide3ToolStripMenuItemChecked As Boolean
  Private Schneide4ToolStripMenuItemChecked As Boolean
  Private Schneide5ToolStripMenuItemChecked As Boolean
  Private Schneide6ToolStripMenuItemChecked As Boolean
  Private Schneide7ToolStripMenuItemChecked As Boolean
  Private Schneide8ToolStripMenuItemChecked As Boolean
  Private Schneide9ToolStripMenuItemChecked As Boolean
  Private Schneide10ToolStripMenuItemChecked As Boolean
  Private Schneide11ToolStripMenuItemChecked As Boolean
  Private Schneide12ToolStripMenuItemChecked As Boolean
  Private Schneide13ToolStripMenuItemChecked As Boolean
  Private Schneide14ToolStripMenuItemChecked As Boolean
  Private Schneide15ToolStripMenuItemChecked As Boolean
  Private Schneide16ToolStripMenuItemChecked As Boolean
  Private Schneide17ToolStripMenuItemChecked As Boolean
  Private Schneide18ToolStripMenuItemChecked As Boolean
  Private Schneide19ToolStripMenuItemChecked As Boolean
  Private Schneide20ToolStripMenuItemChecked As Boolean
  Private Schneide21ToolStripMenuItemChecked As Boolean
  Private Schneide22ToolStripMenuItemChecked As Boolean
  Private Schneide23ToolStripMenuItemChecked As Boolean
  Private Schneide24ToolStripMenuItemChecked As Boolean
  Private Schneide25ToolStripMenuItemChecked As Boolean

  Public bisloading As Boolean = False
  ''' <summary>
  ''' Time of the last mouse move that was handled. ChartForces_MouseMove drops moves that arrive
  ''' sooner than 25 ms after it while scrubbing, or sooner than 50 ms after it while dragging a
  ''' zoom rectangle.
  ''' </summary>
  Dim ForcesStartzeit As Date = Date.Now
  ''' <summary>
  ''' Frame index found by the last plfsrf_SetzeZeitbalken call, which ChartForces_MouseUp hands to
  ''' Form1 as the new frame number. The loops in plfsrf_ZeichneKraftDiagramm and
  ''' Kraftwerte_Zwischenablage declare their own iframe, and the parameter of
  ''' plfsrf_SetzeZeitbalken_nachFrame hides this field, so none of them change it.
  ''' </summary>
  Dim iframe As Integer
  ''' <summary>
  ''' Records on mouse-down whether the animation was running, so mouse-up can restart it after a
  ''' scrub.
  ''' </summary>
  Dim plfsrf_bStartAnimationAgain As Boolean = False
  ''' <summary>
  ''' Selected data set. Value 0 reads Kraefte indices 0 to 2 and value 1 reads indices 3 to 5.
  ''' Values 2 to 26 select edges 1 to 25, whose twelve values start at index 6 + (value - 2) * 12.
  ''' The three Drehen processes force it back to 0.
  ''' </summary>
  Dim plfsrf_iKomponente As Integer = 0
  ''' <summary>
  ''' True from choosing the zoom menu item until the next left-button release or a press of another
  ''' button. While it is set, the mouse handlers build a selection rectangle instead of scrubbing
  ''' the bar.
  ''' </summary>
  Dim bZoomenaufAuswahl As Boolean = False
  ''' <summary>
  ''' Set by a left press in zoom mode and cleared on release. Without it, zoom-mode mouse moves
  ''' only restart the throttle timer.
  ''' </summary>
  Dim bHaveMouse As Boolean
  Dim bMoveRectangle As Boolean
  ''' <summary>
  ''' Corner where the zoom drag started, in the coordinates of the chart's mouse events. -1 in both
  ''' parts means no drag is in progress.
  ''' </summary>
  Public ptOriginal As System.Drawing.Point
  ''' <summary>
  ''' Latest corner reached while dragging. It stays at -1 until the first throttled move, and
  ''' mouse-up zooms only once it has been set, using this point rather than the release position.
  ''' </summary>
  Public ptLast As System.Drawing.Point
  ''' <summary>
  ''' Screen-coordinate copy of the normalized selection rectangle, filled by
  ''' plfsrf_MyDrawReversibleRectangle together with the local corners below.
  ''' </summary>
  Dim rc As Rectangle
  ''' <summary>
  ''' Normalized local corners of the selection: ex1/ey1 is the top-left corner and ex2/ey2 the
  ''' bottom-right. ChartForces_Paint draws a frame from them, and mouse-up resets all four to 0.
  ''' </summary>
  Dim ex1 As Integer
  Dim ey1 As Integer
  Dim ex2 As Integer
  Dim ey2 As Integer
  ''' <summary>
  ''' Axis limits and intervals read back after each automatic layout in
  ''' plfsrf_ZeichneKraftDiagramm.
  ''' </summary>
  Dim DiaForce_XMin As Double
  Dim DiaForce_YMin As Double
  Dim DiaForce_XMax As Double
  Dim DiaForce_YMax As Double
  Dim DiaForce_XInt As Double
  Dim DiaForce_YInt As Double
  ''' <summary>
  ''' Plot width in pixels assumed by the drawing code. It sets how many frames fold into one
  ''' plotted bucket and how far the time bar must travel before plfsrf_SetzeZeitbalken_nachFrame
  ''' redraws it. Example: 3700 frames / 370 gives buckets of 10 frames.
  ''' </summary>
  Dim plfsrf_Diagrammbreite As Integer = 370
  ''' <summary>
  ''' Inclusive frame range currently shown. plfsrf_ZeichneKraftDiagramm loops over these stored
  ''' values, so callers set them before passing the same range as arguments.
  ''' </summary>
  Public plfsrf_iFramestart As Integer
  Public plfsrf_iFrameEnde As Integer
  ''' <summary>
  ''' Range arguments of the most recent plfsrf_ZeichneKraftDiagramm call.
  ''' </summary>
  Public plfsrf_old_iFramestart As Integer
  Public plfsrf_old_iFrameEnde As Integer
  ''' <summary>
  ''' Time at which plfsrf_SetzeZeitbalken_nachFrame last placed the bar, and the point its
  ''' one-pixel threshold is measured from. Scrubbing with the mouse and axis changes move the bar
  ''' without updating it.
  ''' </summary>
  Dim plfsrf_Zeit_Balken_gesetzt As Double

  Private Sub FormForces_Load(sender As Object, e As EventArgs) Handles Me.Load
    ' Start with the full frame range and the resultant-force view. With an empty frame array
    ' plfsrf_iFrameEnde becomes -1, and the drawing block below is skipped.
    plfsrf_iFramestart = 0
    plfsrf_iFrameEnde = Form1.plfsrf_Frames.Length - 1
    isMoment = False
    plfsrf_iKomponente = 0
    bZoomenaufAuswahl = False
    ' -1 marks the zoom corners as unset, matching the checks made in the mouse handlers.
    ptLast.X = -1
    ptLast.Y = -1
    ptOriginal.X = -1
    ptOriginal.Y = -1

    ' Nothing is drawn unless Form1 is in the plfsrf display mode, has force data and holds at
    ' least one frame. Otherwise the chart, labels and menu keep their designer state.
    If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf And Form1.plfsrf_isForces And Form1.plfsrf_Frames.Length > 0 Then
      ' True lets the chart scale to the data first; plfsrf_SetzeKraftDiagrammGrenzen then rounds
      ' those limits and places the time bar.
      plfsrf_ZeichneKraftDiagramm(0, Form1.plfsrf_Frames.Length - 1, True)
      ' All three curves start visible, so their menu items start checked.
      Forces_Komponente1ToolStripMenuItemChecked = True
      Forces_Komponente2ToolStripMenuItemChecked = True
      Forces_Komponente3ToolStripMenuItemChecked = True
      Forces_KraftresultierendeToolStripMenuItemChecked = True
      ' Shows the main window's current frame time against the time of the last frame, for example
      ' "1.250 s / 4.000 s".
      LB_ForcesTime.Text = Format(Form1.plfsrf_Frames(Form1.plfsrf_iFrameNumber).time, "0.000") + " s / " + Format(Form1.plfsrf_Frames(Form1.plfsrf_Frames.Length - 1).time, "0.000") + " s"
      LB_Frame.Text = Form1.plfsrf_iFrameNumber & " / " & Form1.plfsrf_Frames.Length - 1
      ' Runs after drawing, because it sets the axis titles and menu texts again for the current
      ' language and hides entries that do not fit the process.
      Forces_Sprachumstellung()
      ChartForces.ContextMenuStrip = Forces_ContextMenuStrip1
      ' Showing the menu raises its Opening handler, so closing it straight away leaves the item
      ' images matching the check flags before the user opens the menu for the first time.
      ChartForces.ContextMenuStrip.Show()
      ChartForces.ContextMenuStrip.Close()
    End If
  End Sub
  Public Sub Forces_Sprachumstellung()
    ' German and English texts differ only in wording. The Y title follows isMoment, so the caller
    ' must set isMoment first.
    If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
      ChartForces.ChartAreas(0).AxisX.Title = "Zeit [s]"
      If isMoment = False Then
        ChartForces.ChartAreas(0).AxisY.Title = "Kraft [N]"
      Else
        ChartForces.ChartAreas(0).AxisY.Title = "Moment [Nm]"
      End If
      Forces_KraftresultierendeToolStripMenuItem.Text = "Kräfte auf das Werkzeug"
      Forces_MomentenresultierendeToolStripMenuItem.Text = "Momente auf das Werkzeug"
      Forces_KraefteAufSchneideToolStripMenuItem.Text = "Kräfte auf eine Schneide"
      TSM_Forces_ZoomIn.Text = "Auf Auswahl zoomen"
      TSM_Forces_Standard.Text = "Standardeinstellung der Achsen"
    Else
      ChartForces.ChartAreas(0).AxisX.Title = "Time [s]"
      If isMoment = False Then
        ChartForces.ChartAreas(0).AxisY.Title = "Force [N]"
      Else
        ChartForces.ChartAreas(0).AxisY.Title = "Moment [Nm]"
      End If
      Forces_KraftresultierendeToolStripMenuItem.Text = "Cutting Forces on Tool"
      Forces_MomentenresultierendeToolStripMenuItem.Text = "Cutting Moments on Tool"
      Forces_KraefteAufSchneideToolStripMenuItem.Text = "Cutting Forces on Single Edge"
      TSM_Forces_ZoomIn.Text = "Zoom In to Selection"
      TSM_Forces_Standard.Text = "Zoom In to Standard"
    End If
    ' Edge texts and edge item visibility are only set when the tool has more than one edge. The
    ' per-edge submenu itself is made visible further down only under that same condition.
    If Form1.plfsrf_AnzahlSchneiden > 1 Then
      For n As Integer = 1 To Form1.plfsrf_AnzahlSchneiden
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
          ' Drop-down item n - 1 holds edge n. The loop expects at least plfsrf_AnzahlSchneiden
          ' items, and the 25 item fields cover edges 1 to 25.
          Forces_KraefteAufSchneideToolStripMenuItem.DropDownItems.Item(n - 1).Text = "Schneide " & n
        Else
          Forces_KraefteAufSchneideToolStripMenuItem.DropDownItems.Item(n - 1).Text = "Edge " & n
        End If
      Next
      ' Items beyond the edge count are hidden. Example: with 4 edges, items 1 to 4 show and items
      ' 5 to 25 disappear.
      If Form1.plfsrf_AnzahlSchneiden >= 1 Then Schneide1ToolStripMenuItem.Visible = True Else Schneide1ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 2 Then Schneide2ToolStripMenuItem.Visible = True Else Schneide2ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 3 Then Schneide3ToolStripMenuItem.Visible = True Else Schneide3ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 4 Then Schneide4ToolStripMenuItem.Visible = True Else Schneide4ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 5 Then Schneide5ToolStripMenuItem.Visible = True Else Schneide5ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 6 Then Schneide6ToolStripMenuItem.Visible = True Else Schneide6ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 7 Then Schneide7ToolStripMenuItem.Visible = True Else Schneide7ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 8 Then Schneide8ToolStripMenuItem.Visible = True Else Schneide8ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 9 Then Schneide9ToolStripMenuItem.Visible = True Else Schneide9ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 10 Then Schneide10ToolStripMenuItem.Visible = True Else Schneide10ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 11 Then Schneide11ToolStripMenuItem.Visible = True Else Schneide11ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 12 Then Schneide12ToolStripMenuItem.Visible = True Else Schneide12ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 13 Then Schneide13ToolStripMenuItem.Visible = True Else Schneide13ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 14 Then Schneide14ToolStripMenuItem.Visible = True Else Schneide14ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 15 Then Schneide15ToolStripMenuItem.Visible = True Else Schneide15ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 16 Then Schneide16ToolStripMenuItem.Visible = True Else Schneide16ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 17 Then Schneide17ToolStripMenuItem.Visible = True Else Schneide17ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 18 Then Schneide18ToolStripMenuItem.Visible = True Else Schneide18ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 19 Then Schneide19ToolStripMenuItem.Visible = True Else Schneide19ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 20 Then Schneide20ToolStripMenuItem.Visible = True Else Schneide20ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 21 Then Schneide21ToolStripMenuItem.Visible = True Else Schneide21ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 22 Then Schneide22ToolStripMenuItem.Visible = True Else Schneide22ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 23 Then Schneide23ToolStripMenuItem.Visible = True Else Schneide23ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 24 Then Schneide24ToolStripMenuItem.Visible = True Else Schneide24ToolStripMenuItem.Visible = False
      If Form1.plfsrf_AnzahlSchneiden >= 25 Then Schneide25ToolStripMenuItem.Visible = True Else Schneide25ToolStripMenuItem.Visible = False

    End If
    ' Only Planfraesen offers the moment view and, with more than one edge, the per-edge view.
    If Form1.plfsrf_Verfahren = Form1.eplfsrfVerfahren.Planfraesen Then
      Forces_MomentenresultierendeToolStripMenuItem.Visible = True
      If Form1.plfsrf_AnzahlSchneiden > 1 Then
        Forces_KraefteAufSchneideToolStripMenuItem.Visible = True
      End If
    Else
      ' For every other process the resultant, moment and edge entries and the separator are
      ' hidden and their texts blanked, leaving the three component toggles and the zoom entries.
      Forces_KraftresultierendeToolStripMenuItem.Visible = False
      Forces_KraftresultierendeToolStripMenuItem.Text = ""
      Forces_MomentenresultierendeToolStripMenuItem.Visible = False
      Forces_MomentenresultierendeToolStripMenuItem.Text = ""
      Forces_KraefteAufSchneideToolStripMenuItem.Visible = False
      Forces_KraefteAufSchneideToolStripMenuItem.Text = ""
      ToolStripSeparator1.Visible = False
    End If
  End Sub
  ''' <summary>
  ''' Rebuilds the curves for the frames from plfsrf_iFramestart to plfsrf_iFrameEnde. With
  ''' bUeberschreibeGrenzen True the chart first scales to the data, then
  ''' plfsrf_SetzeKraftDiagrammGrenzen rounds the limits and redraws the bar. With False the current
  ''' axis limits stay, as a zoom needs. The arguments set the bucket size and the start and end
  ''' times.
  ''' </summary>
  Public Sub plfsrf_ZeichneKraftDiagramm(ByVal iFrame_Start As Integer, ByVal iFrame_Ende As Integer, ByVal bUeberschreibeGrenzen As Boolean)

    'Beschreibung: Zeichnung der Schnittkraftverläufe in einem Diagramm in einem Formular

    ChartForces.BackColor = System.Drawing.Color.White

    ' All four series are emptied, including the time bar in series 3. When bUeberschreibeGrenzen
    ' is False nothing here rebuilds it; the next bar call rebuilds it because it finds fewer than
    ' two points.
    ChartForces.Series(0).Points.Clear()
    ChartForces.Series(1).Points.Clear()
    ChartForces.Series(2).Points.Clear()
    ChartForces.Series(3).Points.Clear()
    ChartForces.Series(0).Color = Color.FromArgb(0, 0, 0)
    ChartForces.Series(1).Color = Color.FromArgb(0, 60, 160)
    ChartForces.Series(2).Color = Color.FromArgb(200, 0, 0)
    ' Series 3 draws the time bar as a 5-pixel, half-transparent line between two points.
    ChartForces.Series(3).Color = Color.FromArgb(128, 255, 153, 0)
    ChartForces.Series(0).BorderWidth = 1
    ChartForces.Series(1).BorderWidth = 1
    ChartForces.Series(2).BorderWidth = 1
    ChartForces.Series(3).BorderWidth = 5

    ' NaN limits and intervals return scaling to the chart, so RecalculateAxesScale below fits the
    ' new data before the limits are rounded.
    If bUeberschreibeGrenzen Then
      ChartForces.ChartAreas(0).AxisX.Minimum = Double.NaN
      ChartForces.ChartAreas(0).AxisX.Maximum = Double.NaN
      ChartForces.ChartAreas(0).AxisY.Minimum = Double.NaN
      ChartForces.ChartAreas(0).AxisY.Maximum = Double.NaN
      ChartForces.ChartAreas(0).AxisX.Interval = Double.NaN
      ChartForces.ChartAreas(0).AxisY.Interval = Double.NaN
    End If

    'Schnittkräfte werden mit Skalierung gezeichnet und die Beschriftung der Graphen 
    Dim plfsrf_Kraft_Beschriftung_Komponente1 As String = ""
    ' Labels stay empty and the scale stays 1 for processes that are neither Planfraesen nor one
    ' of the three Drehen processes.
    Dim plfsrf_Kraft_Beschriftung_Komponente2 As String = ""
    Dim plfsrf_Kraft_Beschriftung_Komponente3 As String = ""
    Dim plfsrf_Kraftskalierung As Double = 1

    ' Under Planfraesen, data sets 0 and 1 use the resultant labels and scale. Any higher value
    ' uses FC/FN/FP for the three edge distances.
    If Form1.plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then
      Select Case plfsrf_iKomponente
        Case 0 'Kraftresultierende
          plfsrf_Kraft_Beschriftung_Komponente1 = "FX"
          plfsrf_Kraft_Beschriftung_Komponente2 = "FY"
          plfsrf_Kraft_Beschriftung_Komponente3 = "FZ"
          plfsrf_Kraftskalierung = Form1.plfsrf_Kraftskalierung
          isMoment = False

        Case 1 'Momentenresultierende
          plfsrf_Kraft_Beschriftung_Komponente1 = "MX"
          plfsrf_Kraft_Beschriftung_Komponente2 = "MY"
          plfsrf_Kraft_Beschriftung_Komponente3 = "MZ"
          ' Moments use their own scale factor from Form1; every other view uses
          ' plfsrf_Kraftskalierung.
          plfsrf_Kraftskalierung = Form1.plfsrf_Momentskalierung
          isMoment = True

        Case Else 'Kräfte auf eine Schneide
          plfsrf_Kraft_Beschriftung_Komponente1 = "FC"
          plfsrf_Kraft_Beschriftung_Komponente2 = "FN"
          plfsrf_Kraft_Beschriftung_Komponente3 = "FP"
          plfsrf_Kraftskalierung = Form1.plfsrf_Kraftskalierung
          isMoment = False
      End Select
    End If
    ' Aussendrehen, Innendrehen and Plandrehen always show data set 0 with FC/FN/FP labels,
    ' overriding any earlier menu choice.
    If Form1.plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Or Form1.plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Or Form1.plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then
      plfsrf_iKomponente = 0
      plfsrf_Kraft_Beschriftung_Komponente1 = "FC"
      plfsrf_Kraft_Beschriftung_Komponente2 = "FN"
      plfsrf_Kraft_Beschriftung_Komponente3 = "FP"
      plfsrf_Kraftskalierung = Form1.plfsrf_Kraftskalierung
      isMoment = False
    End If

    ' The titles are set here as well as in Forces_Sprachumstellung because isMoment may just have
    ' changed above.
    If Form1.plfall_iLanguage = eLanguage.Deutsch Then
      ChartForces.ChartAreas(0).AxisX.Title = "Zeit [s]"
      If isMoment = False Then
        ChartForces.ChartAreas(0).AxisY.Title = "Kraft [N]"
      Else
        ChartForces.ChartAreas(0).AxisY.Title = "Moment [Nm]"
      End If
    Else
      ChartForces.ChartAreas(0).AxisX.Title = "Time [s]"
      If isMoment = False Then
        ChartForces.ChartAreas(0).AxisY.Title = "Force [N]"
      Else
        ChartForces.ChartAreas(0).AxisY.Title = "Moment [Nm]"
      End If

    End If

    ' Edge views append the edge number. Arithmetic binds tighter than &, so plfsrf_iKomponente 4
    ' (edge 3) turns "FC" into "FC,3".
    If plfsrf_iKomponente > 1 Then
      plfsrf_Kraft_Beschriftung_Komponente1 = plfsrf_Kraft_Beschriftung_Komponente1 & "," & plfsrf_iKomponente - 1
      plfsrf_Kraft_Beschriftung_Komponente2 = plfsrf_Kraft_Beschriftung_Komponente2 & "," & plfsrf_iKomponente - 1
      plfsrf_Kraft_Beschriftung_Komponente3 = plfsrf_Kraft_Beschriftung_Komponente3 & "," & plfsrf_iKomponente - 1
    End If
    Forces_Komponente1ToolStripMenuItem.Text = plfsrf_Kraft_Beschriftung_Komponente1
    Forces_Komponente2ToolStripMenuItem.Text = plfsrf_Kraft_Beschriftung_Komponente2
    Forces_Komponente3ToolStripMenuItem.Text = plfsrf_Kraft_Beschriftung_Komponente3

    ' Series names double as legend text, so the legend follows the chosen data set. The bar in
    ' series 3 is kept out of the legend.
    ChartForces.Series(0).Name = plfsrf_Kraft_Beschriftung_Komponente1
    ChartForces.Series(1).Name = plfsrf_Kraft_Beschriftung_Komponente2
    ChartForces.Series(2).Name = plfsrf_Kraft_Beschriftung_Komponente3
    ChartForces.Series(0).IsVisibleInLegend = True
    ChartForces.Series(1).IsVisibleInLegend = True
    ChartForces.Series(2).IsVisibleInLegend = True
    ChartForces.Series(3).IsVisibleInLegend = False

    ' Chart updates stay suspended while the points are added and resume after the loop.
    ChartForces.Series.SuspendUpdates()
    Dim iCount As Integer = 0

    Dim dWidth As Double
    dWidth = Me.Width
    ' Bucket size is based on the fixed plfsrf_Diagrammbreite of 370.
    dWidth = plfsrf_Diagrammbreite
    If dWidth = 0 Then Exit Sub
    Dim VisibleFrames As Integer
    ' Frames per bucket, rounded by CInt. 1000 frames give 1000 / 370 = 2.7, rounded to 3. Below
    ' 555 frames the result is 1 (after the floor below), and every frame is plotted on its own.
    VisibleFrames = CInt((iFrame_Ende - iFrame_Start + 1) / dWidth)
    If VisibleFrames < 1 Then
      VisibleFrames = 1
    End If
    ' The loop walks the stored range plfsrf_iFramestart to plfsrf_iFrameEnde, while VisibleFrames
    ' comes from the parameters. Every caller shown sets both to the same range. Stopping at
    ' plfsrf_iFrameEnde - VisibleFrames + 1 keeps iframe + VisibleFrames - 1 and the midpoint
    ' index inside the array, and a bucket ending on the last frame is still drawn.
    For iframe As Integer = plfsrf_iFramestart To plfsrf_iFrameEnde - VisibleFrames + 1 Step VisibleFrames

      ' X1 to Z4 hold the four points of an edge, and the Minimum/Maximum pairs collect a bucket's
      ' extremes per curve.
      Dim X1, Y1, Z1, X2, Y2, Z2, X3, Y3, Z3, X4, Y4, Z4 As Double
      Dim dFkX, dFkY, dFkZ As Double
      Dim dLaengeX1Y1X2Y2, dLaengeX1Y1X3Y3, dLaengeX1Y1X4Y4 As Double
      Dim Maximum_X, Minimum_X As Double
      Dim Maximum_Y, Minimum_Y As Double
      Dim Maximum_Z, Minimum_Z As Double
      Dim FC_Index As Integer
      Dim Kraefte As New List(Of Single)

      ' Only the bucket's first frame decides whether the bucket is drawn: an empty Kraefte list
      ' there skips the whole bucket.
      Kraefte = Form1.plfsrf_Frames(iframe).Kraefte
      Dim zeiti As Double = Form1.plfsrf_Frames(iframe).time
      If Kraefte.Count > 0 Then

        ' With several frames per bucket, each curve gets two points per bucket: its minimum at
        ' the first frame's time and its maximum at the middle frame's time. Short peaks survive
        ' the thinning that way.
        If VisibleFrames > 1 Then
          ' Extremes start at the opposite ends of the Double range, so the first value read
          ' replaces them.
          Minimum_X = Double.MaxValue
          Maximum_X = Double.MinValue
          Minimum_Y = Double.MaxValue
          Maximum_Y = Double.MinValue
          Minimum_Z = Double.MaxValue
          Maximum_Z = Double.MinValue
          ' Data sets 0 and 1 read three consecutive values at offset plfsrf_iKomponente * 3:
          ' indices 0 to 2 for forces, 3 to 5 for moments.
          If plfsrf_iKomponente = 0 Or plfsrf_iKomponente = 1 Then
            '-----------------------------------------------------------------------------

                  For iFrame2 As Integer = iframe To (iframe + VisibleFrames - 1)
                    ' An empty frame inside the bucket ends the scan early. The first frame was
                    ' already checked to be non-empty, so at least one value has been taken.
                    Kraefte = Form1.plfsrf_Frames(iFrame2).Kraefte
                    If Kraefte.Count < 1 Then Exit For
                    dFkX = Kraefte(0 + (plfsrf_iKomponente * 3)) * plfsrf_Kraftskalierung
                    dFkY = Kraefte(1 + (plfsrf_iKomponente * 3)) * plfsrf_Kraftskalierung
                    dFkZ = Kraefte(2 + (plfsrf_iKomponente * 3)) * plfsrf_Kraftskalierung
                    X1 = dFkX
                    Y1 = dFkY
                    Z1 = dFkZ
                    If X1 < Minimum_X Then Minimum_X = X1
                    If X1 > Maximum_X Then Maximum_X = X1
                    If Y1 < Minimum_Y Then Minimum_Y = Y1
                    If Y1 > Maximum_Y Then Maximum_Y = Y1
                    If Z1 < Minimum_Z Then Minimum_Z = Z1
                    If Z1 > Maximum_Z Then Maximum_Z = Z1
                  Next

                  ' Example with 10 frames per bucket starting at frame 40: the minimum is plotted
                  ' at frame 40's time and the maximum at frame 45's time.
                  ChartForces.Series(0).Points.AddXY(Form1.plfsrf_Frames(iframe).time, Minimum_X)
                  ChartForces.Series(1).Points.AddXY(Form1.plfsrf_Frames(iframe).time, Minimum_Y)
                  ChartForces.Series(2).Points.AddXY(Form1.plfsrf_Frames(iframe).time, Minimum_Z)

                  ChartForces.Series(0).Points.AddXY(Form1.plfsrf_Frames(iframe + VisibleFrames \ 2).time, Maximum_X)
                  ChartForces.Series(1).Points.AddXY(Form1.plfsrf_Frames(iframe + VisibleFrames \ 2).time, Maximum_Y)
                  ChartForces.Series(2).Points.AddXY(Form1.plfsrf_Frames(iframe + VisibleFrames \ 2).time, Maximum_Z)

            '-----------------------------------------------------------------------------
          Else
            ' Edge views fold the bucket the same way, but points are added inside the loop. Each
            ' frame of the bucket therefore adds a running minimum and maximum at the same two
            ' times.
            For iFrame2 As Integer = iframe To (iframe + VisibleFrames - 1)
              Kraefte = Form1.plfsrf_Frames(iFrame2).Kraefte
              If Kraefte.Count < 1 Then Exit For
              ' Edge blocks follow the six resultant values, twelve numbers each. Edge 1
              ' (plfsrf_iKomponente 2) reads indices 6 to 17, and edge 2 reads 18 to 29.
              FC_Index = 6 + (plfsrf_iKomponente - 2) * 4 * 3
              ' The twelve values form four 3-D points. The plotted quantities are the distances
              ' from the first point to each of the other three.
              X1 = Kraefte(FC_Index + 0)
              Y1 = Kraefte(FC_Index + 1)
              Z1 = Kraefte(FC_Index + 2)
              X2 = Kraefte(FC_Index + 3)
              Y2 = Kraefte(FC_Index + 4)
              Z2 = Kraefte(FC_Index + 5)
              X3 = Kraefte(FC_Index + 6)
              Y3 = Kraefte(FC_Index + 7)
              Z3 = Kraefte(FC_Index + 8)
              X4 = Kraefte(FC_Index + 9)
              Y4 = Kraefte(FC_Index + 10)
              Z4 = Kraefte(FC_Index + 11)
              ' Example: points (0,0,0) and (3,4,0) are 5 apart, and that 5 is multiplied by
              ' plfsrf_Kraftskalierung.
              dLaengeX1Y1X2Y2 = Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2 + (Z1 - Z2) ^ 2) * plfsrf_Kraftskalierung
              dLaengeX1Y1X3Y3 = Math.Sqrt((X1 - X3) ^ 2 + (Y1 - Y3) ^ 2 + (Z1 - Z3) ^ 2) * plfsrf_Kraftskalierung
              dLaengeX1Y1X4Y4 = Math.Sqrt((X1 - X4) ^ 2 + (Y1 - Y4) ^ 2 + (Z1 - Z4) ^ 2) * plfsrf_Kraftskalierung
              X1 = dLaengeX1Y1X2Y2
              Y1 = dLaengeX1Y1X3Y3
              Z1 = dLaengeX1Y1X4Y4
              If X1 < Minimum_X Then Minimum_X = X1
              If X1 > Maximum_X Then Maximum_X = X1
              If Y1 < Minimum_Y Then Minimum_Y = Y1
              If Y1 > Maximum_Y Then Maximum_Y = Y1
              If Z1 < Minimum_Z Then Minimum_Z = Z1
              If Z1 > Maximum_Z Then Maximum_Z = Z1

              ChartForces.Series(0).Points.AddXY(Form1.plfsrf_Frames(iframe).time, Minimum_X)
              ChartForces.Series(1).Points.AddXY(Form1.plfsrf_Frames(iframe).time, Minimum_Y)
              ChartForces.Series(2).Points.AddXY(Form1.plfsrf_Frames(iframe).time, Minimum_Z)

              ChartForces.Series(0).Points.AddXY(Form1.plfsrf_Frames(iframe + VisibleFrames \ 2).time, Maximum_X)
              ChartForces.Series(1).Points.AddXY(Form1.plfsrf_Frames(iframe + VisibleFrames \ 2).time, Maximum_Y)
              ChartForces.Series(2).Points.AddXY(Form1.plfsrf_Frames(iframe + VisibleFrames \ 2).time, Maximum_Z)
            Next

          End If
        Else 'Anzeigen eines einzelnen Frames
          ' One frame per bucket, so the values are plotted directly at that frame's time with the
          ' same index rules as above.
          If plfsrf_iKomponente = 0 Or plfsrf_iKomponente = 1 Then

            dFkX = Kraefte(0 + (plfsrf_iKomponente * 3)) * plfsrf_Kraftskalierung
            dFkY = Kraefte(1 + (plfsrf_iKomponente * 3)) * plfsrf_Kraftskalierung
            dFkZ = Kraefte(2 + (plfsrf_iKomponente * 3)) * plfsrf_Kraftskalierung
            ChartForces.Series(0).Points.AddXY(zeiti, dFkX)
            ChartForces.Series(1).Points.AddXY(zeiti, dFkY)
            ChartForces.Series(2).Points.AddXY(zeiti, dFkZ)
          Else
            FC_Index = 6 + (plfsrf_iKomponente - 2) * 4 * 3
            X1 = Kraefte(FC_Index + 0)
            Y1 = Kraefte(FC_Index + 1)
            Z1 = Kraefte(FC_Index + 2)
            X2 = Kraefte(FC_Index + 3)
            Y2 = Kraefte(FC_Index + 4)
            Z2 = Kraefte(FC_Index + 5)
            X3 = Kraefte(FC_Index + 6)
            Y3 = Kraefte(FC_Index + 7)
            Z3 = Kraefte(FC_Index + 8)
            X4 = Kraefte(FC_Index + 9)
            Y4 = Kraefte(FC_Index + 10)
            Z4 = Kraefte(FC_Index + 11)
            dLaengeX1Y1X2Y2 = Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2 + (Z1 - Z2) ^ 2) * plfsrf_Kraftskalierung
            dLaengeX1Y1X3Y3 = Math.Sqrt((X1 - X3) ^ 2 + (Y1 - Y3) ^ 2 + (Z1 - Z3) ^ 2) * plfsrf_Kraftskalierung
            dLaengeX1Y1X4Y4 = Math.Sqrt((X1 - X4) ^ 2 + (Y1 - Y4) ^ 2 + (Z1 - Z4) ^ 2) * plfsrf_Kraftskalierung
            ChartForces.Series(0).Points.AddXY(zeiti, dLaengeX1Y1X2Y2)
            ChartForces.Series(1).Points.AddXY(zeiti, dLaengeX1Y1X3Y3)
            ChartForces.Series(2).Points.AddXY(zeiti, dLaengeX1Y1X4Y4)

          End If
        End If

      End If
    Next
    ChartForces.Series.ResumeUpdates()

    ' Remember the range arguments of this draw.
    plfsrf_old_iFramestart = iFrame_Start
    plfsrf_old_iFrameEnde = iFrame_Ende

    Dim zeitierster, zeitletzter As Double
    ' X limits come from the times of the argument range, with a negative start time raised to 0.
    zeitierster = Form1.plfsrf_Frames(iFrame_Start).time
    zeitletzter = Form1.plfsrf_Frames(iFrame_Ende).time
    If zeitierster < 0 Then zeitierster = 0
    ' Lets the chart compute automatic Y limits from the new points, which are passed on below as
    ' the input for rounding.
    ChartForces.ChartAreas(0).RecalculateAxesScale()

    If bUeberschreibeGrenzen = True Then
      ' bFitIn True centres the Y span on zero or adds 20 % headroom before rounding, and places
      ' the legend.
      plfsrf_SetzeKraftDiagrammGrenzen(zeitierster, zeitletzter, ChartForces.ChartAreas(0).AxisY.Minimum, ChartForces.ChartAreas(0).AxisY.Maximum, True)
      ' The rounded limits and intervals are stored in the DiaForce fields.
      DiaForce_XMin = ChartForces.ChartAreas(0).AxisX.Minimum
      DiaForce_XMax = ChartForces.ChartAreas(0).AxisX.Maximum
      DiaForce_YMin = ChartForces.ChartAreas(0).AxisY.Minimum
      DiaForce_YMax = ChartForces.ChartAreas(0).AxisY.Maximum
      DiaForce_XInt = ChartForces.ChartAreas(0).AxisX.Interval
      DiaForce_YInt = ChartForces.ChartAreas(0).AxisY.Interval
    End If

  End Sub

  Private Sub ChartForces_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartForces.MouseMove
    ' Only moves with the left button held do anything.
    If Not e.Button = MouseButtons.Left Then Exit Sub
    ' Outside zoom mode a drag scrubs the time bar, updating at most once every 25 ms.
    If Not bZoomenaufAuswahl Then
      If (Date.Now - ForcesStartzeit).TotalMilliseconds < 25 Then Exit Sub
      ForcesStartzeit = Date.Now
      plfsrf_SetzeZeitbalken(e.X, e.Y)
    End If

    Dim ptCurrent As New Point
    ' In zoom mode the rectangle corner is updated at most once every 50 ms.
    If bZoomenaufAuswahl Then
      If (Date.Now - ForcesStartzeit).TotalMilliseconds < 50 Then Exit Sub
      ptCurrent.X = e.X
      ptCurrent.Y = e.Y
      ' Neither call draws anything. Each only recomputes the stored corners ex1 to ey2, and the
      ' last one, made with ptCurrent, is what ChartForces_Paint draws after Invalidate.
      If bHaveMouse Then
        If (ptLast.X <> -1) Then
          plfsrf_MyDrawReversibleRectangle(ptOriginal, ptLast, False)
        End If
        ptLast = ptCurrent
        plfsrf_MyDrawReversibleRectangle(ptOriginal, ptCurrent, False)
        ForcesStartzeit = Date.Now
        ChartForces.Invalidate()
      Else
        ' Moves without a zoom drag in progress only restart the throttle timer.
        ForcesStartzeit = Date.Now
      End If
    End If
  End Sub
  ''' <summary>
  ''' Normalizes the drag rectangle so ex1/ey1 is its top-left corner and ex2/ey2 its bottom-right.
  ''' With bmouseup True it also converts the corners to axis values and zooms the chart to them. It
  ''' draws nothing itself.
  ''' </summary>
  Private Sub plfsrf_MyDrawReversibleRectangle(ByVal p1 As Point, ByVal p2 As Point, ByVal bmouseup As Boolean)
    ' Screen coordinates decide which point is left and which is top. PointToScreen moves both
    ' points by the same offset, so the same order holds for the local points.
    Dim pScreen1 As Point = Me.PointToScreen(p1)
    Dim pScreen2 As Point = Me.PointToScreen(p2)
    Dim rcp1 As System.Drawing.Rectangle

    ' Normalize the rectangle.
    If pScreen1.X < pScreen2.X Then
      rc.X = pScreen1.X
      rc.Width = pScreen2.X - pScreen1.X
      rcp1.X = p1.X
      rcp1.Width = p2.X - p1.X
    Else
      rc.X = pScreen2.X
      rc.Width = pScreen1.X - pScreen2.X
      rcp1.X = p2.X
      rcp1.Width = p1.X - p2.X
    End If
    If pScreen1.Y < pScreen2.Y Then
      rc.Y = pScreen1.Y
      rc.Height = pScreen2.Y - pScreen1.Y
      rcp1.Y = p1.Y
      rcp1.Height = p2.Y - p1.Y
    Else
      rc.Y = pScreen2.Y
      rc.Height = pScreen1.Y - pScreen2.Y
      rcp1.Y = p2.Y
      rcp1.Height = p1.Y - p2.Y
    End If
    ' Example: a drag from (300, 80) to (120, 200) gives ex1 = 120, ey1 = 80, ex2 = 300, ey2 =
    ' 200.
    ex1 = rcp1.X
    ey1 = rcp1.Y
    ex2 = ex1 + rcp1.Width
    ey2 = ey1 + rcp1.Height
    If bmouseup Then
      ' -1e9 marks a value that has not been converted; it is checked after each
      ' PixelPositionToValue pair.
      Dim dx1 As Double = -1000000000.0
      Dim dx2 As Double
      Dim dy1 As Double = -1000000000.0
      dx2 = -1000000000.0
      Dim dy2 As Double = -1000000000.0
      Dim pChartRelativ As System.Drawing.Point
      ' Position of the chart in the form's client area, subtracted from the corners to get pixel
      ' positions on the chart.
      pChartRelativ = ChartForces.FindForm().PointToClient(Me.PointToScreen(ChartForces.Location))
      ' A corner right of or below the chart cancels the zoom.
      If ex1 - pChartRelativ.X > ChartForces.Width Then Exit Sub
      If ey1 - pChartRelativ.Y > ChartForces.Height Then Exit Sub
      If ex2 - pChartRelativ.X > ChartForces.Width Then Exit Sub
      If ey2 - pChartRelativ.Y > ChartForces.Height Then Exit Sub
      ' A selection less than 8 pixels wide or high counts as a plain click and leaves the axes
      ' unchanged.
      If Math.Abs(ex1 - ex2) < 8 Or Math.Abs(ey1 - ey2) < 8 Then Exit Sub

      ' Pixel rows grow downward while Y values grow upward, so the top corner gives the larger Y
      ' value. The pairs are sorted further down to handle this.
      dx1 = ChartForces.ChartAreas(0).AxisX.PixelPositionToValue(ex1 - pChartRelativ.X)
      dy1 = ChartForces.ChartAreas(0).AxisY.PixelPositionToValue(ey1 - pChartRelativ.Y)
      If dx1 = -1000000000.0 Or dy1 = -1000000000.0 Then Exit Sub

      ' Each converted value is clamped to the current axis limits, so a zoom can only narrow the
      ' view.
      If dx1 < ChartForces.ChartAreas(0).AxisX.Minimum Then
        dx1 = ChartForces.ChartAreas(0).AxisX.Minimum
      End If

      If dx1 > ChartForces.ChartAreas(0).AxisX.Maximum Then
        dx1 = ChartForces.ChartAreas(0).AxisX.Maximum
      End If

      If dy1 < ChartForces.ChartAreas(0).AxisY.Minimum Then
        dy1 = ChartForces.ChartAreas(0).AxisY.Minimum
      End If

      If dy1 > ChartForces.ChartAreas(0).AxisY.Maximum Then
        dy1 = ChartForces.ChartAreas(0).AxisY.Maximum
      End If

      dx2 = -1000000000.0
      dy2 = -1000000000.0

      dx2 = ChartForces.ChartAreas(0).AxisX.PixelPositionToValue(ex2 - pChartRelativ.X)
      dy2 = ChartForces.ChartAreas(0).AxisY.PixelPositionToValue(ey2 - pChartRelativ.Y)
      If dx2 = -1000000000.0 Or dy2 = -1000000000.0 Then Exit Sub

      If dx2 < ChartForces.ChartAreas(0).AxisX.Minimum Then
        dx2 = ChartForces.ChartAreas(0).AxisX.Minimum
      End If

      If dx2 > ChartForces.ChartAreas(0).AxisX.Maximum Then
        dx2 = ChartForces.ChartAreas(0).AxisX.Maximum
      End If

      If dy2 < ChartForces.ChartAreas(0).AxisY.Minimum Then
        dy2 = ChartForces.ChartAreas(0).AxisY.Minimum
      End If

      If dy2 > ChartForces.ChartAreas(0).AxisY.Maximum Then
        dy2 = ChartForces.ChartAreas(0).AxisY.Maximum
      End If


      ' Both pairs are sorted so plfsrf_SetzeKraftDiagrammGrenzen gets each lower bound before its
      ' upper bound.
      Dim x1, y1, x2, y2 As Double
      If dx1 < dx2 Then
        x1 = dx1
        x2 = dx2
      Else
        x1 = dx2
        x2 = dx1
      End If

      dx1 = x1
      dx2 = x2

      If dy1 < dy2 Then
        y1 = dy1
        y2 = dy2
      Else
        y1 = dy2
        y2 = dy1
      End If

      dy1 = y1
      dy2 = y2
      ' bFitIn False skips the centring and the headroom, but the limits are still rounded outward
      ' to tick multiples. The view can therefore come out slightly larger than the selection.
      plfsrf_SetzeKraftDiagrammGrenzen(dx1, dx2, dy1, dy2, False)
      ' The new frame range is taken from the rounded X limits, using the frame whose time is
      ' nearest to each limit.
      plfsrf_iFramestart = plfsrf_Finde_Index_zu_Zeit(ChartForces.ChartAreas(0).AxisX.Minimum)
      plfsrf_iFrameEnde = plfsrf_Finde_Index_zu_Zeit(ChartForces.ChartAreas(0).AxisX.Maximum)
      ' False keeps the limits just set instead of rescaling to the data. Series 3 is cleared in
      ' there and comes back on the next bar update.
      plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, False)
    End If
  End Sub
  ''' <summary>
  ''' Turns a lower/upper pair for time and a pair for value into rounded axis limits with tick
  ''' intervals, then rebuilds the time bar over the final Y span at Form1's current frame. With
  ''' bFitIn True the Y span is first made symmetric about zero or given 20 % headroom, and the
  ''' legend is docked to the top or bottom depending on the case.
  ''' </summary>
  Public Sub plfsrf_SetzeKraftDiagrammGrenzen(ByVal pix_x1 As Double, ByVal pix_x2 As Double, ByVal pix_y1 As Double, ByVal pix_y2 As Double, ByVal bFitIn As Boolean)
    'Rechnung der Graphenlimits aus Daten der PickBox für die Schnittkraftverläufe

    Dim x1, y1, x2, posi_y2, posi_x2, range As Double
    ' xInter keeps its default 0 when the time range is 1000 or more, because no band below
    ' matches; x1 and posi_x2 then stay as passed.
    Dim yInter, xInter As Double
    x1 = pix_x1
    x2 = pix_x2
    posi_y2 = pix_y2
    posi_x2 = pix_x2

    ' Time ranges up to 0.001 are widened to 0.001, so the narrowest band used is 0.001 to 0.002.
    range = posi_x2 - x1
    If range <= 0.001 Then
      posi_x2 = x1 + 0.001
      range = posi_x2 - x1
    End If

    ' Unrounded limits are set first and replaced by the rounded ones near the end.
    ChartForces.ChartAreas(0).AxisX.Minimum = x1
    ChartForces.ChartAreas(0).AxisX.Maximum = posi_x2
    ChartForces.ChartAreas(0).AxisX.Interval = Double.NaN

    ' Each band picks a tick interval, rounds the start down to it and moves the end one interval
    ' past its rounded multiple. CType to Long rounds before the integer division. Example: 130 to
    ' 480 (range 350) uses 100 and becomes 100 to 500.
    If range >= 500 And range < 1000 Then
      x1 = ((CType(x1, Long)) \ 250) * 250
      posi_x2 = ((CType(posi_x2, Long)) \ 250 + 1) * 250
      xInter = 250
    End If
    If range >= 200 And range < 500 Then
      x1 = ((CType(x1, Long)) \ 100) * 100
      posi_x2 = ((CType(posi_x2, Long)) \ 100 + 1) * 100
      xInter = 100
    End If
    If range >= 100 And range < 200 Then
      x1 = ((CType(x1, Long)) \ 50) * 50
      posi_x2 = ((CType(posi_x2, Long)) \ 50 + 1) * 50
      xInter = 50
    End If
    If range >= 50 And range < 100 Then
      x1 = ((CType(x1, Long)) \ 25) * 25
      posi_x2 = ((CType(posi_x2, Long)) \ 25 + 1) * 25
      xInter = 25
    End If
    If range >= 20 And range < 50 Then
      x1 = ((CType(x1, Long)) \ 10) * 10
      posi_x2 = ((CType(posi_x2, Long)) \ 10 + 1) * 10
      xInter = 10
    End If
    If range >= 10 And range < 20 Then
      x1 = ((CType(x1, Long)) \ 5) * 5
      posi_x2 = ((CType(posi_x2, Long)) \ 5 + 1) * 5
      xInter = 5
    End If
    If range >= 5 And range < 10 Then
      x1 = ((CType(x1, Long)) \ 2) * 2
      posi_x2 = ((CType(posi_x2, Long)) \ 2 + 1) * 2
      xInter = 2
    End If
    If range >= 2 And range < 5 Then
      x1 = (CType(x1, Long)) \ 1 * 1
      posi_x2 = ((CType(posi_x2, Long)) \ 1 + 1) * 1
      xInter = 1
    End If
    ' Fractional bands floor the start and round the end. Example: 0.3 to 1.7 (range 1.4) uses 0.5
    ' and becomes 0 to 2.0, because 1.7 / 0.5 = 3.4 rounds to 3 and one interval is added.
    If range >= 1 And range < 2 Then
      xInter = 0.5
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.5 And range < 1 Then
      xInter = 0.2
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.2 And range < 0.5 Then
      xInter = 0.1
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.1 And range < 0.2 Then
      xInter = 0.05
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.05 And range < 0.1 Then
      xInter = 0.02
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.02 And range < 0.05 Then
      xInter = 0.01
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.01 And range < 0.02 Then
      xInter = 0.005
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.005 And range < 0.01 Then
      xInter = 0.002
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.002 And range < 0.005 Then
      xInter = 0.001
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.001 And range < 0.002 Then
      xInter = 0.0005
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If
    If range >= 0.0005 And range < 0.001 Then
      xInter = 0.0002
      x1 = Math.Floor(x1 / xInter) * xInter
      posi_x2 = (((CType(posi_x2 / xInter, Long)) \ 1) + 1) * xInter
    End If

    ' The Y bounds are handled on their own, independent of the X rounding above.
    y1 = pix_y1
    posi_y2 = pix_y2

    If bFitIn Then
      ' A span that crosses zero becomes symmetric on its larger side, with the legend on the
      ' other half. Example: -340 to 120 turns into -340 to 340, with the legend at the top.
      If y1 < 0 And posi_y2 > 0 Then
        If Math.Abs(y1) > Math.Abs(posi_y2) Then
          posi_y2 = -y1
          ChartForces.Legends(0).Docking = Docking.Top
        Else
          y1 = -posi_y2
          ChartForces.Legends(0).Docking = Docking.Bottom
        End If
      End If
      ' All-negative data get 20 % more room below, with the legend at the bottom. Example: -50 to
      ' -10 becomes -60 to -10.
      If y1 < 0 And posi_y2 <= 0 Then
        y1 = 1.2 * y1
        ChartForces.Legends(0).Docking = Docking.Bottom
      End If
      ' Data with no negative values get 20 % headroom and the legend at the top. Example: 0 to
      ' 450 becomes 0 to 540.
      If y1 >= 0 And posi_y2 >= 0 Then
        posi_y2 = 1.2 * posi_y2
        ChartForces.Legends(0).Docking = Docking.Top
      End If
    End If

    ' Tick interval chosen from the Y span in 1-2-5 steps. A negative span, or one of 1,000,000 or
    ' more, keeps -1.
    range = posi_y2 - y1
    yInter = -1
    If range >= 0 And range < 10 Then yInter = 2
    If range >= 10 And range < 20 Then yInter = 5
    If range >= 20 And range < 50 Then yInter = 10
    If range >= 50 And range < 100 Then yInter = 20
    If range >= 100 And range < 200 Then yInter = 50
    If range >= 200 And range < 500 Then yInter = 100
    If range >= 500 And range < 1000 Then yInter = 200
    If range >= 1000 And range < 2000 Then yInter = 500
    If range >= 2000 And range < 5000 Then yInter = 1000
    If range >= 5000 And range < 10000 Then yInter = 2000
    If range >= 10000 And range < 20000 Then yInter = 5000
    If range >= 20000 And range < 50000 Then yInter = 10000
    If range >= 50000 And range < 100000 Then yInter = 20000
    If range >= 100000 And range < 200000 Then yInter = 50000
    If range >= 200000 And range < 500000 Then yInter = 100000
    If range >= 500000 And range < 1000000 Then yInter = 200000

    ' Limits are rounded outward by one extra interval. Example: -340 to 340 (span 680, interval
    ' 200) gives -600 to 600, because 340 / 200 = 1.7 rounds to 2. A positive lower bound is
    ' replaced by 0, and so is a negative upper bound.
    If range > 0 Then
      ' A lower bound of exactly 0 still takes the outward step. Example: 0 to 540 (interval 200)
      ' gives -200 to 800.
      If y1 <= 0 Then
        y1 = (-1 * ((CType(Math.Abs(y1 / yInter), Integer)) + 1)) * yInter
      Else
        y1 = 0
      End If
      If posi_y2 >= 0 Then
        posi_y2 = ((CType(Math.Abs(posi_y2 / yInter), Integer)) + 1) * yInter
      Else
        posi_y2 = 0
      End If
    End If

    ' Apply the rounded limits and intervals, recalculate, and read the Y limits back so the bar
    ' spans exactly what the chart uses.
    ChartForces.ChartAreas(0).AxisY.Minimum = y1
    ChartForces.ChartAreas(0).AxisY.Maximum = posi_y2
    ChartForces.ChartAreas(0).AxisY.Interval = yInter


    ChartForces.ChartAreas(0).AxisX.Minimum = x1
    ChartForces.ChartAreas(0).AxisX.Maximum = posi_x2
    ChartForces.ChartAreas(0).AxisX.Interval = xInter

    ChartForces.ChartAreas(0).RecalculateAxesScale()

    y1 = ChartForces.ChartAreas(0).AxisY.Minimum
    posi_y2 = ChartForces.ChartAreas(0).AxisY.Maximum

    Dim zeiti As Double
    ' Form1's frame number is clamped to the last frame in place, which changes it for Form1 as
    ' well.
    If Form1.plfsrf_iFrameNumber > Form1.plfsrf_Frames.Length - 1 Then Form1.plfsrf_iFrameNumber = Form1.plfsrf_Frames.Length - 1
    zeiti = Form1.plfsrf_Frames(Form1.plfsrf_iFrameNumber).time

    ChartForces.Series(3).Points.Clear()
    ' The bar is two points at almost the same time, running from the bottom to the top of the Y
    ' axis. The 0.0000001 s offset keeps their X values distinct; the other bar setters use
    ' 0.000001 s.
    ChartForces.Series(3).Points.AddXY(zeiti, y1)
    ChartForces.Series(3).Points.AddXY(zeiti + 0.0000001, posi_y2)
    ChartForces.Series(3).BorderColor = Color.FromArgb(128, 255, 153, 0)
  End Sub
  ''' <summary>
  ''' Moves the time bar to the frame nearest the time under mouse position x and shows that frame's
  ''' time and index in the labels. The index is left in the field iframe, and y does not affect the
  ''' bar.
  ''' </summary>
  Public Sub plfsrf_SetzeZeitbalken(ByVal x As Single, ByVal y As Single)

    Dim xInt, yInt As Integer
    xInt = CInt(x) + 4
    If xInt < 2 Then xInt = 2

    yInt = CInt(y) - 20
    If yInt < 2 Then yInt = 2

    '***********************************************Zeitbalken setzen
    Dim zeiti As Single
    Dim pChartRelativ As System.Drawing.Point
    ' Position of the chart in the form's client area. x is shifted by it to get a pixel on the
    ' chart.
    pChartRelativ = ChartForces.FindForm().PointToClient(Me.PointToScreen(ChartForces.Location))

    ' x is clamped so the pixel stays at least one pixel inside the chart on both sides.
    If x - pChartRelativ.X < 1 Then
      x = pChartRelativ.X + 1
    End If
    If x - pChartRelativ.X > (ChartForces.Width - 1) Then
      x = pChartRelativ.X + ChartForces.Width - 1
    End If
    ' If the conversion throws, the bar goes to the last frame's time instead.
    Try
      zeiti = CSng(ChartForces.ChartAreas(0).AxisX.PixelPositionToValue(x - pChartRelativ.X))
    Catch ex As Exception
      zeiti = CSng(Form1.plfsrf_Frames(Form1.plfsrf_Frames.Length - 1).time)
    End Try

    ' Nearest frame to that time; ChartForces_MouseUp reads iframe afterward.
    iframe = plfsrf_Finde_Index_zu_Zeit(zeiti)
    LB_ForcesTime.Text = Format(Form1.plfsrf_Frames(iframe).time, "0.000") + " s / " + Format(Form1.plfsrf_Frames(Form1.plfsrf_Frames.Length - 1).time, "0.000") + " s"
    LB_Frame.Text = iframe & " / " & Form1.plfsrf_Frames.Length - 1

    '----------------------------------------------
    If ChartForces.Series(3).Points.Count < 2 Then
      ' With fewer than two bar points, for example after plfsrf_ZeichneKraftDiagramm cleared
      ' series 3, the bar is rebuilt over the current Y span. Otherwise only its X values move and
      ' its Y ends stay.
      ChartForces.Series(3).Points.Clear()
      ChartForces.Series(3).Points.AddXY(Form1.plfsrf_Frames(iframe).time, ChartForces.ChartAreas(0).AxisY.Minimum)
      ChartForces.Series(3).Points.AddXY(Form1.plfsrf_Frames(iframe).time + 0.000001, ChartForces.ChartAreas(0).AxisY.Maximum)
      ChartForces.Series(3).BorderColor = Color.FromArgb(128, 255, 153, 0)
    Else
      ChartForces.Series(3).Points.Item(0).XValue = Form1.plfsrf_Frames(iframe).time
      ChartForces.Series(3).Points.Item(1).XValue = Form1.plfsrf_Frames(iframe).time + 0.000001
    End If
    '********************************************
  End Sub
  ''' <summary>
  ''' Moves the bar to a frame index supplied by a caller, but only while the form is visible and
  ''' only when the move covers at least one of the plfsrf_Diagrammbreite pixels. Skipping smaller
  ''' moves keeps the chart from being touched on every animation frame.
  ''' </summary>
  Public Sub plfsrf_SetzeZeitbalken_nachFrame(iframe As Integer)
    If Not Me.Visible Then Exit Sub
    ' Out-of-range indices are clamped to the first or last frame.
    If iframe < 0 Then iframe = 0
    If iframe > Form1.plfsrf_Frames.Length - 1 Then iframe = Form1.plfsrf_Frames.Length - 1
    Dim zeiti As Double = Form1.plfsrf_Frames(iframe).time
    ' Time span of the X axis; with zero span the bar is not moved.
    Dim untertag As Double = Math.Abs(ChartForces.ChartAreas(0).AxisX.Maximum - ChartForces.ChartAreas(0).AxisX.Minimum)
    If untertag > 0 Then
      ' Distance in pixels between the new time and the last placed bar. Example: with a 2 s span
      ' and the bar at 0.500 s, 0.503 s gives 370 * 0.003 / 2 = 0.555 and the bar stays. 0.506 s
      ' gives 1.11 and the bar moves.
      Dim diff As Double = plfsrf_Diagrammbreite * (Math.Abs(zeiti - plfsrf_Zeit_Balken_gesetzt) / untertag)
      If diff >= 1 Then

        '----------------------------------------------
        If ChartForces.Series(3).Points.Count < 2 Then
          ' Same rebuild-or-move rule as plfsrf_SetzeZeitbalken, but the placed time is also
          ' remembered for the next threshold check.
          ChartForces.Series(3).Points.Clear()
          ChartForces.Series(3).Points.AddXY(Form1.plfsrf_Frames(iframe).time, ChartForces.ChartAreas(0).AxisY.Minimum)
          ChartForces.Series(3).Points.AddXY(Form1.plfsrf_Frames(iframe).time + 0.000001, ChartForces.ChartAreas(0).AxisY.Maximum)
          ChartForces.Series(3).BorderColor = Color.FromArgb(128, 255, 153, 0)
          plfsrf_Zeit_Balken_gesetzt = zeiti
        Else
          ChartForces.Series(3).Points.Item(0).XValue = Form1.plfsrf_Frames(iframe).time
          ChartForces.Series(3).Points.Item(1).XValue = Form1.plfsrf_Frames(iframe).time + 0.000001
          plfsrf_Zeit_Balken_gesetzt = zeiti
        End If
        '********************************************
      End If
    End If
  End Sub
  ''' <summary>
  ''' Returns the index of the frame whose time is nearest to zeit, found by a linear scan. The
  ''' comparison is strict, so ties keep the earlier frame. Example: times 0, 0.01, 0.02 and zeit
  ''' 0.014 give index 1.
  ''' </summary>
  Public Function plfsrf_Finde_Index_zu_Zeit(ByVal zeit As Single) As Integer
    Dim delta_zeit As Double 'gibt den zeitlichen Abstand zwischen dem richtigen Wert und dem aktuellen Feldwert an
    Dim i_Ergebnis As Integer = -1 'Feldwert der am nähesten zur Zeit liegt, dies ist der Rückgabewert
    delta_zeit = 10000000000
    ' Any frame closer than the starting distance of 1e10 replaces the current best.
    For i As Integer = 0 To Form1.plfsrf_Frames.Length - 1
      If Math.Abs(Form1.plfsrf_Frames(i).time - zeit) < delta_zeit Then
        delta_zeit = Math.Abs(Form1.plfsrf_Frames(i).time - zeit)
        i_Ergebnis = i
      End If
    Next i
    ' With an empty frame array the loop never runs, and 0 is returned.
    If i_Ergebnis = -1 Then
      i_Ergebnis = 0
    End If
    If i_Ergebnis > Form1.plfsrf_Frames.Length - 1 Then
      i_Ergebnis = 0
    End If
    Return i_Ergebnis
  End Function

  Private Sub ChartForces_MouseDown(sender As Object, e As MouseEventArgs) Handles ChartForces.MouseDown
    ' A plain left press starts a scrub. A running animation is stopped and remembered, the cursor
    ' becomes a split cursor and is confined to the form's bounds.
    If e.Button = MouseButtons.Left And Not bZoomenaufAuswahl Then
      If Form1.plfall_AnimationRunning = True Then
        plfsrf_bStartAnimationAgain = True
      Else
        plfsrf_bStartAnimationAgain = False
      End If
      Form1.plfall_AnimationRunning = False
      Me.Cursor = Cursors.VSplit
      Cursor.Clip = Me.Bounds
    End If
    ' Any other button while zoom mode waits cancels zoom mode and frees the cursor.
    If bZoomenaufAuswahl And Not e.Button = MouseButtons.Left Then
      Cursor.Clip = Rectangle.Empty
      Me.Cursor = Cursors.Default
      bZoomenaufAuswahl = False
    End If
    ' A left press in zoom mode anchors the rectangle. ptLast at -1 means no corner has been
    ' dragged yet.
    If bZoomenaufAuswahl And e.Button = MouseButtons.Left Then
      Cursor.Clip = Me.Bounds
      bHaveMouse = True
      ptOriginal.X = e.X
      ptOriginal.Y = e.Y
      ptLast.X = -1
      ptLast.Y = -1
    End If
  End Sub
  Private Sub ChartForces_MouseUp(sender As Object, e As MouseEventArgs) Handles ChartForces.MouseUp
    ' End of a scrub, handled only when zoom mode is off.
    If e.Button = MouseButtons.Left And Not bZoomenaufAuswahl Then
      Cursor.Clip = Rectangle.Empty
      Me.Cursor = Cursors.Default
      ' iframe is set by plfsrf_SetzeZeitbalken at the release point. The main
      ' view jumps to it before the animation state is restored.
      plfsrf_SetzeZeitbalken(e.X, e.Y)
      Form1.plfsrf_iFrameNumber = iframe
      Form1.plfsrf_Animation_ZeichneFrame(True, False)
      ' Animation resumes only if it was running at mouse-down.
      If plfsrf_bStartAnimationAgain Then
        Form1.plfall_AnimationRunning = True
      Else
        Form1.plfall_AnimationRunning = False
      End If
    End If
    Dim ptCurrent As New Point
    ' End of a zoom drag. The drag state is cleared and, if at least one move was handled, the
    ' chart is zoomed to the rectangle.
    If e.Button = MouseButtons.Left And bZoomenaufAuswahl Then
      Cursor.Clip = Rectangle.Empty
      Me.Cursor = Cursors.Default
      bHaveMouse = False
      If (ptLast.X <> -1) Then
        ptCurrent.X = e.X
        ptCurrent.Y = e.Y
        ' The rectangle ends at ptLast, the corner from the last handled move, not at the release
        ' position.
        plfsrf_MyDrawReversibleRectangle(ptOriginal, ptLast, True)
      End If
      ' All corners are reset so ChartForces_Paint draws nothing more. Zoom mode ends after one
      ' selection, so the menu item must be chosen again for the next zoom.
      ptLast.X = -1
      ptLast.Y = -1
      ptOriginal.X = -1
      ptOriginal.Y = -1
      ex1 = 0
      ex2 = 0
      ey1 = 0
      ey2 = 0
      bZoomenaufAuswahl = False
      ChartForces.Invalidate()
    End If
  End Sub
  Private Sub ChartForces_KeyDown(sender As Object, e As KeyEventArgs) Handles ChartForces.KeyDown
    ' F asks for confirmation and copies the force table to the clipboard, only when
    ' Form1.bkundenversion is False.
    If Form1.bkundenversion = False AndAlso e.KeyCode = Keys.F Then
      Dim Question As MsgBoxResult
      Dim mymessage As String
      mymessage = "Copy Force Data to Clipboard?"
      Question = MsgBox(mymessage, MsgBoxStyle.YesNo, "renlania/VIEW")
      If Question = MsgBoxResult.Yes Then
        Kraftwerte_Zwischenablage()
      End If
    End If

    ' The remaining keys only act when Form1 has a process set.
    If Form1.plfsrf_Verfahren <> eplfsrfVerfahren.None Then


      ' Space during a running animation flips Form1.plfall_SpacePressed and consumes the key.
      If e.KeyCode = Keys.Space And Form1.plfall_AnimationRunning = True Then
        e.Handled = True
        If Form1.plfall_SpacePressed = True Then
          Form1.plfall_SpacePressed = False
        Else
          Form1.plfall_SpacePressed = True
        End If
      End If

      ' Space while stopped shows toolbar button 5 as pressed and starts playback through
      ' Form1.ButtonPressed_PlayPause. The two Space checks cannot both fire, since the first does
      ' not change plfall_AnimationRunning.
      If e.KeyCode = Keys.Space And Form1.plfall_AnimationRunning = False Then
        e.Handled = True
        Form1.VP.ToolBar.Buttons(5).Pushed = True
        Call Form1.ButtonPressed_PlayPause(True)
      End If


      ' Key value 107 steps one frame while frame control is enabled and a stopped animation
      ' exists.
      If Form1.plfsrf_bAnimationControl Then
        If Form1.plfsrf_isAnimation And Form1.plfall_AnimationRunning = False Then
          If e.KeyValue = 107 Then
            ' The frame number is clamped, the frame drawn, and then the counter advanced, so the
            ' next press shows the following frame.
            If Form1.plfsrf_iFrameNumber > Form1.plfsrf_Frames.Length - 1 Then Form1.plfsrf_iFrameNumber = Form1.plfsrf_Frames.Length - 1
            Form1.plfsrf_Animation_ZeichneFrame(False, True)
            Form1.plfsrf_iFrameNumber += 1
          End If
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Flips the check flag of the first curve and shows or hides series 0 to match. The points stay
  ''' in the series, so no redraw is needed.
  ''' </summary>
  Private Sub Forces_Komponente1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Forces_Komponente1ToolStripMenuItem.Click
    If Forces_Komponente1ToolStripMenuItemChecked Then
      Forces_Komponente1ToolStripMenuItemChecked = False
    Else
      Forces_Komponente1ToolStripMenuItemChecked = True
    End If
    ChartForces.Series(0).Enabled = Forces_Komponente1ToolStripMenuItemChecked
  End Sub
  ''' <summary>
  ''' Same toggle for the second curve, series 1.
  ''' </summary>
  Private Sub Forces_Komponente2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Forces_Komponente2ToolStripMenuItem.Click
    If Forces_Komponente2ToolStripMenuItemChecked Then
      Forces_Komponente2ToolStripMenuItemChecked = False
    Else
      Forces_Komponente2ToolStripMenuItemChecked = True
    End If
    ChartForces.Series(1).Enabled = Forces_Komponente2ToolStripMenuItemChecked
  End Sub
  ''' <summary>
  ''' Same toggle for the third curve, series 2.
  ''' </summary>
  Private Sub Forces_Komponente3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Forces_Komponente3ToolStripMenuItem.Click
    If Forces_Komponente3ToolStripMenuItemChecked Then
      Forces_Komponente3ToolStripMenuItemChecked = False
    Else
      Forces_Komponente3ToolStripMenuItemChecked = True
    End If
    ChartForces.Series(2).Enabled = Forces_Komponente3ToolStripMenuItemChecked
  End Sub
  ''' <summary>
  ''' Switches to the resultant-force view and redraws the current frame range, letting the Y limits
  ''' rescale to the new values.
  ''' </summary>
  Private Sub Forces_KraftresultierendeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Forces_KraftresultierendeToolStripMenuItem.Click
    ' Choosing the view already shown does nothing, which also keeps any zoomed axis limits.
    If plfsrf_iKomponente = 0 Then Exit Sub
    plfsrf_iKomponente = 0
    isMoment = False
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    ' The check flags change after drawing; the images follow when the menu opens next.
    Forces_KraftresultierendeToolStripMenuItemChecked = True
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = False
  End Sub
  ''' <summary>
  ''' Switches to the moment view (data set 1, indices 3 to 5, moment scale) and redraws the current
  ''' range with rescaled Y limits.
  ''' </summary>
  Private Sub Forces_MomentenresultierendeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Forces_MomentenresultierendeToolStripMenuItem.Click
    If plfsrf_iKomponente = 1 Then Exit Sub
    plfsrf_iKomponente = 1
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = True
    Forces_KraefteAufSchneideToolStripMenuItemChecked = False
  End Sub
  ''' <summary>
  ''' Clears every edge check flag so the click handler that calls it can then set exactly one.
  ''' </summary>
  Public Sub Forces_UncheckAllEdges()
    Schneide1ToolStripMenuItemChecked = False
    Schneide2ToolStripMenuItemChecked = False
    Schneide3ToolStripMenuItemChecked = False
    Schneide4ToolStripMenuItemChecked = False
    Schneide5ToolStripMenuItemChecked = False
    Schneide6ToolStripMenuItemChecked = False
    Schneide7ToolStripMenuItemChecked = False
    Schneide8ToolStripMenuItemChecked = False
    Schneide9ToolStripMenuItemChecked = False
    Schneide10ToolStripMenuItemChecked = False
    Schneide11ToolStripMenuItemChecked = False
    Schneide12ToolStripMenuItemChecked = False
    Schneide13ToolStripMenuItemChecked = False
    Schneide14ToolStripMenuItemChecked = False
    Schneide15ToolStripMenuItemChecked = False
    Schneide16ToolStripMenuItemChecked = False
    Schneide17ToolStripMenuItemChecked = False
    Schneide18ToolStripMenuItemChecked = False
    Schneide19ToolStripMenuItemChecked = False
    Schneide20ToolStripMenuItemChecked = False
    Schneide21ToolStripMenuItemChecked = False
    Schneide22ToolStripMenuItemChecked = False
    Schneide23ToolStripMenuItemChecked = False
    Schneide24ToolStripMenuItemChecked = False
    Schneide25ToolStripMenuItemChecked = False
  End Sub
  ''' <summary>
  ''' Edge n selects plfsrf_iKomponente n + 1. plfsrf_ZeichneKraftDiagramm turns that into Kraefte
  ''' offset 6 + (n - 1) * 12 and labels such as "FC,n"; edge 1 reads indices 6 to 17. The other 24
  ''' edge handlers differ only in these numbers.
  ''' </summary>
  Private Sub Schneide1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide1ToolStripMenuItem.Click
    If plfsrf_iKomponente = 2 Then Exit Sub
    plfsrf_iKomponente = 2
    ' Under Planfraesen, plfsrf_ZeichneKraftDiagramm sets isMoment back to False for edge views,
    ' so the Y title there reads as force.
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    ' The flags are changed after drawing; the images change only when the menu opens next.
    Forces_UncheckAllEdges()
    Schneide1ToolStripMenuItemChecked = True
  End Sub
  ''' <summary>
  ''' Edge 2 reads Kraefte indices 18 to 29 and labels its curves "FC,2", "FN,2" and "FP,2".
  ''' </summary>
  Private Sub Schneide2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide2ToolStripMenuItem.Click
    If plfsrf_iKomponente = 3 Then Exit Sub
    plfsrf_iKomponente = 3
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide2ToolStripMenuItemChecked = True
  End Sub
  ''' <summary>
  ''' Edge 3 reads indices 30 to 41.
  ''' </summary>
  Private Sub Schneide3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide3ToolStripMenuItem.Click
    If plfsrf_iKomponente = 4 Then Exit Sub
    plfsrf_iKomponente = 4
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide3ToolStripMenuItemChecked = True
  End Sub
  ''' <summary>
  ''' Edge 4 reads indices 42 to 53.
  ''' </summary>
  Private Sub Schneide4ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide4ToolStripMenuItem.Click
    If plfsrf_iKomponente = 5 Then Exit Sub
    plfsrf_iKomponente = 5
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide4ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide5ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide5ToolStripMenuItem.Click
    If plfsrf_iKomponente = 6 Then Exit Sub
    plfsrf_iKomponente = 6
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide5ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide6ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide6ToolStripMenuItem.Click
    If plfsrf_iKomponente = 7 Then Exit Sub
    plfsrf_iKomponente = 7
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide6ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide7ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide7ToolStripMenuItem.Click
    If plfsrf_iKomponente = 8 Then Exit Sub
    plfsrf_iKomponente = 8
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide7ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide8ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide8ToolStripMenuItem.Click
    If plfsrf_iKomponente = 9 Then Exit Sub
    plfsrf_iKomponente = 9
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide8ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide9ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide9ToolStripMenuItem.Click
    If plfsrf_iKomponente = 10 Then Exit Sub
    plfsrf_iKomponente = 10
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide9ToolStripMenuItemChecked = True
  End Sub
  ''' <summary>
  ''' Edge 10 reads indices 114 to 125.
  ''' </summary>
  Private Sub Schneide10ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide10ToolStripMenuItem.Click
    If plfsrf_iKomponente = 11 Then Exit Sub
    plfsrf_iKomponente = 11
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide10ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide11ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide11ToolStripMenuItem.Click
    If plfsrf_iKomponente = 12 Then Exit Sub
    plfsrf_iKomponente = 12
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide11ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide12ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide12ToolStripMenuItem.Click
    If plfsrf_iKomponente = 13 Then Exit Sub
    plfsrf_iKomponente = 13
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide12ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide13ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide13ToolStripMenuItem.Click
    If plfsrf_iKomponente = 14 Then Exit Sub
    plfsrf_iKomponente = 14
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide13ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide14ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide14ToolStripMenuItem.Click
    If plfsrf_iKomponente = 15 Then Exit Sub
    plfsrf_iKomponente = 15
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide14ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide15ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide15ToolStripMenuItem.Click
    If plfsrf_iKomponente = 16 Then Exit Sub
    plfsrf_iKomponente = 16
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide15ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide16ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide16ToolStripMenuItem.Click
    If plfsrf_iKomponente = 17 Then Exit Sub
    plfsrf_iKomponente = 17
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide16ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide17ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide17ToolStripMenuItem.Click
    If plfsrf_iKomponente = 18 Then Exit Sub
    plfsrf_iKomponente = 18
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide17ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide18ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide18ToolStripMenuItem.Click
    If plfsrf_iKomponente = 19 Then Exit Sub
    plfsrf_iKomponente = 19
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide18ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide19ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide19ToolStripMenuItem.Click
    If plfsrf_iKomponente = 20 Then Exit Sub
    plfsrf_iKomponente = 20
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide19ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide20ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide20ToolStripMenuItem.Click
    If plfsrf_iKomponente = 21 Then Exit Sub
    plfsrf_iKomponente = 21
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide20ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide21ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide21ToolStripMenuItem.Click
    If plfsrf_iKomponente = 22 Then Exit Sub
    plfsrf_iKomponente = 22
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide21ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide22ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide22ToolStripMenuItem.Click
    If plfsrf_iKomponente = 23 Then Exit Sub
    plfsrf_iKomponente = 23
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide22ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide23ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide23ToolStripMenuItem.Click
    If plfsrf_iKomponente = 24 Then Exit Sub
    plfsrf_iKomponente = 24
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide23ToolStripMenuItemChecked = True
  End Sub
  Private Sub Schneide24ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide24ToolStripMenuItem.Click
    If plfsrf_iKomponente = 25 Then Exit Sub
    plfsrf_iKomponente = 25
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide24ToolStripMenuItemChecked = True
  End Sub
  ''' <summary>
  ''' Edge 25, the last item, reads indices 294 to 305, so every frame must hold at least 306 values
  ''' when this view is selected.
  ''' </summary>
  Private Sub Schneide25ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Schneide25ToolStripMenuItem.Click
    If plfsrf_iKomponente = 26 Then Exit Sub
    plfsrf_iKomponente = 26
    isMoment = True
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
    Forces_KraftresultierendeToolStripMenuItemChecked = False
    Forces_MomentenresultierendeToolStripMenuItemChecked = False
    Forces_KraefteAufSchneideToolStripMenuItemChecked = True
    Forces_UncheckAllEdges()
    Schneide25ToolStripMenuItemChecked = True
  End Sub
  ''' <summary>
  ''' Enters zoom mode. The cross cursor and cursor clip mark it until the next left release, or
  ''' until another button cancels it.
  ''' </summary>
  Private Sub TSM_Forces_ZoomIn_Click(sender As Object, e As EventArgs) Handles TSM_Forces_ZoomIn.Click
    Me.Cursor = Cursors.Cross
    Cursor.Clip = Me.Bounds
    bZoomenaufAuswahl = True
  End Sub
  ''' <summary>
  ''' In zoom mode a 2-pixel black frame is drawn over the chart from the stored corners. When all
  ''' corners are 0, as after mouse-up, the frame has no size.
  ''' </summary>
  Private Sub ChartForces_Paint(sender As Object, e As PaintEventArgs) Handles ChartForces.Paint
    MyBase.OnPaint(e)
    If bZoomenaufAuswahl = True Then
      Dim myPen_Black As System.Drawing.Pen
      myPen_Black = New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, 0, 0, 0))
      myPen_Black.Width = 2.0F
      Dim pChartRelativ As System.Drawing.Point
      pChartRelativ = ChartForces.FindForm().PointToClient(Me.PointToScreen(ChartForces.Location))
      e.Graphics.DrawRectangle(myPen_Black, CInt(ex1), CInt(ey1), Math.Abs(ex2 - ex1), Math.Abs(ey2 - ey1))
      ' The pen is created for each paint and disposed straight after.
      myPen_Black.Dispose()
    End If
  End Sub
  ''' <summary>
  ''' Returns to the full frame range with automatic limits, undoing any zoom.
  ''' </summary>
  Private Sub TSM_Forces_Standard_Click(sender As Object, e As EventArgs) Handles TSM_Forces_Standard.Click
    plfsrf_iFramestart = 0
    plfsrf_iFrameEnde = Form1.plfsrf_Frames.Length - 1
    plfsrf_ZeichneKraftDiagramm(plfsrf_iFramestart, plfsrf_iFrameEnde, True)
  End Sub
  ''' <summary>
  ''' Builds a table with one line per frame that has data: the time and the first three Kraefte
  ''' values times plfsrf_Kraftskalierung, separated by tabs. It then puts the table on the
  ''' clipboard. Indices 0 to 2 are exported whatever view is selected.
  ''' </summary>
  Sub Kraftwerte_Zwischenablage()

    Dim outputstring As String = ""
    Dim kraftskalierung As Double

    'Kraftskalierung
    kraftskalierung = Form1.plfsrf_Kraftskalierung


    '************** Kräfte einschreiben *********************************************
    Dim Kraefte As New List(Of Single)
    For iframe As Integer = 0 To Form1.plfsrf_Frames.Length - 1
      Kraefte = New List(Of Single)
      Kraefte = Form1.plfsrf_Frames(iframe).Kraefte
      If Kraefte.Count > 0 Then
        ' Numbers go through the default string conversion, so the decimal separator follows the
        ' current culture. Each line ends with CRLF after the third value.
        outputstring = outputstring & Form1.plfsrf_Frames(iframe).time & vbTab
        outputstring = outputstring & Kraefte(0) * kraftskalierung & vbTab
        outputstring = outputstring & Kraefte(1) * kraftskalierung & vbTab
        outputstring = outputstring & Kraefte(2) * kraftskalierung & vbCrLf
      End If
    Next
    ' Clipboard.SetText throws on an empty string, so nothing is copied when no frame
    ' has data.
    If outputstring.Length > 0 Then Clipboard.SetText(outputstring)

  End Sub
  ''' <summary>
  ''' Turns each check flag into its item's image just before the menu shows: a check mark when the
  ''' flag is set and an empty icon otherwise. The handlers that change the flags never touch the
  ''' images themselves.
  ''' </summary>
  Private Sub Forces_ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Forces_ContextMenuStrip1.Opening
    If Forces_Komponente1ToolStripMenuItemChecked Then
      Forces_Komponente1ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Forces_Komponente1ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Forces_Komponente2ToolStripMenuItemChecked Then
      Forces_Komponente2ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Forces_Komponente2ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Forces_Komponente3ToolStripMenuItemChecked Then
      Forces_Komponente3ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Forces_Komponente3ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Forces_MomentenresultierendeToolStripMenuItemChecked Then
      Forces_MomentenresultierendeToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Forces_MomentenresultierendeToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Forces_KraftresultierendeToolStripMenuItemChecked Then
      Forces_KraftresultierendeToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Forces_KraftresultierendeToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Forces_KraefteAufSchneideToolStripMenuItemChecked Then
      Forces_KraefteAufSchneideToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Forces_KraefteAufSchneideToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    ' Edge items follow the same pattern. Hidden items are given images as well, so they are
    ' already correct if the edge count later makes them visible.
    If Schneide1ToolStripMenuItemChecked Then
      Schneide1ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide1ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide2ToolStripMenuItemChecked Then
      Schneide2ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide2ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide3ToolStripMenuItemChecked Then
      Schneide3ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide3ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide4ToolStripMenuItemChecked Then
      Schneide4ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide4ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide5ToolStripMenuItemChecked Then
      Schneide5ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide5ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide6ToolStripMenuItemChecked Then
      Schneide6ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide6ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide7ToolStripMenuItemChecked Then
      Schneide7ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide7ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide8ToolStripMenuItemChecked Then
      Schneide8ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide8ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide9ToolStripMenuItemChecked Then
      Schneide9ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide9ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide10ToolStripMenuItemChecked Then
      Schneide10ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide10ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide11ToolStripMenuItemChecked Then
      Schneide11ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide11ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide12ToolStripMenuItemChecked Then
      Schneide12ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide12ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide13ToolStripMenuItemChecked Then
      Schneide13ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide13ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide14ToolStripMenuItemChecked Then
      Schneide14ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide14ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide15ToolStripMenuItemChecked Then
      Schneide15ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide15ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide16ToolStripMenuItemChecked Then
      Schneide16ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide16ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide17ToolStripMenuItemChecked Then
      Schneide17ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide17ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide18ToolStripMenuItemChecked Then
      Schneide18ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide18ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide19ToolStripMenuItemChecked Then
      Schneide19ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide19ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide20ToolStripMenuItemChecked Then
      Schneide20ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide20ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide21ToolStripMenuItemChecked Then
      Schneide21ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide21ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide22ToolStripMenuItemChecked Then
      Schneide22ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide22ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide23ToolStripMenuItemChecked Then
      Schneide23ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide23ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide24ToolStripMenuItemChecked Then
      Schneide24ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide24ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If

    If Schneide25ToolStripMenuItemChecked Then
      Schneide25ToolStripMenuItem.Image = My.Resources.Icon32x32_Checkmark
    Else
      Schneide25ToolStripMenuItem.Image = My.Resources.Icon32x32_Empty
    End If
  End Sub
End Class
