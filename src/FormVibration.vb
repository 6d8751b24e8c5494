' Plots the X, Y and Z displacement history of one measuring point from Form1.plftda_Result, with
' a translucent vertical bar at the current animation frame. plftda_ZeichneDiagramm clamps a frame
' range and reduces it to min/max pairs per bucket. It then orders the three series by their
' peak-to-peak range, stores the largest amplitude in Form1.plftda_dSchwingungsamplitude and hands
' off to plftda_SetzeDiagrammGrenzen, which picks rounded axis limits and steps and places the
' bar. Left drags on the chart either scrub the frame (plftda_SetzeZeitbalken,
' plftda_Finde_Index_zu_Zeit, plftda_SetzeZeitbalken_nachFrame) or, after the zoom menu item, draw
' a rectangle whose release redraws the chosen time span. Picking a new measuring point runs
' plftda_VertexPick_Start and then plftda_VertexPick_End, which restores the animation flag and
' redraws the range remembered in old_iframe_start/old_iframe_ende.
Imports System.Windows.Forms.DataVisualization.Charting
Imports devDept.Geometry

Public Class FormVibration

    Public bisloading As Boolean = False

    'Zeitstempel für letzte Bewegung der Zeitanzeige
    Dim VibrationStartzeit As Date = Date.Now

    'Für Zeit Zoomen
    Dim bZoomenaufAuswahl As Boolean = False
    Dim bHaveMouse As Boolean  ' do we have the mouse ?
    Dim bMoveRectangle As Boolean  ' are we in rectangle moving mode ?
    ''' <summary>
    ''' Drag start and last drawn corner of the zoom rectangle, in chart client pixels; ptLast.X =
    ''' -1 marks that no rectangle has been drawn yet in the current drag.
    ''' </summary>
    Public ptOriginal As Point
    Public ptLast As Point

    Dim rc As System.Drawing.Rectangle  'für Rechteck

    ''' <summary>
    ''' Normalized zoom rectangle corners (ex1/ey1 top-left, ex2/ey2 bottom-right) written by
    ''' plftda_MyDrawReversibleRectangle and read by the Paint handler; reset to 0 when a zoom drag
    ''' ends.
    ''' </summary>
    Dim ex1 As Integer
    Dim ey1 As Integer
    Dim ex2 As Integer
    Dim ey2 As Integer

    ''' <summary>
    ''' Remembers whether the animation was running when a left-button scrub began, so MouseUp can
    ''' resume it afterwards.
    ''' </summary>
    Dim plftda_bStartAnimationAgain As Boolean = False

    ''' <summary>
    ''' Time at which the frame bar was last placed; plftda_SetzeZeitbalken_nachFrame uses it to
    ''' skip moves smaller than one pixel, and -1 forces the next move.
    ''' </summary>
    Dim plftda_Zeit_Balken_gesetzt As Double = 0.0
    ''' <summary>
    ''' Fixed width in pixels used both as the bucket count for downsampling and for the one-pixel
    ''' threshold of bar moves; it does not follow the real control width.
    ''' </summary>
    Dim plftda_Diagrammbreite As Integer = 370

    ''' <summary>
    ''' Time axis limits last applied by plftda_SetzeDiagrammGrenzen with the x axis included; their
    ''' span converts bar moves into pixels.
    ''' </summary>
    Dim plftda_zeitmin As Double
    Dim plftda_zeitmax As Double
    ''' <summary>
    ''' Frame range of the last draw, reused when the chart is redrawn after a new measuring point
    ''' is picked.
    ''' </summary>
    Dim old_iframe_start As Integer
    Dim old_iframe_ende As Integer

    Dim b_Pickhasbeenstarted As Boolean = False
    ''' <summary>
    ''' Animation state saved by plftda_VertexPick_Start and written back by plftda_VertexPick_End.
    ''' </summary>
    Dim b_old_Animationrunning As Boolean

    Private Sub FormVibration_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Opens with the whole time range and automatic axes, the same call the standard-zoom menu
        ' item makes.
        plftda_ZeichneDiagramm(0, Form1.plftda_Result.iAnzahl_Zeitschritte - 1, True)

        'Kontextmenü sperren:
        ChartVibration.ContextMenuStrip = CMS_Vibration
        ChartVibration.ContextMenuStrip.Show()
        ChartVibration.ContextMenuStrip.Close()
        ' Applies the language texts after drawing, so the menu items get their captions as well
        ' as the axis titles.
        Vibration_Sprachumstellung()

    End Sub


    ''' <summary>
    ''' Sets axis titles and the three context menu captions; German is chosen by
    ''' Form1.plfall_iLanguage, any other value gets the English texts.
    ''' </summary>
    Sub Vibration_Sprachumstellung()

        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            'Zeit [s]
            ChartVibration.ChartAreas(0).AxisX.Title = "Zeit [s]"
            'Weg [µm]
            ChartVibration.ChartAreas(0).AxisY.Title = "Weg [µm]"
            TSM_Vibration_ZoomIn.Text = "Auf Auswahl zoomen"
            TSM_Vibration_Standard.Text = "Standardeinstellung der Achsen"
            TSM_Vibration_Messpunkt.Text = "Messpunkt auswählen"
        Else
            ChartVibration.ChartAreas(0).AxisX.Title = "Time [s]"
            ChartVibration.ChartAreas(0).AxisY.Title = "Displacement [µm]"
            TSM_Vibration_ZoomIn.Text = "Zoom In to Selection"
            TSM_Vibration_Standard.Text = "Zoom In to Standard"
            TSM_Vibration_Messpunkt.Text = "Select Measuring Point"
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the three displacement series for frames iFrame_Start..iFrame_Ende. With
    ''' bUeberschreibeGrenzen true the axes are reset to automatic and then both time and amplitude
    ''' limits are set; with false only the amplitude axis and the frame bar are recomputed, so the
    ''' current time axis (e.g. from a zoom) stays.
    ''' </summary>
    Public Sub plftda_ZeichneDiagramm(iFrame_Start As Integer, iFrame_Ende As Integer, bUeberschreibeGrenzen As Boolean)

        'Nur Zeichnen wenn das Fenster auch sichtbar ist
        If Me.Visible = False Then Return

        ' Clamps both ends into 0..iAnzahl_Zeitschritte-1; a start after the end is not swapped,
        ' in which case the bucket loop below produces no points.
        If iFrame_Start < 0 Then iFrame_Start = 0
        If iFrame_Ende < 0 Then iFrame_Ende = 0
        If iFrame_Start > Form1.plftda_Result.iAnzahl_Zeitschritte - 1 Then iFrame_Start = Form1.plftda_Result.iAnzahl_Zeitschritte - 1
        If iFrame_Ende > Form1.plftda_Result.iAnzahl_Zeitschritte - 1 Then iFrame_Ende = Form1.plftda_Result.iAnzahl_Zeitschritte - 1

        ' Updates stay suspended while all series are refilled and are resumed after the points
        ' are added, before the axes are scaled.
        ChartVibration.Series.SuspendUpdates()
        ChartVibration.BackColor = Color.White
        'Clear all points
        ChartVibration.Series(0).Points.Clear()
        ChartVibration.Series(1).Points.Clear()
        ChartVibration.Series(2).Points.Clear()
        ChartVibration.Series(3).Points.Clear()

        ' Series 3 is the frame bar: semi-transparent orange and 5 px wide, while series 0 to 2
        ' carry the three directions at 1 px.
        ChartVibration.Series(3).Color = Color.FromArgb(128, 255, 153, 0)

        ChartVibration.Series(0).BorderWidth = 1
        ChartVibration.Series(1).BorderWidth = 1
        ChartVibration.Series(2).BorderWidth = 1
        ChartVibration.Series(3).BorderWidth = 5

        ' NaN lets the chart pick limits and intervals automatically until
        ' plftda_SetzeDiagrammGrenzen overwrites them further down.
        If bUeberschreibeGrenzen Then
            ChartVibration.ChartAreas(0).AxisX.Minimum = Double.NaN
            ChartVibration.ChartAreas(0).AxisX.Maximum = Double.NaN
            ChartVibration.ChartAreas(0).AxisY.Minimum = Double.NaN
            ChartVibration.ChartAreas(0).AxisY.Maximum = Double.NaN
            ChartVibration.ChartAreas(0).AxisX.Interval = Double.NaN
            ChartVibration.ChartAreas(0).AxisY.Interval = Double.NaN
        End If

        Dim umrechnungsfaktor As Double = 1.0

        'Bezeichnungen:
        Dim beschrx As String = "X (" & Form1.plftda_Result.iMesspunktPlot & ")"
        Dim beschry As String = "Y (" & Form1.plftda_Result.iMesspunktPlot & ")"
        Dim beschrz As String = "Z (" & Form1.plftda_Result.iMesspunktPlot & ")"
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            'Zeit [s]
            ChartVibration.ChartAreas(0).AxisX.Title = "Zeit [s]"
            'Weg [µm]
            ChartVibration.ChartAreas(0).AxisY.Title = "Weg [µm]"
        Else
            ChartVibration.ChartAreas(0).AxisX.Title = "Time [s]"
            ChartVibration.ChartAreas(0).AxisY.Title = "Displacement [µm]"
        End If
        ' Neutral names "1", "2", "3" are set first and replaced by the labelled names only once
        ' data is present, so an empty range keeps them.
        ChartVibration.Series(0).Name = "1"
        ChartVibration.Series(1).Name = "2"
        ChartVibration.Series(2).Name = "3"
        ChartVibration.Series(0).IsVisibleInLegend = True
        ChartVibration.Series(1).IsVisibleInLegend = True
        ChartVibration.Series(2).IsVisibleInLegend = True
        ChartVibration.Series(3).IsVisibleInLegend = False

        'Messpunkt-Index heraussuchen:
        Dim ird As Double
        Dim Mpindex As Integer = 0
        ird = Me.Width
        ' ird takes plftda_Diagrammbreite and acts as the number of buckets the frame range is
        ' split into.
        ird = plftda_Diagrammbreite
        If ird = 0 Then Return

        Dim dt As Integer
        Dim x As Integer
        Dim yred As Integer
        Dim AnzahlSchritte As Integer
        ' Finds the array position of the plotted measuring point; if it is not found Mpindex
        ' stays 0, and if it appears more than once the last match wins.
        For x = 0 To Form1.plftda_Result.iAnzahl_Messpunkte - 1
            If Form1.plftda_Result.arrMesspunkte(x) = Form1.plftda_Result.iMesspunktPlot Then
                Mpindex = x
            End If
        Next

        AnzahlSchritte = Form1.plftda_Result.iAnzahl_Zeitschritte

        ' Frames per bucket, rounded to nearest by CInt: 1000 frames / 370 = 2.70 gives 3, 500 /
        ' 370 = 1.35 gives 1; anything below 1 is raised to 1 so every frame is drawn.
        dt = CInt((iFrame_Ende - iFrame_Start + 1) / ird)
        If dt < 1 Then dt = 1

        ' Per-direction lists of (time, displacement) points; every branch below adds to all
        ' three, so they always have the same count.
        Dim ZeitWerteMinMax As New List(Of Point2D)
        Dim ZeitWerteMinMaxY As New List(Of Point2D)
        Dim ZeitWerteMinMaxZ As New List(Of Point2D)

        'Alle benötigten Zeitschritte abklappern. Gehe über X und UND innerhalb des ZeitVoxels von min=0 bis max=dt
        Dim ptx As Double
        Dim pty As Double
        Dim ptz As Double
        Dim minx As Double
        Dim maxx As Double
        Dim miny As Double
        Dim maxy As Double
        Dim minz As Double
        Dim maxz As Double

        ' l stops at iFrame_Ende - dt + 1, so the last read index l + dt - 1 is at most iFrame_Ende.
        ' If the range is shorter than dt, no bucket is built and the lists stay empty.
        For l = iFrame_Start To iFrame_Ende - dt + 1 Step dt
            ' With dt > 1 each bucket adds two points per direction: its minimum at the bucket's
            ' first time and its maximum at its middle time, so peaks survive the reduction.
            ' Example dt = 3, l = 30: frames 30..32 are scanned, the minimum is plotted at
            ' Zeit(30), the maximum at Zeit(31).
            If dt > 1 Then
                minx = Double.MaxValue
                maxx = Double.MinValue

                miny = Double.MaxValue
                maxy = Double.MinValue

                minz = Double.MaxValue
                maxz = Double.MinValue
                For n = l To l + dt - 1
                    ' Displacements are stored per measuring point as three consecutive blocks of
                    ' AnzahlSchritte values (X, Y, Z). Point index 2, frame 5, 1000 steps: X at
                    ' 6005, Y at 7005, Z at 8005, each scaled by dSchwingungsamplitude.
                    yred = Mpindex * 3 * AnzahlSchritte + n
                    ptx = Form1.plftda_Result.dSchwingungsamplitude * Form1.plftda_Result.arrMesspunktverlagerungen(yred + 0 * AnzahlSchritte)
                    pty = Form1.plftda_Result.dSchwingungsamplitude * Form1.plftda_Result.arrMesspunktverlagerungen(yred + 1 * AnzahlSchritte)
                    ptz = Form1.plftda_Result.dSchwingungsamplitude * Form1.plftda_Result.arrMesspunktverlagerungen(yred + 2 * AnzahlSchritte)

                    If ptx < minx Then minx = ptx
                    If ptx > maxx Then maxx = ptx

                    If pty < miny Then miny = pty
                    If pty > maxy Then maxy = pty

                    If ptz < minz Then minz = ptz
                    If ptz > maxz Then maxz = ptz

                Next
                ZeitWerteMinMax.Add(New Point2D(Form1.plftda_Result.Zeit(l), minx))
                ZeitWerteMinMaxY.Add(New Point2D(Form1.plftda_Result.Zeit(l), miny))
                ZeitWerteMinMaxZ.Add(New Point2D(Form1.plftda_Result.Zeit(l), minz))

                ZeitWerteMinMax.Add(New Point2D(Form1.plftda_Result.Zeit(l + dt \ 2), maxx))
                ZeitWerteMinMaxY.Add(New Point2D(Form1.plftda_Result.Zeit(l + dt \ 2), maxy))
                ZeitWerteMinMaxZ.Add(New Point2D(Form1.plftda_Result.Zeit(l + dt \ 2), maxz))
            Else
                'nur einfach
                yred = Mpindex * 3 * AnzahlSchritte + l
                ' dt = 1: one unreduced point per frame and direction.
                ZeitWerteMinMax.Add(New Point2D(Form1.plftda_Result.Zeit(l), Form1.plftda_Result.dSchwingungsamplitude * Form1.plftda_Result.arrMesspunktverlagerungen(yred + 0 * AnzahlSchritte)))
                ZeitWerteMinMaxY.Add(New Point2D(Form1.plftda_Result.Zeit(l), Form1.plftda_Result.dSchwingungsamplitude * Form1.plftda_Result.arrMesspunktverlagerungen(yred + 1 * AnzahlSchritte)))
                ZeitWerteMinMaxZ.Add(New Point2D(Form1.plftda_Result.Zeit(l), Form1.plftda_Result.dSchwingungsamplitude * Form1.plftda_Result.arrMesspunktverlagerungen(yred + 2 * AnzahlSchritte)))
            End If
        Next

        Dim Groesstewert As Double = 0.0

        ' Without points the series stay empty and Form1.plftda_dSchwingungsamplitude keeps its
        ' previous value, which the axis scaling below still uses.
        If ZeitWerteMinMax.Count > 0 AndAlso
            ZeitWerteMinMaxY.Count = ZeitWerteMinMax.Count AndAlso
            ZeitWerteMinMaxZ.Count = ZeitWerteMinMax.Count Then

            'Min/Max und Amplitudern aller drei Richtungen: 
            Dim xmin As Double = Double.MaxValue
            Dim xmax As Double = Double.MinValue
            Dim ymin As Double = Double.MaxValue
            Dim ymax As Double = Double.MinValue
            Dim zmin As Double = Double.MaxValue
            Dim zmax As Double = Double.MinValue
            For ik = 0 To ZeitWerteMinMax.Count - 1
                If xmin > ZeitWerteMinMax(ik).Y Then xmin = ZeitWerteMinMax(ik).Y
                If ymin > ZeitWerteMinMaxY(ik).Y Then ymin = ZeitWerteMinMaxY(ik).Y
                If zmin > ZeitWerteMinMaxZ(ik).Y Then zmin = ZeitWerteMinMaxZ(ik).Y

                If xmax < ZeitWerteMinMax(ik).Y Then xmax = ZeitWerteMinMax(ik).Y
                If ymax < ZeitWerteMinMaxY(ik).Y Then ymax = ZeitWerteMinMaxY(ik).Y
                If zmax < ZeitWerteMinMaxZ(ik).Y Then zmax = ZeitWerteMinMaxZ(ik).Y

            Next
            ' xmax, ymax and zmax become peak-to-peak ranges per direction, while xmin, ymin and
            ' zmin keep the minima.
            xmax = xmax - xmin : ymax = ymax - ymin : zmax = zmax - zmin
            'Amplituden sortieren, Liste zuweisen 
            Dim alleAmpl = New List(Of Double)
            ' After sorting, the last entry is the largest of the three ranges and three absolute
            ' minima; it becomes the amplitude for the y scale. Example: X from -3 to 5 gives
            ' range 8 and |min| 3, so with smaller Y and Z values the amplitude is 8.
            alleAmpl.Add(Math.Abs(xmax)) : alleAmpl.Add(Math.Abs(ymax)) : alleAmpl.Add(Math.Abs(zmax))
            alleAmpl.Add(Math.Abs(xmin)) : alleAmpl.Add(Math.Abs(ymin)) : alleAmpl.Add(Math.Abs(zmin))
            alleAmpl.Sort()
            'Größte Amplitude zuweisen
            Form1.plftda_dSchwingungsamplitude = alleAmpl(alleAmpl.Count - 1)

            ' bMessageWasDraged lets only the first matching ordering fill the series. Each branch
            ' puts the direction with the largest range in series 0, the next in series 1 and the
            ' smallest in series 2, carrying its label and colour (X black, Y blue, Z red) along;
            ' ties go to the earlier branch, so three equal ranges give X, Y, Z.
            Dim bMessageWasDraged As Boolean = False
            Dim colorZeitDiaX As Color = Color.FromArgb(0, 0, 0)
            Dim colorZeitDiaY As Color = Color.FromArgb(0, 60, 160)
            Dim colorZeitDiaZ As Color = Color.FromArgb(200, 0, 0)

            '"Kraftmessungen zuordnen" auf die jeweiligen Plots 1.Xmax, 2.Ymax, 3.Zmax
            If bMessageWasDraged = False AndAlso xmax >= ymax AndAlso ymax >= zmax Then
                ChartVibration.Series(0).Name = beschrx
                ChartVibration.Series(1).Name = beschry
                ChartVibration.Series(2).Name = beschrz
                ChartVibration.Series(0).Color = colorZeitDiaX
                ChartVibration.Series(1).Color = colorZeitDiaY
                ChartVibration.Series(2).Color = colorZeitDiaZ

                For w = 0 To ZeitWerteMinMax.Count - 1
                    ChartVibration.Series(0).Points.AddXY(ZeitWerteMinMax(w).X, ZeitWerteMinMax(w).Y)
                    ChartVibration.Series(1).Points.AddXY(ZeitWerteMinMaxY(w).X, ZeitWerteMinMaxY(w).Y)
                    ChartVibration.Series(2).Points.AddXY(ZeitWerteMinMaxZ(w).X, ZeitWerteMinMaxZ(w).Y)
                Next
                bMessageWasDraged = True
            End If
            If bMessageWasDraged = False AndAlso xmax >= zmax AndAlso zmax >= ymax Then
                ChartVibration.Series(0).Name = beschrx
                ChartVibration.Series(1).Name = beschrz
                ChartVibration.Series(2).Name = beschry
                ChartVibration.Series(0).Color = colorZeitDiaX
                ChartVibration.Series(1).Color = colorZeitDiaZ
                ChartVibration.Series(2).Color = colorZeitDiaY

                For w = 0 To ZeitWerteMinMax.Count - 1
                    ChartVibration.Series(0).Points.AddXY(ZeitWerteMinMax(w).X, ZeitWerteMinMax(w).Y)
                    ChartVibration.Series(1).Points.AddXY(ZeitWerteMinMaxZ(w).X, ZeitWerteMinMaxZ(w).Y)
                    ChartVibration.Series(2).Points.AddXY(ZeitWerteMinMaxY(w).X, ZeitWerteMinMaxY(w).Y)
                Next
                bMessageWasDraged = True
            End If
            If bMessageWasDraged = False AndAlso ymax >= xmax AndAlso xmax >= zmax Then
                ChartVibration.Series(0).Name = beschry
                ChartVibration.Series(1).Name = beschrx
                ChartVibration.Series(2).Name = beschrz
                ChartVibration.Series(0).Color = colorZeitDiaY
                ChartVibration.Series(1).Color = colorZeitDiaX
                ChartVibration.Series(2).Color = colorZeitDiaZ

                For w = 0 To ZeitWerteMinMax.Count - 1
                    ChartVibration.Series(0).Points.AddXY(ZeitWerteMinMaxY(w).X, ZeitWerteMinMaxY(w).Y)
                    ChartVibration.Series(1).Points.AddXY(ZeitWerteMinMax(w).X, ZeitWerteMinMax(w).Y)
                    ChartVibration.Series(2).Points.AddXY(ZeitWerteMinMaxZ(w).X, ZeitWerteMinMaxZ(w).Y)
                Next
                bMessageWasDraged = True
            End If
            If bMessageWasDraged = False AndAlso ymax >= zmax AndAlso zmax >= xmax Then
                ChartVibration.Series(0).Name = beschry
                ChartVibration.Series(1).Name = beschrz
                ChartVibration.Series(2).Name = beschrx
                ChartVibration.Series(0).Color = colorZeitDiaY
                ChartVibration.Series(1).Color = colorZeitDiaZ
                ChartVibration.Series(2).Color = colorZeitDiaX

                For w = 0 To ZeitWerteMinMax.Count - 1
                    ChartVibration.Series(0).Points.AddXY(ZeitWerteMinMaxY(w).X, ZeitWerteMinMaxY(w).Y)
                    ChartVibration.Series(1).Points.AddXY(ZeitWerteMinMaxZ(w).X, ZeitWerteMinMaxZ(w).Y)
                    ChartVibration.Series(2).Points.AddXY(ZeitWerteMinMax(w).X, ZeitWerteMinMax(w).Y)
                Next
                bMessageWasDraged = True
            End If
            If bMessageWasDraged = False AndAlso zmax >= xmax AndAlso xmax >= ymax Then
                ChartVibration.Series(0).Name = beschrz
                ChartVibration.Series(1).Name = beschrx
                ChartVibration.Series(2).Name = beschry
                ChartVibration.Series(0).Color = colorZeitDiaZ
                ChartVibration.Series(1).Color = colorZeitDiaX
                ChartVibration.Series(2).Color = colorZeitDiaY

                For w = 0 To ZeitWerteMinMax.Count - 1
                    ChartVibration.Series(0).Points.AddXY(ZeitWerteMinMaxZ(w).X, ZeitWerteMinMaxZ(w).Y)
                    ChartVibration.Series(1).Points.AddXY(ZeitWerteMinMax(w).X, ZeitWerteMinMax(w).Y)
                    ChartVibration.Series(2).Points.AddXY(ZeitWerteMinMaxY(w).X, ZeitWerteMinMaxY(w).Y)
                Next
                bMessageWasDraged = True
            End If
            If bMessageWasDraged = False AndAlso zmax >= ymax AndAlso ymax >= xmax Then
                ChartVibration.Series(0).Name = beschrz
                ChartVibration.Series(1).Name = beschry
                ChartVibration.Series(2).Name = beschrx
                ChartVibration.Series(0).Color = colorZeitDiaZ
                ChartVibration.Series(1).Color = colorZeitDiaY
                ChartVibration.Series(2).Color = colorZeitDiaX

                For w = 0 To ZeitWerteMinMax.Count - 1
                    ChartVibration.Series(0).Points.AddXY(ZeitWerteMinMaxZ(w).X, ZeitWerteMinMaxZ(w).Y)
                    ChartVibration.Series(1).Points.AddXY(ZeitWerteMinMaxY(w).X, ZeitWerteMinMaxY(w).Y)
                    ChartVibration.Series(2).Points.AddXY(ZeitWerteMinMax(w).X, ZeitWerteMinMax(w).Y)
                Next
                bMessageWasDraged = True
            End If

            'Gar noch nicht gezeichnet? Zuweisung irgendwie...
            If bMessageWasDraged = False Then

                ChartVibration.Series(0).Name = beschrx
                ChartVibration.Series(1).Name = beschry
                ChartVibration.Series(2).Name = beschrz
                ChartVibration.Series(0).Color = colorZeitDiaX
                ChartVibration.Series(1).Color = colorZeitDiaY
                ChartVibration.Series(2).Color = colorZeitDiaZ

                For w = 0 To ZeitWerteMinMax.Count - 1

                    ChartVibration.Series(0).Points.AddXY(ZeitWerteMinMax(w).X, ZeitWerteMinMax(w).Y)
                    ChartVibration.Series(1).Points.AddXY(ZeitWerteMinMaxY(w).X, ZeitWerteMinMaxY(w).Y)
                    ChartVibration.Series(2).Points.AddXY(ZeitWerteMinMaxZ(w).X, ZeitWerteMinMaxZ(w).Y)

                Next

                bMessageWasDraged = True
            End If

        End If

        ' Must stay paired with SuspendUpdates above, also when no points were added.
        ChartVibration.Series.ResumeUpdates()

        Dim zeitwertmin As Double
        Dim zeitwertmax As Double
        ' The time axis spans the times of the clamped end frames; a negative start time is raised
        ' to 0.
        zeitwertmin = Form1.plftda_Result.Zeit(iFrame_Start)
        zeitwertmax = Form1.plftda_Result.Zeit(iFrame_Ende)
        If zeitwertmin < 0.0 Then zeitwertmin = 0.0
        ChartVibration.ChartAreas(0).RecalculateAxesScale()
        ' Both calls pass local copies, so the rounding done through the ByRef parameters does not
        ' reach iFrame_Start or iFrame_Ende.
        If bUeberschreibeGrenzen Then plftda_SetzeDiagrammGrenzen(zeitwertmin, zeitwertmax, False)
        If bUeberschreibeGrenzen = False Then plftda_SetzeDiagrammGrenzen(zeitwertmin, zeitwertmax, True)

        'Zoomwert merken:
        old_iframe_start = iFrame_Start
        old_iframe_ende = iFrame_Ende

    End Sub

    ''' <summary>
    ''' Chooses rounded x limits and step by the span of zeitmin..zeitmax, and symmetric y limits
    ''' and step from Form1.plftda_dSchwingungsamplitude, then redraws the frame bar over the full y
    ''' range. zeitmin and zeitmax are ByRef, so the caller's variables receive the rounded values;
    ''' with byOnlyAmplitude true the x axis is left untouched.
    ''' </summary>
    Public Sub plftda_SetzeDiagrammGrenzen(ByRef zeitmin As Double, ByRef zeitmax As Double, byOnlyAmplitude As Boolean)

        Dim timediff As Double = zeitmax - zeitmin
        Dim schrittzeit As Double

        'Immer dafür sorgen, dass eine Skala drin ist
        Dim maxzeit_old As Double = zeitmax

        ' Spans up to 1 ms, including reversed ranges, are widened to exactly 1 ms after zeitmin,
        ' so the axis never collapses.
        If timediff <= 0.001 Then
            zeitmax = zeitmin + 0.001
            timediff = zeitmax - zeitmin
        End If

        ' Each band snaps zeitmin down and zeitmax up to a multiple of its step; \ on a Double
        ' first rounds it to a whole number. Example 0.2..6.2 s: span 6 selects step 2, zeitmin 0,
        ' zeitmax (6 \ 2 + 1) * 2 = 8. Spans of 1000 s or more match no band, so the limits stay
        ' unrounded and schrittzeit stays 0.
        If timediff >= 500.0 And timediff < 1000.0 Then
            zeitmin = CLng(zeitmin \ 250) * 250
            zeitmax = (CLng(zeitmax \ 250) + 1) * 250
            schrittzeit = 250.0
        End If
        If timediff >= 200.0 And timediff < 500.0 Then
            zeitmin = CLng(zeitmin \ 100) * 100
            zeitmax = (CLng(zeitmax \ 100) + 1) * 100
            schrittzeit = 100.0
        End If

        If timediff >= 100.0 And timediff < 200.0 Then
            zeitmin = CLng(zeitmin \ 50) * 50
            zeitmax = (CLng(zeitmax \ 50) + 1) * 50
            schrittzeit = 50.0
        End If

        If timediff >= 50.0 And timediff < 100.0 Then
            zeitmin = CLng(zeitmin \ 25) * 25
            zeitmax = (CLng(zeitmax \ 25) + 1) * 25
            schrittzeit = 25.0
        End If

        If timediff >= 20.0 And timediff < 50.0 Then
            zeitmin = CLng(zeitmin \ 10) * 10
            zeitmax = (CLng(zeitmax \ 10) + 1) * 10
            schrittzeit = 10.0
        End If
        If timediff >= 10.0 And timediff < 20.0 Then
            zeitmin = CLng(zeitmin \ 5) * 5
            zeitmax = (CLng(zeitmax \ 5) + 1) * 5
            schrittzeit = 5.0
        End If
        If timediff >= 5.0 And timediff < 10.0 Then
            zeitmin = CLng(zeitmin \ 2) * 2
            zeitmax = (CLng(zeitmax \ 2) + 1) * 2
            schrittzeit = 2.0
        End If

        ' These bands snap zeitmin to a whole second and use a fixed width of 5, 4 or 3 s. Both
        ' ends are inclusive, so a span of exactly 4, 3 or 2 s also runs the following band, which
        ' comes later and decides the final limits and step.
        If timediff >= 4.0 And timediff <= 5.0 Then
            zeitmin = CLng(zeitmin \ 1) * 1
            zeitmax = zeitmin + 5.0
            schrittzeit = 1.0
        End If
        If timediff >= 3.0 And timediff <= 4.0 Then
            zeitmin = CLng(zeitmin \ 1) * 1
            zeitmax = zeitmin + 4.0
            schrittzeit = 1.0
        End If
        If timediff >= 2.0 And timediff <= 3.0 Then
            zeitmin = CLng(zeitmin \ 1) * 1
            zeitmax = zeitmin + 3.0
            schrittzeit = 1.0
        End If
        ' Below 2 s the time is divided by the step before rounding, so CLng yields a whole count
        ' of steps and the limits land on multiples of the step.
        If timediff >= 1.0 And timediff <= 2.0 Then
            schrittzeit = 0.5
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.5 And timediff < 1.0 Then
            schrittzeit = 0.2
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        ' Example 0.12..0.42 s: span 0.3 gives step 0.1, zeitmin CLng(1.2) * 0.1 = 0.1, zeitmax
        ' (CLng(4.2) + 1) * 0.1 = 0.5.
        If timediff >= 0.2 And timediff < 0.5 Then
            schrittzeit = 0.1
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.1 And timediff < 0.2 Then
            schrittzeit = 0.05
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.05 And timediff < 0.1 Then
            schrittzeit = 0.02
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.02 And timediff < 0.05 Then
            schrittzeit = 0.01
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.01 And timediff < 0.02 Then
            schrittzeit = 0.005
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.005 And timediff < 0.01 Then
            schrittzeit = 0.002
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.002 And timediff < 0.005 Then
            schrittzeit = 0.001
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.001 And timediff < 0.002 Then
            schrittzeit = 0.0005
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If
        If timediff >= 0.0005 And timediff < 0.001 Then
            schrittzeit = 0.0002
            zeitmin = (CLng(zeitmin / schrittzeit) \ 1) * schrittzeit
            zeitmax = (CLng(zeitmax / schrittzeit) \ 1 + 1) * schrittzeit
        End If

        'Amplitude y-achse:
        Dim dubschritt As Double
        Dim ymin As Double
        Dim ymax As Double
        ' dplase is twice the amplitude; each band picks a y step of roughly a fifth to a half of
        ' it, and an amplitude of 0 falls into the first band with step 0.0001.
        Dim dplase As Double = 2.0 * Form1.plftda_dSchwingungsamplitude
        dubschritt = -1.0
        If dplase < 0.001 Then
            dubschritt = 0.0001
        End If
        If dplase >= 0.001 And dplase < 0.002 Then
            dubschritt = 0.0005
        End If
        If dplase >= 0.002 And dplase < 0.005 Then
            dubschritt = 0.001
        End If
        If dplase >= 0.005 And dplase < 0.01 Then
            dubschritt = 0.002
        End If
        If dplase >= 0.01 And dplase < 0.02 Then
            dubschritt = 0.005
        End If
        If dplase >= 0.02 And dplase < 0.05 Then
            dubschritt = 0.01
        End If
        If dplase >= 0.05 And dplase < 0.1 Then
            dubschritt = 0.02
        End If
        If dplase >= 0.1 And dplase < 0.2 Then
            dubschritt = 0.05
        End If
        If dplase >= 0.2 And dplase < 0.5 Then
            dubschritt = 0.1
        End If
        If dplase >= 0.5 And dplase < 1.0 Then
            dubschritt = 0.2
        End If
        If dplase >= 1.0 And dplase < 2.0 Then
            dubschritt = 0.5
        End If
        If dplase >= 2.0 And dplase < 4.0 Then
            dubschritt = 1.0
        End If
        If dplase >= 4.0 And dplase < 10.0 Then
            dubschritt = 2.0
        End If
        If dplase >= 10.0 And dplase < 20.0 Then
            dubschritt = 5.0
        End If
        If dplase >= 20.0 And dplase < 50.0 Then
            dubschritt = 10.0
        End If
        If dplase >= 50.0 And dplase < 100.0 Then
            dubschritt = 20.0
        End If
        If dplase >= 100.0 And dplase < 200.0 Then
            dubschritt = 50.0
        End If
        If dplase >= 200.0 And dplase < 500.0 Then
            dubschritt = 100.0
        End If
        If dplase >= 500.0 And dplase < 1000.0 Then
            dubschritt = 200.0
        End If
        If dplase >= 1000.0 And dplase < 2000.0 Then
            dubschritt = 500.0
        End If
        If dplase >= 2000.0 And dplase < 5000.0 Then
            dubschritt = 1000.0
        End If
        If dplase >= 5000.0 And dplase < 10000.0 Then
            dubschritt = 2000.0
        End If
        If dplase >= 10000.0 And dplase < 20000.0 Then
            dubschritt = 5000.0
        End If
        If dplase >= 20000.0 And dplase < 50000.0 Then
            dubschritt = 10000.0
        End If
        If dplase >= 50000.0 And dplase < 100000.0 Then
            dubschritt = 20000.0
        End If
        If dplase >= 100000.0 And dplase < 200000.0 Then
            dubschritt = 50000.0
        End If
        If dplase >= 200000.0 And dplase < 500000.0 Then
            dubschritt = 100000.0
        End If
        If dplase >= 500000.0 And dplase < 1000000.0 Then
            dubschritt = 200000.0
        End If

        ' The limits are symmetric about zero and lie at least half a step beyond the amplitude,
        ' since CInt rounds the step count to nearest and one step is added. Example amplitude
        ' 2.6: dplase 5.2 gives step 2, CInt(1.3) = 1, limits -4..4.
        ymin = -(CInt(Math.Abs(Form1.plftda_dSchwingungsamplitude / dubschritt)) + 1) * dubschritt
        ymax = (CInt(Math.Abs(Form1.plftda_dSchwingungsamplitude / dubschritt)) + 1) * dubschritt

        'Balken setzen auf iframenumber:
        If Form1.plftda_iFrameNumber > Form1.plftda_Result.iAnzahl_Zeitschritte - 1 Then Form1.plftda_iFrameNumber = Form1.plftda_Result.iAnzahl_Zeitschritte - 1

        Dim zeitwert As Double
        ' The shared frame number is clamped first, so Zeit is never read past the last time step.
        zeitwert = Form1.plftda_Result.Zeit(Form1.plftda_iFrameNumber)

        ' The bar is a two-point line from ymin to ymax at the frame time; the second point sits
        ' 1e-7 s later so both X values differ.
        ChartVibration.Series(3).Points.Clear()
        ChartVibration.Series(3).Points.AddXY(zeitwert, ymin)
        ChartVibration.Series(3).Points.AddXY(zeitwert + 0.0000001, ymax)
        ChartVibration.Series(3).BorderColor = Color.FromArgb(128, 255, 153, 0)
        ChartVibration.ChartAreas(0).AxisY.Minimum = ymin
        ChartVibration.ChartAreas(0).AxisY.Maximum = ymax
        ChartVibration.ChartAreas(0).AxisY.Interval = dubschritt

        ' plftda_zeitmin and plftda_zeitmax change only together with the x axis, which keeps the
        ' pixel check in plftda_SetzeZeitbalken_nachFrame in step with the shown time span.
        If byOnlyAmplitude = False Then
            ChartVibration.ChartAreas(0).AxisX.Minimum = zeitmin
            ChartVibration.ChartAreas(0).AxisX.Maximum = zeitmax
            ChartVibration.ChartAreas(0).AxisX.Interval = schrittzeit
            ChartVibration.ChartAreas(0).RecalculateAxesScale()
            plftda_zeitmin = zeitmin
            plftda_zeitmax = zeitmax
        End If

    End Sub

    ''' <summary>
    ''' Moves the frame bar to the time of Form1.plftda_iFrameNumber, after clamping that shared
    ''' number to the last time step.
    ''' </summary>
    Public Sub plftda_SetzeZeitbalken_nachFrame(iframe As Integer)

        'Nur Zeichnen wenn das Fenster auch sichtbar ist
        If Me.Visible = False Then Return

        If iframe < 0 Then iframe = 0
        If Form1.plftda_iFrameNumber > Form1.plftda_Result.iAnzahl_Zeitschritte - 1 Then Form1.plftda_iFrameNumber = Form1.plftda_Result.iAnzahl_Zeitschritte - 1

        Dim zeitwert As Double
        zeitwert = Form1.plftda_Result.Zeit(Form1.plftda_iFrameNumber)

        'Erst bestimmen ob der tatsächlich um genug pixel gewandert ist
        Dim zeitdiff As Double = 0.0
        ' Skips moves under one pixel at the assumed width. Example: axis 0..10 s, bar at 2.00 s,
        ' new time 2.02 s gives 370 * 0.02 / 10 = 0.74 px and the bar stays; 2.03 s gives 1.11 px
        ' and it moves.
        zeitdiff = Math.Abs(plftda_zeitmin - plftda_zeitmax)
        If zeitdiff > 0.0 Then
            Dim pixelnoetig As Double
            pixelnoetig = plftda_Diagrammbreite * (Math.Abs(zeitwert - plftda_Zeit_Balken_gesetzt) / zeitdiff)
            If pixelnoetig >= 1.0 Then
                ' If the bar has no points yet, it is created spanning the current y axis limits.
                If ChartVibration.Series(3).Points.Count > 0 Then
                    ChartVibration.Series(3).Points(0).XValue = zeitwert
                    ChartVibration.Series(3).Points(1).XValue = zeitwert + 0.000001
                    plftda_Zeit_Balken_gesetzt = zeitwert
                Else
                    ChartVibration.Series(3).Points.AddXY(zeitwert, ChartVibration.ChartAreas(0).AxisY.Minimum)
                    ChartVibration.Series(3).Points.AddXY(zeitwert + 0.0000001, ChartVibration.ChartAreas(0).AxisY.Maximum)
                    ChartVibration.Series(3).BorderColor = Color.FromArgb(128, 255, 153, 0)
                    plftda_Zeit_Balken_gesetzt = zeitwert
                End If
            End If
        Else
            ' With a zero span (before any x limits were applied) the bar is moved without the
            ' pixel check; this branch expects series 3 to hold two points already.
            ChartVibration.Series(3).Points(0).XValue = zeitwert
            ChartVibration.Series(3).Points(1).XValue = zeitwert + 0.000001
            plftda_Zeit_Balken_gesetzt = zeitwert
        End If

    End Sub

    ''' <summary>
    ''' Converts a mouse x position into a chart time, snaps it to the nearest time step, makes that
    ''' the shared frame, updates the time label and moves the bar.
    ''' </summary>
    Public Sub plftda_SetzeZeitbalken(x As Single, y As Single)

        Dim px As Integer
        Dim py As Integer
        Dim ptdiagramm As Point
        Dim zeitstempel As Single = 0.0

        px = CInt(x) + 4 'Kursor fängt 4 Pixel weiter rechts an + Extent der Schrift (ca. 40 px)

        If px < 2 Then px = 2
        py = CInt(y) - 20
        If py < 2 Then py = 2

        'Position Fenster holen:
        ptdiagramm = ChartVibration.FindForm().PointToClient(Me.PointToScreen(ChartVibration.Location))
        ' x is kept between 1 px inside the chart's left edge and 1 px inside its right edge,
        ' measured from ptdiagramm, the chart's position in form client coordinates.
        If x - ptdiagramm.X < 1 Then x = ptdiagramm.X + 1
        If x - ptdiagramm.X > ChartVibration.Width - 1 Then x = ptdiagramm.X + ChartVibration.Width - 1

        Try

            ' If the pixel-to-value conversion throws, the catch uses the time of the last step
            ' instead.
            zeitstempel = CSng(ChartVibration.ChartAreas(0).AxisX.PixelPositionToValue(x - ptdiagramm.X))

        Catch ex As Exception
            zeitstempel = Form1.plftda_Result.Zeit(Form1.plftda_Result.Zeit.Count - 1)
        End Try

        Form1.plftda_iFrameNumber = plftda_Finde_Index_zu_Zeit(zeitstempel)
        ' Shows current and total time, e.g. "1.250 s / 4.000 s".
        LB_VibrationTime.Text = Format(Form1.plftda_Result.Zeit(Form1.plftda_iFrameNumber), "0.000") & " s / " & Format(Form1.plftda_Result.Zeit(Form1.plftda_Result.iAnzahl_Zeitschritte - 1), "0.000") & " s"

        'Balken setzen
        plftda_SetzeZeitbalken_nachFrame(Form1.plftda_iFrameNumber)

    End Sub

    ''' <summary>
    ''' Linear search for the time step nearest to zeit; only strictly smaller distances replace the
    ''' candidate, so on ties the earlier index wins. Example Zeit 0, 0.01, 0.02 and zeit 0.013 give
    ''' index 1. An empty Zeit list, or no time within 1e10 of zeit, returns 0.
    ''' </summary>
    Function plftda_Finde_Index_zu_Zeit(zeit As Double) As Integer

        Dim ii As Integer = -1
        Dim abstand As Double
        abstand = 10000000000.0
        For i = 0 To Form1.plftda_Result.Zeit.Count - 1
            If Math.Abs(Form1.plftda_Result.Zeit(i) - zeit) < abstand Then
                abstand = Math.Abs(Form1.plftda_Result.Zeit(i) - zeit)
                ii = i
            End If
        Next
        If ii <= -1 Then ii = 0
        If ii > Form1.plftda_Result.Zeit.Count - 1 Then ii = 0
        Return ii
    End Function

    ''' <summary>
    ''' Normalizes two corner points into ex1/ey1 and ex2/ey2 for the Paint handler. With bmouseup
    ''' true it also converts the rectangle into axis values and zooms the chart to its time span.
    ''' </summary>
    Private Sub plftda_MyDrawReversibleRectangle(p1 As Point, p2 As Point, bmouseup As Boolean)

        Dim pp1 As Point
        Dim pp2 As Point
        pp1 = PointToScreen(p1)
        pp2 = PointToScreen(p2)

        Dim ri As Rectangle

        If pp1.X < pp2.X Then
            rc.X = pp1.X
            rc.Width = pp2.X - pp1.X
            ri.X = p1.X
            ri.Width = p2.X - p1.X
        Else
            rc.X = pp2.X
            rc.Width = pp1.X - pp2.X
            ri.X = p2.X
            ri.Width = p1.X - p2.X
        End If
        If pp1.Y < pp2.Y Then
            rc.Y = pp1.Y
            rc.Height = pp2.Y - pp1.Y
            ri.Y = p1.Y
            ri.Height = p2.Y - p1.Y
        Else
            rc.Y = pp2.Y
            rc.Height = pp1.Y - pp2.Y
            ri.Y = p2.Y
            ri.Height = p1.Y - p2.Y
        End If

        ex1 = ri.X
        ey1 = ri.Y
        ex2 = ex1 + ri.Width
        ey2 = ey1 + ri.Height

        If bmouseup Then

            Dim ptdiagramm As Point

            Dim dmin As Double = -1000000000.0
            Dim dmax As Double
            Dim pmin As Double = -1000000000.0
            dmax = -1000000000.0
            Dim pmax As Double = -1000000000.0

            'Position Fenster holen:
            ptdiagramm = ChartVibration.FindForm().PointToClient(Me.PointToScreen(ChartVibration.Location))

            ' Aborts the zoom when any corner lies beyond the chart's right or bottom edge.
            If (ex1 - ptdiagramm.X > ChartVibration.Width) Then Return
            If (ey1 - ptdiagramm.Y > ChartVibration.Height) Then Return
            If (ex2 - ptdiagramm.X > ChartVibration.Width) Then Return
            If (ey2 - ptdiagramm.Y > ChartVibration.Height) Then Return

            ' Selections narrower or lower than 8 px are treated as clicks and do not zoom.
            If (Math.Abs(ex1 - ex2) < 8 Or Math.Abs(ey1 - ey2) < 8) Then Return

            ' Pixel positions are taken relative to ptdiagramm and converted to axis values, then
            ' clamped into the current axis limits.
            dmin = ChartVibration.ChartAreas(0).AxisX.PixelPositionToValue(ex1 - ptdiagramm.X)
            pmin = ChartVibration.ChartAreas(0).AxisY.PixelPositionToValue(ey1 - ptdiagramm.Y)
            If dmin = -1000000000.0 Or pmin = -1000000000.0 Then Return
            If dmin < ChartVibration.ChartAreas(0).AxisX.Minimum Then dmin = ChartVibration.ChartAreas(0).AxisX.Minimum
            If dmin > ChartVibration.ChartAreas(0).AxisX.Maximum Then dmin = ChartVibration.ChartAreas(0).AxisX.Maximum
            If pmin < ChartVibration.ChartAreas(0).AxisY.Minimum Then pmin = ChartVibration.ChartAreas(0).AxisY.Minimum
            If pmin > ChartVibration.ChartAreas(0).AxisY.Maximum Then pmin = ChartVibration.ChartAreas(0).AxisY.Maximum

            dmax = -1000000000.0
            pmax = -1000000000.0
            dmax = ChartVibration.ChartAreas(0).AxisX.PixelPositionToValue((ex2 - ptdiagramm.X))
            pmax = ChartVibration.ChartAreas(0).AxisY.PixelPositionToValue((ey2 - ptdiagramm.Y))

            If dmax = -1000000000.0 Or pmax = -1000000000.0 Then Return
            If dmax < ChartVibration.ChartAreas(0).AxisX.Minimum Then dmax = ChartVibration.ChartAreas(0).AxisX.Minimum
            If dmax > ChartVibration.ChartAreas(0).AxisX.Maximum Then dmax = ChartVibration.ChartAreas(0).AxisX.Maximum
            If pmax < ChartVibration.ChartAreas(0).AxisY.Minimum Then pmax = ChartVibration.ChartAreas(0).AxisY.Minimum
            If pmax > ChartVibration.ChartAreas(0).AxisY.Maximum Then pmax = ChartVibration.ChartAreas(0).AxisY.Maximum

            Dim wertmin As Double
            Dim wertmax As Double

            ' Each pair is put in ascending order, so dragging right-to-left or bottom-to-top
            ' gives the same result.
            If dmin < dmax Then
                wertmin = dmin
                wertmax = dmax
            Else
                wertmin = dmax
                wertmax = dmin
            End If
            ' The time axis is set from the selection first; the redraw passes False, so it keeps
            ' these x limits and only recomputes the amplitude axis for the frames nearest to dmin
            ' and dmax.
            dmin = wertmin
            dmax = wertmax

            If pmin < pmax Then
                wertmin = pmin
                wertmax = pmax
            Else
                wertmin = pmax
                wertmax = pmin
            End If
            pmin = wertmin
            pmax = wertmax

            'Passt die Achsschritte an 
            plftda_SetzeDiagrammGrenzen(dmin, dmax, False)
            'And Redraw the diagram
            plftda_ZeichneDiagramm(plftda_Finde_Index_zu_Zeit(dmin), plftda_Finde_Index_zu_Zeit(dmax), False)

            'Move Iframe-display to new Range
            plftda_SetzeZeitbalken_nachFrame(Form1.plftda_iFrameNumber)

            ' Leaves zoom mode; MouseUp clears it again and invalidates the chart so the rectangle
            ' disappears.
            bZoomenaufAuswahl = False

        End If

    End Sub

    ''' <summary>
    ''' A left press outside zoom mode starts scrubbing: it pauses the animation, remembering
    ''' whether it ran, and confines the cursor to the form. In zoom mode a left press records the
    ''' rectangle's first corner, while any other button leaves zoom mode.
    ''' </summary>
    Private Sub ChartVibration_MouseDown(sender As Object, e As MouseEventArgs) Handles ChartVibration.MouseDown

        If e.Button = MouseButtons.Left And bZoomenaufAuswahl = False Then
            If Form1.plfall_AnimationRunning Then
                plftda_bStartAnimationAgain = True
            Else
                plftda_bStartAnimationAgain = False
            End If

            Form1.plfall_AnimationRunning = False   ' Save previous animation state and pause render 
            'Cursor umstellen:
            Me.Cursor = Cursors.VSplit
            Cursor.Clip = Me.Bounds
        End If

        'Rechte Maustaste/Knopf reicht bereits aus um "ZoomInAuswahl" wieder abzubrechen
        If bZoomenaufAuswahl And Not e.Button = MouseButtons.Left Then

            Cursor.Clip = Nothing
            Me.Cursor = Cursors.Default
            bZoomenaufAuswahl = False

        End If

        ' A non-left button has already cleared zoom mode above, so only a left press reaches this
        ' block.
        If bZoomenaufAuswahl And e.Button = MouseButtons.Left Then

            Cursor.Clip = Me.Bounds
            bHaveMouse = True

            ptOriginal.X = e.X
            ptOriginal.Y = e.Y
            ptLast.X = -1
            ptLast.Y = -1

        End If

    End Sub

    ''' <summary>
    ''' Ends scrubbing by releasing the cursor, showing the results of the chosen frame and
    ''' restoring the saved animation state. In zoom mode it applies the zoom if a rectangle was
    ''' dragged and then resets all rectangle state.
    ''' </summary>
    Private Sub ChartVibration_MouseUp(sender As Object, e As MouseEventArgs) Handles ChartVibration.MouseUp

        If e.Button = MouseButtons.Left And bZoomenaufAuswahl = False Then

            Cursor.Clip = Nothing
            Me.Cursor = Cursors.Default
            Form1.plfmod_ShowResults_perFrame()

            If plftda_bStartAnimationAgain Then
                Form1.plfall_AnimationRunning = True   ' Set Animation running again if it was runnung before down
            Else
                Form1.plfall_AnimationRunning = False
            End If

        End If

        Dim oldpoint As Point

        If e.Button = MouseButtons.Left And bZoomenaufAuswahl Then

            Cursor.Clip = Nothing
            Me.Cursor = Cursors.Default
            bHaveMouse = False

            ' Only a drag that reached MouseMove (ptLast set) zooms; a plain click in zoom mode
            ' just leaves zoom mode.
            If (ptLast.X <> -1) Then
                oldpoint.X = e.X
                oldpoint.Y = e.Y

                plftda_MyDrawReversibleRectangle(ptOriginal, ptLast, True)
            End If
            ptLast.X = -1
            ptLast.Y = -1
            ptOriginal.X = -1
            ptOriginal.Y = -1

            ' With zoom mode off at the next paint, Invalidate removes the rectangle from the
            ' chart.
            ex1 = 0
            ex2 = 0
            ey1 = 0
            ey2 = 0

            bZoomenaufAuswahl = False

            ChartVibration.Invalidate()

        End If

    End Sub

    Private Sub ChartVibration_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartVibration.MouseMove

        'Zeitbalken sofort weg, sonst passt Reversud Framezoom immer wegecken nicht
        Form1.plftda_HighlightMeasurementPoint = True
        ' MouseMove sets the highlight flag on every move; only drags with the left button go
        ' further.
        If Not e.Button = MouseButtons.Left Then Return

        ' Scrubbing is throttled to one bar update per 25 ms, rectangle resizing to one per 50 ms.
        If bZoomenaufAuswahl = False Then

            ' Zeitdifferenz berechnen
            If (Date.Now - VibrationStartzeit).TotalMilliseconds < 25.0 Then
                Exit Sub
            End If
            VibrationStartzeit = Date.Now
            plftda_SetzeZeitbalken(e.X, e.Y)

        ElseIf bZoomenaufAuswahl Then

            ' In zoom mode the timestamp is reset only after a redraw or while no drag is active,
            ' so rectangle updates run at most every 50 ms.
            If (Date.Now - VibrationStartzeit).TotalMilliseconds < 50.0 Then
                Exit Sub
            End If

            Dim newPoint As Point
            newPoint.X = e.X
            newPoint.Y = e.Y

            ' move 
            If (bHaveMouse) Then

                If (ptLast.X <> -1) Then
                    ' We get here if we want to move a rectangle
                    plftda_MyDrawReversibleRectangle(ptOriginal, ptLast, False)
                End If
                ' draw rectangle at current position
                ptLast = newPoint
                ' Stores the new corners for Paint and invalidates the chart so the rectangle is
                ' redrawn at its current size.
                plftda_MyDrawReversibleRectangle(ptOriginal, newPoint, False)

                VibrationStartzeit = Date.Now

                ChartVibration.Invalidate()
            Else
                ' update time
                VibrationStartzeit = Date.Now
            End If

        Else
            Form1.VP.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Space while playing toggles Form1.plfall_SpacePressed; Space while paused marks toolbar
    ''' button 5 as pushed and calls Form1.ButtonPressed_PlayPause.
    ''' </summary>
    Private Sub ChartVibration_KeyDown(sender As Object, e As KeyEventArgs) Handles ChartVibration.KeyDown

        'Space drücken =Stop oder Play
        If e.KeyCode = Keys.Space Then
            If Form1.plfall_AnimationRunning = True Then
                e.Handled = True
                If Form1.plfall_SpacePressed = True Then
                    Form1.plfall_SpacePressed = False
                Else
                    Form1.plfall_SpacePressed = True
                End If
            End If
        End If

        If e.KeyCode = Keys.Space Then
            If Form1.plfall_AnimationRunning = False Then
                e.Handled = True
                Form1.VP.ToolBar.Buttons(5).Pushed = True
                Form1.ButtonPressed_PlayPause(True)
            End If
        End If

        'Numerische Plus/Mínustaste = bisschen vor- oder zurückspringen um +- 1 Frame
        If Form1.plfall_AnimationRunning = False Then
            'e.KeyValue = 107 'nummerisch +
            'keyvalue = 109 'nummerisch -
            If e.KeyValue = 107 Then
                ' Steps by Form1.plftda_iSpeed frames and clamps the result; with 100 frames,
                ' frame 98 and speed 5 give 103, clamped to 99. Minus clamps at 0.
                Form1.plftda_iFrameNumber = Form1.plftda_iFrameNumber + Form1.plftda_iSpeed
                If Form1.plftda_iFrameNumber > Form1.plftda_Result.iAnzahl_Zeitschritte - 1 Then Form1.plftda_iFrameNumber = Form1.plftda_Result.iAnzahl_Zeitschritte - 1
                Form1.plfmod_ShowResults_perFrame()
            End If
            If e.KeyValue = 109 Then
                Form1.plftda_iFrameNumber = Form1.plftda_iFrameNumber - Form1.plftda_iSpeed
                If Form1.plftda_iFrameNumber < 0 Then Form1.plftda_iFrameNumber = 0
                Form1.plfmod_ShowResults_perFrame()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enters zoom mode: the next left drag on the chart draws a selection rectangle instead of
    ''' scrubbing.
    ''' </summary>
    Private Sub TSM_Vibration_ZoomIn_Click(sender As Object, e As EventArgs) Handles TSM_Vibration_ZoomIn.Click

        Me.Cursor = Cursors.Cross
        Cursor.Clip = Me.Bounds
        bZoomenaufAuswahl = True

    End Sub

    Private Sub ChartVibration_Paint(sender As Object, e As PaintEventArgs) Handles ChartVibration.Paint

        MyBase.OnPaint(e)

        ' Draws the selection rectangle from ex1/ey1 to ex2/ey2 with a 2 px black pen while zoom
        ' mode is on.
        If (bZoomenaufAuswahl = True) Then
            Dim pen1 As New Pen(Color.FromArgb(255, 0, 0, 0))
            pen1.Width = 2

            Dim ptdiagramm As Point
            'Position Fenster holen:
            ptdiagramm = ChartVibration.FindForm().PointToClient(Me.PointToScreen(ChartVibration.Location))

            e.Graphics.DrawRectangle(pen1, ex1, ey1, Math.Abs(ex2 - ex1), Math.Abs(ey2 - ey1))
        End If

    End Sub

    ''' <summary>
    ''' Restores the full time range with automatic axes, as on load.
    ''' </summary>
    Private Sub TSM_Vibration_Standard_Click(sender As Object, e As EventArgs) Handles TSM_Vibration_Standard.Click

        plftda_ZeichneDiagramm(0, Form1.plftda_Result.iAnzahl_Zeitschritte - 1, True)

    End Sub

    Private Sub TSM_Vibration_Messpunkt_Click(sender As Object, e As EventArgs) Handles TSM_Vibration_Messpunkt.Click

        'Messpunkt aussuchen: 
        plftda_VertexPick_Start()

    End Sub


    ''' <summary>
    ''' Starts picking a measuring point, but only in the plftda display mode: saves and pauses the
    ''' animation, turns on vertex selection and labels and shows the current frame.
    ''' plftda_VertexPick_End has to follow to restore the saved animation state.
    ''' </summary>
    Sub plftda_VertexPick_Start()

        If Form1.plfall_iDisplayMode <> Form1.eDisplaymode.plftda Then Return

        'Save previous state and a bool that pick has been started:
        b_old_Animationrunning = Form1.plfall_AnimationRunning
        b_Pickhasbeenstarted = True

        Form1.plfall_AnimationRunning = False  'Stop current animation
        Form1.plftda_bVertexSelection = True
        'Pick active!
        Form1.VP.ShowLabels = True
        'Show current AnimationView.animated data again:
        Form1.plfmod_ShowResults_perFrame()

    End Sub

    ''' <summary>
    ''' If a vertex was selected (ID not -1), maps it through Form1.plfmod_Entity_Vertex_Mapping to
    ''' the point to plot and clears the selection; then hides the labels, restores the saved
    ''' animation state and redraws the remembered frame range. Outside the plftda mode it returns
    ''' before restoring anything.
    ''' </summary>
    Sub plftda_VertexPick_End()

        If Form1.plfall_iDisplayMode <> Form1.eDisplaymode.plftda Then Return

        'Pick not active anymore
        Form1.plftda_bVertexSelection = False

        Dim vertexid As Integer
        'Ausgewählt?
        If Not Form1.plftda_SelectedVertexID = -1 Then

            'Vertex nicht Element einsetzen
            vertexid = Form1.plfmod_Entity_Vertex_Mapping(Form1.plftda_SelectedVertexID)
            Form1.plftda_Result.iMesspunktPlot = vertexid
            'and deselect it
            Form1.VP.Entities.ClearSelection()

        End If

        Form1.VP.ShowLabels = False
        'Restore animation running
        Form1.plfall_AnimationRunning = b_old_Animationrunning
        'No - no message to be picked anymore
        b_Pickhasbeenstarted = False

        'Show current AnimationView.animated data again:
        If Not Form1.plfall_AnimationRunning Then
            Form1.plfmod_ShowResults_perFrame()
        End If

        'Update chart
        plftda_ZeichneDiagramm(old_iframe_start, old_iframe_ende, False)

        'Fake-Reset der Zeitbalken 
        'Bug in zeichenroutine, wenn Range geändert verschiebt sich der Zeitbalken trotz berechnung nicht! 
        plftda_Zeit_Balken_gesetzt = -1.0
        plftda_SetzeZeitbalken_nachFrame(Form1.plftda_iFrameNumber)

    End Sub

    ''' <summary>
    ''' Enter and leave switch the measuring point highlight and invalidate so it is redrawn;
    ''' MouseMove also sets the flag, keeping it on while the mouse moves over the chart.
    ''' </summary>
    Private Sub ChartVibration_MouseEnter(sender As Object, e As EventArgs) Handles ChartVibration.MouseEnter
        'Highlight Messpunkt Enter/Leave event Leave event

        Form1.plftda_HighlightMeasurementPoint = True
        Form1.VP.Invalidate()

    End Sub
    Private Sub ChartVibration_MouseLeave(sender As Object, e As EventArgs) Handles ChartVibration.MouseLeave

        Form1.plftda_HighlightMeasurementPoint = False
        Form1.VP.Invalidate()

    End Sub

End Class
