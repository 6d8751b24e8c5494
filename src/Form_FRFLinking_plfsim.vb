' Lets the user link each named result to a frequency and one or more directions (X, Y, Z) in the
' grid DGLINK, and writes those links back into arrays shared on Form1. On load the grid is filled
' from Form1.pla_arrResults, with the frequency parsed from the name and the direction taken from
' matching entries in plfall_ResultLinks, or in plfmod mode from plfmod_Results. OK and Refresh
' both run ApplyChanges, which rebuilds plfall_ResultLinks from the grid rows, and then redraw
' through FormFRF.plfall_ZeichneFRF. Auto detect moves each row's frequency to the nearest local
' maximum of the matching relative curve. Window size and position are kept in
' Form1.Position_FormFRFLinking between openings.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports System.Windows.Forms.DataVisualization.Charting

Public Class Form_FRFLinking_plfsim

    ''' <summary>
    ''' Grid columns are: 0 name, 1 frequency, 2 direction letters, 3 individual gain (plfmod only).
    ''' Each early Exit Sub below also skips the window placement at the end, so the form then opens
    ''' at its designer size.
    ''' </summary>
    Private Sub Form_FRFLinking_plfsim_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Icon = Form1.Icon

        Dim plfsim_dFrequency As Double
        Dim plfsim_sLinkDirection As String
        Dim k As Integer
        Dim j As Integer
        Dim i As Integer

        'Aut Detect Button erst zulassen, wnen Berechnung war
        CB_AutoDetect.Enabled = False


        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.pla Or Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsim Then

            CB_AutoDetect.Enabled = True


            If Form1.pla_arrResults Is Nothing Then Exit Sub

            'Bisschen Werkzeug, um das Array mit Ergebnissen zu testen...
            If UBound(Form1.pla_arrResults) < 0 Then Exit Sub



            ' One grid row per result, so row k always corresponds to pla_arrResults(k).
            DGLINK.Rows.Clear()

            'Datagrid mit Zeilen zur Erzeugung des Results Array füllen
            DGLINK.Rows.Add(UBound(Form1.pla_arrResults) + 1)

            'Eigenschaften aus Form1.plfall_ResultLinks auslesen und in Datagrid eintragen
            'Variable
            Dim plfsim_sResult As String

            For k = 0 To UBound(Form1.pla_arrResults) 'Alle Resultate

                'Frequenz auslesen
                plfsim_sResult = Trim(Form1.pla_arrResults(k).Name)
                plfsim_dFrequency = 0.0
                plfsim_sLinkDirection = ""

                ' The frequency is read only from names containing "HZ" that split on single
                ' spaces into exactly two parts. "12.5 Hz" gives 12.5 from the first part. "Hz
                ' 12,5" falls through to the second part, which is tried first with commas as dots
                ' and then with dots as commas. Names like "12.5Hz" or "at 12.5 Hz" keep 0.
                If InStr(UCase(plfsim_sResult), "HZ") > 0 Then
                    Dim plfmod_Res As String()
                    plfmod_Res = Split(plfsim_sResult, " ")

                    If UBound(plfmod_Res) = 1 Then

                        If IsNumeric(plfmod_Res(0)) Then

                            plfsim_dFrequency = CDbl(plfmod_Res(0))

                        Else

                            If IsNumeric(Replace(plfmod_Res(1), ",", ".")) Then

                                plfsim_dFrequency = CDbl(Replace(plfmod_Res(1), ",", "."))


                            Else
                                If IsNumeric(Replace(plfmod_Res(1), ".", ",")) Then

                                    plfsim_dFrequency = CDbl(Replace(plfmod_Res(1), ".", ","))

                                End If

                            End If

                        End If

                    End If

                End If

                ' The whole link array is scanned without an early exit, so if several links share
                ' the name, the last match sets the direction. Names are compared trimmed and
                ' case-insensitively. plfall_ResultLinks must be allocated for .Length to work.
                For j = 0 To Form1.plfall_ResultLinks.Length - 1 'Alle Links

                    If UCase(Trim(Form1.plfall_ResultLinks(j).ResultName)) = UCase(Trim(plfsim_sResult)) Then

                        plfsim_sLinkDirection = ""
                        ' Letters are appended in X, Y, Z order, e.g. bx and bz give "XZ". The
                        ' empty string means the result is unlinked.
                        If Form1.plfall_ResultLinks(j).bx Then plfsim_sLinkDirection &= "X"
                        If Form1.plfall_ResultLinks(j).by Then plfsim_sLinkDirection &= "Y"
                        If Form1.plfall_ResultLinks(j).bz Then plfsim_sLinkDirection &= "Z"


                    End If

                Next j


                'Datagrid füllen
                DGLINK.Rows(k).Cells(0).Value = plfsim_sResult
                ' An unparsed frequency shows as "0".
                DGLINK.Rows(k).Cells(1).Value = CStr(plfsim_dFrequency)
                DGLINK.Rows(k).Cells(2).Value = plfsim_sLinkDirection

                'Wenn nicht verlinkt, vorab mit Standardwerten füllen, um den Benutzer zu unterstützen
                If CStr(DGLINK.Rows(k).Cells(2).Value) = "" Then
                    If UCase(CStr(DGLINK.Rows(k).Cells(0).Value)) = "FX" Then DGLINK.Rows(k).Cells(2).Value = "X"
                    If UCase(CStr(DGLINK.Rows(k).Cells(0).Value)) = "FY" Then DGLINK.Rows(k).Cells(2).Value = "Y"
                    If UCase(CStr(DGLINK.Rows(k).Cells(0).Value)) = "FZ" Then DGLINK.Rows(k).Cells(2).Value = "Z"
                End If



            Next k


            ' With more than three rows, the cursor starts on the direction cell of the fourth
            ' row.
            If DGLINK.Rows.Count > 3 Then
                Dim Column As Integer = 2
                Dim Row As Integer = 3
                DGLINK.CurrentCell = DGLINK(Column, Row)
            End If

        End If


        ' In plfmod mode the grid mirrors plfmod_Results row by row, including the gain in column
        ' 3. ApplyChanges relies on this same row order when writing back.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then

            If Form1.plfmod_Results.Length < 1 Then Exit Sub

            DGLINK.Rows.Clear()

            'Datagrid mit Zeilen zur Erzeugung des Results Array füllen
            DGLINK.Rows.Add(Form1.plfmod_Results.Length)

            'Eigenschaften aus Form1.plfall_ResultLinks auslesen und in Datagrid eintragen
            'Variable
            Dim plfsim_Direction As String

            For i = 0 To Form1.plfmod_Results.Length - 1



                'Richtungen auslesen
                plfsim_Direction = ""
                ' The string is empty here, so assigning instead of appending still yields the
                ' letters in X, Y, Z order.
                If Form1.plfmod_Results(i).bDirectionX Then plfsim_Direction = "X"
                If Form1.plfmod_Results(i).bDirectionY Then plfsim_Direction &= "Y"
                If Form1.plfmod_Results(i).bDirectionZ Then plfsim_Direction &= "Z"

                'Datagrid füllen
                DGLINK.Rows(i).Cells(0).Value = Trim(Form1.plfmod_Results(i).Name)
                DGLINK.Rows(i).Cells(1).Value = CStr(Form1.plfmod_Results(i).Resonanzstelle_Hz)
                DGLINK.Rows(i).Cells(2).Value = plfsim_Direction
                DGLINK.Rows(i).Cells(3).Value = CStr(Form1.plfmod_Results(i).Individuelle_Verstaerkung)


            Next

        End If



        ' Geometry saved by FormClosing is restored as is. Otherwise the form starts at its
        ' minimum size, centred on its parent, and is then widened and heightened so the OK button
        ' fits with plfall_WindowMargin to the right and below.
        With Form1
            If .Position_FormFRFLinking.IsValid Then


                'Größe und Position übernehmen
                Me.Width = .Position_FormFRFLinking.Width
                Me.Height = .Position_FormFRFLinking.Height
                Me.Location = New System.Drawing.Point(.Position_FormFRFLinking.Left, .Position_FormFRFLinking.Top)
                StartPosition = Windows.Forms.FormStartPosition.Manual

            Else
                'Setzen auf minimale Größe
                Me.Width = MinimumSize.Width
                Me.Height = MinimumSize.Height
                StartPosition = Windows.Forms.FormStartPosition.CenterParent

                'Jetzt den Formtt entsprechend den relativ groben Vorgaben groß genug machen, dass die Buttons reinpassen (AutoSize kann nicht eingesetzt werden)
                Me.ClientSize = New System.Drawing.Size(CB_OK.Location.X + CB_OK.Width + .plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + .plfall_WindowMargin)
                ' The enlarged size becomes the minimum, so the user cannot shrink the window past
                ' the OK button.
                Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Closing here fires FormClosing, so the window geometry is saved after the changes are
    ''' applied and drawn.
    ''' </summary>
    Private Sub CB_Apply_Click(sender As Object, e As EventArgs) Handles CB_OK.Click


        ApplyChanges()

        FormFRF.plfall_ZeichneFRF()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds plfall_ResultLinks from scratch out of complete grid rows, meaning rows whose name,
    ''' frequency and direction are all non-empty. Slot 0 always holds a default entry, and the
    ''' links start at index 1. Example: 5 rows with 3 complete give an array of 6, filled at 1 to
    ''' 3. i ends at 4, and the trim keeps indices 0 to 3. Cell 1 of a complete row must convert
    ''' with CDbl.
    ''' </summary>
    Sub ApplyChanges()

        ReDim Form1.plfall_ResultLinks(DGLINK.Rows.Count)

        'plfall_ResultLinks mit dem gleichbenannten Array bekannter Eigenschaften überschreiben
        Dim i As Integer
        'Variable
        Dim tmpLE As Form1.plfall_ResultLink
        Dim i_Index As Integer

        tmpLE = Nothing
        ' Slot 0 is deliberately left as the default value of the structure.
        Form1.plfall_ResultLinks(0) = tmpLE

        i = 1
        For i_Index = 0 To DGLINK.Rows.Count - 1

            If Not CStr(DGLINK.Rows(i_Index).Cells(0).Value) = "" And
               Not CStr(DGLINK.Rows(i_Index).Cells(1).Value) = "" And
               Not CStr(DGLINK.Rows(i_Index).Cells(2).Value) = "" Then

                'Variable
                Dim plfall_ResultLink_temp As Form1.plfall_ResultLink
                plfall_ResultLink_temp = Nothing

                plfall_ResultLink_temp.ResultName = CStr(DGLINK.Rows(i_Index).Cells(0).Value)
                plfall_ResultLink_temp.Frequency = CDbl(DGLINK.Rows(i_Index).Cells(1).Value)

                'Variable
                Dim sTemp As String
                ' A letter anywhere in the cell sets its flag, so "zx" sets bz and bx. Other
                ' characters are ignored.
                sTemp = UCase(CStr(DGLINK.Rows(i_Index).Cells(2).Value))
                plfall_ResultLink_temp.bx = False
                plfall_ResultLink_temp.by = False
                plfall_ResultLink_temp.bz = False

                If InStr(sTemp, "X") > 0 Then plfall_ResultLink_temp.bx = True
                If InStr(sTemp, "Y") > 0 Then plfall_ResultLink_temp.by = True
                If InStr(sTemp, "Z") > 0 Then plfall_ResultLink_temp.bz = True


                Form1.plfall_ResultLinks(i) = plfall_ResultLink_temp

                i += 1

            End If

        Next

        'Unbelegte Elemente aus Form1.plfall_ResultLinks() rausschmeißen
        ReDim Preserve Form1.plfall_ResultLinks(i - 1)

        ' In plfmod mode, complete rows are also written back into plfmod_Results at the same
        ' index. Incomplete rows leave their entry unchanged. The cell in column 3 must convert
        ' with CSng.
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then

            For i_Index = 0 To DGLINK.Rows.Count - 1

                If Not CStr(DGLINK.Rows(i_Index).Cells(0).Value) = "" And
                    Not CStr(DGLINK.Rows(i_Index).Cells(1).Value) = "" And
                    Not CStr(DGLINK.Rows(i_Index).Cells(2).Value) = "" Then


                    Form1.plfmod_Results(i_Index).Name = CStr(DGLINK.Rows(i_Index).Cells(0).Value)
                    Form1.plfmod_Results(i_Index).Resonanzstelle_Hz = CSng(DGLINK.Rows(i_Index).Cells(1).Value)

                    'Variable
                    Dim sTemp As String
                    sTemp = UCase(CStr(DGLINK.Rows(i_Index).Cells(2).Value))
                    Form1.plfmod_Results(i_Index).bDirectionX = False
                    Form1.plfmod_Results(i_Index).bDirectionY = False
                    Form1.plfmod_Results(i_Index).bDirectionZ = False

                    If InStr(sTemp, "X") > 0 Then Form1.plfmod_Results(i_Index).bDirectionX = True
                    If InStr(sTemp, "Y") > 0 Then Form1.plfmod_Results(i_Index).bDirectionY = True
                    If InStr(sTemp, "Z") > 0 Then Form1.plfmod_Results(i_Index).bDirectionZ = True


                    Form1.plfmod_Results(i_Index).Individuelle_Verstaerkung = CSng(DGLINK.Rows(i_Index).Cells(3).Value)


                End If

            Next

            'Auch dieeBerechnungen neu durchführen
            If Form1.plfall_AnimationRunning = False Then

                ' Results are recomputed from frame 0 only while no animation is running.
                Form1.plfall_iFrameNumber = 0
                Form1.plfmod_ShowResults_perFrame()

            End If

        End If

    End Sub

    Private Sub CB_Refresh_Click(sender As Object, e As EventArgs) Handles CB_Refresh.Click
        Refresh_FRF_Links()
    End Sub

    ''' <summary>
    ''' Public entry used by the Refresh button and at the end of auto detect to store the grid and
    ''' redraw.
    ''' </summary>
    Public Sub Refresh_FRF_Links()

        ApplyChanges()

        FormFRF.plfall_ZeichneFRF()
    End Sub

    ''' <summary>
    ''' For each row, the start frequency is read again from the name, not from column 1. Repeated
    ''' runs therefore always start from the same point. Only the first direction letter is used,
    ''' e.g. "XZ" searches the X curve.
    ''' </summary>
    Private Sub CB_AutoDetect_Click(sender As Object, e As EventArgs) Handles CB_AutoDetect.Click

        'Variable
        Dim sResultName As String
        Dim sResultDirection As String
        Dim dStartFrequency As Double
        Dim dResultFrequency As Double
        Dim j As Integer

        sResultName = ""
        sResultDirection = ""
        dStartFrequency = 0.0
        dResultFrequency = 0.0

        For j = 0 To DGLINK.Rows.Count - 1


            sResultName = UCase(CStr(DGLINK.Rows(j).Cells(0).Value))

            sResultDirection = UCase(CStr(DGLINK.Rows(j).Cells(2).Value))
            sResultDirection = Strings.Left(sResultDirection, 1)

            If sResultName.Contains("HZ") Then

                'Frequenz aus Name auslesen
                sResultName = Replace(Trim(Replace(sResultName, "HZ", "")), ",", ".")
                ' The name is parsed with the invariant culture after "HZ" is removed and commas
                ' become dots. "12,5 Hz" is upper-cased to "12,5 HZ", becomes "12.5" and gives
                ' 12.5. Rows whose name has no "HZ", fails to parse, or has no direction keep
                ' their frequency.
                If Not Double.TryParse(sResultName, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dStartFrequency) Then
                    sResultName = ""
                    dStartFrequency = 0.0
                End If

            Else

                sResultName = ""
                dStartFrequency = 0.0

            End If

            If Not sResultName = "" And Not sResultDirection = "" Then

                'Optimale Resonanzfrequenz suchen
                'Ich denke mal hier braucht es den Progress Balken nicht
                DGLINK.Rows(j).Cells(1).Value = Format(Find_Frequency_of_Local_Maximum(sResultDirection, dStartFrequency), "0.00")

            End If
        Next

        ' The grid is stored and redrawn once, after all rows are updated.
        Refresh_FRF_Links()
    End Sub
    ''' <summary>
    ''' Hill climb on the relative curve for sDirection. It first takes the sample of plfall_arrFREQ
    ''' nearest to dStartFrequency, where the first of equal distances wins. It then walks uphill
    ''' and returns the frequency at the top. plfall_arrFREQ and the curve arrays are indexed
    ''' together, so they must be non-empty and of equal length. Example: FREQ [10,20,30,40] with
    ''' curve [1,3,5,4] and start 22 pick index 1. Since 1 &lt; 3 the walk goes right, passes 5,
    ''' stops at 4 and returns 30.
    ''' </summary>
    Public Function Find_Frequency_of_Local_Maximum(sDirection As String, dStartFrequency As Double) As Double

        Dim dResultFrequency As Double

        Dim iDirection As Integer
        Dim i As Integer
        Dim d_diff As Double
        Dim d_diffMin As Double
        Dim i_ClosestValue As Integer
        Dim gv_last As Double

        iDirection = 0
        dResultFrequency = dStartFrequency
        gv_last = Double.MinValue

        d_diffMin = Double.MaxValue
        i_ClosestValue = -1

        'Finden der richtigen Stelle im FRF array
        For i = 0 To Form1.plfall_arrFREQ.Length - 1

            d_diff = Math.Abs(Form1.plfall_arrFREQ(i) - dStartFrequency)

            If d_diff < d_diffMin Then

                d_diffMin = Math.Abs(Form1.plfall_arrFREQ(i) - dStartFrequency)
                i_ClosestValue = i

            End If

        Next i


        ' A nearest index of 0 has no left neighbour, so the walk can only go right.
        If i_ClosestValue <= 0 Then
            'Es geht garnicht nach links, also erst mal in Richtung nach rechts schauen
            i_ClosestValue = 0
            iDirection = 1
        End If

        If i_ClosestValue > Form1.plfall_arrFREQ.Length - 1 Then
            'Es geht nur nach links, also erst mal in Richtung nach links schauen
            i_ClosestValue = Form1.plfall_arrFREQ.Length - 1
            iDirection = -1
        End If

        ' The slope toward the left neighbour decides the way: rising from the left means walk
        ' right, otherwise walk left. Equal neighbours also go left.
        If i_ClosestValue > 0 Then
            Select Case UCase(sDirection)
                Case "X"
                    If Form1.plfall_arrGXXREL(i_ClosestValue - 1) < Form1.plfall_arrGXXREL(i_ClosestValue) Then
                        iDirection = 1
                    Else
                        iDirection = -1
                    End If
                Case "Y"
                    If Form1.plfall_arrGYYREL(i_ClosestValue - 1) < Form1.plfall_arrGYYREL(i_ClosestValue) Then
                        iDirection = 1
                    Else
                        iDirection = -1
                    End If
                Case "Z"
                    If Form1.plfall_arrGZZREL(i_ClosestValue - 1) < Form1.plfall_arrGZZREL(i_ClosestValue) Then
                        iDirection = 1
                    Else
                        iDirection = -1
                    End If
            End Select
        End If

        ' The walk starts from the value at the nearest sample. For any direction other than X, Y
        ' or Z no case matches, no walk happens, and the nearest sample frequency is returned.
        Select Case UCase(sDirection)
            Case "X"
                gv_last = Form1.plfall_arrGXXREL(i_ClosestValue)
            Case "Y"
                gv_last = Form1.plfall_arrGYYREL(i_ClosestValue)
            Case "Z"
                gv_last = Form1.plfall_arrGZZREL(i_ClosestValue)
        End Select

        'Find local max
        If iDirection <> 0 Then

            'Richtung, die wir ginge, wäre nach links oder rechts...

            Select Case UCase(sDirection)
                Case "X"


                    If iDirection = 1 Then

                        For i_ClosestValue = i_ClosestValue + 1 To Form1.plfall_arrGXXREL.Length - 1

                            ' Using >= lets the walk cross flat stretches, so on a plateau the
                            ' result is its far end in the walking direction. At the first drop
                            ' the index steps back one sample to the peak.
                            If Form1.plfall_arrGXXREL(i_ClosestValue) >= gv_last Then
                                gv_last = Form1.plfall_arrGXXREL(i_ClosestValue)
                            Else
                                i_ClosestValue = i_ClosestValue - 1
                                Exit For
                            End If

                        Next i_ClosestValue

                    Else

                        For i_ClosestValue = i_ClosestValue - 1 To 0 Step -1

                            If Form1.plfall_arrGXXREL(i_ClosestValue) >= gv_last Then
                                gv_last = Form1.plfall_arrGXXREL(i_ClosestValue)
                            Else
                                i_ClosestValue = i_ClosestValue + 1
                                Exit For
                            End If

                        Next i_ClosestValue

                    End If
                Case "Y"

                    If iDirection = 1 Then

                        For i_ClosestValue = i_ClosestValue + 1 To Form1.plfall_arrGYYREL.Length - 1

                            If Form1.plfall_arrGYYREL(i_ClosestValue) >= gv_last Then
                                gv_last = Form1.plfall_arrGYYREL(i_ClosestValue)
                            Else
                                i_ClosestValue = i_ClosestValue - 1
                                Exit For
                            End If

                        Next i_ClosestValue

                    Else

                        For i_ClosestValue = i_ClosestValue - 1 To 0 Step -1

                            If Form1.plfall_arrGYYREL(i_ClosestValue) >= gv_last Then
                                gv_last = Form1.plfall_arrGYYREL(i_ClosestValue)
                            Else
                                i_ClosestValue = i_ClosestValue + 1
                                Exit For
                            End If

                        Next i_ClosestValue

                    End If


                Case "Z"

                    If iDirection = 1 Then

                        For i_ClosestValue = i_ClosestValue + 1 To Form1.plfall_arrGZZREL.Length - 1

                            If Form1.plfall_arrGZZREL(i_ClosestValue) >= gv_last Then
                                gv_last = Form1.plfall_arrGZZREL(i_ClosestValue)
                            Else
                                i_ClosestValue = i_ClosestValue - 1
                                Exit For
                            End If

                        Next i_ClosestValue

                    Else


                        For i_ClosestValue = i_ClosestValue - 1 To 0 Step -1

                            If Form1.plfall_arrGZZREL(i_ClosestValue) >= gv_last Then
                                gv_last = Form1.plfall_arrGZZREL(i_ClosestValue)
                            Else
                                i_ClosestValue = i_ClosestValue + 1
                                Exit For
                            End If

                        Next i_ClosestValue

                    End If
            End Select

        End If

        ' A For loop that ends without Exit For leaves its counter one step past the range: Length
        ' when walking right, -1 when walking left. These clamps bring it back to the last or
        ' first sample.
        If i_ClosestValue < 0 Then i_ClosestValue = 0
        If i_ClosestValue > Form1.plfall_arrFREQ.Length - 1 Then i_ClosestValue = Form1.plfall_arrFREQ.Length - 1

        dResultFrequency = Form1.plfall_arrFREQ(i_ClosestValue)


        Return dResultFrequency

    End Function


    ''' <summary>
    ''' Escape closes without applying changes, but FormClosing still saves the window geometry.
    ''' </summary>
    Private Sub Form_FRFLinking_plfsim_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Close()

        End If

    End Sub

    Private Sub Form_FRFLinking_plfsim_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'Ermitteln des CLientsize nach Erstellung - NUR DANN BEI SHOWN kürzen - NICHT BEI RESIZE
        'denn da hat man Probleme bei Bumerang angucken und unten am Rand zu langsam wieder .. FALL TRETEN

        'Schauen, dass es jetzt auch physisch in die gewünsche Größe passt und die Buttons sichtbar sind
        With Form1
            ' After the form is shown, the client area is checked again. If it is too small for
            ' the OK button plus margin, it is enlarged and the new outer size becomes the
            ' minimum. Per the existing comment, this is done only here and not on Resize.
            If Me.ClientSize.Width < CB_OK.Location.X + CB_OK.Width + .plfall_WindowMargin Or _
               Me.ClientSize.Height < CB_OK.Location.Y + CB_OK.Height + .plfall_WindowMargin Then

                'Breite des Buttons hinter der Position - mm weniger Abstand vom Rand
                Me.ClientSize = New System.Drawing.Size(CB_OK.Location.X + CB_OK.Width + .plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + .plfall_WindowMargin) 'OK Button unten Rechts
                'Minimale Größe auf ..
                Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
                'Je nach dem auf die Minimale Größe setzen - Sonst gibt es Darstellungsprobleme 
                Me.Width = MinimumSize.Width
                Me.Height = MinimumSize.Height
            End If
        End With

    End Sub

    Private Sub Form_FRFLinking_plfsim_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        'Größe und Position speichern
        With Form1
            .Position_FormFRFLinking.Left = Me.Location.X
            .Position_FormFRFLinking.Top = Me.Location.Y
            .Position_FormFRFLinking.Width = Me.Width
            .Position_FormFRFLinking.Height = Me.Height
            ' Marking the stored geometry valid makes the next Load restore it instead of centring
            ' at minimum size.
            .Position_FormFRFLinking.IsValid = True
        End With

    End Sub
End Class
