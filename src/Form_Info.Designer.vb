<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Info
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox_System = New System.Windows.Forms.GroupBox()
        Me.Label_system = New System.Windows.Forms.Label()
        Me.GroupBox_Graphics = New System.Windows.Forms.GroupBox()
        Me.Label_graphics = New System.Windows.Forms.Label()
        Me.CB_OK = New System.Windows.Forms.Button()
        Me.GroupBox_File = New System.Windows.Forms.GroupBox()
        Me.Label_file = New System.Windows.Forms.Label()
        Me.CB_Nutzungsbedingungen = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox_System.SuspendLayout()
        Me.GroupBox_Graphics.SuspendLayout()
        Me.GroupBox_File.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "renlania/VIEW 2019"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(253, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Copyright © 2013-2019 renlania GmbH"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(353, 34)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(129, 17)
        Me.LinkLabel1.TabIndex = 6
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "view@renlania.example"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox_System
        '
        Me.GroupBox_System.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_System.Controls.Add(Me.Label_system)
        Me.GroupBox_System.Location = New System.Drawing.Point(12, 107)
        Me.GroupBox_System.Name = "GroupBox_System"
        Me.GroupBox_System.Size = New System.Drawing.Size(474, 90)
        Me.GroupBox_System.TabIndex = 7
        Me.GroupBox_System.TabStop = False
        Me.GroupBox_System.Text = "System"
        '
        'Label_system
        '
        Me.Label_system.AutoSize = True
        Me.Label_system.Location = New System.Drawing.Point(13, 25)
        Me.Label_system.Name = "Label_system"
        Me.Label_system.Size = New System.Drawing.Size(96, 51)
        Me.Label_system.TabIndex = 10
        Me.Label_system.Text = "renlania/VIEW" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ffff" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ffff" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'GroupBox_Graphics
        '
        Me.GroupBox_Graphics.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_Graphics.Controls.Add(Me.Label_graphics)
        Me.GroupBox_Graphics.Location = New System.Drawing.Point(12, 203)
        Me.GroupBox_Graphics.Name = "GroupBox_Graphics"
        Me.GroupBox_Graphics.Size = New System.Drawing.Size(474, 90)
        Me.GroupBox_Graphics.TabIndex = 8
        Me.GroupBox_Graphics.TabStop = False
        Me.GroupBox_Graphics.Text = "Graphics"
        '
        'Label_graphics
        '
        Me.Label_graphics.AutoSize = True
        Me.Label_graphics.Location = New System.Drawing.Point(13, 25)
        Me.Label_graphics.Name = "Label_graphics"
        Me.Label_graphics.Size = New System.Drawing.Size(96, 17)
        Me.Label_graphics.TabIndex = 10
        Me.Label_graphics.Text = "renlania/VIEW"
        '
        'CB_OK
        '
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(383, 434)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(103, 30)
        Me.CB_OK.TabIndex = 9
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        '
        'GroupBox_File
        '
        Me.GroupBox_File.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_File.Controls.Add(Me.Label_file)
        Me.GroupBox_File.Location = New System.Drawing.Point(12, 299)
        Me.GroupBox_File.Name = "GroupBox_File"
        Me.GroupBox_File.Size = New System.Drawing.Size(474, 123)
        Me.GroupBox_File.TabIndex = 10
        Me.GroupBox_File.TabStop = False
        Me.GroupBox_File.Text = "File"
        '
        'Label_file
        '
        Me.Label_file.AutoSize = True
        Me.Label_file.Location = New System.Drawing.Point(13, 25)
        Me.Label_file.Name = "Label_file"
        Me.Label_file.Size = New System.Drawing.Size(96, 85)
        Me.Label_file.TabIndex = 10
        Me.Label_file.Text = "renlania/VIEW" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "AA" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "AA" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "AA" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "AA"
        '
        'CB_Nutzungsbedingungen
        '
        Me.CB_Nutzungsbedingungen.Location = New System.Drawing.Point(12, 434)
        Me.CB_Nutzungsbedingungen.Name = "CB_Nutzungsbedingungen"
        Me.CB_Nutzungsbedingungen.Size = New System.Drawing.Size(189, 30)
        Me.CB_Nutzungsbedingungen.TabIndex = 13
        Me.CB_Nutzungsbedingungen.Text = "Nutzungsbedingungen"
        Me.CB_Nutzungsbedingungen.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(385, 17)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "renlania/VIEW includes software developed and copyrighted"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(179, 17)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "by devDept Software S.a.s."
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(362, 82)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(120, 17)
        Me.LinkLabel2.TabIndex = 16
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "www.devdept.com"
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(363, 12)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(119, 17)
        Me.LinkLabel3.TabIndex = 17
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "www.renlania.example"
        Me.LinkLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Form_Info
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(502, 474)
        Me.Controls.Add(Me.LinkLabel3)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CB_Nutzungsbedingungen)
        Me.Controls.Add(Me.GroupBox_File)
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.GroupBox_Graphics)
        Me.Controls.Add(Me.GroupBox_System)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(520, 521)
        Me.Name = "Form_Info"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Info"
        Me.GroupBox_System.ResumeLayout(False)
        Me.GroupBox_System.PerformLayout()
        Me.GroupBox_Graphics.ResumeLayout(False)
        Me.GroupBox_Graphics.PerformLayout()
        Me.GroupBox_File.ResumeLayout(False)
        Me.GroupBox_File.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents GroupBox_System As GroupBox
    Friend WithEvents Label_system As Label
    Friend WithEvents GroupBox_Graphics As GroupBox
    Friend WithEvents Label_graphics As Label
    Friend WithEvents CB_OK As Button
    Friend WithEvents GroupBox_File As GroupBox
    Friend WithEvents Label_file As Label
    Friend WithEvents CB_Nutzungsbedingungen As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents LinkLabel2 As LinkLabel
    Friend WithEvents LinkLabel3 As LinkLabel
End Class
