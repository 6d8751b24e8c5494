<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_plfsim_SelfWeight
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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DGSelfWeight = New System.Windows.Forms.DataGridView()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.CB_DeleteFlag = New System.Windows.Forms.Button()
        Me.CB_FirstPivotPointForAll = New System.Windows.Forms.Button()
        Me.Column_LoadCase = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_FrameNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_DX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_DY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_DZ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_X0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Y0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Z0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_X1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Y1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Z1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_DA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGSelfWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGSelfWeight
        '
        Me.DGSelfWeight.AllowUserToAddRows = False
        Me.DGSelfWeight.AllowUserToDeleteRows = False
        Me.DGSelfWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DGSelfWeight.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.DGSelfWeight.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGSelfWeight.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_LoadCase, Me.Column_FrameNo, Me.Column_DX, Me.Column_DY, Me.Column_DZ, Me.Column_X0, Me.Column_Y0, Me.Column_Z0, Me.Column_X1, Me.Column_Y1, Me.Column_Z1, Me.Column_DA})
        Me.DGSelfWeight.Location = New System.Drawing.Point(12, 12)
        Me.DGSelfWeight.Name = "DGSelfWeight"
        Me.DGSelfWeight.RowHeadersVisible = False
        Me.DGSelfWeight.RowTemplate.Height = 24
        Me.DGSelfWeight.Size = New System.Drawing.Size(756, 284)
        Me.DGSelfWeight.TabIndex = 0
        '
        'CB_OK
        '
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(527, 309)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(241, 32)
        Me.CB_OK.TabIndex = 1
        Me.CB_OK.Text = "Define as Self-Weight Data"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'CB_DeleteFlag
        '
        Me.CB_DeleteFlag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_DeleteFlag.Location = New System.Drawing.Point(12, 309)
        Me.CB_DeleteFlag.Name = "CB_DeleteFlag"
        Me.CB_DeleteFlag.Size = New System.Drawing.Size(241, 32)
        Me.CB_DeleteFlag.TabIndex = 2
        Me.CB_DeleteFlag.Text = "Delete Self-Weight Flag"
        Me.CB_DeleteFlag.UseVisualStyleBackColor = True
        '
        'CB_FirstPivotPointForAll
        '
        Me.CB_FirstPivotPointForAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_FirstPivotPointForAll.Location = New System.Drawing.Point(259, 309)
        Me.CB_FirstPivotPointForAll.Name = "CB_FirstPivotPointForAll"
        Me.CB_FirstPivotPointForAll.Size = New System.Drawing.Size(212, 32)
        Me.CB_FirstPivotPointForAll.TabIndex = 3
        Me.CB_FirstPivotPointForAll.Text = "Use First Rotation for All"
        Me.CB_FirstPivotPointForAll.UseVisualStyleBackColor = True
        '
        'Column_LoadCase
        '
        Me.Column_LoadCase.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column_LoadCase.FillWeight = 10.0!
        Me.Column_LoadCase.HeaderText = "Load Case"
        Me.Column_LoadCase.Name = "Column_LoadCase"
        Me.Column_LoadCase.ReadOnly = True
        Me.Column_LoadCase.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_FrameNo
        '
        Me.Column_FrameNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_FrameNo.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column_FrameNo.FillWeight = 10.0!
        Me.Column_FrameNo.HeaderText = "Frame No"
        Me.Column_FrameNo.Name = "Column_FrameNo"
        Me.Column_FrameNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_DX
        '
        Me.Column_DX.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_DX.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column_DX.FillWeight = 8.0!
        Me.Column_DX.HeaderText = "DX"
        Me.Column_DX.Name = "Column_DX"
        Me.Column_DX.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_DY
        '
        Me.Column_DY.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_DY.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column_DY.FillWeight = 8.0!
        Me.Column_DY.HeaderText = "DY"
        Me.Column_DY.Name = "Column_DY"
        Me.Column_DY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_DZ
        '
        Me.Column_DZ.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_DZ.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column_DZ.FillWeight = 8.0!
        Me.Column_DZ.HeaderText = "DZ"
        Me.Column_DZ.Name = "Column_DZ"
        Me.Column_DZ.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_X0
        '
        Me.Column_X0.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_X0.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column_X0.FillWeight = 8.0!
        Me.Column_X0.HeaderText = "X0"
        Me.Column_X0.Name = "Column_X0"
        Me.Column_X0.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_Y0
        '
        Me.Column_Y0.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_Y0.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column_Y0.FillWeight = 8.0!
        Me.Column_Y0.HeaderText = "Y0"
        Me.Column_Y0.Name = "Column_Y0"
        Me.Column_Y0.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_Z0
        '
        Me.Column_Z0.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_Z0.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column_Z0.FillWeight = 8.0!
        Me.Column_Z0.HeaderText = "Z0"
        Me.Column_Z0.Name = "Column_Z0"
        Me.Column_Z0.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_X1
        '
        Me.Column_X1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_X1.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column_X1.FillWeight = 8.0!
        Me.Column_X1.HeaderText = "X1"
        Me.Column_X1.Name = "Column_X1"
        Me.Column_X1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_Y1
        '
        Me.Column_Y1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_Y1.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column_Y1.FillWeight = 8.0!
        Me.Column_Y1.HeaderText = "Y1"
        Me.Column_Y1.Name = "Column_Y1"
        Me.Column_Y1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_Z1
        '
        Me.Column_Z1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_Z1.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column_Z1.FillWeight = 8.0!
        Me.Column_Z1.HeaderText = "Z1"
        Me.Column_Z1.Name = "Column_Z1"
        Me.Column_Z1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_DA
        '
        Me.Column_DA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_DA.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column_DA.FillWeight = 8.0!
        Me.Column_DA.HeaderText = "DA [°]"
        Me.Column_DA.Name = "Column_DA"
        Me.Column_DA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Form_plfsim_SelfWeight
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(782, 355)
        Me.Controls.Add(Me.CB_FirstPivotPointForAll)
        Me.Controls.Add(Me.CB_DeleteFlag)
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.DGSelfWeight)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 400)
        Me.Name = "Form_plfsim_SelfWeight"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manage Self Weight (Only Visible Parts will be moved)"
        CType(Me.DGSelfWeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGSelfWeight As DataGridView
    Friend WithEvents CB_OK As Button
    Friend WithEvents CB_DeleteFlag As Button
    Friend WithEvents CB_FirstPivotPointForAll As Button
    Friend WithEvents Column_LoadCase As DataGridViewTextBoxColumn
    Friend WithEvents Column_FrameNo As DataGridViewTextBoxColumn
    Friend WithEvents Column_DX As DataGridViewTextBoxColumn
    Friend WithEvents Column_DY As DataGridViewTextBoxColumn
    Friend WithEvents Column_DZ As DataGridViewTextBoxColumn
    Friend WithEvents Column_X0 As DataGridViewTextBoxColumn
    Friend WithEvents Column_Y0 As DataGridViewTextBoxColumn
    Friend WithEvents Column_Z0 As DataGridViewTextBoxColumn
    Friend WithEvents Column_X1 As DataGridViewTextBoxColumn
    Friend WithEvents Column_Y1 As DataGridViewTextBoxColumn
    Friend WithEvents Column_Z1 As DataGridViewTextBoxColumn
    Friend WithEvents Column_DA As DataGridViewTextBoxColumn
End Class
