' Declares data-only structures nested in Form1 and two subclasses of the Eyeshot viewport
' classes. MyProgressBar stays hidden until code sets Visible, and it only draws through Draw2.
' MyViewportLayout's DrawOverlay reads shared fields of Form1 and MyViewportLayout's own progress
' bar on every pass. In order, it paints a status line, the progress bar with a percentage, the
' plfsrf marker points and connecting line, and the screenshot-area frame with its corner handles.
' It calls the base overlay last.
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot.Control
Imports OpenGL

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' = Strukturen =================================================================================================================================================================================================================================================================================
#Region "Strukturen"

    Structure struc_BalkenfuerSortierung
        Dim iKnoten1 As Integer
        Dim iKnoten2 As Integer
        Dim iDurchmesser As Integer
        Dim bUsed As Boolean
    End Structure
    Public Structure struc_SelfWeightLoadCase
        Dim Name As String
        Dim iframe As Integer
        Dim DX As Double
        Dim DY As Double
        Dim DZ As Double
        Dim X0 As Double
        Dim Y0 As Double
        Dim Z0 As Double
        Dim X1 As Double
        Dim Y1 As Double
        Dim Z1 As Double
        Dim DA As Double
    End Structure
    ''' <summary>
    ''' Elemente is a List, which is a reference type, so copying this structure copies only the
    ''' reference, and both copies then share and modify the same list.
    ''' </summary>
    Public Structure struc_plfsim_Kante
        Dim ID As Int64
        Dim iVertex1, iVertex2 As Integer
        Dim Elemente As List(Of Integer)
        Dim iGRP As Integer
    End Structure
    Public Structure struc_plftda_Ergebnis
        Dim sName_Deutsch, sName_Englisch As String
        Dim dSkalierung As Double
        Dim iAnzahlMesspunkte As Integer
        Dim arrMesspunkte As List(Of Integer)
        Dim iAnzahlZeitschritte As Integer
    End Structure
    ''' <summary>
    ''' Each List field here starts as Nothing when the structure is created and must be assigned
    ''' before use. Copies of the structure share these lists.
    ''' </summary>
    Public Structure struc_plftda_Result
        Dim iAnzahl_Zeitschritte As Integer
        Dim iAnzahl_Messpunkte As Integer
        Dim arrMesspunkte As List(Of Integer)
        Dim arrBauteilIndicesderMesspunkte As List(Of Integer)
        Dim dSkalierung As List(Of Double)
        Dim Verschiebegruppen_bAnzahl As Byte
        Dim Verschiebegruppen As List(Of struc_plftda_Verschiebegruppe)
        Dim Zeit As List(Of Single)
        Dim Verschiebewerte As List(Of Single)
        Dim arrMesspunktverlagerungen As List(Of Single)
        Dim iAnzahlVerschiebewerte As Integer
        Dim arrStartverschiebungen As List(Of Single)
        Dim iMesspunktPlot As Integer
        Dim dSchwingungsamplitude As Double 'harmonischer Fall
        Dim arrMesspunktverbindungen As List(Of Integer) 'es sind hier nur die realen Messpunkte enthalten (zwischenknoten generierte verbindungen sind nun impliziert enthalten)
    End Structure
    Public Structure struc_plftda_Verschiebegruppe
        Dim Verschiebegruppen_bAnzahlBauteile As Byte
        Dim Verschiebegruppen_bVerschiebungX As Byte
        Dim Verschiebegruppen_bVerschiebungY As Byte
        Dim Verschiebegruppen_bVerschiebungZ As Byte
        Dim Verschiebegruppen_arrNummernBauteile As List(Of Byte)
    End Structure

#End Region

End Class

