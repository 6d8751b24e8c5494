Imports System.IO
Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'plftmp

    ''' <summary>
    ''' Reads a temperature measurement (*.plftmp): the part model as STL bytes, the sensors and one
    ''' temperature channel per used sensor on a common time base. Channel k (1 to 24) belongs to the
    ''' k-th sensor with bUse set, which is the order plftemp_SetCrossTemperaturesInVPGeo and the
    ''' sensor pick in Form_Temperatures rely on. Only Data_1_1 is filled; the chart thins the
    ''' samples itself and nothing reads the down-sampled lists.
    ''' </summary>
    Protected Friend Function plftemp_OpenFile(sfile As String) As Boolean
        '1.zu öffnende Datei lesen

        If File.Exists(sfile) = False Then Return False
        Dim sFileToOpen_mitPfad As String = sfile
        VP.AccurateTransparency = False

        Dim myEncoding As Encoding = System.Text.Encoding.UTF7

        plfall_Progressbar.Visible = True
        plfall_Progressbar.Value = 0
        VP.Invalidate()
        Me.Refresh()

        Dim iUsedSensors As Integer = 0
        Dim iTimes As Integer = 0

        'zu öffnende Datei lesen---------------------------------------------------------------------------------
        Try
            Using br As BinaryReader = New BinaryReader(File.Open(sfile, FileMode.Open, FileAccess.Read), myEncoding)

                Dim sInfo As String = br.ReadString
                If sInfo = "synoBex plftmp V2025.1.1.0.0.0" Then
                Else
                    Dim msgText As String
                    If plfall_iLanguage = eLanguage.Deutsch Then
                        msgText = sfile & vbCrLf & "ist keine gültige *.plftmp-Datei"
                    Else
                        msgText = sfile & vbCrLf & "is not a valid *.plftmp-file"
                    End If
                    plfall_Progressbar.Visible = False
                    MsgBox(msgText, MsgBoxStyle.Exclamation, synoBex)
                    Return False
                End If

                VP.Entities.Clear()

                Reset_All()

                plfall_iDisplayMode = eDisplaymode.plftmp

                'Kopfdaten
                plftemp_MeasurementStartTime = New DateTime(br.ReadInt64)

                ' All counts come first. They are checked against the bytes left, so a damaged
                ' file ends in the Catch below.
                Dim iSTLBytes As Integer = plftemp_ReadCount(br, 1)
                Dim iSensors As Integer = plftemp_ReadCount(br, 34)
                Dim iChannels As Integer = br.ReadInt32
                iTimes = plftemp_ReadCount(br, 8 + 4 * iChannels)

                'Bauteil (STL)
                plftemp_STLData = br.ReadBytes(iSTLBytes)

                'Sensoren
                plftemp_lSensors = New List(Of eSensor)
                For i As Integer = 0 To iSensors - 1
                    Dim sensor As New eSensor
                    sensor.bUse = br.ReadBoolean
                    sensor.iNumber = br.ReadInt32
                    sensor.sUID = br.ReadString
                    sensor.iSensorType = CType(br.ReadInt32, eSensorType)
                    sensor.X = br.ReadDouble
                    sensor.Y = br.ReadDouble
                    sensor.Z = br.ReadDouble
                    If sensor.bUse Then iUsedSensors += 1
                    plftemp_lSensors.Add(sensor)
                Next
                ' plftemp_CurrentTemperatures holds the 24 channels, one per used sensor.
                If iUsedSensors > plftemp_iMaxNumberOfSensors Then Throw New InvalidDataException()

                'Zeitpunkte in Sekunden ab Messbeginn, aufsteigend (Get_Index_of_Time sucht binär)
                Dim dTimes(iTimes - 1) As Double
                For i As Integer = 0 To iTimes - 1
                    dTimes(i) = br.ReadDouble
                Next

                'Temperaturkanäle
                Dim dMin As Double = Double.MaxValue
                Dim dMax As Double = Double.MinValue
                Dim lChannels(23) As List(Of eTemperature)
                For k As Integer = 0 To iChannels - 1
                    Dim lChannel As New List(Of eTemperature)(iTimes)
                    For i As Integer = 0 To iTimes - 1
                        Dim temp As New eTemperature
                        temp.Time = dTimes(i)
                        temp.Temperature = br.ReadSingle
                        If temp.Temperature < dMin Then dMin = temp.Temperature
                        If temp.Temperature > dMax Then dMax = temp.Temperature
                        lChannel.Add(temp)
                    Next
                    lChannels(k) = lChannel
                Next

                plftemp_Temperature001.Data_1_1 = lChannels(0)
                plftemp_Temperature002.Data_1_1 = lChannels(1)
                plftemp_Temperature003.Data_1_1 = lChannels(2)
                plftemp_Temperature004.Data_1_1 = lChannels(3)
                plftemp_Temperature005.Data_1_1 = lChannels(4)
                plftemp_Temperature006.Data_1_1 = lChannels(5)
                plftemp_Temperature007.Data_1_1 = lChannels(6)
                plftemp_Temperature008.Data_1_1 = lChannels(7)
                plftemp_Temperature009.Data_1_1 = lChannels(8)
                plftemp_Temperature010.Data_1_1 = lChannels(9)
                plftemp_Temperature011.Data_1_1 = lChannels(10)
                plftemp_Temperature012.Data_1_1 = lChannels(11)
                plftemp_Temperature013.Data_1_1 = lChannels(12)
                plftemp_Temperature014.Data_1_1 = lChannels(13)
                plftemp_Temperature015.Data_1_1 = lChannels(14)
                plftemp_Temperature016.Data_1_1 = lChannels(15)
                plftemp_Temperature017.Data_1_1 = lChannels(16)
                plftemp_Temperature018.Data_1_1 = lChannels(17)
                plftemp_Temperature019.Data_1_1 = lChannels(18)
                plftemp_Temperature020.Data_1_1 = lChannels(19)
                plftemp_Temperature021.Data_1_1 = lChannels(20)
                plftemp_Temperature022.Data_1_1 = lChannels(21)
                plftemp_Temperature023.Data_1_1 = lChannels(22)
                plftemp_Temperature024.Data_1_1 = lChannels(23)

                ' The colour scale and the chart's time bar span the lowest to the highest reading
                ' of all channels; the time axis ends at the last time point.
                If dMin > dMax Then
                    dMin = 0.0
                    dMax = 0.0
                End If
                plftemp_TemperatureMin = dMin
                plftemp_TemperatureMax = dMax
                If iTimes > 0 Then
                    plftemp_dMeasurementEndTime = dTimes(iTimes - 1)
                Else
                    plftemp_dMeasurementEndTime = 0
                End If
                ' Play shows plfall_iDefaultNumberofFrames frames per cycle (renlania_TimerTick), so
                ' one cycle runs through the whole measurement; more/fewer steps double or halve it.
                plftemp_dTimeStep = plftemp_dMeasurementEndTime / plfall_iDefaultNumberofFrames

                br.Close()
            End Using
        Catch ex As Exception
            Dim MeldungDatei As String = ""
            Select Case plfall_iLanguage
                Case eLanguage.Deutsch
                    MeldungDatei = "Zugriff verweigert" & vbCrLf & vbCrLf & sFileToOpen_mitPfad
                Case Else
                    MeldungDatei = "Access denied" & vbCrLf & vbCrLf & sFileToOpen_mitPfad
            End Select
            MessageBox.Show(Me, MeldungDatei, synoBex, MessageBoxButtons.OK, MessageBoxIcon.Error)
            StatusText = ""
            plfall_Progressbar.Visible = False
            VP.Invalidate()
            Return False
        End Try

        plfall_Progressbar.Value = 20
        VP.Invalidate()
        Me.Refresh()

        ' The alpha byte follows the transparency setting before the model is added with it
        ' (needs plfall_iDisplayMode = plftmp).
        plftemp_SetSTLTransparency(False)
        plftemp_GetSTLFileFromStream()
        VP.Rendered.ShowEdges = plftemp_bShowEdges

        plfall_Progressbar.Value = 50
        VP.Invalidate()
        Me.Refresh()

        ' Spheres first (model at entity 0, spheres after it), then the readings at the start
        ' time recolour them and write the labels.
        plftemp_AddSensorsToVPGeo(False)
        plftemp_SetCrossTemperaturesInVPGeo()

        plfall_Progressbar.Value = 100
        VP.Invalidate()
        Me.Refresh()

        Set_Standard_View(False)

        plfall_Erzeugung_Toolbars(False)
        plfall_Activate_UserButtons(True, True, True, True, True, False, False)
        TCM_plftmp_TemperaturSignalsChecked = True

        If Not Form_Temperatures.Visible = True Then
            Form_Temperatures.Show(Me)
            Form_Temperatures.TopLevel = True
            FormGroesse_geaendert()
        End If

        plfall_Dateibeschreibung_Deutsch = "Messbeginn: " & plftemp_MeasurementStartTime.ToString("d") & " " & plftemp_MeasurementStartTime.ToString("T") & vbCrLf & iUsedSensors.ToString & " Sensoren" & vbCrLf & iTimes.ToString & " Messzeitpunkte"
        plfall_Dateibeschreibung_Englisch = "Start of Measurement: " & plftemp_MeasurementStartTime.ToString("d") & " " & plftemp_MeasurementStartTime.ToString("T") & vbCrLf & iUsedSensors.ToString & " Sensors" & vbCrLf & iTimes.ToString & " Time Points"

        Me.Text = synoBex & " - " & sFileToOpen_mitPfad
        plfall_FileName = sFileToOpen_mitPfad
        plfall_bFileIsRead = True

        plfall_Init_CMS()

        plfall_Progressbar.Visible = False

        VP.Invalidate()

        Return True
    End Function

    ''' <summary>
    ''' Reads a count and checks that the bytes left can hold that many items of at least
    ''' iMinBytesPerItem bytes each.
    ''' </summary>
    Private Shared Function plftemp_ReadCount(br As BinaryReader, iMinBytesPerItem As Integer) As Int32
        Dim iCount As Int32 = br.ReadInt32
        Dim lRemaining As Long = br.BaseStream.Length - br.BaseStream.Position
        If iCount < 0 OrElse CLng(iCount) > lRemaining \ iMinBytesPerItem Then
            Throw New InvalidDataException()
        End If
        Return iCount
    End Function

End Class
