<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOpenGL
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
        Me.TB_Info = New System.Windows.Forms.TextBox()
        Me.CB_Clipboard = New System.Windows.Forms.Button()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'TB_Info
        '
        Me.TB_Info.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_Info.Location = New System.Drawing.Point(12, 12)
        Me.TB_Info.Multiline = True
        Me.TB_Info.Name = "TB_Info"
        Me.TB_Info.ReadOnly = True
        Me.TB_Info.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TB_Info.Size = New System.Drawing.Size(450, 411)
        Me.TB_Info.TabIndex = 0
        '
        'CB_Clipboard
        '
        Me.CB_Clipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_Clipboard.Location = New System.Drawing.Point(12, 436)
        Me.CB_Clipboard.Name = "CB_Clipboard"
        Me.CB_Clipboard.Size = New System.Drawing.Size(141, 30)
        Me.CB_Clipboard.TabIndex = 15
        Me.CB_Clipboard.Text = "Zwischenablage"
        Me.CB_Clipboard.UseVisualStyleBackColor = True
        '
        'CB_OK
        '
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(359, 436)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(103, 30)
        Me.CB_OK.TabIndex = 14
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(159, 443)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(129, 17)
        Me.LinkLabel1.TabIndex = 16
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "support@vendor.example"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormOpenGL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(474, 479)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.CB_Clipboard)
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.TB_Info)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(492, 524)
        Me.Name = "FormOpenGL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "renlania/VIEW - OpenGL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TB_Info As System.Windows.Forms.TextBox
    Friend WithEvents CB_Clipboard As System.Windows.Forms.Button
    Friend WithEvents CB_OK As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
End Class
