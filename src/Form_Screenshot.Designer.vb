<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Screenshot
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
        Me.CB_PPT = New System.Windows.Forms.Button()
        Me.CB_PPTNextResult = New System.Windows.Forms.Button()
        Me.CB_PPTZielbereich = New System.Windows.Forms.Button()
        Me.CB_CS = New System.Windows.Forms.Button()
        Me.CB_RestoreView = New System.Windows.Forms.Button()
        Me.CB_SaveView = New System.Windows.Forms.Button()
        Me.RB_View3 = New System.Windows.Forms.RadioButton()
        Me.RB_View2 = New System.Windows.Forms.RadioButton()
        Me.RB_View1 = New System.Windows.Forms.RadioButton()
        Me.CB_Animation = New System.Windows.Forms.Button()
        Me.CB_Animation_AllResults = New System.Windows.Forms.Button()
        Me.NumericUpDown_Hoehe = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_Breite = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CB_HochBitmap = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Scale = New System.Windows.Forms.NumericUpDown()
        Me.CB_CropPPT = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ComboBox_Skalierung = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Dauer = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox_Videoformat = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CB_OK = New System.Windows.Forms.Button()
        CType(Me.NumericUpDown_Hoehe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Breite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.NumericUpDown_Scale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.NumericUpDown_Dauer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'CB_PPT
        Me.CB_PPT.BackColor = System.Drawing.SystemColors.Control
        Me.CB_PPT.Location = New System.Drawing.Point(10, 115)
        Me.CB_PPT.Name = "CB_PPT"
        Me.CB_PPT.Size = New System.Drawing.Size(132, 30)
        Me.CB_PPT.TabIndex = 7
        Me.CB_PPT.Text = ">>> PPT"
        Me.CB_PPT.UseVisualStyleBackColor = True
        'CB_PPTNextResult
        Me.CB_PPTNextResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_PPTNextResult.BackColor = System.Drawing.SystemColors.Control
        Me.CB_PPTNextResult.Location = New System.Drawing.Point(10, 151)
        Me.CB_PPTNextResult.Name = "CB_PPTNextResult"
        Me.CB_PPTNextResult.Size = New System.Drawing.Size(316, 30)
        Me.CB_PPTNextResult.TabIndex = 9
        Me.CB_PPTNextResult.Text = "Alle Ergebnisse >>> PPT"
        Me.CB_PPTNextResult.UseVisualStyleBackColor = True
        'CB_PPTZielbereich
        Me.CB_PPTZielbereich.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_PPTZielbereich.BackColor = System.Drawing.SystemColors.Control
        Me.CB_PPTZielbereich.Location = New System.Drawing.Point(148, 115)
        Me.CB_PPTZielbereich.Name = "CB_PPTZielbereich"
        Me.CB_PPTZielbereich.Size = New System.Drawing.Size(178, 30)
        Me.CB_PPTZielbereich.TabIndex = 8
        Me.CB_PPTZielbereich.Text = "PPT-Zielbereich"
        Me.CB_PPTZielbereich.UseVisualStyleBackColor = True
        'CB_CS
        Me.CB_CS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_CS.BackColor = System.Drawing.SystemColors.Control
        Me.CB_CS.Location = New System.Drawing.Point(12, 254)
        Me.CB_CS.Name = "CB_CS"
        Me.CB_CS.Size = New System.Drawing.Size(156, 32)
        Me.CB_CS.TabIndex = 1
        Me.CB_CS.Text = "CS >>> PPT (F11)"
        Me.CB_CS.UseVisualStyleBackColor = True
        'CB_RestoreView
        Me.CB_RestoreView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_RestoreView.BackColor = System.Drawing.SystemColors.Control
        Me.CB_RestoreView.Location = New System.Drawing.Point(10, 43)
        Me.CB_RestoreView.Name = "CB_RestoreView"
        Me.CB_RestoreView.Size = New System.Drawing.Size(316, 30)
        Me.CB_RestoreView.TabIndex = 4
        Me.CB_RestoreView.Text = "Ansicht wiederherstellen"
        Me.CB_RestoreView.UseVisualStyleBackColor = True
        'CB_SaveView
        Me.CB_SaveView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_SaveView.BackColor = System.Drawing.SystemColors.Control
        Me.CB_SaveView.Location = New System.Drawing.Point(148, 7)
        Me.CB_SaveView.Name = "CB_SaveView"
        Me.CB_SaveView.Size = New System.Drawing.Size(178, 30)
        Me.CB_SaveView.TabIndex = 3
        Me.CB_SaveView.Text = "Ansicht speichern"
        Me.CB_SaveView.UseVisualStyleBackColor = True
        'RB_View3
        Me.RB_View3.AutoSize = True
        Me.RB_View3.Location = New System.Drawing.Point(96, 12)
        Me.RB_View3.Name = "RB_View3"
        Me.RB_View3.Size = New System.Drawing.Size(37, 21)
        Me.RB_View3.TabIndex = 2
        Me.RB_View3.Text = "3"
        Me.RB_View3.UseVisualStyleBackColor = True
        'RB_View2
        Me.RB_View2.AutoSize = True
        Me.RB_View2.Location = New System.Drawing.Point(53, 12)
        Me.RB_View2.Name = "RB_View2"
        Me.RB_View2.Size = New System.Drawing.Size(37, 21)
        Me.RB_View2.TabIndex = 1
        Me.RB_View2.Text = "2"
        Me.RB_View2.UseVisualStyleBackColor = True
        'RB_View1
        Me.RB_View1.AutoSize = True
        Me.RB_View1.Checked = True
        Me.RB_View1.Location = New System.Drawing.Point(10, 12)
        Me.RB_View1.Name = "RB_View1"
        Me.RB_View1.Size = New System.Drawing.Size(37, 21)
        Me.RB_View1.TabIndex = 0
        Me.RB_View1.TabStop = True
        Me.RB_View1.Text = "1"
        Me.RB_View1.UseVisualStyleBackColor = True
        'CB_Animation
        Me.CB_Animation.BackColor = System.Drawing.SystemColors.Control
        Me.CB_Animation.Location = New System.Drawing.Point(9, 11)
        Me.CB_Animation.Name = "CB_Animation"
        Me.CB_Animation.Size = New System.Drawing.Size(153, 32)
        Me.CB_Animation.TabIndex = 0
        Me.CB_Animation.Text = "Aktuelles Ergebnis"
        Me.CB_Animation.UseVisualStyleBackColor = True
        'CB_Animation_AllResults
        Me.CB_Animation_AllResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_Animation_AllResults.BackColor = System.Drawing.SystemColors.Control
        Me.CB_Animation_AllResults.Location = New System.Drawing.Point(168, 11)
        Me.CB_Animation_AllResults.Name = "CB_Animation_AllResults"
        Me.CB_Animation_AllResults.Size = New System.Drawing.Size(156, 32)
        Me.CB_Animation_AllResults.TabIndex = 1
        Me.CB_Animation_AllResults.Text = "Alle Ergebnisse"
        Me.CB_Animation_AllResults.UseVisualStyleBackColor = True
        'NumericUpDown_Hoehe
        Me.NumericUpDown_Hoehe.Location = New System.Drawing.Point(205, 10)
        Me.NumericUpDown_Hoehe.Maximum = New Decimal(New Integer() {10240, 0, 0, 0})
        Me.NumericUpDown_Hoehe.Minimum = New Decimal(New Integer() {640, 0, 0, 0})
        Me.NumericUpDown_Hoehe.Name = "NumericUpDown_Hoehe"
        Me.NumericUpDown_Hoehe.Size = New System.Drawing.Size(81, 22)
        Me.NumericUpDown_Hoehe.TabIndex = 1
        Me.NumericUpDown_Hoehe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Hoehe.Value = New Decimal(New Integer() {2560, 0, 0, 0})
        'NumericUpDown_Breite
        Me.NumericUpDown_Breite.Location = New System.Drawing.Point(110, 10)
        Me.NumericUpDown_Breite.Maximum = New Decimal(New Integer() {10240, 0, 0, 0})
        Me.NumericUpDown_Breite.Minimum = New Decimal(New Integer() {640, 0, 0, 0})
        Me.NumericUpDown_Breite.Name = "NumericUpDown_Breite"
        Me.NumericUpDown_Breite.Size = New System.Drawing.Size(85, 22)
        Me.NumericUpDown_Breite.TabIndex = 0
        Me.NumericUpDown_Breite.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Breite.Value = New Decimal(New Integer() {2560, 0, 0, 0})
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Breite x Höhe"
        'CB_HochBitmap
        Me.CB_HochBitmap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_HochBitmap.BackColor = System.Drawing.SystemColors.Control
        Me.CB_HochBitmap.Location = New System.Drawing.Point(10, 38)
        Me.CB_HochBitmap.Name = "CB_HochBitmap"
        Me.CB_HochBitmap.Size = New System.Drawing.Size(314, 32)
        Me.CB_HochBitmap.TabIndex = 2
        Me.CB_HochBitmap.Text = ">>> Zwischenablage"
        Me.CB_HochBitmap.UseVisualStyleBackColor = True
        'TabControl1
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 9)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(6, 8)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(344, 236)
        Me.TabControl1.TabIndex = 0
        'TabPage1
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Window
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.NumericUpDown_Scale)
        Me.TabPage1.Controls.Add(Me.CB_CropPPT)
        Me.TabPage1.Controls.Add(Me.CB_RestoreView)
        Me.TabPage1.Controls.Add(Me.RB_View2)
        Me.TabPage1.Controls.Add(Me.CB_SaveView)
        Me.TabPage1.Controls.Add(Me.CB_PPTNextResult)
        Me.TabPage1.Controls.Add(Me.RB_View3)
        Me.TabPage1.Controls.Add(Me.CB_PPT)
        Me.TabPage1.Controls.Add(Me.CB_PPTZielbereich)
        Me.TabPage1.Controls.Add(Me.RB_View1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 35)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(336, 197)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "   Screenshots   "
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(272, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "%"
        'NumericUpDown_Scale
        Me.NumericUpDown_Scale.Location = New System.Drawing.Point(201, 84)
        Me.NumericUpDown_Scale.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumericUpDown_Scale.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_Scale.Name = "NumericUpDown_Scale"
        Me.NumericUpDown_Scale.Size = New System.Drawing.Size(66, 22)
        Me.NumericUpDown_Scale.TabIndex = 6
        Me.NumericUpDown_Scale.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Scale.Value = New Decimal(New Integer() {100, 0, 0, 0})
        'CB_CropPPT
        Me.CB_CropPPT.BackColor = System.Drawing.SystemColors.Control
        Me.CB_CropPPT.Location = New System.Drawing.Point(10, 79)
        Me.CB_CropPPT.Name = "CB_CropPPT"
        Me.CB_CropPPT.Size = New System.Drawing.Size(180, 30)
        Me.CB_CropPPT.TabIndex = 5
        Me.CB_CropPPT.Text = "Zuschnitt >>> PPT"
        Me.CB_CropPPT.UseVisualStyleBackColor = True
        'TabPage2
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Window
        Me.TabPage2.Controls.Add(Me.NumericUpDown_Hoehe)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.CB_HochBitmap)
        Me.TabPage2.Controls.Add(Me.NumericUpDown_Breite)
        Me.TabPage2.Location = New System.Drawing.Point(4, 35)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(336, 187)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "   Bitmap   "
        'TabPage3
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Window
        Me.TabPage3.Controls.Add(Me.ComboBox_Skalierung)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.NumericUpDown_Dauer)
        Me.TabPage3.Controls.Add(Me.ComboBox_Videoformat)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.CB_Animation)
        Me.TabPage3.Controls.Add(Me.CB_Animation_AllResults)
        Me.TabPage3.Location = New System.Drawing.Point(4, 35)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(336, 187)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "   Animationen   "
        'ComboBox_Skalierung
        Me.ComboBox_Skalierung.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Skalierung.FormattingEnabled = True
        Me.ComboBox_Skalierung.Location = New System.Drawing.Point(99, 87)
        Me.ComboBox_Skalierung.Name = "ComboBox_Skalierung"
        Me.ComboBox_Skalierung.Size = New System.Drawing.Size(119, 24)
        Me.ComboBox_Skalierung.TabIndex = 3
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 17)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Skalierung"
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 17)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Dauer [s]"
        'NumericUpDown_Dauer
        Me.NumericUpDown_Dauer.DecimalPlaces = 1
        Me.NumericUpDown_Dauer.Location = New System.Drawing.Point(99, 121)
        Me.NumericUpDown_Dauer.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_Dauer.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_Dauer.Name = "NumericUpDown_Dauer"
        Me.NumericUpDown_Dauer.Size = New System.Drawing.Size(119, 22)
        Me.NumericUpDown_Dauer.TabIndex = 4
        Me.NumericUpDown_Dauer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Dauer.Value = New Decimal(New Integer() {2, 0, 0, 0})
        'ComboBox_Videoformat
        Me.ComboBox_Videoformat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Videoformat.FormattingEnabled = True
        Me.ComboBox_Videoformat.Location = New System.Drawing.Point(99, 53)
        Me.ComboBox_Videoformat.Name = "ComboBox_Videoformat"
        Me.ComboBox_Videoformat.Size = New System.Drawing.Size(119, 24)
        Me.ComboBox_Videoformat.TabIndex = 2
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Format"
        'CB_OK
        Me.CB_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_OK.Location = New System.Drawing.Point(244, 254)
        Me.CB_OK.Name = "CB_OK"
        Me.CB_OK.Size = New System.Drawing.Size(112, 32)
        Me.CB_OK.TabIndex = 2
        Me.CB_OK.Text = "OK"
        Me.CB_OK.UseVisualStyleBackColor = True
        'Form_Screenshot
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(370, 297)
        Me.Controls.Add(Me.CB_OK)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CB_CS)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(388, 344)
        Me.Name = "Form_Screenshot"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Screenshot"
        Me.TransparencyKey = System.Drawing.Color.Magenta
        CType(Me.NumericUpDown_Hoehe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Breite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.NumericUpDown_Scale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.NumericUpDown_Dauer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CB_PPT As System.Windows.Forms.Button
    Friend WithEvents CB_PPTNextResult As System.Windows.Forms.Button
    Friend WithEvents CB_PPTZielbereich As System.Windows.Forms.Button
    Friend WithEvents CB_CS As System.Windows.Forms.Button
    Friend WithEvents CB_Animation As System.Windows.Forms.Button
    Friend WithEvents CB_Animation_AllResults As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CB_HochBitmap As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown_Hoehe As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_Breite As System.Windows.Forms.NumericUpDown
    Friend WithEvents CB_RestoreView As System.Windows.Forms.Button
    Friend WithEvents CB_SaveView As System.Windows.Forms.Button
    Friend WithEvents RB_View3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_View2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_View1 As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents CB_CropPPT As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Scale As System.Windows.Forms.NumericUpDown
    Friend WithEvents CB_OK As System.Windows.Forms.Button
    Friend WithEvents ComboBox_Videoformat As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Dauer As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox_Skalierung As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
