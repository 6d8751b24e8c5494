Imports System.Windows.Forms.DataVisualization.Charting

Public Class Form_Temperatures

    Private TSM_Temperature_ZoomInChecked As Boolean = False
    Private bIsLoading As Boolean = True
    ''' <summary>
    ''' This is the number of plot points the data is thinned to.
    ''' </summary>
    Private plftemp_Diagrammbreite As Integer = 370            'Anzahl der Punkte bzw. Pixel in der Diagrammbreite
    Public plftemp_zeitmin As Double = 0.0#                    'minimale Zeit für das Diagramm
    Public plftemp_zeitmax As Double = 0.0#                    'maximale Zeit (=Dauer) für das Diagramm
    Private plftemp_sSensor As String                          'Number of selected sensor as String
    Private plftemp_sTimeUnit As String = "s"                  'time unit for the diagram
    ''' <summary>
    ''' This is the time bar position in seconds since the measurement start.
    ''' </summary>
    Public plftemp_Zeit_Balken_gesetzt As Double = 0.0#        'time, which is published from other forms or by the mouse witin this form (TimeBar within form and VP)
    ''' <summary>
    ''' This is the number of seconds per displayed axis unit: 1, 60, 3600 or 86400.
    ''' </summary>
    Public plftemp_dTimeDivisor As Double = 1.0#
    ''' <summary>
    ''' This flag is set by the zoom menu item and cleared after a drag or when another button is
    ''' pressed.
    ''' </summary>
    Private bZoomenaufAuswahl As Boolean = False

    Private bHaveMouse As Boolean
    Private bMoveRectangle As Boolean
    Public ptOriginal As Point
    Public ptLast As Point
    Private rc As Rectangle
    Private ex1, ey1, ex2, ey2 As Integer

    ''' <summary>
    ''' This timestamp throttles the mouse move handling.
    ''' </summary>
    Public plftemp_Startzeit As DateTime = DateTime.Now
    Public plftemp_bStartAnimationAgain As Boolean = False

    Private b_Pickhasbeenstarted As Boolean = False
    Private b_old_Animationrunning As Boolean

    ''' <summary>
    ''' This holds the last range that was actually drawn, in seconds.
    ''' </summary>
    Private dTimeStart_Old As Double = 0.0
    Private dTimeEnd_Old As Double = 0.0

    '###################################### Category: Basic procedures ############################################

    Private Sub Form_Temperatures_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '================================== Part 1: Language dependent text items ======================================
        plftemp_Sprachumstellung()

        '================================= Part 2: Language independent text items ===============================

        '----------- 2.1) Name des gewählten Sensors -------------
        plftemp_sSensor = Form1.plftemp_iSensorNumber
        ' Single-digit sensor numbers are padded for the axis title, e.g. 7 becomes "07".
        If plftemp_sSensor.Length = 1 Then
            plftemp_sSensor = "0" + plftemp_sSensor
        End If

        '----- Wert des Zeitbalkens auf Minimum setzen --------
        plftemp_Zeit_Balken_gesetzt = 0.0#
        plftemp_zeitmin = 0.0#
        plftemp_zeitmax = Form1.plftemp_dMeasurementEndTime    'maximale Zeit für das Diagramm

        '----------- 2.2) X- und Y-Achse mit Namen beschriften -----------
        ChartTemp.Series(3).BorderColor = Color.FromArgb(128, 255, 153, 0)

        '----------- 2.3) Datum und Uhrzeit des Messstarts eintragen -----------
        LB_Date.Text = Form1.plftemp_MeasurementStartTime.ToString("d")
        LB_Time.Text = Form1.plftemp_MeasurementStartTime.ToString("T")

        '----------- 2.6) Balken an den Startpunkt bzw. den gesetzten Wert setzen, er muss innerhalb zeitmin und zeitmax liegen ----------
        plftemp_ZeichneDiagramm(Form1.plftemp_iSensorNumber, 0, Form1.plftemp_dMeasurementEndTime)        'Gesamtes Diagramm zeichnen
        plftemp_SetzeZeitbalken_nachZeit(Me.plftemp_Zeit_Balken_gesetzt)
        plftemp_SetzeDiagrammGrenzen(Me.plftemp_zeitmin, Me.plftemp_zeitmax)

        '----------- 2.7) Kontextmenü zuordnen und anzeigen und wieder verbergen (weil es nach dem Aufbauen immer dort sichtbar ist ----------
        ChartTemp.ContextMenuStrip = CMS_Temperature
        ChartTemp.ContextMenuStrip.Show()
        ChartTemp.ContextMenuStrip.Close()

        ' From here on, the mouse, key and paint handlers become active.
        bIsLoading = False

    End Sub


    '################################################# Category: Language settings  #######################################

    Public Sub plftemp_Sprachumstellung()
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            ' The unit string already includes its brackets. At load this runs before the sensor
            ' string is set, and the titles are written again at the end of every redraw.
            ChartTemp.ChartAreas(0).AxisX.Title = "Zeit " + plftemp_sTimeUnit
            ChartTemp.ChartAreas(0).AxisY.Title = "Temperatur an Sensor " + plftemp_sSensor + " [°C]"
            TSM_Temperature_ZoomIn.Text = "Auf Auswahl zoomen"
            TSM_Temperature_Standard.Text = "Standardeinstellung der Achsen"
            TSM_Temperature_Messpunkt.Text = "Messpunkt auswählen"
        Else
            ChartTemp.ChartAreas(0).AxisX.Title = "Time " + plftemp_sTimeUnit
            ChartTemp.ChartAreas(0).AxisY.Title = "Temperature at sensor " + plftemp_sSensor + " [°C]"
            TSM_Temperature_ZoomIn.Text = "Zoom In to Selection"
            TSM_Temperature_Standard.Text = "Zoom In to Standard"
            TSM_Temperature_Messpunkt.Text = "Select Measuring Point"
        End If

    End Sub


    '################################################ Category: Drawing diagrams    #######################################

    '############################################### Common procedure for all displaymodes ###################################


    'Berechnung an vorhandene Daten anpassen unter inbeachtnahme der Auflösung!!!!!!!!


    Public Sub plftemp_ZeichneDiagramm(ByVal iNumberOfSensor As Integer, ByVal dTimeStart As Double, ByVal dTimeEnd As Double)

        If Me.Visible = False Then Exit Sub

        Dim dOldTimeDivisor As Double = plftemp_dTimeDivisor
        Dim sOldTimeUnit As String = plftemp_sTimeUnit
        plftemp_dTimeDivisor = 1.0#

        '1) Sensornummer (1-8) in Stringwert für Anzeige überführen
        plftemp_sSensor = iNumberOfSensor
        If plftemp_sSensor.Length = 1 Then
            plftemp_sSensor = "0" + plftemp_sSensor
        End If

        'je nach Dauer der Zeitspanne, für die man sich interessiert - hier zeitmin bis zeitmax, müssen wir eine der 4 Rechenvorschriften anwwenden und unterschiedliche Einheiten verwenden
        '1. Sekunden
        '2. Minuten
        '3. Stunden
        '4. Tage

        Dim dTimeDifference As Double = dTimeEnd - dTimeStart     'time difference

        ' The span chooses the axis unit. Below 600 s (10 min) it uses seconds, below 18000 s (5
        ' h) minutes, below 432000 s (5 d) hours, and days above that. For example, a 7200 s span
        ' is shown as 0 to 120 [min]. A negative span keeps divisor 1 from above and leaves the
        ' previous unit text.
        If (dTimeDifference >= 0) And (dTimeDifference < 600) Then
            plftemp_sTimeUnit = "[s]"
            plftemp_dTimeDivisor = 1.0#                            'Sekunden
        End If

        If (dTimeDifference >= 600) And (dTimeDifference < 18000) Then
            plftemp_sTimeUnit = "[min]"
            plftemp_dTimeDivisor = 60.0#                           'Minuten
        End If

        If (dTimeDifference >= 18000) And (dTimeDifference < 432000) Then
            plftemp_sTimeUnit = "[h]"
            plftemp_dTimeDivisor = 3600.0#                         'Stunden
        End If

        If (dTimeDifference >= 432000) Then
            plftemp_sTimeUnit = "[d]"
            plftemp_dTimeDivisor = 86400.0#                        'Tage
        End If

        Dim iLastIndex As Integer                                  'index to last time, which is within the limits
        Dim iFirstIndex As Integer                                 'index to first timestep, which is within the limits
        Dim iGetNearestFrommin As Integer = 0

        Dim Anzahl As Integer                                      'Anzahl der Punkte mit Zeit # 0.01, 1, 100 je nach Ausgabemodus (Geschwindigkeit 1-001s, 0-01s bzw. 1s = Normalgeschwindigkeit

        '2) Number of sensor is limited to 1-24
        If iNumberOfSensor < 1 Then iNumberOfSensor = 1
        ' The sensor number is clamped before the data list is chosen. Only 1 to 24 select a list;
        ' any other number leaves TemperatureData empty.
        If iNumberOfSensor > Form1.plftemp_iMaxNumberOfSensors Then iNumberOfSensor = Form1.plftemp_iMaxNumberOfSensors

        '3) Initialisierung des Diagrammes und Grenzen setzten
        Dim dMinimumTemperatureValueOverTime As Double
        Dim dMaximumTemperatureValueOverTime As Double
        Dim diagramWidth As Double
        Dim temperatureValue As Double
        Dim iReduction As Integer = 0                   'Faktor, bei welchem Datenwert n x geschrieben werden muss

        '4)Bildbreite setzen (320) und Auflösung (Anzahl der Punkte 320) nicht schon vorher ausrechnen
        diagramWidth = Me.Width
        ' The point budget is the fixed 370, not the form width, so resizing the window does not
        ' change the thinning.
        diagramWidth = plftemp_Diagrammbreite
        ' This guard prevents a division by zero in the reduction factor.
        If diagramWidth = 0 Then Exit Sub

        '5) letzten bzw. ersten Zeitindex finden heraus suchen (grösster aber immer noch kleinerer Zeitindex als tend
        Dim TemperatureData As New List(Of Form1.eTemperature)
        Dim iStartDiagramIndex As Integer = 0                               '0 liegt ausserhalb, aber links der geplotteten Zeitachse und wird der index der Startwerte für das Diagramm

        If iNumberOfSensor = 1 Then TemperatureData = Form1.plftemp_Temperature001.Data_1_1
        If iNumberOfSensor = 2 Then TemperatureData = Form1.plftemp_Temperature002.Data_1_1
        If iNumberOfSensor = 3 Then TemperatureData = Form1.plftemp_Temperature003.Data_1_1
        If iNumberOfSensor = 4 Then TemperatureData = Form1.plftemp_Temperature004.Data_1_1
        If iNumberOfSensor = 5 Then TemperatureData = Form1.plftemp_Temperature005.Data_1_1
        If iNumberOfSensor = 6 Then TemperatureData = Form1.plftemp_Temperature006.Data_1_1
        If iNumberOfSensor = 7 Then TemperatureData = Form1.plftemp_Temperature007.Data_1_1
        If iNumberOfSensor = 8 Then TemperatureData = Form1.plftemp_Temperature008.Data_1_1
        If iNumberOfSensor = 9 Then TemperatureData = Form1.plftemp_Temperature009.Data_1_1
        If iNumberOfSensor = 10 Then TemperatureData = Form1.plftemp_Temperature010.Data_1_1
        If iNumberOfSensor = 11 Then TemperatureData = Form1.plftemp_Temperature011.Data_1_1
        If iNumberOfSensor = 12 Then TemperatureData = Form1.plftemp_Temperature012.Data_1_1
        If iNumberOfSensor = 13 Then TemperatureData = Form1.plftemp_Temperature013.Data_1_1
        If iNumberOfSensor = 14 Then TemperatureData = Form1.plftemp_Temperature014.Data_1_1
        If iNumberOfSensor = 15 Then TemperatureData = Form1.plftemp_Temperature015.Data_1_1
        If iNumberOfSensor = 16 Then TemperatureData = Form1.plftemp_Temperature016.Data_1_1
        If iNumberOfSensor = 17 Then TemperatureData = Form1.plftemp_Temperature017.Data_1_1
        If iNumberOfSensor = 18 Then TemperatureData = Form1.plftemp_Temperature018.Data_1_1
        If iNumberOfSensor = 19 Then TemperatureData = Form1.plftemp_Temperature019.Data_1_1
        If iNumberOfSensor = 20 Then TemperatureData = Form1.plftemp_Temperature020.Data_1_1
        If iNumberOfSensor = 21 Then TemperatureData = Form1.plftemp_Temperature021.Data_1_1
        If iNumberOfSensor = 22 Then TemperatureData = Form1.plftemp_Temperature022.Data_1_1
        If iNumberOfSensor = 23 Then TemperatureData = Form1.plftemp_Temperature023.Data_1_1
        If iNumberOfSensor = 24 Then TemperatureData = Form1.plftemp_Temperature024.Data_1_1

        iFirstIndex = Form1.Get_Index_of_Time(TemperatureData, dTimeStart)
        iLastIndex = Form1.Get_Index_of_Time(TemperatureData, dTimeEnd)

        'Get number of different sampling points - because in a higher resolution of the diagram - we have not more points than the maximum of the sampling point (Zeitschritt)
        Dim iNumberDifferentSampling As Integer = iLastIndex - iFirstIndex
        ' Ten or fewer sample steps in the requested span are rejected. The previous range is
        ' restored and the chart keeps its current points, so a very narrow zoom box changes
        ' nothing. Before the first successful draw, the saved range is 0 to 0.
        If iNumberDifferentSampling <= 10 Then
            plftemp_zeitmin = dTimeStart_Old
            plftemp_zeitmax = dTimeEnd_Old
            plftemp_dTimeDivisor = dOldTimeDivisor
            plftemp_sTimeUnit = sOldTimeUnit
            Exit Sub
        End If

        'Wenn mehr als 320 Zeitpunkte dargestellt werden sollen - Minimum und Maximum zwischen 2 Zeiten (Kurve als Fläche darzustellen, ansonsten reicht der jeweilige Wert zu einer Zeit.
        ChartTemp.BackColor = Color.White
        ChartTemp.Series(0).Points.Clear()                           'Temperatur der einzelnen Sensoren
        ChartTemp.Series(1).Points.Clear()                           'Maximaler Wert
        ChartTemp.Series(2).Points.Clear()                           'Minimaler Wert
        ChartTemp.Series(3).Points.Clear()                           'Force-dx marker
        ChartTemp.Series(0).Color = Color.FromArgb(0, 0, 0)            'Skalar momentan nicht dargestellt
        ChartTemp.Series(3).Color = Color.FromArgb(128, 255, 153, 0)   'vertikale Linie
        ChartTemp.Series(0).BorderWidth = 2
        ChartTemp.Series(3).BorderWidth = 5

        ' NaN puts the axes back on automatic scaling, so RecalculateAxesScale fits the new data
        ' and not the previous zoom.
        ChartTemp.ChartAreas(0).AxisX.Minimum = Double.NaN
        ChartTemp.ChartAreas(0).AxisX.Maximum = Double.NaN
        ChartTemp.ChartAreas(0).AxisY.Minimum = Double.NaN
        ChartTemp.ChartAreas(0).AxisY.Maximum = Double.NaN
        ChartTemp.ChartAreas(0).AxisX.Interval = Double.NaN
        ChartTemp.ChartAreas(0).AxisY.Interval = Double.NaN

        ChartTemp.Series(0).IsVisibleInLegend = False
        ChartTemp.Series(1).IsVisibleInLegend = False
        ChartTemp.Series(2).IsVisibleInLegend = False
        ChartTemp.Series(3).IsVisibleInLegend = False

        ' Updates are suspended so the chart does not redraw once for each added point.
        ChartTemp.Series.SuspendUpdates()

        ' The "/" gives a Double, and assigning it to an Integer rounds to the nearest whole
        ' number, with halves going to the even neighbour. For example, 1000 samples over 370
        ' points give 2.70, so every 3 samples become one bucket. 500 samples give 1.35, which
        ' rounds to 1, so no thinning happens.
        iReduction = (iLastIndex - iFirstIndex + 1) / diagramWidth              'Herausfinden, bei welchem Datenstand ein Punkt geschrieben werden muss
        If iReduction < 1 Then iReduction = 1                                    'Wenn der Wert 0 sein würde, wenn mehr als 320 Daten hätten

        'Da es keinen 2 Bereichs- for..next Loop wie in C++ gibt, benötige ich keine iend-Variable, sondern lasse deranfang bei iLastIndex enden
        Dim iCount As Integer
        ' The upper bound iLastIndex - iReduction keeps the inner loop, which reads up to
        ' Zeitindex + iReduction - 1, inside iLastIndex - 1. A partial bucket at the end is
        ' dropped, never read.
        For Zeitindex As Integer = iFirstIndex To iLastIndex - iReduction Step iReduction
            If iReduction > 1 Then
                dMaximumTemperatureValueOverTime = Double.MinValue
                dMinimumTemperatureValueOverTime = Double.MaxValue
                For iCount = Zeitindex To Zeitindex + iReduction - 1
                    temperatureValue = TemperatureData.Item(iCount).Temperature
                    If temperatureValue < dMinimumTemperatureValueOverTime Then
                        dMinimumTemperatureValueOverTime = temperatureValue
                    End If

                    If temperatureValue > dMaximumTemperatureValueOverTime Then
                        dMaximumTemperatureValueOverTime = temperatureValue
                    End If
                Next

                ' Each bucket adds two points: its minimum at the bucket's first time and its
                ' maximum at its middle time. The line then zig-zags over the full value band.
                ' With iReduction = 3, the minimum is placed at t(i) and the maximum at t(i+1).
                ChartTemp.Series(0).Points.AddXY(TemperatureData.Item(Zeitindex).Time / plftemp_dTimeDivisor, dMinimumTemperatureValueOverTime)
                ChartTemp.Series(0).Points.AddXY(TemperatureData.Item(Zeitindex + iReduction \ 2).Time / plftemp_dTimeDivisor, dMaximumTemperatureValueOverTime)
            Else
                ChartTemp.Series(0).Points.AddXY(TemperatureData.Item(Zeitindex).Time / plftemp_dTimeDivisor, TemperatureData.Item(Zeitindex).Temperature)
            End If
        Next

        ChartTemp.Series.ResumeUpdates()

        Dim zeitmin As Double = dTimeStart
        Dim zeitmax As Double = dTimeEnd

        If zeitmin < 0 Then zeitmin = 0
        ' The scale is recalculated so the pixel-to-value conversions in bar and zoom handling use
        ' the new data range at once.
        ChartTemp.ChartAreas(0).RecalculateAxesScale()
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            ChartTemp.ChartAreas(0).AxisX.Title = "Zeit " + plftemp_sTimeUnit
            ChartTemp.ChartAreas(0).AxisY.Title = "Temperatur an Sensor " + plftemp_sSensor + " [°C]"
        Else
            ChartTemp.ChartAreas(0).AxisX.Title = "Time " + plftemp_sTimeUnit
            ChartTemp.ChartAreas(0).AxisY.Title = "Temperature at sensor " + plftemp_sSensor + " [°C]"
        End If

        '7) speichern der Werte, damit beim Kontextmenüaufruf stets die Originaldaten zur Verfügung stehen, um Fehlwerte bzw. aufgehäuften Müll zu verhindern, wenn öfters gezoomt wird
        dTimeStart_Old = dTimeStart
        dTimeEnd_Old = dTimeEnd

    End Sub

    Public Sub plftemp_SetzeDiagrammGrenzen(ByRef zeitmin As Double, ByRef zeitmax As Double)
        ' zeitmin is in seconds. A window starting at or below 0.1 s is drawn from zero.
        If zeitmin > 0.1 Then
            ChartTemp.ChartAreas(0).AxisX.IsStartedFromZero = False
        Else
            ChartTemp.ChartAreas(0).AxisX.IsStartedFromZero = True
        End If
        ChartTemp.ChartAreas(0).AxisY.IsStartedFromZero = False

        'Achsenwerte runden
        ChartTemp.ChartAreas(0).AxisX.RoundAxisValues()
        ChartTemp.ChartAreas(0).AxisY.RoundAxisValues()
        ChartTemp.ChartAreas(0).RecalculateAxesScale()

    End Sub

    Public Sub plftemp_SetzeZeitbalken_nachZeit(ByVal dTime As Double)
        If Me.Visible = False Then Exit Sub

        ' The time bar is two points stacked from TemperatureMin to TemperatureMax. They sit 1e-7
        ' s apart on x, so FastLine draws an almost vertical line. Once the two points exist, only
        ' their x values are moved, and y stays as it was set at creation.
        If ChartTemp.Series(3).Points.Count <> 2 Then                                                                                                                       'Bei erster Definition der Linie, müssen beide Punkte neu definiert werden
            ChartTemp.Series(3).Points.Clear()
            ChartTemp.Series(3).Points.AddXY(dTime / plftemp_dTimeDivisor, Form1.plftemp_TemperatureMin)
            ChartTemp.Series(3).Points.AddXY((dTime + 0.0000001) / plftemp_dTimeDivisor, Form1.plftemp_TemperatureMax)
        Else                                                                                                                                                                'Beiweiterer Aktualisierung müssen nur die x-Werte der Punkte aktualisiert werden
            ChartTemp.Series(3).Points(0).XValue = dTime / plftemp_dTimeDivisor
            ChartTemp.Series(3).Points(1).XValue = (dTime + 0.0000001) / plftemp_dTimeDivisor
        End If
        ' The bar time is stored in seconds, not display units. After a zoom changes the unit, it
        ' can be redrawn with the new divisor.
        plftemp_Zeit_Balken_gesetzt = dTime                                                                                                                                 'Die Werte leze ich in die lokale Variable, um bei Vergößerung keine veränderung der Zeit zu ermöglichen
        Form1.plftemp_dAddSeconds = dTime                                                                                                                                        'Wird hier zwar nicht gebraucht, aber um es sicher zu haben, trage ich hier die ausgewählte Zeit ein
    End Sub

    Public Sub plftemp_SetzeZeitbalken(ByVal x As Single, ByVal y As Single)
        Dim own_range_x As Integer = x + 4
        Dim own_range_y As Integer = y - 20
        If own_range_x < 2 Then own_range_x = 2
        If own_range_y < 2 Then own_range_y = 2

        '1) Ströhmungsfeldkoordinaten werden präzisiert bzw. kontrolliert ob sie gültig sind
        Dim p1 As Point = ChartTemp.FindForm().PointToClient(Me.PointToScreen(ChartTemp.Location))

        'X-Werte präzisieren
        If x - p1.X < 1 Then x = p1.X + 1
        ' Keeps x within 1 to Width - 1 pixels of the chart, so the pixel conversion stays inside
        ' the drawn area.
        If (x - p1.X > (ChartTemp.Width - 1)) Then x = p1.X + ChartTemp.Width - 1
        '-------------------------------------------------------------------------------------------------

        Dim dTime As Double
        Try
            ' The axis returns the value in display units, and multiplying by the divisor turns it
            ' back into seconds. For example, 12.5 on a [min] axis becomes 750 s. If the axis
            ' cannot convert the pixel yet, the end of the range is used instead.
            dTime = ChartTemp.ChartAreas(0).AxisX.PixelPositionToValue(x - p1.X) * Me.plftemp_dTimeDivisor
        Catch ex As Exception
            dTime = Me.plftemp_zeitmax
        End Try
        ' The bar time is kept inside the range currently shown, so the 3D view never gets a time
        ' outside the plotted window.
        If dTime > plftemp_zeitmax Then dTime = plftemp_zeitmax
        If dTime < plftemp_zeitmin Then dTime = plftemp_zeitmin

        'Date und Time eintragen
        LB_Date.Text = Form1.plftemp_MeasurementStartTime.AddSeconds(dTime).ToString("d")
        LB_Time.Text = Form1.plftemp_MeasurementStartTime.AddSeconds(dTime).ToString("T")

        '2) Sekunden, auf welche der Cursorbalken steht, an Form1 übergeben
        Form1.plftemp_dAddSeconds = dTime
        plftemp_SetzeZeitbalken_nachZeit(dTime)
    End Sub

    Private Sub plftda_MyDrawReversibleRectangle(ByVal p1 As System.Drawing.Point, ByVal p2 As System.Drawing.Point, ByVal bmouseup As Boolean)

        Dim ptTopLeft As Point
        Dim ptBottomRight As Point

        Dim poi_begin_screen As Point = Me.PointToScreen(p1)
        Dim poi_end_screen As Point = Me.PointToScreen(p2)

        Dim poi_begin_after As Point
        Dim poi_end_after As Point

        ' Normalises the two drag corners so rc, ex1/ey1 and ex2/ey2 always run from top-left to
        ' bottom-right, whichever way the mouse was dragged. rc is in screen coordinates, and
        ' ex1..ey2 are in form client coordinates.
        If poi_begin_screen.X < poi_end_screen.X Then
            rc.X = poi_begin_screen.X
            rc.Width = (poi_end_screen.X - poi_begin_screen.X)
            poi_begin_after.X = p1.X
            poi_end_after.X = p2.X
        Else
            rc.X = poi_end_screen.X
            rc.Width = (poi_begin_screen.X - poi_end_screen.X)
            poi_begin_after.X = p2.X
            poi_end_after.X = p1.X
        End If

        If poi_begin_screen.Y < poi_end_screen.Y Then
            rc.Y = poi_begin_screen.Y
            rc.Height = (poi_end_screen.Y - poi_begin_screen.Y)
            poi_begin_after.Y = p1.Y
            poi_end_after.Y = p2.Y
        Else
            rc.Y = poi_end_screen.Y
            rc.Height = (poi_begin_screen.Y - poi_end_screen.Y)
            poi_begin_after.Y = p2.Y
            poi_end_after.Y = p1.Y
        End If

        ex1 = poi_begin_after.X
        ey1 = poi_begin_after.Y

        ex2 = ex1 + poi_end_after.X - poi_begin_after.X
        ey2 = ey1 + poi_end_after.Y - poi_begin_after.Y

        ' Only the release of the mouse applies the zoom. While dragging, only the rectangle
        ' coordinates are updated for painting.
        If bmouseup = True Then

            Dim dtimemin As Double = -1.0E+09
            Dim dtimemax As Double = -1.0E+09

            '1.1) Ströhmungsfeldkoordinaten werden präzisiert bzw. kontrolliert ob sie gültig sind
            Dim p1_forx As Point = ChartTemp.FindForm().PointToClient(Me.PointToScreen(ChartTemp.Location))

            'X-Werte präzisieren
            If ex1 - p1_forx.X > ChartTemp.Width Then
                Exit Sub
            End If

            'Y-Werte präzisieren
            If ey1 - p1_forx.Y > ChartTemp.Height Then
                Exit Sub
            End If
            If ex2 - p1_forx.X > ChartTemp.Width Then
                Exit Sub
            End If
            If ey2 - p1_forx.Y > ChartTemp.Height Then
                Exit Sub
            End If
            ' A box narrower or lower than 8 pixels counts as a click, not a zoom selection.
            If Math.Abs(ex1 - ex2) < 8 Or Math.Abs(ey1 - ey2) < 8 Then

                Exit Sub
            End If

            '1.2) Referenzpunkt x,y in Längeneinheiten bzw. Gradeinheiten umrechnen
            dtimemin = ChartTemp.ChartAreas(0).AxisX.PixelPositionToValue(ex1 - p1_forx.X)
            If dtimemin = -1.0E+09 Then Exit Sub

            'Minimum pruefen
            If dtimemin < ChartTemp.ChartAreas(0).AxisX.Minimum Then dtimemin = ChartTemp.ChartAreas(0).AxisX.Minimum
            If dtimemin > ChartTemp.ChartAreas(0).AxisX.Maximum Then dtimemin = ChartTemp.ChartAreas(0).AxisX.Maximum

            dtimemax = -1.0E+09
            dtimemax = ChartTemp.ChartAreas(0).AxisX.PixelPositionToValue(ex2 - p1_forx.X)
            If dtimemax = -1.0E+09 Then Exit Sub

            'Minimum pruefen
            If dtimemax < ChartTemp.ChartAreas(0).AxisX.Minimum Then dtimemax = ChartTemp.ChartAreas(0).AxisX.Minimum
            If dtimemax > ChartTemp.ChartAreas(0).AxisX.Maximum Then dtimemax = ChartTemp.ChartAreas(0).AxisX.Maximum
            Dim dtimeminSorted As Double
            Dim dtimemaxSorted As Double

            ' Guarantees dtimemin is not greater than dtimemax before both are turned back into
            ' seconds.
            If dtimemin < dtimemax Then
                dtimeminSorted = dtimemin
                dtimemaxSorted = dtimemax
            Else
                dtimeminSorted = dtimemax
                dtimemaxSorted = dtimemin
            End If
            dtimemin = dtimeminSorted
            dtimemax = dtimemaxSorted

            ' The axis values are in display units. Multiplying by the divisor stores the zoom
            ' window in seconds, e.g. 2 to 4 [h] becomes 7200 to 14400 s.
            plftemp_zeitmin = dtimemin * plftemp_dTimeDivisor
            plftemp_zeitmax = dtimemax * plftemp_dTimeDivisor
            ' Keeps the existing bar time inside the new window. If it lay outside, it moves to
            ' the nearer edge.
            If plftemp_Zeit_Balken_gesetzt < plftemp_zeitmin Then plftemp_Zeit_Balken_gesetzt = plftemp_zeitmin
            If plftemp_Zeit_Balken_gesetzt > plftemp_zeitmax Then plftemp_Zeit_Balken_gesetzt = plftemp_zeitmax

            ' The order matters here. The redraw sets the new time divisor and clears Series(3).
            ' The time bar call then sees zero points and rebuilds both points with the new
            ' divisor. The limits come last, after the points exist.
            plftemp_ZeichneDiagramm(Form1.plftemp_iSensorNumber, plftemp_zeitmin, plftemp_zeitmax)
            plftemp_SetzeZeitbalken_nachZeit(plftemp_Zeit_Balken_gesetzt)
            plftemp_SetzeDiagrammGrenzen(plftemp_zeitmin, plftemp_zeitmax)
            bZoomenaufAuswahl = False
        End If

    End Sub


    Private Sub charttemp_MouseDown(sender As Object, e As MouseEventArgs) Handles ChartTemp.MouseDown
        If bIsLoading Then Exit Sub

        '###################################### No Zooming store (temporary) animation state ##################################
        If e.Button = System.Windows.Forms.MouseButtons.Left And bZoomenaufAuswahl = False Then
            If Form1.plfall_AnimationRunning = True Then
                plftemp_bStartAnimationAgain = True
            Else
                plftemp_bStartAnimationAgain = False
            End If
            Form1.plfall_AnimationRunning = False
            Cursor = Cursors.VSplit
            Cursor.Clip = Me.Bounds
        End If

        ' Any other button while zoom mode is armed cancels the zoom.
        If bZoomenaufAuswahl = True And e.Button <> System.Windows.Forms.MouseButtons.Left Then
            Cursor.Clip = Rectangle.Empty
            Cursor = Cursors.Default
            bZoomenaufAuswahl = False
        End If

        '####################################### zooming section    ############################################
        'Zooming section only, if to begin with nothing was selected and a left mouse button was used
        If bZoomenaufAuswahl = True And e.Button = System.Windows.Forms.MouseButtons.Left Then
            Cursor.Clip = Me.Bounds
            bHaveMouse = True
            ptOriginal.X = e.X
            ptOriginal.Y = e.Y

            ' A value of -1 marks that no rectangle has been drawn yet for this drag.
            ptLast.X = -1
            ptLast.Y = -1

        End If

    End Sub
    Private Sub charttemp_MouseUp(sender As Object, e As MouseEventArgs) Handles ChartTemp.MouseUp

        If bIsLoading Then Exit Sub

        '################################### No zooming route #############################################
        If e.Button = System.Windows.Forms.MouseButtons.Left And bZoomenaufAuswahl = False Then
            Cursor.Clip = Rectangle.Empty
            Cursor = Cursors.Default

            '######################################### automatically always change in VP after update of frame data ###############################
            Form1.plftemp_SetCrossTemperaturesInVPGeo()

            '##################################################### Add sensors to the geometry #################################################

            Form1.plftemp_AddSensorsToVPGeo(True)

            Form1.VP.Invalidate()

            'Restarting of the animation, if cursor is realeased on the time bar
            If plftemp_bStartAnimationAgain = True Then
                Form1.plfall_AnimationRunning = True
            Else
                Form1.plfall_AnimationRunning = False
            End If
        End If

        '############################ Zooming section ################################

        If e.Button = System.Windows.Forms.MouseButtons.Left And bZoomenaufAuswahl = True Then

            Cursor.Clip = Rectangle.Empty
            Cursor = Cursors.Default
            bHaveMouse = False

            Dim ptCur As Point
            ' A zoom happens only if at least one rectangle was drawn during the move. It uses the
            ' last drawn corner, not the release point.
            If ptLast.X <> -1 Then
                ptCur.X = e.X
                ptCur.Y = e.Y
                plftda_MyDrawReversibleRectangle(ptOriginal, ptLast, True)
            End If
            ptLast.X = -1
            ptLast.Y = -1
            ptOriginal.X = -1
            ptOriginal.Y = -1
            ex1 = 0
            ex2 = 0
            ey1 = 0
            ey2 = 0
            bZoomenaufAuswahl = False
            ChartTemp.Invalidate()

            Form1.plftemp_SetCrossTemperaturesInVPGeo()

            '##################################################### Add sensors to the geometry #################################################

            Form1.plftemp_AddSensorsToVPGeo(True)

            Form1.VP.Invalidate()
        End If
    End Sub

    Private Sub charttemp_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartTemp.MouseMove

        '############################################### general part #######################################
        If bIsLoading Then Exit Sub

        'nur bei gedrückter linker Maustaste ausführen  - immer ausführen
        If e.Button <> MouseButtons.Left Then
            Exit Sub
        End If

        '#################################### No zooming section ##################################################
        'Nur aktiv wenn keine Zoom - Option ausgeführt wird
        If bZoomenaufAuswahl = False Then
            'Nur aktiv wenn keine Zoom - Option ausgeführt wird

            'erst nach Zeitabstand von 25ms die marker.Balken einzeichnen
            If (DateTime.Now - plftemp_Startzeit).TotalMilliseconds < 25 Then
                Exit Sub
            End If
            plftemp_Startzeit = DateTime.Now
            plftemp_SetzeZeitbalken(e.X, e.Y)
            Exit Sub
        End If

        '###################################################### Zoom section ############################################

        'nur aktiv wenn die Zoom-Option ausgeführt wird
        If bZoomenaufAuswahl = True Then

            'erst nach Zeitabstand von 50ms das Recherck aufziehen
            If (DateTime.Now - plftemp_Startzeit).TotalMilliseconds < 50 Then
                Exit Sub
            End If

            Dim ptCur As Point
            ptCur.X = e.X
            ptCur.Y = e.Y

            If bHaveMouse = True Then

                If ptLast.X <> -1 Then
                    plftda_MyDrawReversibleRectangle(ptOriginal, ptLast, False)
                End If
                ptLast = ptCur
                plftda_MyDrawReversibleRectangle(ptOriginal, ptCur, False)

                plftemp_Startzeit = DateTime.Now
                ' Invalidating makes the chart's Paint handler draw the rectangle at the new
                ' ex1..ey2.
                ChartTemp.Invalidate()
            Else
                plftemp_Startzeit = DateTime.Now
                Exit Sub
            End If
        End If

    End Sub

    Private Sub charttemp_KeyDown(sender As Object, e As KeyEventArgs) Handles ChartTemp.KeyDown

        If bIsLoading Then Exit Sub

        ' Space while the animation runs toggles the pause flag. Space while it is stopped presses
        ' the play button. The first branch does not change AnimationRunning, so one key press
        ' never triggers both.
        If e.KeyCode = Keys.Space And Form1.plfall_AnimationRunning = True Then
            e.Handled = True
            If Form1.plfall_SpacePressed = True Then
                Form1.plfall_SpacePressed = False
            Else
                Form1.plfall_SpacePressed = True
            End If
        End If

        If e.KeyCode = Keys.Space And Form1.plfall_AnimationRunning = False Then
            e.Handled = True  'für keydown
            Form1.VP.ToolBar.Buttons(5).Pushed = True                                  'righttoolbar.Buttons(5)= die vierten von oben 
            Form1.ButtonPressed_PlayPause(True)
        End If

        If Form1.plfall_AnimationRunning = False And e.KeyValue = Keys.Add Then     'Wenn PLUS gedrückt wird numerische Plustaste
            Form1.plftda_iFrameNumber = Form1.plftda_iFrameNumber + Form1.plftda_iSpeed
            ' Keeps the frame index between 0 and the last time step.
            If Form1.plftda_iFrameNumber > Form1.plftda_Result.iAnzahl_Zeitschritte - 1 Then Form1.plftda_iFrameNumber = Form1.plftda_Result.iAnzahl_Zeitschritte - 1
            Form1.plfmod_ShowResults_perFrame()
        End If
        If Form1.plfall_AnimationRunning = False And e.KeyValue = Keys.Subtract Then        'Wenn MINUS gedrückt wird numerische Minustaste 
            Form1.plftda_iFrameNumber = Form1.plftda_iFrameNumber - Form1.plftda_iSpeed
            If Form1.plftda_iFrameNumber < 0 Then Form1.plftda_iFrameNumber = 0
            Form1.plfmod_ShowResults_perFrame()
        End If
    End Sub

    Private Sub TSM_Temperature_ZoomIn_Click(sender As Object, e As EventArgs) Handles TSM_Temperature_ZoomIn.Click

        '#################################################################################################################
        'Neue Zoom in Aktion, wenn TSM_Temperature_ZoomIn betätigt wird, ansonsten wird die Bilderungsroute ausgelöst
        '#################################################################################################################
        Cursor = Cursors.Cross
        Cursor.Clip = Me.Bounds
        bZoomenaufAuswahl = True

    End Sub

    Private Sub charttemp_Paint(sender As Object, e As PaintEventArgs) Handles ChartTemp.Paint
        If bIsLoading Then Exit Sub

        MyBase.OnPaint(e)

        If bZoomenaufAuswahl = True Then
            Dim poi As Point
            Dim RectDraw As New Pen(Color.FromArgb(255, 0, 0, 0))
            RectDraw.Width = 2
            poi = ChartTemp.FindForm().PointToClient(Me.PointToScreen(ChartTemp.Location))

            ' The chart is docked to fill the form at (0,0), so form client coordinates and chart
            ' coordinates are the same here.
            e.Graphics.DrawRectangle(RectDraw, ex1, ey1, Math.Abs(ex2 - ex1), Math.Abs(ey2 - ey1))
            RectDraw.Dispose()
        End If
    End Sub

    Private Sub TSM_Temperature_Standard_Click(sender As Object, e As EventArgs) Handles TSM_Temperature_Standard.Click
        ' Resets to the full measurement range and then follows the same redraw order as a zoom.
        plftemp_zeitmin = 0.0#                            'minimum time from the beginning to the end of the transient calculation
        plftemp_zeitmax = Form1.plftemp_dMeasurementEndTime    'maximum time from the beginning to the end of the transient calculation

        If plftemp_Zeit_Balken_gesetzt < plftemp_zeitmin Then plftemp_Zeit_Balken_gesetzt = plftemp_zeitmin
        If plftemp_Zeit_Balken_gesetzt > plftemp_zeitmax Then plftemp_Zeit_Balken_gesetzt = plftemp_zeitmax

        plftemp_ZeichneDiagramm(Form1.plftemp_iSensorNumber, plftemp_zeitmin, plftemp_zeitmax)
        plftemp_SetzeZeitbalken_nachZeit(plftemp_Zeit_Balken_gesetzt)
        plftemp_SetzeDiagrammGrenzen(plftemp_zeitmin, plftemp_zeitmax)
        ' Stores the clamped bar time for the 3D view, in seconds.
        Form1.plftemp_dAddSeconds = plftemp_Zeit_Balken_gesetzt

        Form1.plftemp_SetCrossTemperaturesInVPGeo()

        '##################################################### Add sensors to the geometry #################################################

        Form1.plftemp_AddSensorsToVPGeo(True)

        Form1.VP.Invalidate()
    End Sub

    Private Sub TSM_Temperature_Messpunkt_Click(sender As Object, e As EventArgs) Handles TSM_Temperature_Messpunkt.Click
        plftemp_VertexPick_Start()
    End Sub
    ''' <summary>
    ''' Picking works only in the temperature display mode. The animation state is saved here and
    ''' restored at the end of the pick, and the animation is stopped while the labels are
    ''' selectable.
    ''' </summary>
    Public Sub plftemp_VertexPick_Start()

        If Form1.plfall_iDisplayMode <> Form1.eDisplaymode.plftmp Then Exit Sub
        b_old_Animationrunning = Form1.plfall_AnimationRunning
        b_Pickhasbeenstarted = True
        Form1.plfall_AnimationRunning = False

        Form1.plftemp_bVertexSelection = True
        If Form1.VP.Labels.Count > 0 Then
            For iwh As Integer = 0 To Form1.VP.Labels.Count - 1
                Form1.VP.Labels(iwh).Selectable = True
            Next
        End If

    End Sub
    Public Sub plftemp_VertexPick_End()

        If Form1.plfall_iDisplayMode <> Form1.eDisplaymode.plftmp Then Exit Sub
        Form1.plftemp_bVertexSelection = False
        If Form1.VP.Labels.Count > 0 Then
            For iwh As Integer = 0 To Form1.VP.Labels.Count - 1
                Form1.VP.Labels(iwh).Selectable = False
            Next
        End If
        If Form1.plftemp_SelectedLabel <> -1 Then
            ' Each sensor owns two labels in the 3D view, so the label index divided by 2 (integer
            ' division) plus 1 gives the sensor number. For example, label 5 gives sensor 3. A
            ' value of -1 means no label was picked, and the sensor stays unchanged.
            Form1.plftemp_iSensorNumber = (Form1.plftemp_SelectedLabel \ 2) + 1
            Form1.VP.Entities.ClearSelection()
        End If

        Form1.plfall_AnimationRunning = b_old_Animationrunning
        b_Pickhasbeenstarted = False

        ' Redraws the newly picked sensor over the current zoom window, not the full measurement.
        plftemp_ZeichneDiagramm(Form1.plftemp_iSensorNumber, plftemp_zeitmin, plftemp_zeitmax)        'Gesamtes Diagramm zeichnen
        plftemp_SetzeZeitbalken_nachZeit(Me.plftemp_Zeit_Balken_gesetzt)
        plftemp_SetzeDiagrammGrenzen(Me.plftemp_zeitmin, Me.plftemp_zeitmax)
        Form1.plftemp_dAddSeconds = Me.plftemp_Zeit_Balken_gesetzt

        Form1.plftemp_SetCrossTemperaturesInVPGeo()

        '##################################################### Add sensors to the geometry #################################################

        Form1.plftemp_AddSensorsToVPGeo(True)

        Form1.VP.Invalidate()

    End Sub

    ''' <summary>
    ''' Repaints the 3D view whenever the mouse enters the chart.
    ''' </summary>
    Private Sub charttemp_MouseEnter(sender As Object, e As EventArgs) Handles ChartTemp.MouseEnter
        If bIsLoading Then Exit Sub
        Form1.VP.Invalidate()
    End Sub
    Private Sub charttemp_MouseLeave(sender As Object, e As EventArgs) Handles ChartTemp.MouseLeave
        If bIsLoading Then Exit Sub
        Form1.VP.Invalidate()
    End Sub

    Private Sub Form_Temperatures_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The date and time labels take the axis title font once the form is shown.
        LB_Date.Font = ChartTemp.ChartAreas(0).AxisX.TitleFont
        LB_Time.Font = ChartTemp.ChartAreas(0).AxisX.TitleFont
    End Sub

End Class
