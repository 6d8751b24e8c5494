''' <summary>
''' Lets the user pick a tab-separated amplitude file and a phase file, then reads them into the
''' shared FRF arrays and axis limits held on Form1 before handing display over to the FRF forms.
''' ImportFRF first clears the links and all seven arrays, then reads amplitude rows, growing the
''' frequency, amplitude and phase arrays together. It then fills the phase values row by row into
''' those same slots and derives the axis ranges from the data. Every import or delete also clears
''' the link list on Form_FRFLinking_plfsim, because links refer to the arrays being replaced. The
''' window's size and position are kept on Form1 between openings: FormClosing saves them and Load
''' restores them.
''' </summary>
Public Class FormImportFRFplfsim
    ''' <summary>
    ''' True while Load fills the controls, so ComboBox_Postfix_SelectedIndexChanged ignores changes
    ''' made during setup.
    ''' </summary>
    Dim bisLoading As Boolean = True


    ''' <summary>
    ''' Puts the chosen amplitude file path into TB_GXYZ; ImportFRF reads it later and does nothing
    ''' with it while the box is only edited.
    ''' </summary>
    Private Sub CB_GXYZ_Click(sender As Object, e As EventArgs) Handles CB_GXYZ.Click
        Dim S As New OpenFileDialog
        S.InitialDirectory = "e:\Adams-Scratch\"
        S.Filter = "Text File (*.txt)|*.txt| All Files (*.*)|*.*"
        If (S.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            TB_GXYZ.Text = S.FileName
        End If
    End Sub

    ''' <summary>
    ''' Puts the chosen phase file path into TB_Phase, which ImportFRF reads after the amplitude
    ''' file.
    ''' </summary>
    Private Sub CB_Phase_Click(sender As Object, e As EventArgs) Handles CB_Phase.Click
        Dim S As New OpenFileDialog
        S.InitialDirectory = "e:\Adams-Scratch\"
        S.Filter = "Text File (*.txt)|*.txt| All Files (*.*)|*.*"
        If (S.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            TB_Phase.Text = S.FileName
        End If
    End Sub

    ''' <summary>
    ''' Prefills the file paths and curve names, fills the postfix list, and restores the saved
    ''' window geometry or computes a default one.
    ''' </summary>
    Private Sub FormImportFRFplfsim_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = Form1.Icon

        bisLoading = True


        'Debug
        TB_GXYZ.Text = "e:\Adams-Scratch\_1_ampl.txt"
        TB_Phase.Text = "e:\Adams-Scratch\_2_phase.txt"


        'Default
        TextBox_GXXREL.Text = Form1.plfall_arrGXXREL_Name
        ' Reuses the names from the last import, so a second import keeps the user's labels.
        TextBox_GYYREL.Text = Form1.plfall_arrGYYREL_Name
        TextBox_GZZREL.Text = Form1.plfall_arrGZZREL_Name

        If TextBox_GXXREL.Text = "" Then TextBox_GXXREL.Text = "GXX"
        If TextBox_GYYREL.Text = "" Then TextBox_GYYREL.Text = "GYY"
        If TextBox_GZZREL.Text = "" Then TextBox_GZZREL.Text = "GZZ"

        ' Clears the list first, so loading the form again does not add each postfix twice.
        ComboBox_Postfix.Items.Clear()

        ComboBox_Postfix.Items.Add("REL")
        ComboBox_Postfix.Items.Add("WZG")
        ComboBox_Postfix.Items.Add("WST")
        ComboBox_Postfix.Items.Add("SPI")
        ComboBox_Postfix.Items.Add("TOOL")
        ComboBox_Postfix.Items.Add("WP")

        With Form1
            ' IsValid is set only by FormClosing, so the first opening goes to the Else branch and
            ' later openings reuse the stored bounds.
            If .Position_FormImportFRFplfsim.IsValid Then
                Me.Width = .Position_FormImportFRFplfsim.Width
                Me.Height = .Position_FormImportFRFplfsim.Height
                Me.Location = New Point(.Position_FormImportFRFplfsim.Left, .Position_FormImportFRFplfsim.Top)
                Me.StartPosition = FormStartPosition.Manual
            Else
                ' Starts from the design minimum, then sizes the client area to reach the OK
                ' button's right and bottom edges plus Form1's margin.
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent

                'adjust clientsize to design sizes minus marging
                ' so we benefit from Autoscale
                Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
                ' Fixes the minimum size to the computed outer size, so the user cannot shrink the
                ' form until the OK button is cut off.
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If
        End With

        ' From here on, postfix choices rename the curve text boxes.
        bisLoading = False
    End Sub

    ''' <summary>
    ''' Reads the files, redraws through FormFRF, closes this form, then has Form1 show the FRF.
    ''' Last, it opens the link form owned by Form1 if it is not already visible.
    ''' </summary>
    Private Sub CB_ImportFRF_Click(sender As Object, e As EventArgs) Handles CB_ImportFRF.Click
        ImportFRF()

        'update axis
        FormFRF.plfall_ZeichneFRF()

        ' Closing raises FormClosing, which stores this window's position before the FRF display
        ' is shown.
        Me.Close()

        Form1.plfall_ShowFRF()


        ' ImportFRF closed the link form, so it is normally shown again here, with Form1 as owner
        ' so it stays above the main window.
        If Not Form_FRFLinking_plfsim.Visible Then
            Form_FRFLinking_plfsim.Show(Form1)
            Form_FRFLinking_plfsim.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' The arrays are cleared first, so a missing or unreadable file leaves one zero element per
    ''' array and empty names rather than data from an earlier import.
    ''' </summary>
    Sub ImportFRF()
        Form_FRFLinking_plfsim.Close()
        Form_FRFLinking_plfsim.DGLINK.Rows.Clear()
        ' Old links are dropped together with the data, so no link points at rows that no longer
        ' exist.
        ReDim Form1.plfall_ResultLinks(0)
        Form_FRFLinking_plfsim.Refresh_FRF_Links()

        'Reset Array
        ReDim Form1.plfall_arrFREQ(0)
        ReDim Form1.plfall_arrGXXREL(0)
        ReDim Form1.plfall_arrGYYREL(0)
        ReDim Form1.plfall_arrGZZREL(0)
        ReDim Form1.plfall_arrGXXRELPhase(0)
        ReDim Form1.plfall_arrGYYRELPhase(0)
        ReDim Form1.plfall_arrGZZRELPhase(0)

        ' An empty name marks a curve as absent; the min/max search and CB_OK_Click test for this.
        Form1.plfall_arrFREQ_Name = ""
        Form1.plfall_arrGXXREL_Name = ""
        Form1.plfall_arrGYYREL_Name = ""
        Form1.plfall_arrGZZREL_Name = ""
        Form1.plfall_arrGXXRELPhase_Name = ""
        Form1.plfall_arrGYYRELPhase_Name = ""
        Form1.plfall_arrGZZRELPhase_Name = ""

        Dim i As Integer, sline As String

        Dim d_search As Double
        Dim s_search_phase As Double
        ' Largest frequency read; it starts at 0, so the X axis never ends below zero even if
        ' every frequency is negative.
        Dim fmax As Single = 0

        ' If the amplitude file is missing, the arrays keep their single reset element and the
        ' phase pass below can fill only index 0.
        If System.IO.File.Exists(TB_GXYZ.Text) = True Then
            'Read FRF from ADAMS/MD

            i = 0
            'time and freq
            Form1.plfall_arrFREQ_Name = "Frequency"

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(TB_GXYZ.Text)
            ' Each accepted line needs at least two tab-separated fields and a numeric first field
            ' (the frequency); blank, header or malformed lines are skipped and do not advance i.
            sline = sr.ReadLine()
            Do While (Not sline Is Nothing)
                If Not Trim(sline) = "" Then
                    ' The parse uses IsNumeric and CSng, which follow the current culture, so the
                    ' text is turned into comma-decimal form before splitting. For example,
                    ' "12.5<TAB>0.003" becomes "12,5<TAB>0,003".
                    sline = Replace(sline, ".", ",")
                    Dim myString() As [String]

                    'Problem: a dirty phrase during writing the text files from MD, the decimal point is sometimes "." instead of ","
                    'test, if "." are used instead of ","
                    'Replace "." through ","
                    'replaced in every case


                    myString = Split(sline, vbTab)

                    'pruefung ob gueltigeZeile
                    If UBound(myString) > 0 Then
                        'prüfung ob Werte numerisch
                        If IsNumeric(myString(0)) Then
                            ' All seven arrays grow by one slot each row, so every amplitude and
                            ' phase array has the same length as the frequency array.
                            ReDim Preserve Form1.plfall_arrFREQ(i)
                            ReDim Preserve Form1.plfall_arrGXXREL(i)
                            ReDim Preserve Form1.plfall_arrGYYREL(i)
                            ReDim Preserve Form1.plfall_arrGZZREL(i)
                            ReDim Preserve Form1.plfall_arrGXXRELPhase(i)
                            ReDim Preserve Form1.plfall_arrGYYRELPhase(i)
                            ReDim Preserve Form1.plfall_arrGZZRELPhase(i)

                            'Array einlesen
                            Form1.plfall_arrFREQ(i) = CSng(myString(0))
                            ' Tracks the highest frequency for the X axis range; files need not be
                            ' sorted.
                            If CSng(myString(0)) > fmax Then fmax = CSng(myString(0))
                            ' A missing or non-numeric column leaves the slot at its default 0. A
                            ' curve's name is set only once at least one row has a numeric value
                            ' for it, which is how an absent column stays unnamed.
                            If UBound(myString) >= 1 Then
                                If IsNumeric(myString(1)) Then
                                    Form1.plfall_arrGXXREL(i) = CSng(myString(1))
                                    Form1.plfall_arrGXXREL_Name = TextBox_GXXREL.Text
                                End If

                            End If
                            If UBound(myString) >= 2 Then
                                If IsNumeric(myString(2)) Then
                                    Form1.plfall_arrGYYREL(i) = CSng(myString(2))
                                    Form1.plfall_arrGYYREL_Name = TextBox_GYYREL.Text
                                End If
                            End If
                            If UBound(myString) >= 3 Then
                                If IsNumeric(myString(3)) Then
                                    Form1.plfall_arrGZZREL(i) = CSng(myString(3))
                                    Form1.plfall_arrGZZREL_Name = TextBox_GZZREL.Text
                                End If
                            End If
                            ' i counts accepted rows only; it becomes the shared row index that
                            ' the phase pass also follows.
                            i = i + 1
                        End If
                    End If
                End If
                sline = sr.ReadLine()
            Loop
            sr.Close()

        End If




        ' Phase columns map to the same three curves, and each phase name is the curve's name
        ' followed by ",Phase".
        If System.IO.File.Exists(TB_Phase.Text) = True Then
            'Read FRF from ADAMS/MD

            i = 0
            ' Phase rows are matched to amplitude rows by order (counter i), not by frequency. The
            ' arrays are not grown here, so rows past the amplitude file's rows are skipped.
            Using sr As System.IO.StreamReader = New System.IO.StreamReader(TB_Phase.Text)
                ' The StreamReader sits in a Using block, so the file is closed even if parsing
                ' throws.
                sline = sr.ReadLine()
                Do While (Not sline Is Nothing)
                    If Not Trim(sline) = "" Then
                        sline = Replace(sline, ".", ",")
                        Dim myString() As [String]

                        'Problem: a dirty phrase during writing the text files from MD, the decimal point is sometimes "." instead of ","
                        'test, if "." are used instead of ","
                        'Replace "." through ","
                        'replaced in every case


                        myString = Split(sline, vbTab)

                        'pruefung ob gueltigeZeile
                        If UBound(myString) > 0 Then
                            'prüfung ob Werte numerisch
                            If IsNumeric(myString(0)) AndAlso i <= UBound(Form1.plfall_arrGXXRELPhase) Then
                                'Array einlesen

                                If UBound(myString) >= 1 Then
                                    If IsNumeric(myString(1)) Then
                                        ' Writes into the slot for the i-th accepted phase row.
                                        ' The bound check on the phase array stops extra phase
                                        ' rows from going past the amplitude length. For example,
                                        ' a 100-row amplitude file with a 120-row phase file
                                        ' stores only the first 100 phase rows.
                                        Form1.plfall_arrGXXRELPhase(i) = CSng(myString(1))
                                        Form1.plfall_arrGXXRELPhase_Name = TextBox_GXXREL.Text & ",Phase"
                                    End If

                                End If
                                If UBound(myString) >= 2 Then
                                    If IsNumeric(myString(2)) Then
                                        Form1.plfall_arrGYYRELPhase(i) = CSng(myString(2))
                                        Form1.plfall_arrGYYRELPhase_Name = TextBox_GYYREL.Text & ",Phase"
                                    End If
                                End If
                                If UBound(myString) >= 3 Then
                                    If IsNumeric(myString(3)) Then
                                        Form1.plfall_arrGZZRELPhase(i) = CSng(myString(3))
                                        Form1.plfall_arrGZZRELPhase_Name = TextBox_GZZREL.Text & ",Phase"
                                    End If
                                End If


                                ' i rises only for rows that pass the frequency and bound checks,
                                ' so blank or header lines in the phase file do not shift the row
                                ' alignment.
                                i = i + 1

                            End If
                        End If

                    End If


                    'lese naechste Zeile
                    sline = sr.ReadLine()
                Loop

                'Schliessen des StreamReader-Objekts
            End Using
        End If


        ' search max min of FRF
        d_search = -100000000000
        ' s_search_phase collects the smallest positive amplitude and d_search the largest, across
        ' all named curves. They start at extreme values, so the first real value replaces them.
        s_search_phase = 100000000000


        ' Only curves that received data (non-empty name) take part; phase arrays are never
        ' searched, so the Y range depends on amplitudes alone.
        If Not Form1.plfall_arrGXXREL_Name = "" Then Call Find_MinMax(Form1.plfall_arrGXXREL, s_search_phase, d_search)
        If Not Form1.plfall_arrGYYREL_Name = "" Then Call Find_MinMax(Form1.plfall_arrGYYREL, s_search_phase, d_search)
        If Not Form1.plfall_arrGZZREL_Name = "" Then Call Find_MinMax(Form1.plfall_arrGZZREL, s_search_phase, d_search)

        ' Grenzen Koordinatensystem festlegen
        Form1.plfall_FRF_XAxis_min = 0
        ' Later tests override earlier ones, so the smallest matching threshold wins. For example,
        ' fmax = 300 sets 1000, 500, 200, 100, then 50, and stays at 50. Above 5000 no test
        ' matches and the interval keeps its previous value.
        Form1.plfall_FRF_XAxis_max = fmax
        If Form1.plfall_FRF_XAxis_max <= 5000 Then Form1.plfall_FRF_XAxis_Interval = 1000
        If Form1.plfall_FRF_XAxis_max <= 2000 Then Form1.plfall_FRF_XAxis_Interval = 500
        If Form1.plfall_FRF_XAxis_max <= 1000 Then Form1.plfall_FRF_XAxis_Interval = 200
        If Form1.plfall_FRF_XAxis_max <= 800 Then Form1.plfall_FRF_XAxis_Interval = 100
        If Form1.plfall_FRF_XAxis_max <= 400 Then Form1.plfall_FRF_XAxis_Interval = 50
        If Form1.plfall_FRF_XAxis_max <= 200 Then Form1.plfall_FRF_XAxis_Interval = 50
        If Form1.plfall_FRF_XAxis_max <= 100 Then Form1.plfall_FRF_XAxis_Interval = 20
        If Form1.plfall_FRF_XAxis_max <= 50 Then Form1.plfall_FRF_XAxis_Interval = 10

        'Grenzen Achsen anpassen
        Form1.plfall_FRF_YAxis_min = 0.00000001
        ' Picks the largest power of ten below the smallest positive amplitude, from 1e-10 to 0.1.
        ' For example, a minimum of 0.003 passes up to 1e-3 and fails 1e-2, so the axis starts at
        ' 0.001. With no positive data the minimum stays at 1e11, so the axis starts at 0.1.
        If s_search_phase > 1 / 10 ^ 10 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 10
        If s_search_phase > 1 / 10 ^ 9 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 9
        If s_search_phase > 1 / 10 ^ 8 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 8
        If s_search_phase > 1 / 10 ^ 7 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 7
        If s_search_phase > 1 / 10 ^ 6 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 6
        If s_search_phase > 1 / 10 ^ 5 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 5
        If s_search_phase > 1 / 10 ^ 4 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 4
        If s_search_phase > 1 / 10 ^ 3 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 3
        If s_search_phase > 1 / 10 ^ 2 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 2
        If s_search_phase > 1 / 10 ^ 1 Then Form1.plfall_FRF_YAxis_min = 1 / 10 ^ 1
        Form1.plfall_FRF_YAxis_max = 10000
        ' Picks the next power of ten above the peak. For example, a peak of 0.5 passes 0.01 and
        ' 0.1 but not 1, so the maximum is 1. A peak of 0.01 or less, including no data at all,
        ' keeps 10000.
        If d_search > 0.01 Then Form1.plfall_FRF_YAxis_max = 0.1
        If d_search > 0.1 Then Form1.plfall_FRF_YAxis_max = 1
        If d_search > 1 Then Form1.plfall_FRF_YAxis_max = 10
        If d_search > 10 Then Form1.plfall_FRF_YAxis_max = 100
        If d_search > 100 Then Form1.plfall_FRF_YAxis_max = 1000
        If d_search > 1000 Then Form1.plfall_FRF_YAxis_max = 10000
        If d_search > 10000 Then Form1.plfall_FRF_YAxis_max = 100000
        If d_search > 100000 Then Form1.plfall_FRF_YAxis_max = 1000000

        ' Fixed to 1 whatever the Y range is.
        Form1.plfall_FRF_YAxis_Interval = 1

    End Sub

    ''' <summary>
    ''' smin and smax are ByRef accumulators, so several calls in a row widen one shared range
    ''' rather than starting fresh. smax takes any value, but smin takes only values above zero;
    ''' zeros from empty slots or reset arrays never pull the minimum down.
    ''' </summary>
    Sub Find_MinMax(ByVal arr() As Double, ByRef smin As Double, ByRef smax As Double)
        Dim d_search As Double

        Dim i_search As Integer
        'kleins
        For i_search = 0 To UBound(arr)
            d_search = arr(i_search)
            If d_search > smax Then smax = d_search
            If d_search > 0 And d_search < smin Then smin = d_search
        Next i_search

    End Sub

    ''' <summary>
    ''' Clears the links, all seven arrays and their names, the same reset ImportFRF does, but
    ''' leaves this form open and triggers no redraw.
    ''' </summary>
    Private Sub CB_DeleteAllFRFs_Click(sender As Object, e As EventArgs) Handles CB_DeleteAllFRFs.Click
        Form_FRFLinking_plfsim.Close()
        Form_FRFLinking_plfsim.DGLINK.Rows.Clear()
        ReDim Form1.plfall_ResultLinks(0)
        Form_FRFLinking_plfsim.Refresh_FRF_Links()

        'Reset Array
        ReDim Form1.plfall_arrFREQ(0)
        ReDim Form1.plfall_arrGXXREL(0)
        ReDim Form1.plfall_arrGYYREL(0)
        ReDim Form1.plfall_arrGZZREL(0)
        ReDim Form1.plfall_arrGXXRELPhase(0)
        ReDim Form1.plfall_arrGYYRELPhase(0)
        ReDim Form1.plfall_arrGZZRELPhase(0)

        Form1.plfall_arrFREQ_Name = ""
        Form1.plfall_arrGXXREL_Name = ""
        Form1.plfall_arrGYYREL_Name = ""
        Form1.plfall_arrGZZREL_Name = ""
        Form1.plfall_arrGXXRELPhase_Name = ""
        Form1.plfall_arrGYYRELPhase_Name = ""
        Form1.plfall_arrGZZRELPhase_Name = ""



    End Sub

    ''' <summary>
    ''' Keeps only the checked curves. An unchecked curve loses its amplitude, phase and name; a
    ''' checked one takes the current text box name for its amplitude only.
    ''' </summary>
    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click

        'Delete Links
        Form_FRFLinking_plfsim.Close()
        Form_FRFLinking_plfsim.DGLINK.Rows.Clear()
        ReDim Form1.plfall_ResultLinks(0)
        Form_FRFLinking_plfsim.Refresh_FRF_Links()


        If CheckBox_G1.Checked = False Then
            ReDim Form1.plfall_arrGXXREL(0)
            ReDim Form1.plfall_arrGXXRELPhase(0)
            Form1.plfall_arrGXXREL_Name = ""
            Form1.plfall_arrGXXRELPhase_Name = ""
        Else
            ' Only the amplitude name is renamed; the phase name keeps the label set at import,
            ' with ",Phase" appended.
            Form1.plfall_arrGXXREL_Name = TextBox_GXXREL.Text
        End If

        If CheckBox_G2.Checked = False Then
            ReDim Form1.plfall_arrGYYREL(0)
            ReDim Form1.plfall_arrGYYRELPhase(0)
            Form1.plfall_arrGYYREL_Name = ""
            Form1.plfall_arrGYYRELPhase_Name = ""
        Else
            Form1.plfall_arrGYYREL_Name = TextBox_GYYREL.Text
        End If

        If CheckBox_G3.Checked = False Then
            ReDim Form1.plfall_arrGZZREL(0)
            ReDim Form1.plfall_arrGZZRELPhase(0)
            Form1.plfall_arrGZZREL_Name = ""
            Form1.plfall_arrGZZRELPhase_Name = ""
        Else
            Form1.plfall_arrGZZREL_Name = TextBox_GZZREL.Text
        End If

        ' The frequency axis is cleared only when no curve is left; otherwise it is still needed
        ' by the kept curves.
        If CheckBox_G1.Checked = False And CheckBox_G2.Checked = False And CheckBox_G3.Checked = False Then
            ReDim Form1.plfall_arrFREQ(0)
            Form1.plfall_arrFREQ_Name = ""
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Swaps the part after the comma in each curve name for the chosen postfix.
    ''' </summary>
    Private Sub ComboBox_Postfix_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Postfix.SelectedIndexChanged
        If bisLoading Then Exit Sub

        Dim GII_postfix As String
        ' The text comes from the Items collection by SelectedIndex.
        GII_postfix = ComboBox_Postfix.Items(ComboBox_Postfix.SelectedIndex).ToString

        Dim namestring As String
        Dim namestringsplit() As String

        ' Only names with exactly one comma change. For example, "GXX,REL" with WST gives
        ' "GXX,WST", while "GXX" or "A,B,C" stays as typed.
        namestring = TextBox_GXXREL.Text
        If Not namestring = "" Then
            namestringsplit = Split(namestring, ",")
            If namestringsplit.Length = 2 Then
                namestring = namestringsplit(0) & "," & GII_postfix
            End If
        End If
        TextBox_GXXREL.Text = namestring


        namestring = TextBox_GYYREL.Text
        If Not namestring = "" Then
            namestringsplit = Split(namestring, ",")
            If namestringsplit.Length = 2 Then
                namestring = namestringsplit(0) & "," & GII_postfix
            End If
        End If
        TextBox_GYYREL.Text = namestring

        namestring = TextBox_GZZREL.Text
        If Not namestring = "" Then
            namestringsplit = Split(namestring, ",")
            If namestringsplit.Length = 2 Then
                namestring = namestringsplit(0) & "," & GII_postfix
            End If
        End If
        TextBox_GZZREL.Text = namestring

    End Sub

    ''' <summary>
    ''' Resets the three names to their plain defaults, with no postfix.
    ''' </summary>
    Private Sub CB_FillGII_Click(sender As Object, e As EventArgs) Handles CB_FillGII.Click
        TextBox_GXXREL.Text = "GXX"
        TextBox_GYYREL.Text = "GYY"
        TextBox_GZZREL.Text = "GZZ"


    End Sub

    ''' <summary>
    ''' Escape closes the form, which still saves its position through FormClosing.
    ''' </summary>
    Private Sub FormImportFRFplfsim_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' After the form is shown, autoscaling may have moved the OK button. If the client area no
    ''' longer reaches the button plus margin, the form is enlarged to fit.
    ''' </summary>
    Private Sub FormImportFRFplfsim_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Me.ClientSize.Width < CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin Or
                ClientSize.Height < CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin Then
            'adjust clientsize to design sizes minus marging
            ' so we benefit from Autoscale
            Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
            ' The new outer size becomes the minimum, and the form is set to exactly that size.
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = MinimumSize.Width
            Me.Height = MinimumSize.Height
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close path (OK, import, Escape, the window's close box) and stores the bounds
    ''' on Form1 for the next Load.
    ''' </summary>
    Private Sub FormImportFRFplfsim_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'save location and size
        With Form1
            .Position_FormImportFRFplfsim.Left = Location.X
            .Position_FormImportFRFplfsim.Top = Location.Y
            .Position_FormImportFRFplfsim.Width = Me.Width
            .Position_FormImportFRFplfsim.Height = Me.Height
            ' Marks the stored bounds as usable, so later Loads restore them rather than centring
            ' the form.
            .Position_FormImportFRFplfsim.IsValid = True
        End With

    End Sub
End Class
