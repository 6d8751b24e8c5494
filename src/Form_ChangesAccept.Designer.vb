<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ChangesAccept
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ChangesAccept))
        Me.CB_Apply = New System.Windows.Forms.Button()
        Me.CB_Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CB_Apply
        '
        Me.CB_Apply.Location = New System.Drawing.Point(12, 12)
        Me.CB_Apply.Name = "CB_Apply"
        Me.CB_Apply.Size = New System.Drawing.Size(111, 30)
        Me.CB_Apply.TabIndex = 0
        Me.CB_Apply.Text = "Übernehmen"
        Me.CB_Apply.UseVisualStyleBackColor = True
        '
        'CB_Cancel
        '
        Me.CB_Cancel.Location = New System.Drawing.Point(139, 12)
        Me.CB_Cancel.Name = "CB_Cancel"
        Me.CB_Cancel.Size = New System.Drawing.Size(111, 30)
        Me.CB_Cancel.TabIndex = 1
        Me.CB_Cancel.Text = "Abbrechen"
        Me.CB_Cancel.UseVisualStyleBackColor = True
        '
        'Form_ChangesAccept
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(265, 53)
        Me.ControlBox = False
        Me.Controls.Add(Me.CB_Cancel)
        Me.Controls.Add(Me.CB_Apply)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(283, 100)
        Me.Name = "Form_ChangesAccept"
        Me.ShowInTaskbar = False
        Me.Text = "Änderungen übernehmen"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CB_Apply As Button
    Friend WithEvents CB_Cancel As Button
End Class
