<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Temperatures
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
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series5 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series6 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series8 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.ChartTemp = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.LB_Time = New System.Windows.Forms.Label()
        Me.LB_Date = New System.Windows.Forms.Label()
        Me.CMS_Temperature = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_Temperature_ZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Temperature_Standard = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Temperature_Messpunkt = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.ChartTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_Temperature.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChartTemp
        '
        ChartArea2.AxisX.IsLabelAutoFit = False
        ChartArea2.AxisX.IsMarginVisible = False
        ChartArea2.AxisX.IsStartedFromZero = False
        ChartArea2.AxisX.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea2.AxisX.MajorTickMark.Enabled = False
        ChartArea2.AxisX.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Horizontal
        ChartArea2.AxisX.Title = "Zeit [s]"
        ChartArea2.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea2.AxisY.IsLabelAutoFit = False
        ChartArea2.AxisY.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea2.AxisY.MajorTickMark.Enabled = False
        ChartArea2.AxisY.Title = "Kraft [N]"
        ChartArea2.AxisY.TitleAlignment = System.Drawing.StringAlignment.Far
        ChartArea2.AxisY.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea2.Name = "ChartArea1"
        Me.ChartTemp.ChartAreas.Add(ChartArea2)
        Me.ChartTemp.Dock = System.Windows.Forms.DockStyle.Fill
        Legend2.Alignment = System.Drawing.StringAlignment.Center
        Legend2.DockedToChartArea = "ChartArea1"
        Legend2.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Legend2.IsTextAutoFit = False
        Legend2.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.[Row]
        Legend2.Name = "Legend1"
        Me.ChartTemp.Legends.Add(Legend2)
        Me.ChartTemp.Location = New System.Drawing.Point(0, 0)
        Me.ChartTemp.Name = "ChartTemp"
        Series5.BorderWidth = 2
        Series5.ChartArea = "ChartArea1"
        Series5.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series5.Color = System.Drawing.Color.Black
        Series5.Legend = "Legend1"
        Series5.Name = "Series1"
        Series6.ChartArea = "ChartArea1"
        Series6.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series6.Color = System.Drawing.Color.Blue
        Series6.Legend = "Legend1"
        Series6.Name = "Series2"
        Series7.ChartArea = "ChartArea1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series7.Color = System.Drawing.Color.Red
        Series7.Legend = "Legend1"
        Series7.Name = "Series3"
        Series8.BorderWidth = 8
        Series8.ChartArea = "ChartArea1"
        Series8.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series8.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series8.Legend = "Legend1"
        Series8.Name = "Series4"
        Me.ChartTemp.Series.Add(Series5)
        Me.ChartTemp.Series.Add(Series6)
        Me.ChartTemp.Series.Add(Series7)
        Me.ChartTemp.Series.Add(Series8)
        Me.ChartTemp.Size = New System.Drawing.Size(520, 340)
        Me.ChartTemp.TabIndex = 2
        Me.ChartTemp.Text = "Chart1"
        '
        'LB_Time
        '
        Me.LB_Time.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LB_Time.BackColor = System.Drawing.Color.White
        Me.LB_Time.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LB_Time.Location = New System.Drawing.Point(391, 309)
        Me.LB_Time.Name = "LB_Time"
        Me.LB_Time.Size = New System.Drawing.Size(117, 23)
        Me.LB_Time.TabIndex = 17
        Me.LB_Time.Text = "LB_Frame"
        Me.LB_Time.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LB_Date
        '
        Me.LB_Date.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LB_Date.BackColor = System.Drawing.Color.White
        Me.LB_Date.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LB_Date.Location = New System.Drawing.Point(12, 309)
        Me.LB_Date.Name = "LB_Date"
        Me.LB_Date.Size = New System.Drawing.Size(137, 23)
        Me.LB_Date.TabIndex = 16
        Me.LB_Date.Text = "LB_Time"
        Me.LB_Date.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CMS_Temperature
        '
        Me.CMS_Temperature.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_Temperature_ZoomIn, Me.TSM_Temperature_Standard, Me.ToolStripSeparator1, Me.TSM_Temperature_Messpunkt})
        Me.CMS_Temperature.Name = "CMS_Vibration"
        Me.CMS_Temperature.ShowImageMargin = False
        Me.CMS_Temperature.Size = New System.Drawing.Size(284, 104)
        '
        'TSM_Temperature_ZoomIn
        '
        Me.TSM_Temperature_ZoomIn.Name = "TSM_Temperature_ZoomIn"
        Me.TSM_Temperature_ZoomIn.Size = New System.Drawing.Size(283, 24)
        Me.TSM_Temperature_ZoomIn.Text = "Auf Auswahl zoomen"
        '
        'TSM_Temperature_Standard
        '
        Me.TSM_Temperature_Standard.Name = "TSM_Temperature_Standard"
        Me.TSM_Temperature_Standard.Size = New System.Drawing.Size(283, 24)
        Me.TSM_Temperature_Standard.Text = "Standardeinstellung für die Achsen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(280, 6)
        '
        'TSM_Temperature_Messpunkt
        '
        Me.TSM_Temperature_Messpunkt.Name = "TSM_Temperature_Messpunkt"
        Me.TSM_Temperature_Messpunkt.Size = New System.Drawing.Size(283, 24)
        Me.TSM_Temperature_Messpunkt.Text = "Messpunkt auswählen"
        '
        'Form_Temperatures
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 340)
        Me.Controls.Add(Me.LB_Time)
        Me.Controls.Add(Me.LB_Date)
        Me.Controls.Add(Me.ChartTemp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(520, 340)
        Me.Name = "Form_Temperatures"
        Me.ShowInTaskbar = False
        Me.Text = "Form_Temperatures"
        CType(Me.ChartTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_Temperature.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ChartTemp As Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents LB_Time As Windows.Forms.Label
    Friend WithEvents LB_Date As Windows.Forms.Label
    Friend WithEvents CMS_Temperature As Windows.Forms.ContextMenuStrip
    Friend WithEvents TSM_Temperature_ZoomIn As Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_Temperature_Standard As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents TSM_Temperature_Messpunkt As Windows.Forms.ToolStripMenuItem
End Class
