' Declares the designer half of a Windows Forms settings dialog: its controls, sorted under three
' tab pages, plus disposal and the constructor. The constructor sets bIsLoading to True before
' InitializeComponent builds the controls. Dispose releases the designer's components container
' before the base form cleans up. The two public fields hold state for other code; nothing in this
' class sets bIsLoading back to False.
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormSettings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form's Dispose still runs if disposing the container
        ' throws.
        Try
            ' The container is only disposed on an explicit Dispose call (disposing is True), and
            ' only if the designer created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these controls' events.
    ''' </summary>
    Friend WithEvents Checkbox_NominalToolPosition As System.Windows.Forms.CheckBox
    Friend WithEvents Label_Contrast As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_ColorExponent As System.Windows.Forms.NumericUpDown

    Friend WithEvents Tab_plftda As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox_plftda_ConnectingLines As System.Windows.Forms.CheckBox
    Friend WithEvents Label_plftda_Segments As System.Windows.Forms.Label
    Friend WithEvents ComboBox_plftda_Segments As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_plftda_DisplacementPoint As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_plftda_LineTrail As System.Windows.Forms.CheckBox
    Friend WithEvents RB_plftda_Transparency As System.Windows.Forms.RadioButton
    Friend WithEvents RB_plftda_NoTransparency As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_plftda_Faces As System.Windows.Forms.CheckBox

    Friend WithEvents Tab_plftmp As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox_plftemp_ShowEdges As System.Windows.Forms.CheckBox
    Friend WithEvents Label_plftemp_Transparency As System.Windows.Forms.Label
    Friend WithEvents ComboBox_plftemp_Transparency As System.Windows.Forms.ComboBox

    Friend WithEvents Tab_plfall As System.Windows.Forms.TabPage
    Friend WithEvents Label_ColorTheme As System.Windows.Forms.Label
    Friend WithEvents ComboBox_ColorTheme As System.Windows.Forms.ComboBox
    Friend WithEvents Label_RotationAngle As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_RotationAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_RotationTime As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_RotationTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox_RotationAxis As System.Windows.Forms.ComboBox
    Friend WithEvents Label_RotationAxis As System.Windows.Forms.Label

    ' Constructor
    Public Sub New()
        ' Setting the flag first means it is already True while InitializeComponent assigns
        ' initial control values, which can raise change events.
        bIsLoading = True
        InitializeComponent()
    End Sub

    Public bIsLoading As Boolean
    Public iOldLanguage As Form1.eLanguage
End Class
