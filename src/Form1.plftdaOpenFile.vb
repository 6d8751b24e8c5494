Imports System.IO
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'plftda

    'plfmod

    Protected Friend Function plftda_OpenFile(sfile As String) As Boolean
        '1.zu öffnende Datei lesen

        'PLFMOD und PLFTDA zusammengefaßt
        If File.Exists(sfile) = False Then Return False
        Dim sFileToOpen_mitPfad As String
        sFileToOpen_mitPfad = sfile
        ' Accurate transparency stays off while the model is rebuilt; the saved face-transparency
        ' choice decides near the end whether it is switched back on.
        VP.AccurateTransparency = False

        ' Every ReadString below decodes with this encoding, so the writer must use the same one,
        ' or the part short names used for matching nodes, lines and measuring points will not
        ' compare equal.
        Dim myEncoding As Encoding = System.Text.Encoding.UTF7

        plfall_Progressbar.Visible = True
        plfall_Progressbar.Value = 0
        VP.Invalidate()
        Me.Refresh()

        'zu öffnende Datei lesen---------------------------------------------------------------------------------
        Dim binReaTest As BinaryReader
        Try
            Dim MsgCaption As String
            ' binReaTest is only assigned once File.Open succeeds, so an open failure goes
            ' straight to the outer Catch without entering the inner Finally.
            binReaTest = New BinaryReader(File.Open(sfile, FileMode.Open, FileAccess.Read), myEncoding)
            Try

                Dim MysVersion As String
                Dim Checkpoint_Int32 As Int32
                Dim Checkpoint_Bool As Boolean
                'Checkversion
                MysVersion = binReaTest.ReadString '= Version

                ' The header must equal this exact version string; any other value, including one
                ' from a different release, shows a language-dependent message and returns False
                ' before any existing model is touched.
                If MysVersion = "renlania GmbH plftda V2013.4.1.0.0.0" Then
                ElseIf plfall_iLanguage = eLanguage.Deutsch Then
                    MsgCaption = sfile & vbCrLf & "ist keine gültige *.plftda-Datei"
                    MsgBox(MsgCaption, MsgBoxStyle.Exclamation, synoBex)
                    plfall_Progressbar.Visible = False
                    Return False
                Else
                    MsgCaption = sfile & vbCrLf & "is not a valid *.plftda-file"
                    MsgBox(MsgCaption, MsgBoxStyle.Exclamation, synoBex)
                    plfall_Progressbar.Visible = False
                    Return False
                End If

                ' Clearing and resetting happen only after the version check passes, so a rejected
                ' file leaves the current scene as it was.
                VP.Entities.Clear()

                Reset_All()
                plftda_Result = New struc_plftda_Result

                plfall_iDisplayMode = eDisplaymode.plftda

                'Kopfdaten öffnen
                plfmod_Maschinenhersteller = binReaTest.ReadString
                plfmod_Maschinentyp = binReaTest.ReadString
                plfmod_Maschinennummer = binReaTest.ReadString
                plfmod_Messdatum = binReaTest.ReadString

                ' These four header values are read only to move the stream forward; each
                ' assignment is overwritten, and the real sizes come from the five max indices
                ' read later.
                Checkpoint_Bool = binReaTest.ReadBoolean 'Bauteile_ist_bearbeitbar
                Checkpoint_Int32 = binReaTest.ReadInt32 'Bauteile_Max_Index
                Checkpoint_Int32 = binReaTest.ReadInt32 'Knoten_Max_Index
                Checkpoint_Int32 = binReaTest.ReadInt32 'Lage_Max_Index

                plfmod_sngAmplification = binReaTest.ReadDouble


                ' Byte read here selects the viewport up axis after loading: 0 gives UpAxisZ, 1
                ' gives UpAxisY, and any other value leaves the current setting.
                plfall_OrientationMode = binReaTest.ReadByte

                plfall_StandardView_CameraRotationX = binReaTest.ReadDouble
                plfall_StandardView_CameraRotationY = binReaTest.ReadDouble
                plfall_StandardView_CameraRotationZ = binReaTest.ReadDouble
                plfall_StandardView_CameraRotationW = binReaTest.ReadDouble

                plfall_StandardView_CameraTargetX = binReaTest.ReadDouble
                plfall_StandardView_CameraTargetY = binReaTest.ReadDouble
                plfall_StandardView_CameraTargetZ = binReaTest.ReadDouble

                plfall_StandardView_CameraDistance = binReaTest.ReadDouble

                plfall_StandardView_ZoomOut_Perspective = binReaTest.ReadInt32
                plfall_StandardView_ZoomOut_Ortho = binReaTest.ReadInt32

                'Bauteile
                Dim iIndex As Integer
                Dim zaehler_Open As Integer
                ' Five max indices are read back to back before any array data: parts, nodes, node
                ' mapping, lines, triangles. Each array gets maxIndex + 1 elements, so 9 yields 10
                ' entries. An out-of-range value throws InvalidDataException, which ends in the
                ' outer Catch.
                Checkpoint_Int32 = plfall_ReadMaxIndex(binReaTest) 'alle Maximalwerte
                ReDim plfmod_Bauteile(Checkpoint_Int32)
                Checkpoint_Int32 = plfall_ReadMaxIndex(binReaTest) 'alle Maximalwerte
                ReDim plfmod_Knoten(Checkpoint_Int32)
                Checkpoint_Int32 = plfall_ReadMaxIndex(binReaTest) 'alle Maximalwerte
                ReDim plfmod_Knoten_Mapping(Checkpoint_Int32)
                Checkpoint_Int32 = plfall_ReadMaxIndex(binReaTest) 'alle Maximalwerte
                ReDim plfmod_Linien(Checkpoint_Int32)
                Checkpoint_Int32 = plfall_ReadMaxIndex(binReaTest) 'alle Maximalwerte

                ReDim plfmod_Triangles(Checkpoint_Int32)

                ' The backup is sized like the triangle array and filled in the same loop, keeping
                ' a copy of the triangles exactly as read from the file.
                ReDim plfmod_Triangles_Backup(Checkpoint_Int32)

                ' zaehler_Open is never assigned and so starts every loop at 0, covering every
                ' element up to the upper bound.
                For iIndex = zaehler_Open To UBound(plfmod_Bauteile)
                    plfmod_Bauteile(iIndex).Kurzname = binReaTest.ReadString
                    plfmod_Bauteile(iIndex).Langname_Deutsch = binReaTest.ReadString
                    plfmod_Bauteile(iIndex).Langname_Englisch = binReaTest.ReadString
                    plfmod_Bauteile(iIndex).colR = binReaTest.ReadByte
                    plfmod_Bauteile(iIndex).ColG = binReaTest.ReadByte
                    plfmod_Bauteile(iIndex).colB = binReaTest.ReadByte
                    plfmod_Bauteile(iIndex).bShow = binReaTest.ReadBoolean
                    plfmod_Bauteile(iIndex).bHasTriangles = False
                    ' Part number is the array index, so later lookups by index and by
                    ' iBauteilNummer agree.
                    plfmod_Bauteile(iIndex).iBauteilNummer = iIndex

                Next iIndex

                For iIndex = zaehler_Open To UBound(plfmod_Knoten)
                    plfmod_Knoten(iIndex).Nummer = binReaTest.ReadInt32
                    plfmod_Knoten(iIndex).Bauteil = binReaTest.ReadString
                    ' Stored coordinates are multiplied by 10 on load; a stored 1.5 becomes 15.
                    plfmod_Knoten(iIndex).x = binReaTest.ReadSingle * 10
                    plfmod_Knoten(iIndex).y = binReaTest.ReadSingle * 10
                    plfmod_Knoten(iIndex).z = binReaTest.ReadSingle * 10
                Next iIndex

                ' Texture coordinates get one slot per node, sized from the node array just read.
                ReDim plfmod_Knoten_Point3D_TextureCoord(UBound(plfmod_Knoten))

                ' One list per part collects the node numbers (not array indices) of the nodes
                ' whose part name equals the part's short name; the scan is nodes × parts, and a
                ' node matches every part sharing that short name.
                ReDim plftda_Bauteilknoten(plfmod_Bauteile.Length - 1)
                Dim einBauteil As List(Of Integer)
                For iIndex = 0 To plftda_Bauteilknoten.Length - 1
                    einBauteil = New List(Of Integer)
                    plftda_Bauteilknoten(iIndex) = einBauteil
                Next
                For iKnoten = 0 To plfmod_Knoten.Length - 1
                    For iBauteil = 0 To plfmod_Bauteile.Length - 1
                        'Den aktuellen Knoten am Bauteil zuweisen
                        If plfmod_Knoten(iKnoten).Bauteil = plfmod_Bauteile(iBauteil).Kurzname Then
                            plftda_Bauteilknoten(iBauteil).Add(plfmod_Knoten(iKnoten).Nummer)
                        End If
                    Next
                Next

                For iIndex = zaehler_Open To UBound(plfmod_Knoten_Mapping)

                    ' Mapping turns a node number into an index into plfmod_Knoten; measuring
                    ' points below rely on it to find their node.
                    plfmod_Knoten_Mapping(iIndex) = binReaTest.ReadInt32
                Next iIndex

                ' The file stores lines and then triangles strictly after the mapping, so this
                ' read order must not change.
                For iIndex = zaehler_Open To UBound(plfmod_Linien)
                    plfmod_Linien(iIndex).Bauteil = binReaTest.ReadString
                    plfmod_Linien(iIndex).Startknoten = binReaTest.ReadInt32
                    plfmod_Linien(iIndex).Endknoten = binReaTest.ReadInt32
                Next iIndex

                For iIndex = zaehler_Open To UBound(plfmod_Triangles)
                    plfmod_Triangles(iIndex).Bauteil = binReaTest.ReadString
                    plfmod_Triangles(iIndex).V1 = binReaTest.ReadInt32
                    plfmod_Triangles(iIndex).V2 = binReaTest.ReadInt32
                    plfmod_Triangles(iIndex).V3 = binReaTest.ReadInt32
                    plfmod_Triangles(iIndex).iPolygon = binReaTest.ReadInt32

                    plfmod_Triangles_Backup(iIndex).Bauteil = plfmod_Triangles(iIndex).Bauteil
                    plfmod_Triangles_Backup(iIndex).V1 = plfmod_Triangles(iIndex).V1
                    plfmod_Triangles_Backup(iIndex).V2 = plfmod_Triangles(iIndex).V2
                    plfmod_Triangles_Backup(iIndex).V3 = plfmod_Triangles(iIndex).V3
                    plfmod_Triangles_Backup(iIndex).iPolygon = plfmod_Triangles(iIndex).iPolygon
                Next iIndex

                'plftda aufbauen

                plftda_Result.iAnzahl_Zeitschritte = binReaTest.ReadInt32
                ' Both counts drive every later read of this section; a wrong value misaligns all
                ' data after it.
                plftda_Result.iAnzahl_Messpunkte = binReaTest.ReadInt32

                Dim plftda_MwStNr As New List(Of Integer)
                Dim plftda_BtlIndex As New List(Of Integer)
                ' Each measuring point is stored as a node number; it is mapped to a node, and the
                ' index of the first part whose short name equals that node's part is recorded in
                ' a list parallel to the measuring points.
                For iIndex = 0 To plftda_Result.iAnzahl_Messpunkte - 1
                    plftda_MwStNr.Add(binReaTest.ReadInt32)
                    Dim BtlName As String = plfmod_Knoten(plfmod_Knoten_Mapping(plftda_MwStNr.Item(iIndex))).Bauteil
                    For BtlIndex = 0 To plfmod_Bauteile.Length - 1
                        If BtlName = plfmod_Bauteile(BtlIndex).Kurzname Then
                            plftda_BtlIndex.Add(BtlIndex)
                            Exit For
                        End If
                    Next
                Next
                plftda_Result.arrMesspunkte = plftda_MwStNr
                plftda_Result.arrBauteilIndicesderMesspunkte = plftda_BtlIndex
                'Verbindungen der Messpunkte werden erzeugt

                Dim plftda_VerbindungAB As New List(Of Integer)

                ' Every unordered pair of measuring points is tested against all lines in both
                ' directions; each matching line appends the two measuring-point indices (not node
                ' numbers), so two lines joining the same pair add the pair twice.
                For von_msp = 0 To plftda_Result.arrMesspunkte.Count - 1
                    For nach_msp = von_msp To plftda_Result.arrMesspunkte.Count - 1
                        If (von_msp <> nach_msp) Then
                            For iLinie = 0 To plfmod_Linien.Length - 1
                                If (plftda_MwStNr(von_msp) = plfmod_Linien(iLinie).Startknoten And plftda_MwStNr(nach_msp) = plfmod_Linien(iLinie).Endknoten) Or (plftda_MwStNr(nach_msp) = plfmod_Linien(iLinie).Startknoten And plftda_MwStNr(von_msp) = plfmod_Linien(iLinie).Endknoten) Then
                                    plftda_VerbindungAB.Add(von_msp)
                                    plftda_VerbindungAB.Add(nach_msp)
                                End If
                            Next
                        End If
                    Next
                Next
                plftda_Result.arrMesspunktverbindungen = plftda_VerbindungAB
                plftda_Result.iMesspunktPlot = binReaTest.ReadInt32

                'Messpunktbewegungen
                Dim Messpunktbewegung As List(Of Double)
                Messpunktbewegung = New List(Of Double)
                ' Three scale factors per measuring point, in X, Y, Z order; the raw readings
                ' below use entry 3·m + axis.
                For Anzahl_Knoten = 0 To (plftda_Result.arrMesspunkte.Count * 3) - 1
                    Messpunktbewegung.Add(binReaTest.ReadDouble)
                Next
                plftda_Result.dSkalierung = Messpunktbewegung

                ' Group count is a single byte, so at most 255 groups; the two Original lists are
                ' fields shared across loads and are emptied first so that they only hold this
                ' file's raw values.
                plftda_Result.Verschiebegruppen_bAnzahl = binReaTest.ReadByte
                plftda_arrVerschiebedaten_Original.Clear()
                plftda_arrMesspunktverlagerungen_Original.Clear()

                Dim arrDurchnitt As New List(Of struc_plftda_Verschiebegruppe)
                If plftda_Result.Verschiebegruppen_bAnzahl > 0 Then

                    For iverschiebung = 0 To plftda_Result.Verschiebegruppen_bAnzahl - 1
                        Dim Durchnitt As New struc_plftda_Verschiebegruppe
                        Durchnitt.Verschiebegruppen_bAnzahlBauteile = binReaTest.ReadByte
                        Durchnitt.Verschiebegruppen_bVerschiebungX = binReaTest.ReadByte
                        Durchnitt.Verschiebegruppen_bVerschiebungY = binReaTest.ReadByte
                        Durchnitt.Verschiebegruppen_bVerschiebungZ = binReaTest.ReadByte

                        ' Raw bytes are kept flat per group: count, X, Y, Z flags, then that many
                        ' part numbers.
                        plftda_arrVerschiebedaten_Original.Add(Durchnitt.Verschiebegruppen_bAnzahlBauteile)
                        plftda_arrVerschiebedaten_Original.Add(Durchnitt.Verschiebegruppen_bVerschiebungX)
                        plftda_arrVerschiebedaten_Original.Add(Durchnitt.Verschiebegruppen_bVerschiebungY)
                        plftda_arrVerschiebedaten_Original.Add(Durchnitt.Verschiebegruppen_bVerschiebungZ)

                        Dim arrNummern_Bauteile As New List(Of Byte)
                        For iBauteil = 0 To Durchnitt.Verschiebegruppen_bAnzahlBauteile - 1
                            Dim lBauteil As Byte
                            lBauteil = binReaTest.ReadByte
                            arrNummern_Bauteile.Add(lBauteil)
                            plftda_arrVerschiebedaten_Original.Add(lBauteil)
                        Next
                        Durchnitt.Verschiebegruppen_arrNummernBauteile = arrNummern_Bauteile
                        arrDurchnitt.Add(Durchnitt)
                    Next
                End If
                plftda_Result.Verschiebegruppen = arrDurchnitt

                Dim arrStartverschiebung As New List(Of Single)
                If plftda_Result.Verschiebegruppen.Count > 0 Then
                    ' Three start shifts per group, read only when at least one group exists.
                    For iarrMesspunktverlagerungen = 0 To 3 * plftda_Result.Verschiebegruppen.Count - 1
                        arrStartverschiebung.Add(binReaTest.ReadSingle)
                    Next
                End If
                plftda_Result.arrStartverschiebungen = arrStartverschiebung

                'Zeitschritte
                Dim arrZeiten As New List(Of Single)
                For Zeitmsakzeptz = 0 To plftda_Result.iAnzahl_Zeitschritte - 1
                    arrZeiten.Add(binReaTest.ReadSingle)
                Next
                plftda_Result.Zeit = arrZeiten

                'Verschiebewerte
                If plftda_Result.Verschiebegruppen_bAnzahl > 0 Then

                    Dim arrVerschiebewerte As New List(Of Single)
                    Dim iAnzahlVerschiebewerte As Integer = 0
                    For iverschiebung = 0 To plftda_Result.Verschiebegruppen_bAnzahl - 1
                        ' Only flags equal to 1 count. Two groups, the first with X and Z, the
                        ' second with Y, give 3 values per time step; with 50 time steps, 150
                        ' singles follow.
                        If plftda_Result.Verschiebegruppen(iverschiebung).Verschiebegruppen_bVerschiebungX = 1 Then iAnzahlVerschiebewerte += 1
                        If plftda_Result.Verschiebegruppen(iverschiebung).Verschiebegruppen_bVerschiebungY = 1 Then iAnzahlVerschiebewerte += 1
                        If plftda_Result.Verschiebegruppen(iverschiebung).Verschiebegruppen_bVerschiebungZ = 1 Then iAnzahlVerschiebewerte += 1
                    Next
                    plftda_Result.iAnzahlVerschiebewerte = iAnzahlVerschiebewerte
                    ' With no flagged axis nothing is read and Verschiebewerte keeps whatever the
                    ' new result structure holds.
                    If iAnzahlVerschiebewerte > 0 Then
                        For iZeitschritt = 0 To (iAnzahlVerschiebewerte * plftda_Result.iAnzahl_Zeitschritte) - 1
                            arrVerschiebewerte.Add(binReaTest.ReadSingle)
                        Next
                        plftda_Result.Verschiebewerte = arrVerschiebewerte
                    End If
                End If

                'Messwertverläufe
                Dim temp As Double
                Dim L_MaxMsp As Double = Double.MinValue
                Dim L_MinMsp As Double = Double.MaxValue
                Dim arrMesspunktverlagerungen As New List(Of Single)
                Dim gelesenMesspunktverlagerungen As UInt16
                ' Readings are grouped per measuring point as all X time steps, then all Y, then
                ' all Z; with T time steps the value of point m, axis a, step t sits at index m·3T
                ' + a·T + t, e.g. T = 100, m = 2, Y, t = 5 gives 705.
                For iMsp = 0 To plftda_Result.iAnzahl_Messpunkte - 1
                    'a)X-Werte
                    For Zeitschritt = 0 To plftda_Result.iAnzahl_Zeitschritte - 1
                        gelesenMesspunktverlagerungen = binReaTest.ReadUInt16
                        ' 32768 is an Integer literal, so the subtraction is signed: raw 33768
                        ' gives +1000 and raw 0 gives −32768, then times the point's axis scale.
                        temp = (gelesenMesspunktverlagerungen - 32768) * plftda_Result.dSkalierung((3 * iMsp) + 0)
                        arrMesspunktverlagerungen.Add(temp)
                        If (temp > L_MaxMsp) Then L_MaxMsp = temp
                        If (temp < L_MinMsp) Then L_MinMsp = temp
                        ' Unscaled UInt16 values are kept in file order alongside the scaled ones.
                        plftda_arrMesspunktverlagerungen_Original.Add(gelesenMesspunktverlagerungen)
                    Next
                    'b)Y-Werte
                    For Zeitschritt = 0 To plftda_Result.iAnzahl_Zeitschritte - 1
                        gelesenMesspunktverlagerungen = binReaTest.ReadUInt16
                        temp = (gelesenMesspunktverlagerungen - 32768) * plftda_Result.dSkalierung((3 * iMsp) + 1)
                        arrMesspunktverlagerungen.Add(temp)
                        If (temp > L_MaxMsp) Then L_MaxMsp = temp
                        If (temp < L_MinMsp) Then L_MinMsp = temp
                        plftda_arrMesspunktverlagerungen_Original.Add(gelesenMesspunktverlagerungen)
                    Next
                    'c)Z-Werte
                    For Zeitschritt = 0 To plftda_Result.iAnzahl_Zeitschritte - 1
                        gelesenMesspunktverlagerungen = binReaTest.ReadUInt16
                        temp = (gelesenMesspunktverlagerungen - 32768) * plftda_Result.dSkalierung((3 * iMsp) + 2)
                        arrMesspunktverlagerungen.Add(temp)
                        If (temp > L_MaxMsp) Then L_MaxMsp = temp
                        If (temp < L_MinMsp) Then L_MinMsp = temp
                        plftda_arrMesspunktverlagerungen_Original.Add(gelesenMesspunktverlagerungen)
                    Next
                Next iMsp

                ' The amplitude is the larger absolute value of the overall maximum and minimum
                ' across all points and axes; with max 0.6 and min −0.9 it is 0.9.
                Dim L_Schwingungsamplitude As Double 'Schwingungsamplitude
                'a) Ermittlung der größeren Schwingungsamplitude (positiv/negativ)
                If Math.Abs(L_MaxMsp) >= Math.Abs(L_MinMsp) Then
                    L_Schwingungsamplitude = Math.Abs(L_MaxMsp)
                End If
                If Math.Abs(L_MaxMsp) < Math.Abs(L_MinMsp) Then
                    L_Schwingungsamplitude = Math.Abs(L_MinMsp)
                End If


                'b) Normierung aller Messpunktverlagerungen
                For zeitschritt = 0 To arrMesspunktverlagerungen.Count - 1
                    ' Dividing by that amplitude maps every reading into −1 to 1; the amplitude
                    ' itself is kept so the real values can be recovered.
                    arrMesspunktverlagerungen.Item(zeitschritt) = (arrMesspunktverlagerungen.Item(zeitschritt)) / L_Schwingungsamplitude
                Next zeitschritt
                plftda_Result.arrMesspunktverlagerungen = arrMesspunktverlagerungen
                plftda_Result.dSchwingungsamplitude = L_Schwingungsamplitude

                binReaTest.Close()


                ' Exit Try leaves the block normally; Finally still runs here, on the early
                ' Returns and on exceptions, so the reader is disposed on every path.
                Exit Try
            Finally
                If binReaTest IsNot Nothing Then
                    TryCast(binReaTest, IDisposable).Dispose()
                End If
            End Try
        Catch ex As Exception
            ' Any exception, a truncated file (end of stream), a failed size check or an access
            ' error, lands here with the same message; Reset_All may already have run, so the
            ' previous model is gone.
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

        ' Progress and repaint between the expensive steps keep the window responsive and show how
        ' far loading has got.
        plfall_Progressbar.Value = 20
        VP.Invalidate()
        Me.Refresh()

        '6. Transparenz ausschalten
        Dim L_iTransparentFaces As eTransparentFaces = plftda_iTransparentFaces
        plftda_iTransparentFaces = eTransparentFaces._0_No_Transparency
        '7. Projektion einstellen

        If plfall_OrientationMode = 0 Then
            VP.OrientationMode = orientationType.UpAxisZ
        End If
        If plfall_OrientationMode = 1 Then
            VP.OrientationMode = orientationType.UpAxisY
        End If


        ' Polygon list is built, triangles are merged, and the polygon list is built a second time
        ' after the merge step; this order must be kept.
        plfmod_Erzeugung_Polygonliste()
        plfmod_Zusammenfassung_Dreiecke()
        plfmod_Erzeugung_Polygonliste()


        plfall_Progressbar.Value = 50
        VP.Invalidate()
        Me.Refresh()

        ' Sized from the triangle count as it stands after those calls, three entries per
        ' triangle: 1000 triangles give indices 0 to 2999.
        ReDim plfmod_VBOData((plfmod_Triangles.Length * 3) - 1)

        plfmod_Normalenmittlung()

        plfall_Progressbar.Value = 100
        VP.Invalidate()
        Me.Refresh()

        ' First display happens while transparency is off; only modes 0 and 2 trigger a follow-up
        ' call, any other mode keeps the state left by the first display.
        plfmod_ShowResults_FirstTime()
        plftda_iTransparentFaces = L_iTransparentFaces
        If plftda_iTransparentFaces = eTransparentFaces._0_No_Transparency Then
            plfmod_NoTranparency()
        End If
        If plftda_iTransparentFaces = eTransparentFaces._2_Transparency Then
            plfmod_AccurateTransparency()
        End If

        plfall_Erzeugung_Toolbars(False)
        plfall_Activate_UserButtons(True, True, True, True, True, True, True)
        TSM_plftda_GroupsChecked = True
        TSM_plftda_VibrationSignalsChecked = True

        ' Group and vibration windows are shown only if hidden; the layout is recalculated only
        ' when the vibration window is newly shown.
        If Not Form_Groups.Visible = True Then
            Form_Groups.Show(Me)
            Form_Groups.TopLevel = True
        End If
        If Not FormVibration.Visible = True Then
            FormVibration.Show(Me)
            FormVibration.TopLevel = True
            FormGroesse_geaendert()
        End If

        ' File descriptions are built from the four header strings in both languages.
        plfall_Dateibeschreibung_Deutsch = ("Hersteller: " & plfmod_Maschinenhersteller) & vbCrLf & ("Typ: " & plfmod_Maschinentyp) & vbCrLf & ("Nummer: " & plfmod_Maschinennummer) & vbCrLf & ("Datum: " & plfmod_Messdatum)
        plfall_Dateibeschreibung_Englisch = "Manufacturer: " & plfmod_Maschinenhersteller & vbCrLf & "Type: " & plfmod_Maschinentyp & vbCrLf & "No: " & plfmod_Maschinennummer & vbCrLf & "Date: " & plfmod_Messdatum

        ' Window title names the file only when at least one measuring point was read.
        If plftda_Result.arrMesspunkte.Count > 0 Then
            Me.Text = synoBex & " - " & sFileToOpen_mitPfad
        End If
        ' The file counts as read and the context menus are initialised only after everything
        ' above has finished.
        plfall_bFileIsRead = True

        plfall_Init_CMS()

        plfall_Progressbar.Visible = False

        VP.Invalidate()

        Return True
    End Function

    ''' <summary>
    ''' Each array element needs at least one byte, so a max index not smaller than the bytes left
    ''' cannot fit and throws; with 100 bytes left, 100 (101 elements) fails and 99 passes. Negative
    ''' values skip this check, and −1 gives an empty array.
    ''' </summary>
    Private Shared Function plfall_ReadMaxIndex(reader As BinaryReader) As Int32
        Dim maxIndex As Int32 = reader.ReadInt32
        Dim remaining As Long = reader.BaseStream.Length - reader.BaseStream.Position
        If maxIndex >= 0 AndAlso maxIndex >= remaining Then
            Throw New InvalidDataException()
        End If
        Return maxIndex
    End Function


End Class
