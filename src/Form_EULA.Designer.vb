<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_EULA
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
        Me.TB_EULA = New System.Windows.Forms.TextBox()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TB_EULA
        '
        Me.TB_EULA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_EULA.BackColor = System.Drawing.SystemColors.Window
        Me.TB_EULA.Location = New System.Drawing.Point(12, 12)
        Me.TB_EULA.Multiline = True
        Me.TB_EULA.Name = "TB_EULA"
        Me.TB_EULA.ReadOnly = True
        Me.TB_EULA.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_EULA.Size = New System.Drawing.Size(450, 410)
        Me.TB_EULA.TabIndex = 0
        '
        'CB_OK
        '
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(351, 434)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(111, 30)
        Me.CB_OK.TabIndex = 2
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'Form_EULA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(474, 475)
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.TB_EULA)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(492, 522)
        Me.Name = "Form_EULA"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "renlania/VIEW - Nutzungbedingungen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TB_EULA As System.Windows.Forms.TextBox
    Friend WithEvents CB_OK As System.Windows.Forms.Button
End Class