#Region "Subklassen"
Public Class MyProgressBar
    Inherits devDept.Eyeshot.ProgressBar

    ''' <summary>
    ''' The bar starts hidden, so nothing is drawn until calling code sets Visible to True.
    ''' </summary>
    Public Sub New()
        Visible = False
    End Sub

    ' because: vb Zugriffsmodifizierer-Überlegung... Das Problem mit "Shadows" ist, dass es nur funktioniert, wenn es über eine Deklaration der Basisklasse aufgerufen wird.
    Public Shadows Sub Draw2(ByVal myParams As devDept.Eyeshot.ViewportLayout.DrawSceneParams)
        ' Die Draw-Methode der Basisklasse muss ignoriert werden, da das Zeichnen des ProgressBar auf den letzten 10 Prozent die Laufzeit erheblich verlängert.
        If Not Visible Then Exit Sub
        ' Any exception from the base draw is swallowed, so a failing progress bar cannot abort
        ' the rest of the overlay pass.
        Try
            MyBase.Draw(myParams)
        Catch ex As Exception

        End Try
    End Sub

End Class

Friend Class MyViewportLayout
    Inherits devDept.Eyeshot.ViewportLayout

    ''' <summary>
    ''' This is the one progress bar instance that DrawOverlay checks for Visible and Value.
    ''' </summary>
    Public myProgr As MyProgressBar = New MyProgressBar
    Public MyFont As Font = New Font("Arial", 12.0)
    ''' <summary>
    ''' The size 64 is in pixels rather than points.
    ''' </summary>
    Public ProgressbarTextFont As Font = New Font("Arial", 64, Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)

    ''' <summary>
    ''' Runs on each viewport redraw. Each block checks its own Form1 flag, so any combination of
    ''' these overlays can appear together.
    ''' </summary>
    Protected Overrides Sub DrawOverlay(ByVal data As devDept.Eyeshot.ViewportLayout.DrawSceneParams)

        ' Ladevorgang
        If Form1.StatusText <> "" Then
            ' The default is white text on black at alpha 140. The Light and White themes swap
            ' this to black on semi-transparent white so the status stays readable.
            Dim forecolor, backcolor As Color
            forecolor = Color.FromArgb(255, 255, 255, 255)
            backcolor = Color.FromArgb(140, 0, 0, 0)
            Select Case Form1.plfall_ColorTheme
                Case Form1.eColorTheme.Light, Form1.eColorTheme.White
                    forecolor = Color.FromArgb(255, 0, 0, 0)
                    backcolor = Color.FromArgb(140, 255, 255, 255)
            End Select
            DrawText(Me.Width \ 2, 8, Form1.StatusText, MyFont, forecolor, backcolor, ContentAlignment.BottomCenter)
        End If

        ' At Value 100 the bar and the percentage disappear even while Visible is still True.
        If myProgr.Visible AndAlso myProgr.Value <= 99 Then

            ' Fortschrittsanzeige
            myProgr.Draw2(data)

            ' Fortschrittsanzeige Prozente
            DrawText(Me.Width \ 2, Me.Height \ 2, myProgr.Value.ToString & "%", ProgressbarTextFont, myProgr.TextColor, ContentAlignment.MiddleCenter)

        End If

        ' Messpunkt zur optimalen Schnittebene
        If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfsrf Then

            ' Messpunkt anzeigen
            gl.PointSize(10)
            ' Point size and smoothing are set before gl.Begin, because OpenGL does not accept
            ' these state changes between Begin and End.
            gl.Enable(EnableCap.PointSmooth)
            gl.Begin(BeginMode.Points)
            ' Both points start at the origin. The line block further down repeats the same index
            ' checks, so it only ever uses points that were computed here.
            Dim ScreenPoint_ifixed1 As New Point3D
            Dim ScreenPoint_ifixed2 As New Point3D
            If Form1.plfsrf_ipt_minabstand > -1 Then
                ' plfsrf_Points is a flat array of x, y, z triples, and each index points at an x
                ' component. WorldToScreen projects the point to screen coordinates, and only X
                ' and Y are drawn. This marker is orange, while the two fixed points are blue.
                Dim ScreenPoint_ptir As Point3D = WorldToScreen(New Point3D(Form1.plfsrf_Points(Form1.plfsrf_ipt_minabstand + 0), Form1.plfsrf_Points(Form1.plfsrf_ipt_minabstand + 1), Form1.plfsrf_Points(Form1.plfsrf_ipt_minabstand + 2)))
                gl.Color4ub(255, 153, 0, 255)
                gl.Vertex2d(ScreenPoint_ptir.X, ScreenPoint_ptir.Y)
            End If
            ' The test index < Length - 2 keeps index + 2 inside the array. For example, with
            ' Length 9 the largest accepted index is 6, which reads elements 6, 7 and 8.
            If Form1.plfsrf_ifixed1 > -1 And Form1.plfsrf_ifixed1 < Form1.plfsrf_Points.Length - 2 Then
                ScreenPoint_ifixed1 = WorldToScreen(New Point3D(Form1.plfsrf_Points(Form1.plfsrf_ifixed1 + 0), Form1.plfsrf_Points(Form1.plfsrf_ifixed1 + 1), Form1.plfsrf_Points(Form1.plfsrf_ifixed1 + 2)))
                gl.Color4ub(0, 60, 160, 255)
                gl.Vertex2d(ScreenPoint_ifixed1.X, ScreenPoint_ifixed1.Y)
            End If
            If Form1.plfsrf_ifixed2 > -1 And Form1.plfsrf_ifixed2 < Form1.plfsrf_Points.Length - 2 Then
                ScreenPoint_ifixed2 = WorldToScreen(New Point3D(Form1.plfsrf_Points(Form1.plfsrf_ifixed2 + 0), Form1.plfsrf_Points(Form1.plfsrf_ifixed2 + 1), Form1.plfsrf_Points(Form1.plfsrf_ifixed2 + 2)))
                gl.Color4ub(0, 60, 160, 255)
                gl.Vertex2d(ScreenPoint_ifixed2.X, ScreenPoint_ifixed2.Y)
            End If
            gl.End()
            ' Smoothing is switched off again so that later drawing is not affected.
            gl.Disable(EnableCap.PointSmooth)
            ' - Linie zwischen den drei Punkten (minimaler Abstand und Anfang/Ende)
            If Form1.plfsrf_ifixed1 > -1 And Form1.plfsrf_ifixed2 > -1 And Form1.plfsrf_ifixed1 < Form1.plfsrf_Points.Length - 2 And Form1.plfsrf_ifixed2 < Form1.plfsrf_Points.Length - 2 Then
                renderContext.SetLineSize(6, True, False)
                renderContext.EnableThickLines()
                gl.Color4ub(0, 60, 160, 255)
                gl.Enable(EnableCap.LineSmooth)
                gl.Begin(BeginMode.Lines)
                gl.Vertex2d(ScreenPoint_ifixed1.X, ScreenPoint_ifixed1.Y)
                gl.Vertex2d(ScreenPoint_ifixed2.X, ScreenPoint_ifixed2.Y)
                gl.End()
                gl.Disable(EnableCap.LineSmooth)
            End If
        End If

        ' Bildschirmausschnitt
        If Form1.view_bShowScreenshotArea Then

            ' LineThickness is the width of the highlighted edge, and PointSmoothnes is the size
            ' of the highlighted corner point, against 1 and 3 otherwise.
            Const LineThickness As Integer = 4
            Const PointSmoothnes As Integer = 8
            ' Linien
            renderContext.SetLineSize(1, True, False)
            renderContext.EnableThickLines()

            ' Linien
            gl.Color4ub(255, 153, 0, 255)
            ' links
            If Form1.view_iLineUnderMouse = 0 Then renderContext.SetLineSize(LineThickness, True, False) Else renderContext.SetLineSize(1, True, False)
            gl.Begin(BeginMode.Lines)
            ' The borders are distances from each side. For example, with Height 600, BorderTop 50
            ' and BorderBottom 40, the horizontal edges lie at y = 560 and y = 50.
            gl.Vertex2d(Form1.view_iScreenshot_BorderLeft, Me.Height - Form1.view_iScreenshot_BorderBottom)
            gl.Vertex2d(Me.Width - Form1.view_iScreenshot_BorderRight, Me.Height - Form1.view_iScreenshot_BorderBottom)
            gl.End()
            ' rechts
            If Form1.view_iLineUnderMouse = 1 Then renderContext.SetLineSize(LineThickness, True, False) Else renderContext.SetLineSize(1, True, False)
            gl.Begin(BeginMode.Lines)
            ' Index 1 is the vertical edge at x = Width - BorderRight.
            gl.Vertex2d(Me.Width - Form1.view_iScreenshot_BorderRight, Form1.view_iScreenshot_BorderTop)
            gl.Vertex2d(Me.Width - Form1.view_iScreenshot_BorderRight, Me.Height - Form1.view_iScreenshot_BorderBottom)
            gl.End()
            ' oben
            If Form1.view_iLineUnderMouse = 2 Then renderContext.SetLineSize(LineThickness, True, False) Else renderContext.SetLineSize(1, True, False)
            gl.Begin(BeginMode.Lines)
            ' Index 2 is the horizontal edge at y = BorderTop.
            gl.Vertex2d(Me.Width - Form1.view_iScreenshot_BorderRight, Form1.view_iScreenshot_BorderTop)
            gl.Vertex2d(Form1.view_iScreenshot_BorderLeft, Form1.view_iScreenshot_BorderTop)
            gl.End()
            ' unten
            If Form1.view_iLineUnderMouse = 3 Then renderContext.SetLineSize(LineThickness, True, False) Else renderContext.SetLineSize(1, True, False)
            gl.Begin(BeginMode.Lines)
            ' Index 3 is the vertical edge at x = BorderLeft.
            gl.Vertex2d(Form1.view_iScreenshot_BorderLeft, Me.Height - Form1.view_iScreenshot_BorderBottom)
            gl.Vertex2d(Form1.view_iScreenshot_BorderLeft, Form1.view_iScreenshot_BorderTop)
            gl.End()

            ' Punkte
            gl.Enable(EnableCap.PointSmooth)
            ' links unten
            If Form1.view_iLineUnderMouse = 4 Then gl.PointSize(PointSmoothnes) Else gl.PointSize(3)
            gl.Begin(BeginMode.Points)
            ' Corners 4 to 7 are the four frame vertices, taken in the order (left, Height -
            ' bottom), (Width - right, Height - bottom), (Width - right, top), (left, top).
            gl.Vertex2d(Form1.view_iScreenshot_BorderLeft, Me.Height - Form1.view_iScreenshot_BorderBottom)
            gl.End()
            ' rechts unten
            If Form1.view_iLineUnderMouse = 5 Then gl.PointSize(PointSmoothnes) Else gl.PointSize(3)
            gl.Begin(BeginMode.Points)
            gl.Vertex2d(Me.Width - Form1.view_iScreenshot_BorderRight, Me.Height - Form1.view_iScreenshot_BorderBottom)
            gl.End()
            ' rechts oben
            If Form1.view_iLineUnderMouse = 6 Then gl.PointSize(PointSmoothnes) Else gl.PointSize(3)
            gl.Begin(BeginMode.Points)
            gl.Vertex2d(Me.Width - Form1.view_iScreenshot_BorderRight, Form1.view_iScreenshot_BorderTop)
            gl.End()
            ' links oben
            If Form1.view_iLineUnderMouse = 7 Then gl.PointSize(PointSmoothnes) Else gl.PointSize(3)
            gl.Begin(BeginMode.Points)
            gl.Vertex2d(Form1.view_iScreenshot_BorderLeft, Form1.view_iScreenshot_BorderTop)
            gl.End()
            gl.Disable(EnableCap.PointSmooth)
        End If

        ' The base overlay is drawn after all custom items.
        MyBase.DrawOverlay(data)
    End Sub

End Class
#End Region
