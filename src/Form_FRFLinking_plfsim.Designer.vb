<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_FRFLinking_plfsim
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DGLINK = New System.Windows.Forms.DataGridView()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.CB_Refresh = New System.Windows.Forms.Button()
        Me.CB_AutoDetect = New System.Windows.Forms.Button()
        Me.DGLINK_Result = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGLINK_Frequency = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGLINK_Direction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGLink_Verstaerkung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGLINK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGLINK
        '
        Me.DGLINK.AllowUserToAddRows = False
        Me.DGLINK.AllowUserToDeleteRows = False
        Me.DGLINK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DGLINK.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.DGLINK.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGLINK.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGLINK_Result, Me.DGLINK_Frequency, Me.DGLINK_Direction, Me.DGLink_Verstaerkung})
        Me.DGLINK.Location = New System.Drawing.Point(12, 12)
        Me.DGLINK.Name = "DGLINK"
        Me.DGLINK.RowHeadersVisible = False
        Me.DGLINK.RowTemplate.Height = 24
        Me.DGLINK.Size = New System.Drawing.Size(438, 363)
        Me.DGLINK.TabIndex = 0
        '
        'CB_OK
        '
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(324, 387)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(126, 35)
        Me.CB_OK.TabIndex = 1
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'CB_Refresh
        '
        Me.CB_Refresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_Refresh.Location = New System.Drawing.Point(12, 387)
        Me.CB_Refresh.Name = "CB_Refresh"
        Me.CB_Refresh.Size = New System.Drawing.Size(144, 35)
        Me.CB_Refresh.TabIndex = 2
        Me.CB_Refresh.Text = "Refresh FRF"
        Me.CB_Refresh.UseVisualStyleBackColor = True
        '
        'CB_AutoDetect
        '
        Me.CB_AutoDetect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_AutoDetect.Location = New System.Drawing.Point(162, 387)
        Me.CB_AutoDetect.Name = "CB_AutoDetect"
        Me.CB_AutoDetect.Size = New System.Drawing.Size(120, 35)
        Me.CB_AutoDetect.TabIndex = 3
        Me.CB_AutoDetect.Text = "Auto Detect"
        Me.CB_AutoDetect.UseVisualStyleBackColor = True
        '
        'DGLINK_Result
        '
        Me.DGLINK_Result.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGLINK_Result.FillWeight = 25.0!
        Me.DGLINK_Result.HeaderText = "Result"
        Me.DGLINK_Result.Name = "DGLINK_Result"
        Me.DGLINK_Result.ReadOnly = True
        Me.DGLINK_Result.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGLINK_Frequency
        '
        Me.DGLINK_Frequency.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGLINK_Frequency.FillWeight = 25.0!
        Me.DGLINK_Frequency.HeaderText = "Frequency"
        Me.DGLINK_Frequency.Name = "DGLINK_Frequency"
        Me.DGLINK_Frequency.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGLINK_Direction
        '
        Me.DGLINK_Direction.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DGLINK_Direction.DefaultCellStyle = DataGridViewCellStyle1
        Me.DGLINK_Direction.FillWeight = 25.0!
        Me.DGLINK_Direction.HeaderText = "Direction"
        Me.DGLINK_Direction.Name = "DGLINK_Direction"
        Me.DGLINK_Direction.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGLink_Verstaerkung
        '
        Me.DGLink_Verstaerkung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGLink_Verstaerkung.FillWeight = 25.0!
        Me.DGLink_Verstaerkung.HeaderText = "Amplification"
        Me.DGLink_Verstaerkung.Name = "DGLink_Verstaerkung"
        Me.DGLink_Verstaerkung.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Form_FRFLinking_plfsim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(462, 435)
        Me.Controls.Add(Me.CB_AutoDetect)
        Me.Controls.Add(Me.CB_Refresh)
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.DGLINK)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 480)
        Me.Name = "Form_FRFLinking_plfsim"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Linking FRF to Results"
        CType(Me.DGLINK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DGLINK As DataGridView
    Friend WithEvents CB_OK As Button
    Friend WithEvents CB_Refresh As Button
    Friend WithEvents CB_AutoDetect As Button
    Friend WithEvents DGLINK_Result As DataGridViewTextBoxColumn
    Friend WithEvents DGLINK_Frequency As DataGridViewTextBoxColumn
    Friend WithEvents DGLINK_Direction As DataGridViewTextBoxColumn
    Friend WithEvents DGLink_Verstaerkung As DataGridViewTextBoxColumn
End Class
