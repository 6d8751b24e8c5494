<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_plfsim_MoveResults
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
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.CB_Up = New System.Windows.Forms.Button()
        Me.CB_Down = New System.Windows.Forms.Button()
        Me.DG_Resultlist = New System.Windows.Forms.DataGridView()
        Me.Column_Result = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_OldNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DG_Resultlist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CB_OK
        '
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(250, 386)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(200, 35)
        Me.CB_OK.TabIndex = 1
        Me.CB_OK.Text = "Change Result Order"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'CB_Up
        '
        Me.CB_Up.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_Up.Location = New System.Drawing.Point(12, 386)
        Me.CB_Up.Name = "CB_Up"
        Me.CB_Up.Size = New System.Drawing.Size(72, 35)
        Me.CB_Up.TabIndex = 3
        Me.CB_Up.Text = "Up"
        Me.CB_Up.UseVisualStyleBackColor = True
        '
        'CB_Down
        '
        Me.CB_Down.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_Down.Location = New System.Drawing.Point(90, 386)
        Me.CB_Down.Name = "CB_Down"
        Me.CB_Down.Size = New System.Drawing.Size(72, 35)
        Me.CB_Down.TabIndex = 4
        Me.CB_Down.Text = "Down"
        Me.CB_Down.UseVisualStyleBackColor = True
        '
        'DG_Resultlist
        '
        Me.DG_Resultlist.AllowUserToAddRows = False
        Me.DG_Resultlist.AllowUserToDeleteRows = False
        Me.DG_Resultlist.AllowUserToResizeColumns = False
        Me.DG_Resultlist.AllowUserToResizeRows = False
        Me.DG_Resultlist.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DG_Resultlist.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.DG_Resultlist.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG_Resultlist.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_Result, Me.Column_OldNo})
        Me.DG_Resultlist.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG_Resultlist.Location = New System.Drawing.Point(12, 12)
        Me.DG_Resultlist.MultiSelect = False
        Me.DG_Resultlist.Name = "DG_Resultlist"
        Me.DG_Resultlist.ReadOnly = True
        Me.DG_Resultlist.RowHeadersVisible = False
        Me.DG_Resultlist.RowTemplate.Height = 24
        Me.DG_Resultlist.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DG_Resultlist.Size = New System.Drawing.Size(438, 364)
        Me.DG_Resultlist.TabIndex = 5
        '
        'Column_Result
        '
        Me.Column_Result.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column_Result.FillWeight = 80.0!
        Me.Column_Result.HeaderText = "Result"
        Me.Column_Result.Name = "Column_Result"
        Me.Column_Result.ReadOnly = True
        Me.Column_Result.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column_OldNo
        '
        Me.Column_OldNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column_OldNo.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column_OldNo.FillWeight = 20.0!
        Me.Column_OldNo.HeaderText = "Old No"
        Me.Column_OldNo.MinimumWidth = 100
        Me.Column_OldNo.Name = "Column_OldNo"
        Me.Column_OldNo.ReadOnly = True
        Me.Column_OldNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Form_plfsim_MoveResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(462, 435)
        Me.Controls.Add(Me.DG_Resultlist)
        Me.Controls.Add(Me.CB_Down)
        Me.Controls.Add(Me.CB_Up)
        Me.Controls.Add(Me.CB_OK)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 480)
        Me.Name = "Form_plfsim_MoveResults"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Result Order"
        CType(Me.DG_Resultlist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CB_OK As Windows.Forms.Button
    Friend WithEvents CB_Up As Windows.Forms.Button
    Friend WithEvents CB_Down As Windows.Forms.Button
    Friend WithEvents DG_Resultlist As Windows.Forms.DataGridView
    Friend WithEvents Column_Result As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column_OldNo As Windows.Forms.DataGridViewTextBoxColumn
End Class
