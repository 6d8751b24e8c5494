<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Results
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
        Me.DG_Results = New System.Windows.Forms.DataGridView()
        Me.Column_Result = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DG_Results, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG_Results
        '
        Me.DG_Results.AllowUserToAddRows = False
        Me.DG_Results.AllowUserToDeleteRows = False
        Me.DG_Results.AllowUserToResizeColumns = False
        Me.DG_Results.AllowUserToResizeRows = False
        Me.DG_Results.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DG_Results.ColumnHeadersVisible = False
        Me.DG_Results.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_Result})
        Me.DG_Results.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DG_Results.Location = New System.Drawing.Point(0, 0)
        Me.DG_Results.MultiSelect = False
        Me.DG_Results.Name = "DG_Results"
        Me.DG_Results.RowHeadersVisible = False
        Me.DG_Results.RowTemplate.Height = 24
        Me.DG_Results.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DG_Results.Size = New System.Drawing.Size(250, 300)
        Me.DG_Results.TabIndex = 0
        '
        'Column_Result
        '
        Me.Column_Result.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column_Result.HeaderText = ""
        Me.Column_Result.Name = "Column_Result"
        Me.Column_Result.ReadOnly = True
        Me.Column_Result.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Form_Results
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(250, 300)
        Me.Controls.Add(Me.DG_Results)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Form_Results"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form_Results"
        CType(Me.DG_Results, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DG_Results As System.Windows.Forms.DataGridView
    Friend WithEvents Column_Result As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
