<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_plfsim_MoveVertices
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
        Me.TB_dX = New System.Windows.Forms.TextBox()
        Me.TB_dY = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TB_dZ = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CB_Move = New System.Windows.Forms.Button()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "dX"
        '
        'TB_dX
        '
        Me.TB_dX.Location = New System.Drawing.Point(43, 6)
        Me.TB_dX.Name = "TB_dX"
        Me.TB_dX.Size = New System.Drawing.Size(75, 22)
        Me.TB_dX.TabIndex = 1
        Me.TB_dX.Text = "0"
        Me.TB_dX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TB_dY
        '
        Me.TB_dY.Location = New System.Drawing.Point(159, 6)
        Me.TB_dY.Name = "TB_dY"
        Me.TB_dY.Size = New System.Drawing.Size(75, 22)
        Me.TB_dY.TabIndex = 3
        Me.TB_dY.Text = "0"
        Me.TB_dY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(128, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "dY"
        '
        'TB_dZ
        '
        Me.TB_dZ.Location = New System.Drawing.Point(275, 6)
        Me.TB_dZ.Name = "TB_dZ"
        Me.TB_dZ.Size = New System.Drawing.Size(75, 22)
        Me.TB_dZ.TabIndex = 5
        Me.TB_dZ.Text = "0"
        Me.TB_dZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(244, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "dZ"
        '
        'CB_Move
        '
        Me.CB_Move.Location = New System.Drawing.Point(15, 44)
        Me.CB_Move.Name = "CB_Move"
        Me.CB_Move.Size = New System.Drawing.Size(219, 31)
        Me.CB_Move.TabIndex = 6
        Me.CB_Move.Text = "Knoten verschieben"
        Me.CB_Move.UseVisualStyleBackColor = True
        '
        'CB_OK
        '
        Me.CB_OK.Location = New System.Drawing.Point(248, 44)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(103, 31)
        Me.CB_OK.TabIndex = 7
        Me.CB_OK.Text = "Abbrechen"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'Form_plfsim_MoveVertices
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(363, 87)
        Me.ControlBox = False
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.CB_Move)
        Me.Controls.Add(Me.TB_dZ)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TB_dY)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TB_dX)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(381, 134)
        Me.Name = "Form_plfsim_MoveVertices"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Knoten verschieben"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents TB_dX As TextBox
    Friend WithEvents TB_dY As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TB_dZ As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CB_Move As Button
    Friend WithEvents CB_OK As Button
End Class
