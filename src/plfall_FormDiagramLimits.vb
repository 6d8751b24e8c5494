''' <summary>
''' Dialog for editing the frequency (x) and flexibility or transfer-function (y) axis limits of the
''' FormFRF chart. The limits live in shared fields on Form1. Load copies the current limits into
''' the *_old fields and the text boxes. Apply, OK and Set-as-standard all run Setze_Aenderungen,
''' which validates the boxes, falls back to the *_old values, writes the results to Form1 and has
''' FormFRF re-apply and rescale its axes. The window geometry is saved to
''' Form1.Position_FormDiagramLimits on closing and restored on the next Load.
''' </summary>
Public Class plfall_FormDiagramLimits
    ''' <summary>
    ''' Limits as they were when the dialog loaded; Setze_Aenderungen reverts to them on bad input.
    ''' They are set only in Load, so repeated Apply clicks still fall back to the values from
    ''' opening time.
    ''' </summary>
    Dim f_min_old As Double
    Dim f_max_old As Double
    Dim f_interval_old As Double
    Dim flex_min_old As Double
    Dim flex_max_old As Double
    Dim flex_interval_old As Double


    ''' <summary>
    ''' Sets every caption for German or for any other language. The y group and its unit also
    ''' depend on the display mode: plfmod shows a transfer function, in µm/µm when
    ''' Form1.plfmod_bIsOperationalModalAnalysis is set and in µm/N otherwise.
    ''' </summary>
    Public Sub plfall_Limits_Sprachumstellung()
        If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
            Label_fInterval.Text = "Intervall"
            Label_flexinterval.Text = "Intervall"
            Label_flexlimits.Text = "Grenzen"
            Label_fLimits.Text = "Grenzen"
            Label_flexto.Text = "bis"
            Label_fto.Text = "bis"
            GroupBox_f.Text = "Frequenz"
            Select Case Form1.plfall_iDisplayMode
                Case Form1.eDisplaymode.plfmod
                    GroupBox_flex.Text = "Übertragungsfunktion"
                    If Form1.plfmod_bIsOperationalModalAnalysis = True Then
                        Label_UnitFlexibility.Text = "µm/µm"
                    Else
                        Label_UnitFlexibility.Text = "µm/N"
                    End If
                Case Else
                    GroupBox_flex.Text = "Nachgiebigkeit"
                    Label_UnitFlexibility.Text = "µm/N"
            End Select
            Me.Text = "Achsen formatieren"
            CB_Apply.Text = "Übernehmen"
            CB_Default.Text = "Standard wiederherstellen"
            CB_SetAsStandard.Text = "Als Standard übernehmen"
        Else
            Label_fInterval.Text = "Interval"
            Label_flexinterval.Text = "Interval"
            Label_flexlimits.Text = "Limits"
            Label_fLimits.Text = "Limits"
            Label_flexto.Text = "to"
            Label_fto.Text = "to"
            GroupBox_f.Text = "Frequency"
            Select Case Form1.plfall_iDisplayMode
                Case Form1.eDisplaymode.plfmod
                    GroupBox_flex.Text = "Transfer Function"
                    If Form1.plfmod_bIsOperationalModalAnalysis = True Then
                        Label_UnitFlexibility.Text = "µm/µm"
                    Else
                        Label_UnitFlexibility.Text = "µm/N"
                    End If
                Case Else
                    GroupBox_flex.Text = "Flexibility"
                    Label_UnitFlexibility.Text = "µm/N"
            End Select
            Me.Text = "Format Axes"
            CB_Apply.Text = "Apply"
            CB_Default.Text = "Restore Standard Settings"
            CB_SetAsStandard.Text = "Set Standard Settings"

        End If
    End Sub

    Private Sub plfall_FormDiagramLimits_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Form1.Icon

        f_min_old = Form1.plfall_FRF_XAxis_min
        f_max_old = Form1.plfall_FRF_XAxis_max
        f_interval_old = Form1.plfall_FRF_XAxis_Interval
        flex_min_old = Form1.plfall_FRF_YAxis_min
        flex_max_old = Form1.plfall_FRF_YAxis_max
        flex_interval_old = Form1.plfall_FRF_YAxis_Interval

        ' Frequencies are shown as whole numbers, while the flexibility limits below use one-digit
        ' scientific notation, for example 0.00034 shows as 3E-04.
        TB_fmin.Text = Format(f_min_old, "0")
        TB_fmax.Text = Format(f_max_old, "0")
        TB_fint.Text = Format(f_interval_old, "0")

        TB_flexmin.Text = Format(flex_min_old, "0E+00")
        TB_flexmax.Text = Format(flex_max_old, "0E+00")
        TB_flexInt.Text = Format(flex_interval_old, "0")

    'Fensterposition einstellen
    With Form1
        ' A stored geometry is used only after FormClosing has saved one and set IsValid. Without
        ' one, the form is centred on its parent and sized so CB_OK plus the window margin fits,
        ' and that size becomes the minimum.
        If .Position_FormDiagramLimits.IsValid Then
            Me.Width = .Position_FormDiagramLimits.Width
            Me.Height = .Position_FormDiagramLimits.Height
            Me.Location = New Point(.Position_FormDiagramLimits.Left, .Position_FormDiagramLimits.Top)
            Me.StartPosition = FormStartPosition.Manual
        Else
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin,
                                     CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)
            Me.MinimumSize = New Size(Me.Width, Me.Height)
        End If
    End With


