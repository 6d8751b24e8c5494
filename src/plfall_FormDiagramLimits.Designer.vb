<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class plfall_FormDiagramLimits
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
        Me.CB_Apply = New System.Windows.Forms.Button()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.CB_Default = New System.Windows.Forms.Button()
        Me.GroupBox_f = New System.Windows.Forms.GroupBox()
        Me.Label_fLimits = New System.Windows.Forms.Label()
        Me.Label_fInterval = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TB_fint = New System.Windows.Forms.TextBox()
        Me.Label_fto = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TB_fmax = New System.Windows.Forms.TextBox()
        Me.TB_fmin = New System.Windows.Forms.TextBox()
        Me.GroupBox_flex = New System.Windows.Forms.GroupBox()
        Me.Label_flexlimits = New System.Windows.Forms.Label()
        Me.Label_flexinterval = New System.Windows.Forms.Label()
        Me.TB_flexInt = New System.Windows.Forms.TextBox()
        Me.Label_flexto = New System.Windows.Forms.Label()
        Me.Label_UnitFlexibility = New System.Windows.Forms.Label()
        Me.TB_flexmax = New System.Windows.Forms.TextBox()
        Me.TB_flexmin = New System.Windows.Forms.TextBox()
        Me.CB_SetAsStandard = New System.Windows.Forms.Button()
        Me.GroupBox_f.SuspendLayout()
        Me.GroupBox_flex.SuspendLayout()
        Me.SuspendLayout()
        '
        'CB_Apply
        '
        Me.CB_Apply.Location = New System.Drawing.Point(454, 106)
        Me.CB_Apply.Name = "CB_Apply"
        Me.CB_Apply.Size = New System.Drawing.Size(141, 32)
        Me.CB_Apply.TabIndex = 21
        Me.CB_Apply.Text = "Übernehmen"
        Me.CB_Apply.UseVisualStyleBackColor = True
        '
        'CB_OK
        '
        Me.CB_OK.Location = New System.Drawing.Point(454, 144)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(141, 32)
        Me.CB_OK.TabIndex = 22
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'CB_Default
        '
        Me.CB_Default.Location = New System.Drawing.Point(12, 106)
        Me.CB_Default.Name = "CB_Default"
        Me.CB_Default.Size = New System.Drawing.Size(281, 32)
        Me.CB_Default.TabIndex = 23
        Me.CB_Default.Text = "Standard wiederherstellen"
        Me.CB_Default.UseVisualStyleBackColor = True
        '
        'GroupBox_f
        '
        Me.GroupBox_f.Controls.Add(Me.Label_fLimits)
        Me.GroupBox_f.Controls.Add(Me.Label_fInterval)
        Me.GroupBox_f.Controls.Add(Me.Label3)
        Me.GroupBox_f.Controls.Add(Me.TB_fint)
        Me.GroupBox_f.Controls.Add(Me.Label_fto)
        Me.GroupBox_f.Controls.Add(Me.Label5)
        Me.GroupBox_f.Controls.Add(Me.TB_fmax)
        Me.GroupBox_f.Controls.Add(Me.TB_fmin)
        Me.GroupBox_f.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox_f.Name = "GroupBox_f"
        Me.GroupBox_f.Size = New System.Drawing.Size(281, 83)
        Me.GroupBox_f.TabIndex = 24
        Me.GroupBox_f.TabStop = False
        Me.GroupBox_f.Text = "Frequenz"
        '
        'Label_fLimits
        '
        Me.Label_fLimits.AutoSize = True
        Me.Label_fLimits.Location = New System.Drawing.Point(10, 24)
        Me.Label_fLimits.Name = "Label_fLimits"
        Me.Label_fLimits.Size = New System.Drawing.Size(63, 17)
        Me.Label_fLimits.TabIndex = 41
        Me.Label_fLimits.Text = "Grenzen"
        '
        'Label_fInterval
        '
        Me.Label_fInterval.AutoSize = True
        Me.Label_fInterval.Location = New System.Drawing.Point(10, 52)
        Me.Label_fInterval.Name = "Label_fInterval"
        Me.Label_fInterval.Size = New System.Drawing.Size(57, 17)
        Me.Label_fInterval.TabIndex = 40
        Me.Label_fInterval.Text = "Intervall"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(144, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 17)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Hz"
        '
        'TB_fint
        '
        Me.TB_fint.Location = New System.Drawing.Point(84, 49)
        Me.TB_fint.Name = "TB_fint"
        Me.TB_fint.Size = New System.Drawing.Size(52, 22)
        Me.TB_fint.TabIndex = 36
        Me.TB_fint.Text = "200"
        Me.TB_fint.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_fto
        '
        Me.Label_fto.AutoSize = True
        Me.Label_fto.Location = New System.Drawing.Point(144, 24)
        Me.Label_fto.Name = "Label_fto"
        Me.Label_fto.Size = New System.Drawing.Size(26, 17)
        Me.Label_fto.TabIndex = 38
        Me.Label_fto.Text = "bis"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(240, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 17)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Hz"
        '
        'TB_fmax
        '
        Me.TB_fmax.Location = New System.Drawing.Point(180, 21)
        Me.TB_fmax.Name = "TB_fmax"
        Me.TB_fmax.Size = New System.Drawing.Size(52, 22)
        Me.TB_fmax.TabIndex = 35
        Me.TB_fmax.Text = "1000"
        Me.TB_fmax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TB_fmin
        '
        Me.TB_fmin.Location = New System.Drawing.Point(84, 21)
        Me.TB_fmin.Name = "TB_fmin"
        Me.TB_fmin.Size = New System.Drawing.Size(52, 22)
        Me.TB_fmin.TabIndex = 34
        Me.TB_fmin.Text = "0"
        Me.TB_fmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox_flex
        '
        Me.GroupBox_flex.Controls.Add(Me.Label_flexlimits)
        Me.GroupBox_flex.Controls.Add(Me.Label_flexinterval)
        Me.GroupBox_flex.Controls.Add(Me.TB_flexInt)
        Me.GroupBox_flex.Controls.Add(Me.Label_flexto)
        Me.GroupBox_flex.Controls.Add(Me.Label_UnitFlexibility)
        Me.GroupBox_flex.Controls.Add(Me.TB_flexmax)
        Me.GroupBox_flex.Controls.Add(Me.TB_flexmin)
        Me.GroupBox_flex.Location = New System.Drawing.Point(299, 12)
        Me.GroupBox_flex.Name = "GroupBox_flex"
        Me.GroupBox_flex.Size = New System.Drawing.Size(296, 83)
        Me.GroupBox_flex.TabIndex = 25
        Me.GroupBox_flex.TabStop = False
        Me.GroupBox_flex.Text = "Nachgiebigkeit"
        '
        'Label_flexlimits
        '
        Me.Label_flexlimits.AutoSize = True
        Me.Label_flexlimits.Location = New System.Drawing.Point(10, 24)
        Me.Label_flexlimits.Name = "Label_flexlimits"
        Me.Label_flexlimits.Size = New System.Drawing.Size(63, 17)
        Me.Label_flexlimits.TabIndex = 41
        Me.Label_flexlimits.Text = "Grenzen"
        '
        'Label_flexinterval
        '
        Me.Label_flexinterval.AutoSize = True
        Me.Label_flexinterval.Location = New System.Drawing.Point(10, 52)
        Me.Label_flexinterval.Name = "Label_flexinterval"
        Me.Label_flexinterval.Size = New System.Drawing.Size(57, 17)
        Me.Label_flexinterval.TabIndex = 40
        Me.Label_flexinterval.Text = "Intervall"
        '
        'TB_flexInt
        '
        Me.TB_flexInt.Enabled = False
        Me.TB_flexInt.Location = New System.Drawing.Point(84, 49)
        Me.TB_flexInt.Name = "TB_flexInt"
        Me.TB_flexInt.ReadOnly = True
        Me.TB_flexInt.Size = New System.Drawing.Size(52, 22)
        Me.TB_flexInt.TabIndex = 36
        Me.TB_flexInt.Text = "1"
        Me.TB_flexInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_flexto
        '
        Me.Label_flexto.AutoSize = True
        Me.Label_flexto.Location = New System.Drawing.Point(144, 24)
        Me.Label_flexto.Name = "Label_flexto"
        Me.Label_flexto.Size = New System.Drawing.Size(26, 17)
        Me.Label_flexto.TabIndex = 38
        Me.Label_flexto.Text = "bis"
        '
        'Label_UnitFlexibility
        '
        Me.Label_UnitFlexibility.AutoSize = True
        Me.Label_UnitFlexibility.Location = New System.Drawing.Point(240, 24)
        Me.Label_UnitFlexibility.Name = "Label_UnitFlexibility"
        Me.Label_UnitFlexibility.Size = New System.Drawing.Size(41, 17)
        Me.Label_UnitFlexibility.TabIndex = 37
        Me.Label_UnitFlexibility.Text = "µm/N"
        '
        'TB_flexmax
        '
        Me.TB_flexmax.Location = New System.Drawing.Point(180, 21)
        Me.TB_flexmax.Name = "TB_flexmax"
        Me.TB_flexmax.Size = New System.Drawing.Size(52, 22)
        Me.TB_flexmax.TabIndex = 35
        Me.TB_flexmax.Text = "1000"
        Me.TB_flexmax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TB_flexmin
        '
        Me.TB_flexmin.Location = New System.Drawing.Point(84, 21)
        Me.TB_flexmin.Name = "TB_flexmin"
        Me.TB_flexmin.Size = New System.Drawing.Size(52, 22)
        Me.TB_flexmin.TabIndex = 34
        Me.TB_flexmin.Text = "0"
        Me.TB_flexmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CB_SetAsStandard
        '
        Me.CB_SetAsStandard.Location = New System.Drawing.Point(12, 144)
        Me.CB_SetAsStandard.Name = "CB_SetAsStandard"
        Me.CB_SetAsStandard.Size = New System.Drawing.Size(281, 32)
        Me.CB_SetAsStandard.TabIndex = 26
        Me.CB_SetAsStandard.Text = "Als Standard übernehmen"
        Me.CB_SetAsStandard.UseVisualStyleBackColor = True
        '
        'plfall_FormDiagramLimits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(606, 187)
        Me.Controls.Add(Me.CB_SetAsStandard)
        Me.Controls.Add(Me.GroupBox_flex)
        Me.Controls.Add(Me.GroupBox_f)
        Me.Controls.Add(Me.CB_Default)
        Me.Controls.Add(Me.CB_Apply)
        Me.Controls.Add(Me.CB_OK)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(624, 234)
        Me.Name = "plfall_FormDiagramLimits"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Diagram Limits"
        Me.GroupBox_f.ResumeLayout(False)
        Me.GroupBox_f.PerformLayout()
        Me.GroupBox_flex.ResumeLayout(False)
        Me.GroupBox_flex.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CB_Apply As Windows.Forms.Button
    Friend WithEvents CB_OK As Windows.Forms.Button
    Friend WithEvents CB_Default As Windows.Forms.Button
    Friend WithEvents GroupBox_f As Windows.Forms.GroupBox
    Friend WithEvents Label_fLimits As Windows.Forms.Label
    Friend WithEvents Label_fInterval As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents TB_fint As Windows.Forms.TextBox
    Friend WithEvents Label_fto As Windows.Forms.Label
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents TB_fmax As Windows.Forms.TextBox
    Friend WithEvents TB_fmin As Windows.Forms.TextBox
    Friend WithEvents GroupBox_flex As Windows.Forms.GroupBox
    Friend WithEvents Label_flexlimits As Windows.Forms.Label
    Friend WithEvents Label_flexinterval As Windows.Forms.Label
    Friend WithEvents TB_flexInt As Windows.Forms.TextBox
    Friend WithEvents Label_flexto As Windows.Forms.Label
    Friend WithEvents Label_UnitFlexibility As Windows.Forms.Label
    Friend WithEvents TB_flexmax As Windows.Forms.TextBox
    Friend WithEvents TB_flexmin As Windows.Forms.TextBox
    Friend WithEvents CB_SetAsStandard As Windows.Forms.Button
End Class
