<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_plfsim_SavePosition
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
        Me.NumericUpDown_Zoomout = New System.Windows.Forms.NumericUpDown()
        Me.Label_ZoomPersp = New System.Windows.Forms.Label()
        Me.Label_Hochachse = New System.Windows.Forms.Label()
        Me.RadioButton_YAxis = New System.Windows.Forms.RadioButton()
        Me.RadioButton_ZAxis = New System.Windows.Forms.RadioButton()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.Label_ZoomOrtho = New System.Windows.Forms.Label()
        Me.NumericUpDown_ZoomOrtho = New System.Windows.Forms.NumericUpDown()
        Me.CB_SetStandardView = New System.Windows.Forms.Button()
        Me.CB_Trimetric = New System.Windows.Forms.Button()
        Me.CB_RestoreStandardView = New System.Windows.Forms.Button()
        Me.Groupbox_plfall = New System.Windows.Forms.GroupBox()
        Me.CB_ImportView = New System.Windows.Forms.Button()
        Me.GroupBox_plfsim = New System.Windows.Forms.GroupBox()
        Me.CB_ImportResults = New System.Windows.Forms.Button()
        Me.CB_OverwriteNodePositions = New System.Windows.Forms.CheckBox()
        Me.CB_ImportGeometry = New System.Windows.Forms.Button()
        Me.CB_ApplyMoveModel = New System.Windows.Forms.Button()
        Me.NumericUpDown_Z = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Y = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_X = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.NumericUpDown_Zoomout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_ZoomOrtho, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Groupbox_plfall.SuspendLayout()
        Me.GroupBox_plfsim.SuspendLayout()
        CType(Me.NumericUpDown_Z, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_X, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NumericUpDown_Zoomout
        '
        Me.NumericUpDown_Zoomout.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_Zoomout.Location = New System.Drawing.Point(223, 172)
        Me.NumericUpDown_Zoomout.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_Zoomout.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.NumericUpDown_Zoomout.Name = "NumericUpDown_Zoomout"
        Me.NumericUpDown_Zoomout.Size = New System.Drawing.Size(71, 22)
        Me.NumericUpDown_Zoomout.TabIndex = 0
        Me.NumericUpDown_Zoomout.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_ZoomPersp
        '
        Me.Label_ZoomPersp.AutoSize = True
        Me.Label_ZoomPersp.Location = New System.Drawing.Point(12, 174)
        Me.Label_ZoomPersp.Name = "Label_ZoomPersp"
        Me.Label_ZoomPersp.Size = New System.Drawing.Size(205, 17)
        Me.Label_ZoomPersp.TabIndex = 1
        Me.Label_ZoomPersp.Text = "Zoom / Perspektivische Ansicht"
        '
        'Label_Hochachse
        '
        Me.Label_Hochachse.AutoSize = True
        Me.Label_Hochachse.Location = New System.Drawing.Point(12, 27)
        Me.Label_Hochachse.Name = "Label_Hochachse"
        Me.Label_Hochachse.Size = New System.Drawing.Size(194, 17)
        Me.Label_Hochachse.TabIndex = 2
        Me.Label_Hochachse.Text = "Hochachse für Ansichtswürfel"
        '
        'RadioButton_YAxis
        '
        Me.RadioButton_YAxis.AutoSize = True
        Me.RadioButton_YAxis.Location = New System.Drawing.Point(212, 25)
        Me.RadioButton_YAxis.Name = "RadioButton_YAxis"
        Me.RadioButton_YAxis.Size = New System.Drawing.Size(38, 21)
        Me.RadioButton_YAxis.TabIndex = 3
        Me.RadioButton_YAxis.Text = "Y"
        Me.RadioButton_YAxis.UseVisualStyleBackColor = True
        '
        'RadioButton_ZAxis
        '
        Me.RadioButton_ZAxis.AutoSize = True
        Me.RadioButton_ZAxis.Location = New System.Drawing.Point(256, 26)
        Me.RadioButton_ZAxis.Name = "RadioButton_ZAxis"
        Me.RadioButton_ZAxis.Size = New System.Drawing.Size(38, 21)
        Me.RadioButton_ZAxis.TabIndex = 4
        Me.RadioButton_ZAxis.Text = "Z"
        Me.RadioButton_ZAxis.UseVisualStyleBackColor = True
        '
        'CB_OK
        '
        Me.CB_OK.Location = New System.Drawing.Point(551, 251)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(112, 33)
        Me.CB_OK.TabIndex = 7
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'Label_ZoomOrtho
        '
        Me.Label_ZoomOrtho.AutoSize = True
        Me.Label_ZoomOrtho.Location = New System.Drawing.Point(12, 202)
        Me.Label_ZoomOrtho.Name = "Label_ZoomOrtho"
        Me.Label_ZoomOrtho.Size = New System.Drawing.Size(185, 17)
        Me.Label_ZoomOrtho.TabIndex = 9
        Me.Label_ZoomOrtho.Text = "Zoom / Orthogonale Ansicht"
        '
        'NumericUpDown_ZoomOrtho
        '
        Me.NumericUpDown_ZoomOrtho.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_ZoomOrtho.Location = New System.Drawing.Point(223, 200)
        Me.NumericUpDown_ZoomOrtho.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown_ZoomOrtho.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.NumericUpDown_ZoomOrtho.Name = "NumericUpDown_ZoomOrtho"
        Me.NumericUpDown_ZoomOrtho.Size = New System.Drawing.Size(71, 22)
        Me.NumericUpDown_ZoomOrtho.TabIndex = 8
        Me.NumericUpDown_ZoomOrtho.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CB_SetStandardView
        '
        Me.CB_SetStandardView.Location = New System.Drawing.Point(12, 53)
        Me.CB_SetStandardView.Name = "CB_SetStandardView"
        Me.CB_SetStandardView.Size = New System.Drawing.Size(282, 33)
        Me.CB_SetStandardView.TabIndex = 10
        Me.CB_SetStandardView.Text = "Aktuelle Ansicht als Standardansicht"
        Me.CB_SetStandardView.UseVisualStyleBackColor = True
        '
        'CB_Trimetric
        '
        Me.CB_Trimetric.Location = New System.Drawing.Point(12, 92)
        Me.CB_Trimetric.Name = "CB_Trimetric"
        Me.CB_Trimetric.Size = New System.Drawing.Size(282, 33)
        Me.CB_Trimetric.TabIndex = 11
        Me.CB_Trimetric.Text = "Trimetrische Ansicht als Standardansicht"
        Me.CB_Trimetric.UseVisualStyleBackColor = True
        '
        'CB_RestoreStandardView
        '
        Me.CB_RestoreStandardView.Location = New System.Drawing.Point(12, 131)
        Me.CB_RestoreStandardView.Name = "CB_RestoreStandardView"
        Me.CB_RestoreStandardView.Size = New System.Drawing.Size(282, 33)
        Me.CB_RestoreStandardView.TabIndex = 12
        Me.CB_RestoreStandardView.Text = "Standardansicht wiederherstellen"
        Me.CB_RestoreStandardView.UseVisualStyleBackColor = True
        '
        'Groupbox_plfall
        '
        Me.Groupbox_plfall.Controls.Add(Me.CB_SetStandardView)
        Me.Groupbox_plfall.Controls.Add(Me.CB_ImportView)
        Me.Groupbox_plfall.Controls.Add(Me.CB_RestoreStandardView)
        Me.Groupbox_plfall.Controls.Add(Me.NumericUpDown_Zoomout)
        Me.Groupbox_plfall.Controls.Add(Me.CB_Trimetric)
        Me.Groupbox_plfall.Controls.Add(Me.Label_ZoomPersp)
        Me.Groupbox_plfall.Controls.Add(Me.Label_Hochachse)
        Me.Groupbox_plfall.Controls.Add(Me.Label_ZoomOrtho)
        Me.Groupbox_plfall.Controls.Add(Me.RadioButton_YAxis)
        Me.Groupbox_plfall.Controls.Add(Me.NumericUpDown_ZoomOrtho)
        Me.Groupbox_plfall.Controls.Add(Me.RadioButton_ZAxis)
        Me.Groupbox_plfall.Location = New System.Drawing.Point(12, 12)
        Me.Groupbox_plfall.Name = "Groupbox_plfall"
        Me.Groupbox_plfall.Size = New System.Drawing.Size(309, 274)
        Me.Groupbox_plfall.TabIndex = 13
        Me.Groupbox_plfall.TabStop = False
        Me.Groupbox_plfall.Text = "*.plfsim / *.plmod / *.plftda / *.plfsrf"
        '
        'CB_ImportView
        '
        Me.CB_ImportView.Location = New System.Drawing.Point(12, 231)
        Me.CB_ImportView.Name = "CB_ImportView"
        Me.CB_ImportView.Size = New System.Drawing.Size(282, 33)
        Me.CB_ImportView.TabIndex = 11
        Me.CB_ImportView.Text = "Ansicht/Verformungsfaktor importieren"
        Me.CB_ImportView.UseVisualStyleBackColor = True
        '
        'GroupBox_plfsim
        '
        Me.GroupBox_plfsim.Controls.Add(Me.CB_ImportResults)
        Me.GroupBox_plfsim.Controls.Add(Me.CB_OverwriteNodePositions)
        Me.GroupBox_plfsim.Controls.Add(Me.CB_ImportGeometry)
        Me.GroupBox_plfsim.Controls.Add(Me.CB_ApplyMoveModel)
        Me.GroupBox_plfsim.Controls.Add(Me.NumericUpDown_Z)
        Me.GroupBox_plfsim.Controls.Add(Me.Label3)
        Me.GroupBox_plfsim.Controls.Add(Me.NumericUpDown_Y)
        Me.GroupBox_plfsim.Controls.Add(Me.Label2)
        Me.GroupBox_plfsim.Controls.Add(Me.NumericUpDown_X)
        Me.GroupBox_plfsim.Controls.Add(Me.Label1)
        Me.GroupBox_plfsim.Location = New System.Drawing.Point(327, 12)
        Me.GroupBox_plfsim.Name = "GroupBox_plfsim"
        Me.GroupBox_plfsim.Size = New System.Drawing.Size(336, 204)
        Me.GroupBox_plfsim.TabIndex = 14
        Me.GroupBox_plfsim.TabStop = False
        Me.GroupBox_plfsim.Text = "*.plfsim"
        '
        'CB_ImportResults
        '
        Me.CB_ImportResults.Location = New System.Drawing.Point(11, 158)
        Me.CB_ImportResults.Name = "CB_ImportResults"
        Me.CB_ImportResults.Size = New System.Drawing.Size(311, 33)
        Me.CB_ImportResults.TabIndex = 12
        Me.CB_ImportResults.Text = "Ergebnisse aus *.plfsim importieren"
        Me.CB_ImportResults.UseVisualStyleBackColor = True
        '
        'CB_OverwriteNodePositions
        '
        Me.CB_OverwriteNodePositions.AutoSize = True
        Me.CB_OverwriteNodePositions.Location = New System.Drawing.Point(12, 131)
        Me.CB_OverwriteNodePositions.Name = "CB_OverwriteNodePositions"
        Me.CB_OverwriteNodePositions.Size = New System.Drawing.Size(306, 21)
        Me.CB_OverwriteNodePositions.TabIndex = 10
        Me.CB_OverwriteNodePositions.Text = "Geometrie-Knotenpositionen überschreiben"
        Me.CB_OverwriteNodePositions.UseVisualStyleBackColor = True
        '
        'CB_ImportGeometry
        '
        Me.CB_ImportGeometry.Location = New System.Drawing.Point(11, 92)
        Me.CB_ImportGeometry.Name = "CB_ImportGeometry"
        Me.CB_ImportGeometry.Size = New System.Drawing.Size(311, 33)
        Me.CB_ImportGeometry.TabIndex = 9
        Me.CB_ImportGeometry.Text = "Geometrie aus *.plfsim importieren"
        Me.CB_ImportGeometry.UseVisualStyleBackColor = True
        '
        'CB_ApplyMoveModel
        '
        Me.CB_ApplyMoveModel.Location = New System.Drawing.Point(10, 53)
        Me.CB_ApplyMoveModel.Name = "CB_ApplyMoveModel"
        Me.CB_ApplyMoveModel.Size = New System.Drawing.Size(311, 33)
        Me.CB_ApplyMoveModel.TabIndex = 8
        Me.CB_ApplyMoveModel.Text = "Eingeblendete Bauteile verschieben"
        Me.CB_ApplyMoveModel.UseVisualStyleBackColor = True
        '
        'NumericUpDown_Z
        '
        Me.NumericUpDown_Z.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown_Z.Location = New System.Drawing.Point(245, 24)
        Me.NumericUpDown_Z.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown_Z.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NumericUpDown_Z.Name = "NumericUpDown_Z"
        Me.NumericUpDown_Z.Size = New System.Drawing.Size(77, 22)
        Me.NumericUpDown_Z.TabIndex = 6
        Me.NumericUpDown_Z.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(222, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 17)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Z"
        '
        'NumericUpDown_Y
        '
        Me.NumericUpDown_Y.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown_Y.Location = New System.Drawing.Point(136, 24)
        Me.NumericUpDown_Y.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown_Y.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NumericUpDown_Y.Name = "NumericUpDown_Y"
        Me.NumericUpDown_Y.Size = New System.Drawing.Size(77, 22)
        Me.NumericUpDown_Y.TabIndex = 4
        Me.NumericUpDown_Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(113, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Y"
        '
        'NumericUpDown_X
        '
        Me.NumericUpDown_X.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown_X.Location = New System.Drawing.Point(31, 24)
        Me.NumericUpDown_X.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDown_X.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.NumericUpDown_X.Name = "NumericUpDown_X"
        Me.NumericUpDown_X.Size = New System.Drawing.Size(77, 22)
        Me.NumericUpDown_X.TabIndex = 2
        Me.NumericUpDown_X.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "X"
        '
        'Form_plfsim_SavePosition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(678, 298)
        Me.Controls.Add(Me.GroupBox_plfsim)
        Me.Controls.Add(Me.Groupbox_plfall)
        Me.Controls.Add(Me.CB_OK)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(696, 343)
        Me.Name = "Form_plfsim_SavePosition"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Standardansicht einrichten"
        CType(Me.NumericUpDown_Zoomout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_ZoomOrtho, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Groupbox_plfall.ResumeLayout(False)
        Me.Groupbox_plfall.PerformLayout()
        Me.GroupBox_plfsim.ResumeLayout(False)
        Me.GroupBox_plfsim.PerformLayout()
        CType(Me.NumericUpDown_Z, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_X, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NumericUpDown_Zoomout As NumericUpDown
    Friend WithEvents Label_ZoomPersp As Label
    Friend WithEvents Label_Hochachse As Label
    Friend WithEvents RadioButton_YAxis As RadioButton
    Friend WithEvents RadioButton_ZAxis As RadioButton
    Friend WithEvents CB_OK As Button
    Friend WithEvents Label_ZoomOrtho As Label
    Friend WithEvents NumericUpDown_ZoomOrtho As NumericUpDown
    Friend WithEvents CB_SetStandardView As Button
    Friend WithEvents CB_Trimetric As Button
    Friend WithEvents CB_RestoreStandardView As Button
    Friend WithEvents Groupbox_plfall As GroupBox
    Friend WithEvents GroupBox_plfsim As GroupBox
    Friend WithEvents CB_ApplyMoveModel As Button
    Friend WithEvents NumericUpDown_Z As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents NumericUpDown_Y As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDown_X As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents CB_ImportGeometry As Button
    Friend WithEvents CB_OverwriteNodePositions As CheckBox
    Friend WithEvents CB_ImportView As Button
    Friend WithEvents CB_ImportResults As Button
End Class
