<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormForces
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormForces))
    Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
    Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
    Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
    Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
    Me.ChartForces = New System.Windows.Forms.DataVisualization.Charting.Chart()
    Me.Forces_ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.TSM_Forces_ZoomIn = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSM_Forces_Standard = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.Forces_Komponente1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Forces_Komponente2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Forces_Komponente3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.Forces_KraftresultierendeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Forces_MomentenresultierendeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Forces_KraefteAufSchneideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide6ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide7ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide8ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide9ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide10ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide11ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide13ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide14ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide15ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide16ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide17ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide18ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide19ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide20ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide21ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide22ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide23ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide24ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Schneide25ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.LB_ForcesTime = New System.Windows.Forms.Label()
    Me.LB_Frame = New System.Windows.Forms.Label()
    CType(Me.ChartForces, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Forces_ContextMenuStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ChartForces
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
    Me.ChartForces.ChartAreas.Add(ChartArea1)
    Me.ChartForces.Dock = System.Windows.Forms.DockStyle.Fill
    Legend1.Alignment = System.Drawing.StringAlignment.Center
    Legend1.DockedToChartArea = "ChartArea1"
    Legend1.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
    Legend1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Legend1.IsTextAutoFit = False
    Legend1.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Row
    Legend1.Name = "Legend1"
    Me.ChartForces.Legends.Add(Legend1)
    Me.ChartForces.Location = New System.Drawing.Point(0, 0)
    Me.ChartForces.Name = "ChartForces"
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
    Me.ChartForces.Series.Add(Series1)
    Me.ChartForces.Series.Add(Series2)
    Me.ChartForces.Series.Add(Series3)
    Me.ChartForces.Series.Add(Series4)
    Me.ChartForces.Size = New System.Drawing.Size(520, 340)
    Me.ChartForces.TabIndex = 0
    Me.ChartForces.Text = "Chart1"
    '
    'Forces_ContextMenuStrip1
    '
    Me.Forces_ContextMenuStrip1.BackColor = System.Drawing.SystemColors.Window
    Me.Forces_ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_Forces_ZoomIn, Me.TSM_Forces_Standard, Me.ToolStripSeparator2, Me.Forces_Komponente1ToolStripMenuItem, Me.Forces_Komponente2ToolStripMenuItem, Me.Forces_Komponente3ToolStripMenuItem, Me.ToolStripSeparator1, Me.Forces_KraftresultierendeToolStripMenuItem, Me.Forces_MomentenresultierendeToolStripMenuItem, Me.Forces_KraefteAufSchneideToolStripMenuItem})
    Me.Forces_ContextMenuStrip1.Name = "Forces_ContextMenuStrip1"
    Me.Forces_ContextMenuStrip1.Size = New System.Drawing.Size(288, 230)
    '
    'TSM_Forces_ZoomIn
    '
    Me.TSM_Forces_ZoomIn.Name = "TSM_Forces_ZoomIn"
    Me.TSM_Forces_ZoomIn.Size = New System.Drawing.Size(287, 24)
    Me.TSM_Forces_ZoomIn.Text = "Auf Auswahl zoomen"
    '
    'TSM_Forces_Standard
    '
    Me.TSM_Forces_Standard.Name = "TSM_Forces_Standard"
    Me.TSM_Forces_Standard.Size = New System.Drawing.Size(287, 24)
    Me.TSM_Forces_Standard.Text = "Standardeinstellung der Achsen"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(284, 6)
    '
    'Forces_Komponente1ToolStripMenuItem
    '
    Me.Forces_Komponente1ToolStripMenuItem.Name = "Forces_Komponente1ToolStripMenuItem"
    Me.Forces_Komponente1ToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
    Me.Forces_Komponente1ToolStripMenuItem.Text = "1. Komponente"
    '
    'Forces_Komponente2ToolStripMenuItem
    '
    Me.Forces_Komponente2ToolStripMenuItem.Name = "Forces_Komponente2ToolStripMenuItem"
    Me.Forces_Komponente2ToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
    Me.Forces_Komponente2ToolStripMenuItem.Text = "2. Komponente"
    '
    'Forces_Komponente3ToolStripMenuItem
    '
    Me.Forces_Komponente3ToolStripMenuItem.Name = "Forces_Komponente3ToolStripMenuItem"
    Me.Forces_Komponente3ToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
    Me.Forces_Komponente3ToolStripMenuItem.Text = "3. Komponente"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(284, 6)
    '
    'Forces_KraftresultierendeToolStripMenuItem
    '
    Me.Forces_KraftresultierendeToolStripMenuItem.Name = "Forces_KraftresultierendeToolStripMenuItem"
    Me.Forces_KraftresultierendeToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
    Me.Forces_KraftresultierendeToolStripMenuItem.Text = "Kraftresultierende"
    '
    'Forces_MomentenresultierendeToolStripMenuItem
    '
    Me.Forces_MomentenresultierendeToolStripMenuItem.Name = "Forces_MomentenresultierendeToolStripMenuItem"
    Me.Forces_MomentenresultierendeToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
    Me.Forces_MomentenresultierendeToolStripMenuItem.Text = "Momentenresultierende"
    '
    'Forces_KraefteAufSchneideToolStripMenuItem
    '
    Me.Forces_KraefteAufSchneideToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Schneide1ToolStripMenuItem, Me.Schneide2ToolStripMenuItem, Me.Schneide3ToolStripMenuItem, Me.Schneide4ToolStripMenuItem, Me.Schneide5ToolStripMenuItem, Me.Schneide6ToolStripMenuItem, Me.Schneide7ToolStripMenuItem, Me.Schneide8ToolStripMenuItem, Me.Schneide9ToolStripMenuItem, Me.Schneide10ToolStripMenuItem, Me.Schneide11ToolStripMenuItem, Me.Schneide12ToolStripMenuItem, Me.Schneide13ToolStripMenuItem, Me.Schneide14ToolStripMenuItem, Me.Schneide15ToolStripMenuItem, Me.Schneide16ToolStripMenuItem, Me.Schneide17ToolStripMenuItem, Me.Schneide18ToolStripMenuItem, Me.Schneide19ToolStripMenuItem, Me.Schneide20ToolStripMenuItem, Me.Schneide21ToolStripMenuItem, Me.Schneide22ToolStripMenuItem, Me.Schneide23ToolStripMenuItem, Me.Schneide24ToolStripMenuItem, Me.Schneide25ToolStripMenuItem})
    Me.Forces_KraefteAufSchneideToolStripMenuItem.Name = "Forces_KraefteAufSchneideToolStripMenuItem"
    Me.Forces_KraefteAufSchneideToolStripMenuItem.Size = New System.Drawing.Size(287, 24)
    Me.Forces_KraefteAufSchneideToolStripMenuItem.Text = "Kräfte auf Schneide"
    '
    'Schneide1ToolStripMenuItem
    '
    Me.Schneide1ToolStripMenuItem.Name = "Schneide1ToolStripMenuItem"
    Me.Schneide1ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide1ToolStripMenuItem.Text = "Schneide 1"
    '
    'Schneide2ToolStripMenuItem
    '
    Me.Schneide2ToolStripMenuItem.Name = "Schneide2ToolStripMenuItem"
    Me.Schneide2ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide2ToolStripMenuItem.Text = "Schneide 2"
    '
    'Schneide3ToolStripMenuItem
    '
    Me.Schneide3ToolStripMenuItem.Name = "Schneide3ToolStripMenuItem"
    Me.Schneide3ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide3ToolStripMenuItem.Text = "Schneide 3"
    '
    'Schneide4ToolStripMenuItem
    '
    Me.Schneide4ToolStripMenuItem.Name = "Schneide4ToolStripMenuItem"
    Me.Schneide4ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide4ToolStripMenuItem.Text = "Schneide 4"
    '
    'Schneide5ToolStripMenuItem
    '
    Me.Schneide5ToolStripMenuItem.Name = "Schneide5ToolStripMenuItem"
    Me.Schneide5ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide5ToolStripMenuItem.Text = "Schneide 5"
    '
    'Schneide6ToolStripMenuItem
    '
    Me.Schneide6ToolStripMenuItem.Name = "Schneide6ToolStripMenuItem"
    Me.Schneide6ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide6ToolStripMenuItem.Text = "Schneide 6"
    '
    'Schneide7ToolStripMenuItem
    '
    Me.Schneide7ToolStripMenuItem.Name = "Schneide7ToolStripMenuItem"
    Me.Schneide7ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide7ToolStripMenuItem.Text = "Schneide 7"
    '
    'Schneide8ToolStripMenuItem
    '
    Me.Schneide8ToolStripMenuItem.Name = "Schneide8ToolStripMenuItem"
    Me.Schneide8ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide8ToolStripMenuItem.Text = "Schneide 8"
    '
    'Schneide9ToolStripMenuItem
    '
    Me.Schneide9ToolStripMenuItem.Name = "Schneide9ToolStripMenuItem"
    Me.Schneide9ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide9ToolStripMenuItem.Text = "Schneide 9"
    '
    'Schneide10ToolStripMenuItem
    '
    Me.Schneide10ToolStripMenuItem.Name = "Schneide10ToolStripMenuItem"
    Me.Schneide10ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide10ToolStripMenuItem.Text = "Schneide 10"
    '
    'Schneide11ToolStripMenuItem
    '
    Me.Schneide11ToolStripMenuItem.Name = "Schneide11ToolStripMenuItem"
    Me.Schneide11ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide11ToolStripMenuItem.Text = "Schneide 11"
    '
    'Schneide12ToolStripMenuItem
    '
    Me.Schneide12ToolStripMenuItem.Name = "Schneide12ToolStripMenuItem"
    Me.Schneide12ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide12ToolStripMenuItem.Text = "Schneide 12"
    '
    'Schneide13ToolStripMenuItem
    '
    Me.Schneide13ToolStripMenuItem.Name = "Schneide13ToolStripMenuItem"
    Me.Schneide13ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide13ToolStripMenuItem.Text = "Schneide 13"
    '
    'Schneide14ToolStripMenuItem
    '
    Me.Schneide14ToolStripMenuItem.Name = "Schneide14ToolStripMenuItem"
    Me.Schneide14ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide14ToolStripMenuItem.Text = "Schneide 14"
    '
    'Schneide15ToolStripMenuItem
    '
    Me.Schneide15ToolStripMenuItem.Name = "Schneide15ToolStripMenuItem"
    Me.Schneide15ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide15ToolStripMenuItem.Text = "Schneide 15"
    '
    'Schneide16ToolStripMenuItem
    '
    Me.Schneide16ToolStripMenuItem.Name = "Schneide16ToolStripMenuItem"
    Me.Schneide16ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide16ToolStripMenuItem.Text = "Schneide 16"
    '
    'Schneide17ToolStripMenuItem
    '
    Me.Schneide17ToolStripMenuItem.Name = "Schneide17ToolStripMenuItem"
    Me.Schneide17ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide17ToolStripMenuItem.Text = "Schneide 17"
    '
    'Schneide18ToolStripMenuItem
    '
    Me.Schneide18ToolStripMenuItem.Name = "Schneide18ToolStripMenuItem"
    Me.Schneide18ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide18ToolStripMenuItem.Text = "Schneide 18"
    '
    'Schneide19ToolStripMenuItem
    '
    Me.Schneide19ToolStripMenuItem.Name = "Schneide19ToolStripMenuItem"
    Me.Schneide19ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide19ToolStripMenuItem.Text = "Schneide 19"
    '
    'Schneide20ToolStripMenuItem
    '
    Me.Schneide20ToolStripMenuItem.Name = "Schneide20ToolStripMenuItem"
    Me.Schneide20ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide20ToolStripMenuItem.Text = "Schneide 20"
    '
    'Schneide21ToolStripMenuItem
    '
    Me.Schneide21ToolStripMenuItem.Name = "Schneide21ToolStripMenuItem"
    Me.Schneide21ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide21ToolStripMenuItem.Text = "Schneide 21"
    '
    'Schneide22ToolStripMenuItem
    '
    Me.Schneide22ToolStripMenuItem.Name = "Schneide22ToolStripMenuItem"
    Me.Schneide22ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide22ToolStripMenuItem.Text = "Schneide 22"
    '
    'Schneide23ToolStripMenuItem
    '
    Me.Schneide23ToolStripMenuItem.Name = "Schneide23ToolStripMenuItem"
    Me.Schneide23ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide23ToolStripMenuItem.Text = "Schneide 23"
    '
    'Schneide24ToolStripMenuItem
    '
    Me.Schneide24ToolStripMenuItem.Name = "Schneide24ToolStripMenuItem"
    Me.Schneide24ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide24ToolStripMenuItem.Text = "Schneide 24"
    '
    'Schneide25ToolStripMenuItem
    '
    Me.Schneide25ToolStripMenuItem.Name = "Schneide25ToolStripMenuItem"
    Me.Schneide25ToolStripMenuItem.Size = New System.Drawing.Size(158, 24)
    Me.Schneide25ToolStripMenuItem.Text = "Schneide 25"
    '
    'LB_ForcesTime
    '
    Me.LB_ForcesTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.LB_ForcesTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LB_ForcesTime.Location = New System.Drawing.Point(8, 308)
    Me.LB_ForcesTime.Name = "LB_ForcesTime"
    Me.LB_ForcesTime.Size = New System.Drawing.Size(110, 15)
    Me.LB_ForcesTime.TabIndex = 12
    Me.LB_ForcesTime.Text = "LB_Time"
    '
    'LB_Frame
    '
    Me.LB_Frame.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LB_Frame.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LB_Frame.Location = New System.Drawing.Point(404, 308)
    Me.LB_Frame.Name = "LB_Frame"
    Me.LB_Frame.Size = New System.Drawing.Size(104, 15)
    Me.LB_Frame.TabIndex = 13
    Me.LB_Frame.Text = "LB_Frame"
    Me.LB_Frame.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'FormForces
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(520, 340)
    Me.Controls.Add(Me.LB_Frame)
    Me.Controls.Add(Me.LB_ForcesTime)
    Me.Controls.Add(Me.ChartForces)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(520, 340)
    Me.Name = "FormForces"
    Me.ShowInTaskbar = False
    Me.Text = "FormForces"
    CType(Me.ChartForces, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Forces_ContextMenuStrip1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ChartForces As System.Windows.Forms.DataVisualization.Charting.Chart
  Friend WithEvents LB_ForcesTime As System.Windows.Forms.Label
  Friend WithEvents Forces_ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents Forces_Komponente1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Forces_Komponente2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Forces_Komponente3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents Forces_KraftresultierendeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Forces_MomentenresultierendeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Forces_KraefteAufSchneideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide5ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide6ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide7ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide8ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide9ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide10ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide11ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide13ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide14ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide15ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide17ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide18ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide19ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide20ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide21ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide22ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide23ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide24ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide25ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Schneide16ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents LB_Frame As System.Windows.Forms.Label
  Friend WithEvents TSM_Forces_ZoomIn As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TSM_Forces_Standard As System.Windows.Forms.ToolStripMenuItem
End Class
