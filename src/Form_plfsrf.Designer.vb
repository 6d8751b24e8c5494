<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_plfsrf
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.CB_KeinSchnitt = New System.Windows.Forms.Button()
        Me.CB_Schnitt1 = New System.Windows.Forms.Button()
        Me.CB_Schnitt2 = New System.Windows.Forms.Button()
        Me.CB_Viereckvoll = New System.Windows.Forms.Button()
        Me.CB_ViereckSchnitt = New System.Windows.Forms.Button()
        Me.CB_Flatten = New System.Windows.Forms.Button()
        Me.CB_Switch = New System.Windows.Forms.Button()
        Me.LB_Time = New System.Windows.Forms.Label()
        Me.LB_Mitte = New System.Windows.Forms.Label()
        Me.LB_Frames = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(304, 200)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'CB_KeinSchnitt
        '
        Me.CB_KeinSchnitt.BackColor = System.Drawing.Color.White
        Me.CB_KeinSchnitt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_KeinSchnitt.Image = My.Resources.plfsrf_Rund_KeinSchnitt_32x32
        Me.CB_KeinSchnitt.Location = New System.Drawing.Point(8, 216)
        Me.CB_KeinSchnitt.Name = "CB_KeinSchnitt"
        Me.CB_KeinSchnitt.Size = New System.Drawing.Size(44, 44)
        Me.CB_KeinSchnitt.TabIndex = 1
        Me.CB_KeinSchnitt.UseVisualStyleBackColor = False
        '
        'CB_Schnitt1
        '
        Me.CB_Schnitt1.BackColor = System.Drawing.Color.White
        Me.CB_Schnitt1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Schnitt1.Image = My.Resources.plfsrf_Rund_Schnitt1_32x32
        Me.CB_Schnitt1.Location = New System.Drawing.Point(56, 216)
        Me.CB_Schnitt1.Name = "CB_Schnitt1"
        Me.CB_Schnitt1.Size = New System.Drawing.Size(44, 44)
        Me.CB_Schnitt1.TabIndex = 2
        Me.CB_Schnitt1.UseVisualStyleBackColor = False
        '
        'CB_Schnitt2
        '
        Me.CB_Schnitt2.BackColor = System.Drawing.Color.White
        Me.CB_Schnitt2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Schnitt2.Image = My.Resources.plfsrf_Rund_Schnitt2_32x32
        Me.CB_Schnitt2.Location = New System.Drawing.Point(104, 216)
        Me.CB_Schnitt2.Name = "CB_Schnitt2"
        Me.CB_Schnitt2.Size = New System.Drawing.Size(44, 44)
        Me.CB_Schnitt2.TabIndex = 3
        Me.CB_Schnitt2.UseVisualStyleBackColor = False
        '
        'CB_Viereckvoll
        '
        Me.CB_Viereckvoll.BackColor = System.Drawing.Color.White
        Me.CB_Viereckvoll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Viereckvoll.Image = My.Resources.plfsrf_Rechteck_KeinSchnitt_32x32
        Me.CB_Viereckvoll.Location = New System.Drawing.Point(8, 216)
        Me.CB_Viereckvoll.Name = "CB_Viereckvoll"
        Me.CB_Viereckvoll.Size = New System.Drawing.Size(44, 44)
        Me.CB_Viereckvoll.TabIndex = 4
        Me.CB_Viereckvoll.UseVisualStyleBackColor = False
        '
        'CB_ViereckSchnitt
        '
        Me.CB_ViereckSchnitt.BackColor = System.Drawing.Color.White
        Me.CB_ViereckSchnitt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_ViereckSchnitt.Image = My.Resources.plfsrf_Rechteck_Schnitt_32x32
        Me.CB_ViereckSchnitt.Location = New System.Drawing.Point(56, 216)
        Me.CB_ViereckSchnitt.Name = "CB_ViereckSchnitt"
        Me.CB_ViereckSchnitt.Size = New System.Drawing.Size(44, 44)
        Me.CB_ViereckSchnitt.TabIndex = 5
        Me.CB_ViereckSchnitt.UseVisualStyleBackColor = False
        '
        'CB_Flatten
        '
        Me.CB_Flatten.BackColor = System.Drawing.Color.White
        Me.CB_Flatten.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Flatten.Image = My.Resources.plfsrf_Flatten_32x32
        Me.CB_Flatten.Location = New System.Drawing.Point(152, 216)
        Me.CB_Flatten.Name = "CB_Flatten"
        Me.CB_Flatten.Size = New System.Drawing.Size(44, 44)
        Me.CB_Flatten.TabIndex = 6
        Me.CB_Flatten.UseVisualStyleBackColor = False
        '
        'CB_Switch
        '
        Me.CB_Switch.BackColor = System.Drawing.Color.White
        Me.CB_Switch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Switch.Image = My.Resources.plfsrf_Switch_32x32
        Me.CB_Switch.Location = New System.Drawing.Point(268, 216)
        Me.CB_Switch.Name = "CB_Switch"
        Me.CB_Switch.Size = New System.Drawing.Size(44, 44)
        Me.CB_Switch.TabIndex = 7
        Me.CB_Switch.UseVisualStyleBackColor = False
        '
        'LB_Time
        '
        Me.LB_Time.BackColor = System.Drawing.Color.White
        Me.LB_Time.Location = New System.Drawing.Point(8, 264)
        Me.LB_Time.Name = "LB_Time"
        Me.LB_Time.Size = New System.Drawing.Size(120, 20)
        Me.LB_Time.TabIndex = 8
        Me.LB_Time.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LB_Mitte
        '
        Me.LB_Mitte.BackColor = System.Drawing.Color.White
        Me.LB_Mitte.Location = New System.Drawing.Point(128, 264)
        Me.LB_Mitte.Name = "LB_Mitte"
        Me.LB_Mitte.Size = New System.Drawing.Size(64, 20)
        Me.LB_Mitte.TabIndex = 9
        Me.LB_Mitte.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LB_Frames
        '
        Me.LB_Frames.BackColor = System.Drawing.Color.White
        Me.LB_Frames.Location = New System.Drawing.Point(192, 264)
        Me.LB_Frames.Name = "LB_Frames"
        Me.LB_Frames.Size = New System.Drawing.Size(120, 20)
        Me.LB_Frames.TabIndex = 10
        Me.LB_Frames.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Form_plfsrf
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(320, 292)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.CB_KeinSchnitt)
        Me.Controls.Add(Me.CB_Schnitt1)
        Me.Controls.Add(Me.CB_Schnitt2)
        Me.Controls.Add(Me.CB_Viereckvoll)
        Me.Controls.Add(Me.CB_ViereckSchnitt)
        Me.Controls.Add(Me.CB_Flatten)
        Me.Controls.Add(Me.CB_Switch)
        Me.Controls.Add(Me.LB_Time)
        Me.Controls.Add(Me.LB_Mitte)
        Me.Controls.Add(Me.LB_Frames)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Form_plfsrf"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form_plfsrf"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CB_KeinSchnitt As System.Windows.Forms.Button
    Friend WithEvents CB_Schnitt1 As System.Windows.Forms.Button
    Friend WithEvents CB_Schnitt2 As System.Windows.Forms.Button
    Friend WithEvents CB_Viereckvoll As System.Windows.Forms.Button
    Friend WithEvents CB_ViereckSchnitt As System.Windows.Forms.Button
    Friend WithEvents CB_Flatten As System.Windows.Forms.Button
    Friend WithEvents CB_Switch As System.Windows.Forms.Button
    Friend WithEvents LB_Time As System.Windows.Forms.Label
    Friend WithEvents LB_Mitte As System.Windows.Forms.Label
    Friend WithEvents LB_Frames As System.Windows.Forms.Label
End Class
