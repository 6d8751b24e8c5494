<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVibration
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.ChartVibration = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.CMS_Vibration = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_Vibration_ZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Vibration_Standard = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Vibration_Messpunkt = New System.Windows.Forms.ToolStripMenuItem()
        Me.LB_VibrationTime = New System.Windows.Forms.Label()
        CType(Me.ChartVibration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_Vibration.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChartVibration
        '
        ChartArea1.AxisX.IsLabelAutoFit = False
        ChartArea1.AxisX.IsMarginVisible = False
        ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisX.MajorTickMark.Enabled = False
        ChartArea1.AxisX.Title = "Zeit [s]"
        ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisY.IsLabelAutoFit = False
        ChartArea1.AxisY.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisY.MajorTickMark.Enabled = False
        ChartArea1.AxisY.Title = "Kraft [N]"
        ChartArea1.AxisY.TitleAlignment = System.Drawing.StringAlignment.Far
        ChartArea1.AxisY.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.Name = "ChartArea1"
        Me.ChartVibration.ChartAreas.Add(ChartArea1)
        Me.ChartVibration.ContextMenuStrip = Me.CMS_Vibration
        Me.ChartVibration.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Alignment = System.Drawing.StringAlignment.Center
        Legend1.DockedToChartArea = "ChartArea1"
        Legend1.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Legend1.IsTextAutoFit = False
        Legend1.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Row
        Legend1.Name = "Legend1"
        Me.ChartVibration.Legends.Add(Legend1)
        Me.ChartVibration.Location = New System.Drawing.Point(0, 0)
        Me.ChartVibration.Name = "ChartVibration"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series1.Color = System.Drawing.Color.Black
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series2.Color = System.Drawing.Color.Blue
        Series2.Legend = "Legend1"
        Series2.Name = "Series2"
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series3.Color = System.Drawing.Color.Red
        Series3.Legend = "Legend1"
        Series3.Name = "Series3"
        Series4.BorderWidth = 5
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series4.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series4.Legend = "Legend1"
        Series4.Name = "Series4"
        Me.ChartVibration.Series.Add(Series1)
        Me.ChartVibration.Series.Add(Series2)
        Me.ChartVibration.Series.Add(Series3)
        Me.ChartVibration.Series.Add(Series4)
        Me.ChartVibration.Size = New System.Drawing.Size(520, 360)
        Me.ChartVibration.TabIndex = 1
        Me.ChartVibration.Text = "Chart1"
        '
        'CMS_Vibration
        '
        Me.CMS_Vibration.BackColor = System.Drawing.SystemColors.Window
        Me.CMS_Vibration.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_Vibration_ZoomIn, Me.TSM_Vibration_Standard, Me.ToolStripSeparator1, Me.TSM_Vibration_Messpunkt})
        Me.CMS_Vibration.Name = "CMS_Vibration"
        Me.CMS_Vibration.ShowImageMargin = False
        Me.CMS_Vibration.Size = New System.Drawing.Size(284, 104)
        '
        'TSM_Vibration_ZoomIn
        '
        Me.TSM_Vibration_ZoomIn.Name = "TSM_Vibration_ZoomIn"
        Me.TSM_Vibration_ZoomIn.Size = New System.Drawing.Size(283, 24)
        Me.TSM_Vibration_ZoomIn.Text = "Auf Auswahl zoomen"
        '
        'TSM_Vibration_Standard
        '
        Me.TSM_Vibration_Standard.Name = "TSM_Vibration_Standard"
        Me.TSM_Vibration_Standard.Size = New System.Drawing.Size(283, 24)
        Me.TSM_Vibration_Standard.Text = "Standardeinstellung für die Achsen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(280, 6)
        '
        'TSM_Vibration_Messpunkt
        '
        Me.TSM_Vibration_Messpunkt.Name = "TSM_Vibration_Messpunkt"
        Me.TSM_Vibration_Messpunkt.Size = New System.Drawing.Size(283, 24)
        Me.TSM_Vibration_Messpunkt.Text = "Messpunkt auswählen"
        '
        'LB_VibrationTime
        '
        Me.LB_VibrationTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LB_VibrationTime.BackColor = System.Drawing.Color.White
        Me.LB_VibrationTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_VibrationTime.Location = New System.Drawing.Point(8, 328)
        Me.LB_VibrationTime.Name = "LB_VibrationTime"
        Me.LB_VibrationTime.Size = New System.Drawing.Size(196, 23)
        Me.LB_VibrationTime.TabIndex = 14
        Me.LB_VibrationTime.Text = "LB_Time"
        '
        'FormVibration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(520, 360)
        Me.Controls.Add(Me.LB_VibrationTime)
        Me.Controls.Add(Me.ChartVibration)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(520, 360)
        Me.Name = "FormVibration"
        Me.ShowInTaskbar = False
        Me.Text = "FormVibration"
        CType(Me.ChartVibration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_Vibration.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ChartVibration As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents LB_VibrationTime As Label
    Friend WithEvents CMS_Vibration As ContextMenuStrip
    Friend WithEvents TSM_Vibration_ZoomIn As ToolStripMenuItem
    Friend WithEvents TSM_Vibration_Standard As ToolStripMenuItem
    Friend WithEvents TSM_Vibration_Messpunkt As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
End Class
