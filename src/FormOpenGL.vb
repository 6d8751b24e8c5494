' Shows the OpenGL renderer vendor, name and version, several implementation limits and the
' extension list in a text box that can be copied to the clipboard. On load it takes the icon,
' caption and button language from Form1 and restores the bounds last saved in
' Form1.Position_FormOpenGL. Shown enlarges the window if the OK button would not fit. FormClosing
' writes the bounds back and marks them valid for the next load.
Imports OpenGL

Public Class FormOpenGL
  ''' <summary>
  ''' Closing with Escape still raises FormClosing, so the window bounds are saved here too.
  ''' </summary>
  Private Sub FormOpenGL_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    ' Escape -> Window verlassen
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub
  Private Sub FormOpenGL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Dim exts As String
    Dim s() As String
    Dim i As Integer
    Dim strLogViewer As String

    ' Mit Hauptfenster synchronisieren
    With Form1
      Icon = .Icon ' Symbol
      Text = .synoBex & " - OpenGL"

      ' Only German gets German captions, and every other language falls back to English.
      Select Case .plfall_iLanguage
        Case Form1.eLanguage.Deutsch
          CB_OK.Text = "OK"
          CB_Clipboard.Text = "Zwischenablage"
        Case Else
          CB_OK.Text = "OK"
          CB_Clipboard.Text = "Clipboard"
      End Select
    End With

    ' Infomations zu OpenGL in Window anzeigen
    strLogViewer = ""
    With Form1.VP
      strLogViewer = strLogViewer & .RendererVendor & vbCrLf
      strLogViewer = strLogViewer & .RendererName & vbCrLf
      strLogViewer = strLogViewer & "OpenGL " & .RendererVersion.ToString & vbCrLf
    End With
    strLogViewer = strLogViewer & vbCrLf
    ' GetIntegerv reads the limits of whatever GL context is current when Load runs, and & turns
    ' each integer into text.
    strLogViewer = strLogViewer & "MAX_TEXTURE_SIZE = " & gl.GetIntegerv(gl.MAX_TEXTURE_SIZE) & vbCrLf
    strLogViewer = strLogViewer & "MAX_LIGHTS = " & gl.GetIntegerv(gl.MAX_LIGHTS) & vbCrLf
    strLogViewer = strLogViewer & "MAX_3D_TEXTURE_SIZE = " & gl.GetIntegerv(gl.MAX_3D_TEXTURE_SIZE) & vbCrLf
    strLogViewer = strLogViewer & "MAX_CUBE_MAP_TEXTURE_SIZE_ARB = " & gl.GetIntegerv(gl.MAX_CUBE_MAP_TEXTURE_SIZE) & vbCrLf
    strLogViewer = strLogViewer & "MAX_ELEMENTS_INDICES = " & gl.GetIntegerv(gl.MAX_ELEMENTS_INDICES) & vbCrLf
    strLogViewer = strLogViewer & "MAX_ELEMENTS_VERTICES = " & gl.GetIntegerv(gl.MAX_ELEMENTS_VERTICES) & vbCrLf
    strLogViewer = strLogViewer & "MAX_FRAGMENT_UNIFORM_COMPONENTS_ARB = " & gl.GetIntegerv(gl.MAX_FRAGMENT_UNIFORM_COMPONENTS) & vbCrLf
    strLogViewer = strLogViewer & "MAX_TEXTURE_COORDS_ARB = " & gl.GetIntegerv(gl.MAX_TEXTURE_COORDS) & vbCrLf
    strLogViewer = strLogViewer & "MAX_TEXTURE_IMAGE_UNITS_ARB = " & gl.GetIntegerv(gl.MAX_TEXTURE_IMAGE_UNITS) & vbCrLf
    strLogViewer = strLogViewer & "MAX_TEXTURE_UNITS_ARB = " & gl.GetIntegerv(gl.MAX_TEXTURE_UNITS) & vbCrLf
    strLogViewer = strLogViewer & vbCrLf

    ' Liste der Erweiterungen anzeigen
    exts = Form1.VP.OpenglExtensions
    ' Split with no delimiter splits on single spaces, so each extension goes on its own line and
    ' repeated spaces become blank lines.
    s = Split(exts)
    If Not s Is Nothing Then
      If s.Length > 0 Then
        For i = 0 To s.Length - 1
          strLogViewer = strLogViewer & s(i) & vbCrLf
        Next
      End If
    End If

    ' Textbox mit Inhalt füllen
    TB_Info.Text = strLogViewer

    ' Fensterposition/-größe
    With Form1
      ' IsValid becomes True only in FormClosing, so the first opening always takes the Else
      ' branch. Manual start position is needed, or Location would be ignored.
      If .Position_FormOpenGL.IsValid Then
        ' Startposition
        Me.Width = .Position_FormOpenGL.Width
        Me.Height = .Position_FormOpenGL.Height
        Me.Location = New Point(.Position_FormOpenGL.Left, .Position_FormOpenGL.Top)
        Me.StartPosition = FormStartPosition.Manual
      Else
        ' Startposition
        Me.Width = Me.MinimumSize.Width
        Me.Height = Me.MinimumSize.Height
        Me.StartPosition = FormStartPosition.CenterParent

        Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + .plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + .plfall_WindowMargin)

        ' kleinste Fenstergröße
        Me.MinimumSize = New Size(Me.Width, Me.Height)
      End If
    End With
  End Sub
  Private Sub LinkLabel1_LinkClicked_1(ByVal sender As Object, _
                                     ByVal e As LinkLabelLinkClickedEventArgs) _
                                     Handles LinkLabel1.LinkClicked
    ' The info is copied first so the user can paste it into the mail, whose body is left empty.
    My.Computer.Clipboard.SetText(TB_Info.Text)
    System.Diagnostics.Process.Start("mailto:support@vendor.example?subject=renlania/VIEW OpenGL Diagnostics&body=")
  End Sub
  Private Sub CB_OK_Click_1(sender As Object, e As EventArgs) Handles CB_OK.Click
    Me.Close()
  End Sub
  Private Sub CB_Clipboard_Click(sender As Object, e As EventArgs) Handles CB_Clipboard.Click
    My.Computer.Clipboard.SetText(TB_Info.Text)
  End Sub
  Private Sub FormOpenGL_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    With Me
      ' Restored bounds can leave the client area too small for the OK button. In that case it is
      ' enlarged to button edge plus margin and the minimum is reset to match.
      If .ClientSize.Width < CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin Or .ClientSize.Height < CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin Then
        Me.ClientSize = New Size(CB_OK.Location.X + CB_OK.Width + Form1.plfall_WindowMargin, CB_OK.Location.Y + CB_OK.Height + Form1.plfall_WindowMargin)

        ' kleinste Fenstergröße
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.Width = Me.MinimumSize.Width
        Me.Height = Me.MinimumSize.Height
      End If
    End With
  End Sub

  ''' <summary>
  ''' Bounds are saved on every close, including by OK and Escape.
  ''' </summary>
  Private Sub FormOpenGL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' Mainform synchronisieren
    With Form1
      ' Position/Größe des Fensters merken (wird in renlania.ini gespeichert)
      .Position_FormOpenGL.Left = Me.Location.X
      .Position_FormOpenGL.Top = Me.Location.Y
      .Position_FormOpenGL.Width = Me.Width
      .Position_FormOpenGL.Height = Me.Height
      .Position_FormOpenGL.IsValid = True ' Position ist gültig
    End With
  End Sub
End Class