End Sub

    Private Sub CB_Apply_Click(sender As Object, e As EventArgs) Handles CB_Apply.Click
        Setze_Aenderungen()
    End Sub

    ''' <summary>
    ''' Validates the text boxes, stores the limits in Form1 and updates the FRF chart. The x and y
    ''' limits are each applied and rescaled in their own pass.
    ''' </summary>
    Public Sub Setze_Aenderungen()
        Dim f_min, f_max, f_interval As Double
        Dim flex_min, flex_max, flex_interval As Double

        ' Frequenzlimits setzen
        If IsNumeric(TB_fmin.Text) = True Then
            f_min = CType(TB_fmin.Text, Single)
            If f_min < 0 Then f_min = 0
        Else
            f_min = f_min_old
        End If
        If IsNumeric(TB_fmax.Text) = True Then
            f_max = CType(TB_fmax.Text, Single)
            If f_max < 0 Then f_max = 0
        Else
            f_max = f_max_old
        End If
        ' Compares values rounded to whole numbers. For min 10.4 and max 10.2 both round to 10, so
        ' both revert to the load-time pair.
        If CDbl(Format(f_max, "0")) <= CDbl(Format(f_min, "0")) Then
            f_min = f_min_old
            f_max = f_max_old
        End If
        If IsNumeric(TB_fint.Text) = True Then
            f_interval = CType(TB_fint.Text, Single)
            If f_interval < 0 Then f_interval = f_interval_old
            ' The interval may not exceed the span: min 10, max 50 and interval 100 give 40. A
            ' negative interval reverts to the load-time value.
            If f_interval > (f_max - f_min) Then
                f_interval = f_max - f_min
            End If
        Else
            f_interval = f_interval_old
        End If
        ' The boxes get the rounded text and the values are read back from it, so Form1 stores
        ' exactly what is displayed, for example 12.6 becomes 13.
        TB_fmin.Text = Format(f_min, "0")
        TB_fmax.Text = Format(f_max, "0")
        TB_fint.Text = Format(f_interval, "0")

        f_min = TB_fmin.Text
        f_max = TB_fmax.Text
        f_interval = TB_fint.Text
        Form1.plfall_FRF_XAxis_min = f_min
        Form1.plfall_FRF_XAxis_max = f_max
        Form1.plfall_FRF_XAxis_Interval = f_interval
        FormFRF.plfall_FRF_Set_Axes()

        CType(FormFRF.ChartFRF.ChartAreas.Item(0), DataVisualization.Charting.ChartArea).RecalculateAxesScale()

        ' Flexibilitylimits setzen
        If IsNumeric(TB_flexmin.Text) = True Then
            ' A flexibility limit of zero or less reverts to its own load-time value instead of
            ' being clamped.
            flex_min = CType(TB_flexmin.Text, Single)
            If flex_min <= 0 Then flex_min = flex_min_old
        Else
            flex_min = flex_min_old
        End If
        If IsNumeric(TB_flexmax.Text) = True Then
            flex_max = CType(TB_flexmax.Text, Single)
            If flex_max <= 0 Then flex_max = flex_max_old
        Else
            flex_max = flex_max_old
        End If
        ' Compares at the displayed one-digit precision. For 1.2E-3 and 1.4E-3 both format as
        ' 1E-03, so both limits revert to the load-time pair.
        If CDbl(Format(flex_max, "0E+00")) <= CDbl(Format(flex_min, "0E+00")) Then
            flex_min = flex_min_old
            flex_max = flex_max_old
        End If

        ' The y interval is always set to 1, whatever TB_flexInt holds.
        flex_interval = 1
        TB_flexmin.Text = Format(flex_min, "0E+00")
        TB_flexmax.Text = Format(flex_max, "0E+00")
        TB_flexInt.Text = Format(flex_interval, "0")

        flex_min = TB_flexmin.Text
        flex_max = TB_flexmax.Text
        flex_interval = TB_flexInt.Text
        Form1.plfall_FRF_YAxis_min = flex_min
        Form1.plfall_FRF_YAxis_max = flex_max
        Form1.plfall_FRF_YAxis_Interval = flex_interval
        FormFRF.plfall_FRF_Set_Axes()

        CType(FormFRF.ChartFRF.ChartAreas.Item(0), DataVisualization.Charting.ChartArea).RecalculateAxesScale()


        ' Punkte, die die Größe der x-Achse definieren ändern
        FormFRF.ChartFRF.Series(6).Points(0).YValues(0) = Form1.plfall_FRF_YAxis_min / 10
        FormFRF.ChartFRF.Series(6).Points(1).YValues(0) = Form1.plfall_FRF_YAxis_max * 10

        ' Clears this label after every apply.
        FormFRF.Label_DirectFrequency.Text = ""
    End Sub

    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click
        Setze_Aenderungen()
        ' The dialog closes even when inputs reverted, because Setze_Aenderungen always stores
        ' some valid pair.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the stored defaults directly to the boxes and to Form1, without Setze_Aenderungen's
    ''' checks. Series 6 and Label_DirectFrequency are left as they were.
    ''' </summary>
    Private Sub CB_Default_Click(sender As Object, e As EventArgs) Handles CB_Default.Click
        TB_fmin.Text = Format(Form1.plfall_FRF_XAxis_min_default, "0")
        TB_fmax.Text = Format(Form1.plfall_FRF_XAxis_max_default, "0")
        TB_fint.Text = Format(Form1.plfall_FRF_XAxis_Interval_default, "0")
        'Ins FormFRF
        Form1.plfall_FRF_XAxis_min = Form1.plfall_FRF_XAxis_min_default
        Form1.plfall_FRF_XAxis_max = Form1.plfall_FRF_XAxis_max_default
        Form1.plfall_FRF_XAxis_Interval = Form1.plfall_FRF_XAxis_Interval_default
        FormFRF.plfall_FRF_Set_Axes()
        CType(FormFRF.ChartFRF.ChartAreas.Item(0), DataVisualization.Charting.ChartArea).RecalculateAxesScale()

        TB_flexmin.Text = Format(Form1.plfall_FRF_YAxis_min_default, "0E+00")
        TB_flexmax.Text = Format(Form1.plfall_FRF_YAxis_max_default, "0E+00")
        TB_flexInt.Text = Format(Form1.plfall_FRF_YAxis_Interval_default, "0")
        'Ins FormFRF
        Form1.plfall_FRF_YAxis_min = Form1.plfall_FRF_YAxis_min_default
        Form1.plfall_FRF_YAxis_max = Form1.plfall_FRF_YAxis_max_default
        Form1.plfall_FRF_YAxis_Interval = Form1.plfall_FRF_YAxis_Interval_default
        FormFRF.plfall_FRF_Set_Axes()
        CType(FormFRF.ChartFRF.ChartAreas.Item(0), DataVisualization.Charting.ChartArea).RecalculateAxesScale()

    End Sub


    Private Sub CB_SetAsStandard_Click(sender As Object, e As EventArgs) Handles CB_SetAsStandard.Click
        ' Übernehmen als Standard
        Setze_Aenderungen()
        Form1.plfall_FRF_XAxis_min_default = Form1.plfall_FRF_XAxis_min
        Form1.plfall_FRF_XAxis_max_default = Form1.plfall_FRF_XAxis_max
        Form1.plfall_FRF_XAxis_Interval_default = Form1.plfall_FRF_XAxis_Interval

        Form1.plfall_FRF_YAxis_min_default = Form1.plfall_FRF_YAxis_min
        Form1.plfall_FRF_YAxis_max_default = Form1.plfall_FRF_YAxis_max
        Form1.plfall_FRF_YAxis_Interval_default = Form1.plfall_FRF_YAxis_Interval

    End Sub

    Private Sub plfall_FormDiagramLimits_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub plfall_FormDiagramLimits_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs after layout, when the real control positions are known. It enlarges the client
        ' area only if CB_OK plus the margin does not fit, and then makes that size the minimum.
        If (Me.ClientSize.Width < (CB_OK.Location.X + CB_OK.Size.Width + Form1.plfall_WindowMargin)) Or
            (Me.ClientSize.Height < (CB_OK.Location.Y + CB_OK.Size.Height + Form1.plfall_WindowMargin)) Then
            Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Size.Width + Form1.plfall_WindowMargin,
                                     CB_OK.Location.Y + CB_OK.Size.Height + Form1.plfall_WindowMargin)

            Me.MinimumSize = New Size(Me.Width, Me.Height)
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
        End If
    End Sub

    ''' <summary>
    ''' Saving the geometry and setting IsValid makes the next Load restore this size and position
    ''' instead of centring the form.
    ''' </summary>
    Private Sub plfall_FormDiagramLimits_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Fensterposition abspeichern
        With Form1
            .Position_FormDiagramLimits.Left = Me.Location.X
            .Position_FormDiagramLimits.Top = Me.Location.Y
            .Position_FormDiagramLimits.Width = Me.Width
            .Position_FormDiagramLimits.Height = Me.Height
            .Position_FormDiagramLimits.IsValid = True
        End With
    End Sub
End Class
