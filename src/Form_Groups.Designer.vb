<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Groups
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
        Me.DG_Groups = New System.Windows.Forms.DataGridView()
        Me.Column_Show = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip_Groups = New System.Windows.Forms.ContextMenuStrip(Me.components)
        CType(Me.DG_Groups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG_Groups
        '
        Me.DG_Groups.AllowUserToAddRows = False
        Me.DG_Groups.AllowUserToDeleteRows = False
        Me.DG_Groups.AllowUserToResizeColumns = False
        Me.DG_Groups.AllowUserToResizeRows = False
        Me.DG_Groups.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DG_Groups.ColumnHeadersHeight = 24
        Me.DG_Groups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DG_Groups.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_Show, Me.Column_Name})
        Me.DG_Groups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DG_Groups.Location = New System.Drawing.Point(0, 0)
        Me.DG_Groups.MultiSelect = False
        Me.DG_Groups.Name = "DG_Groups"
        Me.DG_Groups.RowHeadersVisible = False
        Me.DG_Groups.RowTemplate.Height = 24
        Me.DG_Groups.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DG_Groups.Size = New System.Drawing.Size(300, 300)
        Me.DG_Groups.TabIndex = 0
        '
        'Column_Show
        '
        Me.Column_Show.HeaderText = "Anzeigen"
        Me.Column_Show.Name = "Column_Show"
        Me.Column_Show.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column_Show.Width = 80
        '
        'Column_Name
        '
        Me.Column_Name.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column_Name.HeaderText = "Bauteil"
        Me.Column_Name.Name = "Column_Name"
        Me.Column_Name.ReadOnly = True
        Me.Column_Name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ContextMenuStrip_Groups
        '
        Me.ContextMenuStrip_Groups.Name = "ContextMenuStrip_Groups"
        Me.ContextMenuStrip_Groups.ShowImageMargin = False
        Me.ContextMenuStrip_Groups.Size = New System.Drawing.Size(36, 4)
        '
        'Form_Groups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(300, 300)
        Me.Controls.Add(Me.DG_Groups)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Form_Groups"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form_Groups"
        CType(Me.DG_Groups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DG_Groups As System.Windows.Forms.DataGridView
    Friend WithEvents Column_Show As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContextMenuStrip_Groups As System.Windows.Forms.ContextMenuStrip
End Class
