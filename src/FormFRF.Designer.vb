<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFRF
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ChartArea5 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim DataPoint9 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 1.0R)
        Dim DataPoint38 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(100.0R, 2.0R)
        Dim DataPoint39 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(150.0R, 0.8R)
        Dim DataPoint40 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(300.0R, 0.15R)
        Dim DataPoint41 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(400.0R, 0.005R)
        Dim Legend3 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim Series10 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint42 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 0.15R)
        Dim DataPoint43 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(100.0R, 0.25R)
        Dim DataPoint44 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(300.0R, 2.0R)
        Dim DataPoint45 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(400.0R, 0.002R)
        Dim Series11 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint1 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 0.01R)
        Dim DataPoint2 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(50.0R, 0.08R)
        Dim DataPoint3 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(250.0R, 0.004R)
        Dim DataPoint4 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(400.0R, 0.5R)
        Dim Series12 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint46 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(100.0R, 0.1R)
        Dim DataPoint47 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(150.0R, 2.0R)
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint48 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(150.0R, 1.0R)
        Dim Series14 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint49 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(50.0R, 0.08R)
        Dim Series15 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Dim DataPoint50 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(-1.0R, 1.0E-10R)
        Dim DataPoint51 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(-1.0R, 100000.0R)
        Me.ChartFRF = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.CMS_FRF = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_FRF_ZoomIn = New System.Windows.Forms.ToolStripMenuItem
        Me.TSM_FRF_Standard = New System.Windows.Forms.ToolStripMenuItem
        Me.TSM_FRF_FormatAxes = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AlleTeileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EingeblendeteTeileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PunktToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ModeShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DirectFrequencyAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Label_DirectFrequency = New System.Windows.Forms.Label
        CType(Me.ChartFRF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_FRF.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChartFRF
        '
        Me.ChartFRF.BorderlineColor = System.Drawing.Color.Black
        Me.ChartFRF.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea5.AxisX.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[True]
        ChartArea5.AxisX.Interval = 50
        ChartArea5.AxisX.IsLabelAutoFit = False
        ChartArea5.AxisX.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea5.AxisX.MajorTickMark.Enabled = False
        ChartArea5.AxisX.Maximum = 400
        ChartArea5.AxisX.Minimum = 0
        ChartArea5.AxisX.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Horizontal
        ChartArea5.AxisX.Title = "Frequency [Hz]"
        ChartArea5.AxisX.TitleAlignment = System.Drawing.StringAlignment.Far
        ChartArea5.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea5.AxisY.IsLabelAutoFit = False
        ChartArea5.AxisY.IsLogarithmic = True
        ChartArea5.AxisY.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea5.AxisY.MajorTickMark.Enabled = False
        ChartArea5.AxisY.Maximum = 10
        ChartArea5.AxisY.Minimum = 0.001
        ChartArea5.AxisY.MinorGrid.Enabled = True
        ChartArea5.AxisY.MinorGrid.Interval = 1
        ChartArea5.AxisY.MinorGrid.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        ChartArea5.AxisY.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Rotated270
        ChartArea5.AxisY.Title = "Flexibility [µm/N]"
        ChartArea5.AxisY.TitleAlignment = System.Drawing.StringAlignment.Far
        ChartArea5.AxisY.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea5.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea5.Name = "ChartArea1"
        Me.ChartFRF.ChartAreas.Add(ChartArea5)
        Me.ChartFRF.ContextMenuStrip = Me.CMS_FRF
        Me.ChartFRF.Dock = System.Windows.Forms.DockStyle.Fill
        Legend3.Alignment = System.Drawing.StringAlignment.Far
        Legend3.DockedToChartArea = "ChartArea1"
        Legend3.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Legend3.IsTextAutoFit = False
        Legend3.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Column
        Legend3.Name = "Legend1"
        Me.ChartFRF.Legends.Add(Legend3)
        Me.ChartFRF.Location = New System.Drawing.Point(0, 0)
        Me.ChartFRF.Name = "ChartFRF"
        Me.ChartFRF.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.ChartFRF.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.Black, System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(160, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))}
        Series9.BorderWidth = 2
        Series9.ChartArea = "ChartArea1"
        Series9.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series9.Color = System.Drawing.Color.Black
        Series9.Legend = "Legend1"
        Series9.Name = "Series1"
        Series9.Points.Add(DataPoint9)
        Series9.Points.Add(DataPoint38)
        Series9.Points.Add(DataPoint39)
        Series9.Points.Add(DataPoint40)
        Series9.Points.Add(DataPoint41)
        Series9.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Series9.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Series10.BorderWidth = 2
        Series10.ChartArea = "ChartArea1"
        Series10.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series10.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(160, Byte), Integer))
        Series10.Legend = "Legend1"
        Series10.Name = "Series2"
        DataPoint42.MarkerBorderColor = System.Drawing.Color.Black
        DataPoint42.MarkerColor = System.Drawing.Color.Transparent
        DataPoint42.MarkerSize = 10
        DataPoint42.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        DataPoint43.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.None
        Series10.Points.Add(DataPoint42)
        Series10.Points.Add(DataPoint43)
        Series10.Points.Add(DataPoint44)
        Series10.Points.Add(DataPoint45)
        Series10.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Series10.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Series11.BorderWidth = 2
        Series11.ChartArea = "ChartArea1"
        Series11.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series11.Color = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Series11.Legend = "Legend1"
        Series11.Name = "Series3"
        Series11.Points.Add(DataPoint1)
        Series11.Points.Add(DataPoint2)
        Series11.Points.Add(DataPoint3)
        Series11.Points.Add(DataPoint4)
        Series11.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Series11.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
        Series12.ChartArea = "ChartArea1"
        Series12.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series12.Color = System.Drawing.Color.Black
        Series12.EmptyPointStyle.IsVisibleInLegend = False
        Series12.IsVisibleInLegend = False
        Series12.Legend = "Legend1"
        Series12.MarkerBorderColor = System.Drawing.Color.Black
        Series12.MarkerColor = System.Drawing.Color.Transparent
        Series12.MarkerSize = 10
        Series12.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series12.Name = "Series4"
        DataPoint46.LabelToolTip = ""
        DataPoint47.LabelToolTip = ""
        Series12.Points.Add(DataPoint46)
        Series12.Points.Add(DataPoint47)
        Series12.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Single
        Series13.ChartArea = "ChartArea1"
        Series13.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series13.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(160, Byte), Integer))
        Series13.EmptyPointStyle.IsVisibleInLegend = False
        Series13.IsVisibleInLegend = False
        Series13.Legend = "Legend1"
        Series13.MarkerBorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(160, Byte), Integer))
        Series13.MarkerColor = System.Drawing.Color.Transparent
        Series13.MarkerSize = 10
        Series13.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series13.Name = "Series5"
        Series13.Points.Add(DataPoint48)
        Series14.ChartArea = "ChartArea1"
        Series14.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series14.Color = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Series14.EmptyPointStyle.IsVisibleInLegend = False
        Series14.IsVisibleInLegend = False
        Series14.Legend = "Legend1"
        Series14.MarkerBorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Series14.MarkerColor = System.Drawing.Color.Transparent
        Series14.MarkerSize = 10
        Series14.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series14.Name = "Series6"
        Series14.Points.Add(DataPoint49)
        Series15.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Series15.BorderWidth = 5
        Series15.ChartArea = "ChartArea1"
        Series15.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series15.Color = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Series15.IsVisibleInLegend = False
        Series15.Legend = "Legend1"
        Series15.Name = "Series7"
        Series15.Points.Add(DataPoint50)
        Series15.Points.Add(DataPoint51)
        Me.ChartFRF.Series.Add(Series9)
        Me.ChartFRF.Series.Add(Series10)
        Me.ChartFRF.Series.Add(Series11)
        Me.ChartFRF.Series.Add(Series12)
        Me.ChartFRF.Series.Add(Series13)
        Me.ChartFRF.Series.Add(Series14)
        Me.ChartFRF.Series.Add(Series15)
        Me.ChartFRF.Size = New System.Drawing.Size(520, 400)
        Me.ChartFRF.TabIndex = 1
        Me.ChartFRF.Text = "Chart1"
        '
        'CMS_FRF
        '
        Me.CMS_FRF.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_FRF.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_FRF_ZoomIn, Me.TSM_FRF_Standard, Me.TSM_FRF_FormatAxes, Me.ToolStripSeparator1, Me.AlleTeileToolStripMenuItem, Me.EingeblendeteTeileToolStripMenuItem, Me.PunktToolStripMenuItem, Me.ToolStripSeparator2, Me.ModeShapesToolStripMenuItem, Me.DirectFrequencyAnalysisToolStripMenuItem})
        Me.CMS_FRF.Name = "CMS_FRF"
        Me.CMS_FRF.Size = New System.Drawing.Size(288, 230)
        '
        'TSM_FRF_ZoomIn
        '
        Me.TSM_FRF_ZoomIn.Name = "TSM_FRF_ZoomIn"
        Me.TSM_FRF_ZoomIn.Size = New System.Drawing.Size(287, 24)
        Me.TSM_FRF_ZoomIn.Text = "Auf Auswahl zoomen"
        '
        'TSM_FRF_Standard
        '
        Me.TSM_FRF_Standard.Name = "TSM_FRF_Standard"
        Me.TSM_FRF_Standard.Size = New System.Drawing.Size(287, 24)
        Me.TSM_FRF_Standard.Text = "Standardeinstellung der Achsen"
        '
        'TSM_FRF_FormatAxes
        '
        Me.TSM_FRF_FormatAxes.Name = "TSM_FRF_FormatAxes"
        Me.TSM_FRF_FormatAxes.Size = New System.Drawing.Size(287, 24)
        Me.TSM_FRF_FormatAxes.Text = "Achsen formatieren"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(284, 6)
        '
        'AlleTeileToolStripMenuItem
        '
        Me.AlleTeileToolStripMenuItem.Name = "AlleTeileToolStripMenuItem"
        Me.AlleTeileToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
        Me.AlleTeileToolStripMenuItem.Text = "Alle Teile"
        '
        'EingeblendeteTeileToolStripMenuItem
        '
        Me.EingeblendeteTeileToolStripMenuItem.Name = "EingeblendeteTeileToolStripMenuItem"
        Me.EingeblendeteTeileToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
        Me.EingeblendeteTeileToolStripMenuItem.Text = "Eingeblendete Teile"
        '
        'PunktToolStripMenuItem
        '
        Me.PunktToolStripMenuItem.Name = "PunktToolStripMenuItem"
        Me.PunktToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
        Me.PunktToolStripMenuItem.Text = "Punkt"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(284, 6)
        '
        'ModeShapesToolStripMenuItem
        '
        Me.ModeShapesToolStripMenuItem.Name = "ModeShapesToolStripMenuItem"
        Me.ModeShapesToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
        Me.ModeShapesToolStripMenuItem.Text = "Mode Shape Analysis"
        '
        'DirectFrequencyAnalysisToolStripMenuItem
        '
        Me.DirectFrequencyAnalysisToolStripMenuItem.Name = "DirectFrequencyAnalysisToolStripMenuItem"
        Me.DirectFrequencyAnalysisToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
        Me.DirectFrequencyAnalysisToolStripMenuItem.Text = "Direct Frequency Analysis"
        '
        'Label_DirectFrequency
        '
        Me.Label_DirectFrequency.AutoSize = True
        Me.Label_DirectFrequency.BackColor = System.Drawing.Color.White
        Me.Label_DirectFrequency.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DirectFrequency.ForeColor = System.Drawing.Color.DarkOrange
        Me.Label_DirectFrequency.Location = New System.Drawing.Point(12, 183)
        Me.Label_DirectFrequency.Name = "Label_DirectFrequency"
        Me.Label_DirectFrequency.Size = New System.Drawing.Size(51, 18)
        Me.Label_DirectFrequency.TabIndex = 2
        Me.Label_DirectFrequency.Text = "Label1"
        '
        'FormFRF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(520, 400)
        Me.Controls.Add(Me.Label_DirectFrequency)
        Me.Controls.Add(Me.ChartFRF)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(520, 360)
        Me.Name = "FormFRF"
        Me.ShowInTaskbar = False
        Me.Text = "FormFRF"
        CType(Me.ChartFRF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_FRF.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ChartFRF As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents CMS_FRF As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ModeShapesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DirectFrequencyAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label_DirectFrequency As System.Windows.Forms.Label
    Friend WithEvents AlleTeileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EingeblendeteTeileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PunktToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_FRF_ZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_FRF_Standard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_FRF_FormatAxes As System.Windows.Forms.ToolStripMenuItem
End Class
