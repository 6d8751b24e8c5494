<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImportFRFplfsim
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TB_GXYZ = New System.Windows.Forms.TextBox()
        Me.CB_GXYZ = New System.Windows.Forms.Button()
        Me.CB_ImportFRF = New System.Windows.Forms.Button()
        Me.CB_Phase = New System.Windows.Forms.Button()
        Me.TB_Phase = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_GXXREL = New System.Windows.Forms.TextBox()
        Me.TextBox_GYYREL = New System.Windows.Forms.TextBox()
        Me.TextBox_GZZREL = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CB_DeleteAllFRFs = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CB_FillGII = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_Postfix = New System.Windows.Forms.ComboBox()
        Me.CheckBox_G3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_G2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox_G1 = New System.Windows.Forms.CheckBox()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "GXYZ"
        '
        'TB_GXYZ
        '
        Me.TB_GXYZ.Location = New System.Drawing.Point(66, 21)
        Me.TB_GXYZ.Name = "TB_GXYZ"
        Me.TB_GXYZ.Size = New System.Drawing.Size(336, 22)
        Me.TB_GXYZ.TabIndex = 2
        '
        'CB_GXYZ
        '
        Me.CB_GXYZ.Location = New System.Drawing.Point(408, 19)
        Me.CB_GXYZ.Name = "CB_GXYZ"
        Me.CB_GXYZ.Size = New System.Drawing.Size(32, 22)
        Me.CB_GXYZ.TabIndex = 9
        Me.CB_GXYZ.Text = "..."
        Me.CB_GXYZ.UseVisualStyleBackColor = True
        '
        'CB_ImportFRF
        '
        Me.CB_ImportFRF.Location = New System.Drawing.Point(331, 83)
        Me.CB_ImportFRF.Name = "CB_ImportFRF"
        Me.CB_ImportFRF.Size = New System.Drawing.Size(109, 30)
        Me.CB_ImportFRF.TabIndex = 13
        Me.CB_ImportFRF.Text = "Import"
        Me.CB_ImportFRF.UseVisualStyleBackColor = True
        '
        'CB_Phase
        '
        Me.CB_Phase.Location = New System.Drawing.Point(408, 47)
        Me.CB_Phase.Name = "CB_Phase"
        Me.CB_Phase.Size = New System.Drawing.Size(32, 22)
        Me.CB_Phase.TabIndex = 16
        Me.CB_Phase.Text = "..."
        Me.CB_Phase.UseVisualStyleBackColor = True
        '
        'TB_Phase
        '
        Me.TB_Phase.Location = New System.Drawing.Point(66, 49)
        Me.TB_Phase.Name = "TB_Phase"
        Me.TB_Phase.Size = New System.Drawing.Size(336, 22)
        Me.TB_Phase.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 17)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Phase"
        '
        'TextBox_GXXREL
        '
        Me.TextBox_GXXREL.Location = New System.Drawing.Point(66, 24)
        Me.TextBox_GXXREL.Name = "TextBox_GXXREL"
        Me.TextBox_GXXREL.Size = New System.Drawing.Size(82, 22)
        Me.TextBox_GXXREL.TabIndex = 17
        Me.TextBox_GXXREL.Text = "GXX"
        '
        'TextBox_GYYREL
        '
        Me.TextBox_GYYREL.Location = New System.Drawing.Point(212, 24)
        Me.TextBox_GYYREL.Name = "TextBox_GYYREL"
        Me.TextBox_GYYREL.Size = New System.Drawing.Size(82, 22)
        Me.TextBox_GYYREL.TabIndex = 19
        Me.TextBox_GYYREL.Text = "GYY"
        '
        'TextBox_GZZREL
        '
        Me.TextBox_GZZREL.Location = New System.Drawing.Point(358, 24)
        Me.TextBox_GZZREL.Name = "TextBox_GZZREL"
        Me.TextBox_GZZREL.Size = New System.Drawing.Size(82, 22)
        Me.TextBox_GZZREL.TabIndex = 21
        Me.TextBox_GZZREL.Text = "GZZ"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CB_ImportFRF)
        Me.GroupBox1.Controls.Add(Me.CB_DeleteAllFRFs)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TB_GXYZ)
        Me.GroupBox1.Controls.Add(Me.CB_GXYZ)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TB_Phase)
        Me.GroupBox1.Controls.Add(Me.CB_Phase)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 114)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 123)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Import FRF from MD/ADAMS"
        '
        'CB_DeleteAllFRFs
        '
        Me.CB_DeleteAllFRFs.Location = New System.Drawing.Point(66, 79)
        Me.CB_DeleteAllFRFs.Name = "CB_DeleteAllFRFs"
        Me.CB_DeleteAllFRFs.Size = New System.Drawing.Size(180, 28)
        Me.CB_DeleteAllFRFs.TabIndex = 25
        Me.CB_DeleteAllFRFs.Text = "Delete All FRF"
        Me.CB_DeleteAllFRFs.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CB_FillGII)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.ComboBox_Postfix)
        Me.GroupBox2.Controls.Add(Me.CheckBox_G3)
        Me.GroupBox2.Controls.Add(Me.CheckBox_G2)
        Me.GroupBox2.Controls.Add(Me.CheckBox_G1)
        Me.GroupBox2.Controls.Add(Me.TextBox_GZZREL)
        Me.GroupBox2.Controls.Add(Me.TextBox_GXXREL)
        Me.GroupBox2.Controls.Add(Me.TextBox_GYYREL)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(456, 96)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Usage and Names"
        '
        'CB_FillGII
        '
        Me.CB_FillGII.Location = New System.Drawing.Point(301, 58)
        Me.CB_FillGII.Name = "CB_FillGII"
        Me.CB_FillGII.Size = New System.Drawing.Size(139, 28)
        Me.CB_FillGII.TabIndex = 27
        Me.CB_FillGII.Text = "Fill GII"
        Me.CB_FillGII.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 17)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Postfix"
        '
        'ComboBox_Postfix
        '
        Me.ComboBox_Postfix.FormattingEnabled = True
        Me.ComboBox_Postfix.Location = New System.Drawing.Point(66, 57)
        Me.ComboBox_Postfix.Name = "ComboBox_Postfix"
        Me.ComboBox_Postfix.Size = New System.Drawing.Size(82, 24)
        Me.ComboBox_Postfix.TabIndex = 25
        '
        'CheckBox_G3
        '
        Me.CheckBox_G3.AutoSize = True
        Me.CheckBox_G3.Checked = True
        Me.CheckBox_G3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_G3.Location = New System.Drawing.Point(307, 26)
        Me.CheckBox_G3.Name = "CheckBox_G3"
        Me.CheckBox_G3.Size = New System.Drawing.Size(49, 21)
        Me.CheckBox_G3.TabIndex = 24
        Me.CheckBox_G3.Text = "G3"
        Me.CheckBox_G3.UseVisualStyleBackColor = True
        '
        'CheckBox_G2
        '
        Me.CheckBox_G2.AutoSize = True
        Me.CheckBox_G2.Checked = True
        Me.CheckBox_G2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_G2.Location = New System.Drawing.Point(161, 26)
        Me.CheckBox_G2.Name = "CheckBox_G2"
        Me.CheckBox_G2.Size = New System.Drawing.Size(49, 21)
        Me.CheckBox_G2.TabIndex = 23
        Me.CheckBox_G2.Text = "G2"
        Me.CheckBox_G2.UseVisualStyleBackColor = True
        '
        'CheckBox_G1
        '
        Me.CheckBox_G1.AutoSize = True
        Me.CheckBox_G1.Checked = True
        Me.CheckBox_G1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_G1.Location = New System.Drawing.Point(15, 26)
        Me.CheckBox_G1.Name = "CheckBox_G1"
        Me.CheckBox_G1.Size = New System.Drawing.Size(49, 21)
        Me.CheckBox_G1.TabIndex = 22
        Me.CheckBox_G1.Text = "G1"
        Me.CheckBox_G1.UseVisualStyleBackColor = True
        '
        'CB_OK
        '
        Me.CB_OK.Location = New System.Drawing.Point(345, 246)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(123, 28)
        Me.CB_OK.TabIndex = 26
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'FormImportFRFplfsim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(482, 287)
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 334)
        Me.Name = "FormImportFRFplfsim"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manage FRF"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents TB_GXYZ As TextBox
    Friend WithEvents CB_GXYZ As Button
    Friend WithEvents CB_ImportFRF As Button
    Friend WithEvents CB_Phase As Button
    Friend WithEvents TB_Phase As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox_GXXREL As TextBox
    Friend WithEvents TextBox_GYYREL As TextBox
    Friend WithEvents TextBox_GZZREL As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents CheckBox_G3 As CheckBox
    Friend WithEvents CheckBox_G2 As CheckBox
    Friend WithEvents CheckBox_G1 As CheckBox
    Friend WithEvents CB_DeleteAllFRFs As Button
    Friend WithEvents CB_OK As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox_Postfix As ComboBox
    Friend WithEvents CB_FillGII As Button
End Class
