<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_plfmod_Amplification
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
        Me.NumericUpDown_Amplification = New System.Windows.Forms.NumericUpDown()
        Me.Label_Amplification = New System.Windows.Forms.Label()
        Me.Label_Frame = New System.Windows.Forms.Label()
        Me.NumericUpDown_Frame = New System.Windows.Forms.NumericUpDown()
        Me.CB_Next = New System.Windows.Forms.Button()
        CType(Me.NumericUpDown_Amplification, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Frame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NumericUpDown_Amplification
        '
        Me.NumericUpDown_Amplification.DecimalPlaces = 3
        Me.NumericUpDown_Amplification.Location = New System.Drawing.Point(115, 40)
        Me.NumericUpDown_Amplification.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_Amplification.Name = "NumericUpDown_Amplification"
        Me.NumericUpDown_Amplification.Size = New System.Drawing.Size(125, 22)
        Me.NumericUpDown_Amplification.TabIndex = 0
        Me.NumericUpDown_Amplification.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Amplification
        '
        Me.Label_Amplification.AutoSize = True
        Me.Label_Amplification.Location = New System.Drawing.Point(11, 42)
        Me.Label_Amplification.Name = "Label_Amplification"
        Me.Label_Amplification.Size = New System.Drawing.Size(85, 17)
        Me.Label_Amplification.TabIndex = 1
        Me.Label_Amplification.Text = "Verstärkung"
        '
        'Label_Frame
        '
        Me.Label_Frame.AutoSize = True
        Me.Label_Frame.Location = New System.Drawing.Point(11, 14)
        Me.Label_Frame.Name = "Label_Frame"
        Me.Label_Frame.Size = New System.Drawing.Size(48, 17)
        Me.Label_Frame.TabIndex = 3
        Me.Label_Frame.Text = "Frame"
        '
        'NumericUpDown_Frame
        '
        Me.NumericUpDown_Frame.Location = New System.Drawing.Point(115, 12)
        Me.NumericUpDown_Frame.Maximum = New Decimal(New Integer() {48, 0, 0, 0})
        Me.NumericUpDown_Frame.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_Frame.Name = "NumericUpDown_Frame"
        Me.NumericUpDown_Frame.Size = New System.Drawing.Size(125, 22)
        Me.NumericUpDown_Frame.TabIndex = 2
        Me.NumericUpDown_Frame.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Frame.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CB_Next
        '
        Me.CB_Next.Location = New System.Drawing.Point(14, 73)
        Me.CB_Next.Name = "CB_Next"
        Me.CB_Next.Size = New System.Drawing.Size(226, 37)
        Me.CB_Next.TabIndex = 4
        Me.CB_Next.Text = "Nächste Schwingungsform"
        Me.CB_Next.UseVisualStyleBackColor = True
        '
        'Form_plfmod_Amplification
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(252, 123)
        Me.Controls.Add(Me.CB_Next)
        Me.Controls.Add(Me.Label_Frame)
        Me.Controls.Add(Me.NumericUpDown_Frame)
        Me.Controls.Add(Me.Label_Amplification)
        Me.Controls.Add(Me.NumericUpDown_Amplification)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(270, 170)
        Me.Name = "Form_plfmod_Amplification"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Amplification and Phase"
        CType(Me.NumericUpDown_Amplification, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Frame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NumericUpDown_Amplification As NumericUpDown
    Friend WithEvents Label_Amplification As Label
    Friend WithEvents Label_Frame As Label
    Friend WithEvents NumericUpDown_Frame As NumericUpDown
    Friend WithEvents CB_Next As Button
End Class
