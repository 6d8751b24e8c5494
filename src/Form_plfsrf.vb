Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Side panel of the plfsrf mode. PictureBox1 shows the surface grid from above in the colours of
''' the colour scale. The buttons below it choose the cut view of a turned surface
''' (plfsrf_Drehen_Winkeldarstellung 0, 1, 2), the full or cropped view of a milled surface
''' (plfsrf_Planfraesen_Crop*), the flattened view of a turned surface and overview or animation.
''' On a milled surface the user drags a rectangle in the preview to choose the shown area. All
''' view data lives in Form1; the panel only writes it and lets Form1 rebuild the scene.
''' </summary>
Public Class Form_plfsrf

    'Auswahlrechteck in PictureBox1 (Pixel), das den Ausschnitt der Planfräsfläche festlegt
    Public iAuswahl_Pixel_X0 As Integer
    Public iAuswahl_Pixel_Y0 As Integer
    Public iAuswahl_Pixel_Breite As Integer
    Public iAuswahl_Pixel_Hoehe As Integer

    'Rechteck des zuletzt angewendeten Ausschnitts; plfsrf_Overview stellt es nach der Animation wieder her
    Public iAuswahl_Pixel_X0_old As Integer
    Public iAuswahl_Pixel_Y0_old As Integer
    Public iAuswahl_Pixel_Breite_old As Integer
    Public iAuswahl_Pixel_Hoehe_old As Integer

    ''' <summary>
    ''' True while the overview shows a cropped milled surface. The *_old crop values keep that crop
    ''' while the animation runs on the whole surface (Form1 clears its crop values for it).
    ''' </summary>
    Public plfsrf_Planfraesen_IsCropped As Boolean
    Public plfsrf_Planfraesen_CropX0_old As Integer
    Public plfsrf_Planfraesen_CropX1_old As Integer
    Public plfsrf_Planfraesen_CropY0_old As Integer
    Public plfsrf_Planfraesen_CropY1_old As Integer

    'Aufziehen des Auswahlrechtecks: -1 = kein Punkt (Form1 setzt ptLast beim Verschieben zurück)
    Public ptLast As Point
    Dim ptOriginal As Point
    Dim bHaveMouse As Boolean

    'Vorschaubild in der Größe von PictureBox1
    Dim bmpVorschau As Bitmap

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ptLast = New Point(-1, -1)
        ptOriginal = New Point(-1, -1)

    End Sub

    Private Sub Form_plfsrf_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The panel is shown after the file is read, so the crop Form1 shows now is the one to keep.
        plfsrf_Ausschnitt_uebernehmen()

        ' The rectangle of a crop Form1 already shows is worked out from the crop values.
        If plfsrf_Planfraesen_IsCropped Then
            Dim nX As Integer = Form1.plfsrf_X_X.Length
            Dim nY As Integer = Form1.plfsrf_Y_TH.Length
            Dim iBreite As Integer = PictureBox1.ClientSize.Width
            Dim iHoehe As Integer = PictureBox1.ClientSize.Height
            iAuswahl_Pixel_X0 = (plfsrf_Planfraesen_CropX0_old * iBreite) \ nX
            iAuswahl_Pixel_Breite = ((nX - plfsrf_Planfraesen_CropX1_old) * iBreite) \ nX - iAuswahl_Pixel_X0
            iAuswahl_Pixel_Y0 = (plfsrf_Planfraesen_CropY1_old * iHoehe) \ nY
            iAuswahl_Pixel_Hoehe = ((nY - plfsrf_Planfraesen_CropY0_old) * iHoehe) \ nY - iAuswahl_Pixel_Y0
            iAuswahl_Pixel_X0_old = iAuswahl_Pixel_X0
            iAuswahl_Pixel_Y0_old = iAuswahl_Pixel_Y0
            iAuswahl_Pixel_Breite_old = iAuswahl_Pixel_Breite
            iAuswahl_Pixel_Hoehe_old = iAuswahl_Pixel_Hoehe
        End If

        ' Time and frame of the frame the viewport shows, in the format of plfsrf_Animation_ZeichneFrame.
        If Form1.plfsrf_isAnimation Then
            Dim iFrame As Integer = Form1.plfsrf_iFrameNumber
            If iFrame >= 0 And iFrame < Form1.plfsrf_Frames.Length Then
                LB_Time.Text = Format(Form1.plfsrf_Frames(iFrame).time, "0.000") & " s / " & Format(Form1.plfsrf_Frames(Form1.plfsrf_Frames.Length - 1).time, "0.000") & " s"
                LB_Frames.Text = iFrame & " / " & Form1.plfsrf_Frames.Length - 1
            End If
        End If

        plfsrf_Draw_Preview()
        plfsrf_Vollansicht()

    End Sub

    ''' <summary>
    ''' Takes over the crop values Form1 holds. Only a milled surface (also the flattened one) is
    ''' cropped.
    ''' </summary>
    Private Sub plfsrf_Ausschnitt_uebernehmen()
        With Form1
            plfsrf_Planfraesen_CropX0_old = .plfsrf_Planfraesen_CropX0
            plfsrf_Planfraesen_CropX1_old = .plfsrf_Planfraesen_CropX1
            plfsrf_Planfraesen_CropY0_old = .plfsrf_Planfraesen_CropY0
            plfsrf_Planfraesen_CropY1_old = .plfsrf_Planfraesen_CropY1
            plfsrf_Planfraesen_IsCropped = .plfsrf_Verfahren = Form1.eplfsrfVerfahren.Planfraesen And
                (.plfsrf_Planfraesen_CropX0 > 0 Or .plfsrf_Planfraesen_CropX1 > 0 Or .plfsrf_Planfraesen_CropY0 > 0 Or .plfsrf_Planfraesen_CropY1 > 0)
        End With
    End Sub

    ''' <summary>
    ''' Draws the preview image from the heights in plfsrf_Z_DR (x-major, index x * nY + y) with the
    ''' colour scale plfsrf_Colors_R, as the surface quads are coloured. One pixel takes the grid
    ''' point under it; y grows upwards as in the top view. Called again after the colour exponent
    ''' changes.
    ''' </summary>
    Public Sub plfsrf_Draw_Preview()

        Dim iBreite As Integer = PictureBox1.ClientSize.Width
        Dim iHoehe As Integer = PictureBox1.ClientSize.Height
        If iBreite < 1 Or iHoehe < 1 Then Exit Sub

        Dim Z_DR() As Single = Form1.plfsrf_Z_DR
        Dim Farben() As Byte = Form1.plfsrf_Colors_R
        Dim nX As Integer = Form1.plfsrf_X_X.Length
        Dim nY As Integer = Form1.plfsrf_Y_TH.Length

        Dim bmp As New Bitmap(iBreite, iHoehe, PixelFormat.Format24bppRgb)
        Dim daten As BitmapData = bmp.LockBits(New Rectangle(0, 0, iBreite, iHoehe), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
        Dim werte(daten.Stride * iHoehe - 1) As Byte

        Dim i, j, k, iFarbe As Integer
        Dim c As Byte
        For py As Integer = 0 To iHoehe - 1
            j = nY - 1 - (py * nY) \ iHoehe
            For px As Integer = 0 To iBreite - 1
                i = (px * nX) \ iBreite
                k = i * nY + j
                c = 255
                If k < Z_DR.Length Then
                    ' Same colour index as the surface quads: height * 255 / 65536.
                    iFarbe = CInt(Z_DR(k) * 255.0 / 65536.0)
                    If iFarbe < 0 Then iFarbe = 0
                    If iFarbe > 255 Then iFarbe = 255
                    c = Farben(iFarbe)
                End If
                werte(py * daten.Stride + px * 3 + 0) = c
                werte(py * daten.Stride + px * 3 + 1) = c
                werte(py * daten.Stride + px * 3 + 2) = c
            Next
        Next

        Marshal.Copy(werte, 0, daten.Scan0, werte.Length)
        bmp.UnlockBits(daten)

        If bmpVorschau IsNot Nothing Then bmpVorschau.Dispose()
        bmpVorschau = bmp
        PictureBox1.Invalidate()

    End Sub

    ''' <summary>
    ''' Brings the whole panel in line with Form1's state. In animation control the scene shows the
    ''' full surface, so the view buttons are hidden and the preview shows the tool position instead
    ''' of the selection. In the overview the buttons of the process are shown and the active view
    ''' is highlighted.
    ''' </summary>
    Public Sub plfsrf_Vollansicht()

        Dim bAnimation As Boolean = Form1.plfsrf_bAnimationControl
        Dim eVerfahren As Form1.eplfsrfVerfahren = Form1.plfsrf_Verfahren
        Dim bDrehen As Boolean = eVerfahren = Form1.eplfsrfVerfahren.Aussendrehen Or eVerfahren = Form1.eplfsrfVerfahren.Innendrehen Or eVerfahren = Form1.eplfsrfVerfahren.Plandrehen
        Dim bFraesen As Boolean = eVerfahren = Form1.eplfsrfVerfahren.Planfraesen

        CB_KeinSchnitt.Visible = bDrehen And Not bAnimation
        CB_Schnitt1.Visible = bDrehen And Not bAnimation
        CB_Schnitt2.Visible = bDrehen And Not bAnimation
        CB_Viereckvoll.Visible = bFraesen And Not bAnimation
        CB_ViereckSchnitt.Visible = bFraesen And Not bAnimation

        ' Only outer and inner turning can be flattened (plfsrf_Reload_Flattened); the flattened
        ' surface is shown as milling and goes back with plfsrf_Reload_Unflattened.
        CB_Flatten.Visible = Not bAnimation And (eVerfahren = Form1.eplfsrfVerfahren.Aussendrehen Or eVerfahren = Form1.eplfsrfVerfahren.Innendrehen Or Form1.plfsrf_bFlattenSurface)
        If Form1.plfsrf_bFlattenSurface Then
            CB_Flatten.Image = My.Resources.plfsrf_Unflatten_32x32
        Else
            CB_Flatten.Image = My.Resources.plfsrf_Flatten_32x32
        End If

        ' Overview and animation exist only for files with frames.
        CB_Switch.Visible = Form1.plfsrf_isAnimation

        'Aktive Ansicht hervorheben
        CB_KeinSchnitt.BackColor = If(Form1.plfsrf_Drehen_Winkeldarstellung = 0, Color.LightSteelBlue, Color.White)
        CB_Schnitt1.BackColor = If(Form1.plfsrf_Drehen_Winkeldarstellung = 1, Color.LightSteelBlue, Color.White)
        CB_Schnitt2.BackColor = If(Form1.plfsrf_Drehen_Winkeldarstellung = 2, Color.LightSteelBlue, Color.White)
        CB_Viereckvoll.BackColor = If(plfsrf_Planfraesen_IsCropped, Color.White, Color.LightSteelBlue)
        CB_ViereckSchnitt.BackColor = If(plfsrf_Planfraesen_IsCropped, Color.LightSteelBlue, Color.White)

        PictureBox1.Invalidate()

    End Sub

    ''' <summary>
    ''' Switches between overview and animation control: Form1.plfsrf_Overview when the animation
    ''' control is on, otherwise Form1.plfsrf_AnimationControl, which switches it on.
    ''' </summary>
    Public Sub SwitchOverview()
        If Not Form1.plfsrf_isAnimation Then Exit Sub
        If Form1.plfsrf_bAnimationControl Then
            Form1.plfsrf_Overview()
        Else
            Form1.plfsrf_AnimationControl()
        End If
    End Sub

    ''' <summary>
    ''' Sets the milled surface to its full area (no crop) in Form1 and in the panel. The scene is not
    ''' rebuilt here: plfsrf_AnimationControl rebuilds it for the animation, the button through
    ''' plfsrf_Berechnung_Darstellungsbereich(False).
    ''' </summary>
    Public Sub Viereck_voll()
        Form1.plfsrf_Planfraesen_CropX0 = 0
        Form1.plfsrf_Planfraesen_CropX1 = 0
        Form1.plfsrf_Planfraesen_CropY0 = 0
        Form1.plfsrf_Planfraesen_CropY1 = 0
        plfsrf_Planfraesen_CropX0_old = 0
        plfsrf_Planfraesen_CropX1_old = 0
        plfsrf_Planfraesen_CropY0_old = 0
        plfsrf_Planfraesen_CropY1_old = 0
        plfsrf_Planfraesen_IsCropped = False
        plfsrf_Vollansicht()
    End Sub

    ''' <summary>
    ''' Works out the shown area of the milled surface and rebuilds the scene. bAuswahl True: the grid
    ''' points under the rectangle iAuswahl_Pixel_* (at least two in each direction) become Form1's
    ''' crop values, and crop and rectangle are kept in the *_old fields. bAuswahl False: the full
    ''' surface (Viereck_voll).
    ''' </summary>
    Public Sub plfsrf_Berechnung_Darstellungsbereich(ByVal bAuswahl As Boolean)

        If Form1.plfsrf_Verfahren <> Form1.eplfsrfVerfahren.Planfraesen Then Exit Sub

        If Not bAuswahl Then
            Viereck_voll()
            plfsrf_Neuaufbau()
            Exit Sub
        End If

        Dim nX As Integer = Form1.plfsrf_X_X.Length
        Dim nY As Integer = Form1.plfsrf_Y_TH.Length
        Dim iBreite As Integer = PictureBox1.ClientSize.Width
        Dim iHoehe As Integer = PictureBox1.ClientSize.Height
        If nX < 2 Or nY < 2 Or iBreite < 1 Or iHoehe < 1 Then Exit Sub

        Dim iX0, iX1, iY0, iY1 As Integer

        If plfsrf_Planfraesen_IsCropped And iAuswahl_Pixel_X0 = iAuswahl_Pixel_X0_old And iAuswahl_Pixel_Y0 = iAuswahl_Pixel_Y0_old And
            iAuswahl_Pixel_Breite = iAuswahl_Pixel_Breite_old And iAuswahl_Pixel_Hoehe = iAuswahl_Pixel_Hoehe_old Then
            ' The kept rectangle (plfsrf_Overview) gives back exactly the kept crop.
            iX0 = plfsrf_Planfraesen_CropX0_old
            iX1 = plfsrf_Planfraesen_CropX1_old
            iY0 = plfsrf_Planfraesen_CropY0_old
            iY1 = plfsrf_Planfraesen_CropY1_old
        Else
            ' Column i covers the pixels i * iBreite / nX up to (i + 1) * iBreite / nX.
            Dim iA As Integer = (iAuswahl_Pixel_X0 * nX) \ iBreite
            Dim iB As Integer = ((iAuswahl_Pixel_X0 + iAuswahl_Pixel_Breite) * nX + iBreite - 1) \ iBreite - 1
            If iA < 0 Then iA = 0
            If iB > nX - 1 Then iB = nX - 1
            If iB - iA < 1 Then
                If iA + 1 <= nX - 1 Then iB = iA + 1 Else iA = iB - 1
            End If

            ' Row 0 of the preview is the last y value.
            Dim rA As Integer = (iAuswahl_Pixel_Y0 * nY) \ iHoehe
            Dim rB As Integer = ((iAuswahl_Pixel_Y0 + iAuswahl_Pixel_Hoehe) * nY + iHoehe - 1) \ iHoehe - 1
            If rA < 0 Then rA = 0
            If rB > nY - 1 Then rB = nY - 1
            If rB - rA < 1 Then
                If rA + 1 <= nY - 1 Then rB = rA + 1 Else rA = rB - 1
            End If

            ' Crop values count the grid points left out at the start and at the end.
            iX0 = iA
            iX1 = nX - 1 - iB
            iY0 = nY - 1 - rB
            iY1 = rA
        End If

        Form1.plfsrf_Planfraesen_CropX0 = iX0
        Form1.plfsrf_Planfraesen_CropX1 = iX1
        Form1.plfsrf_Planfraesen_CropY0 = iY0
        Form1.plfsrf_Planfraesen_CropY1 = iY1

        plfsrf_Planfraesen_CropX0_old = iX0
        plfsrf_Planfraesen_CropX1_old = iX1
        plfsrf_Planfraesen_CropY0_old = iY0
        plfsrf_Planfraesen_CropY1_old = iY1
        plfsrf_Planfraesen_IsCropped = iX0 > 0 Or iX1 > 0 Or iY0 > 0 Or iY1 > 0

        iAuswahl_Pixel_X0_old = iAuswahl_Pixel_X0
        iAuswahl_Pixel_Y0_old = iAuswahl_Pixel_Y0
        iAuswahl_Pixel_Breite_old = iAuswahl_Pixel_Breite
        iAuswahl_Pixel_Hoehe_old = iAuswahl_Pixel_Hoehe

        plfsrf_Neuaufbau()
        plfsrf_Vollansicht()

    End Sub

    ''' <summary>
    ''' Rebuilds the surface after a change of crop or cut view. The fixed measuring points are
    ''' released first, as the colour exponent setting does, because their indices refer to the old
    ''' buffer.
    ''' </summary>
    Private Sub plfsrf_Neuaufbau()
        Form1.plfsrf_ifixed1 = -1
        Form1.plfsrf_ifixed2 = -1
        Form1.plfsrf_CreateVBO(False)
        Form1.VP.Invalidate()
    End Sub

    ''' <summary>
    ''' Cut view of a turned surface: 0 full, 1 and 2 the two cut views of plfsrf_CreateVBO. The old
    ''' value is set too, so plfsrf_Overview returns to this view after an animation.
    ''' </summary>
    Private Sub plfsrf_Setze_Schnitt(ByVal iWinkeldarstellung As Integer)
        If Form1.plfsrf_Drehen_Winkeldarstellung = iWinkeldarstellung Then Exit Sub
        Form1.plfsrf_Drehen_Winkeldarstellung = iWinkeldarstellung
        Form1.plfsrf_Drehen_Winkeldarstellung_alterWert = iWinkeldarstellung
        plfsrf_Neuaufbau()
        plfsrf_Vollansicht()
    End Sub

    Private Sub CB_KeinSchnitt_Click(sender As Object, e As EventArgs) Handles CB_KeinSchnitt.Click
        plfsrf_Setze_Schnitt(0)
    End Sub

    Private Sub CB_Schnitt1_Click(sender As Object, e As EventArgs) Handles CB_Schnitt1.Click
        plfsrf_Setze_Schnitt(1)
    End Sub

    Private Sub CB_Schnitt2_Click(sender As Object, e As EventArgs) Handles CB_Schnitt2.Click
        plfsrf_Setze_Schnitt(2)
    End Sub

    Private Sub CB_Viereckvoll_Click(sender As Object, e As EventArgs) Handles CB_Viereckvoll.Click
        If plfsrf_Planfraesen_IsCropped Then plfsrf_Berechnung_Darstellungsbereich(False)
    End Sub

    Private Sub CB_ViereckSchnitt_Click(sender As Object, e As EventArgs) Handles CB_ViereckSchnitt.Click
        ' Shows the last chosen rectangle again; without one a rectangle is dragged in the preview.
        If iAuswahl_Pixel_Breite_old < 1 Or iAuswahl_Pixel_Hoehe_old < 1 Then Exit Sub
        iAuswahl_Pixel_X0 = iAuswahl_Pixel_X0_old
        iAuswahl_Pixel_Y0 = iAuswahl_Pixel_Y0_old
        iAuswahl_Pixel_Breite = iAuswahl_Pixel_Breite_old
        iAuswahl_Pixel_Hoehe = iAuswahl_Pixel_Hoehe_old
        plfsrf_Berechnung_Darstellungsbereich(True)
    End Sub

    Private Sub CB_Flatten_Click(sender As Object, e As EventArgs) Handles CB_Flatten.Click
        ' The reload reopens the file (Reset_All closes this panel and a new one is shown), so
        ' nothing of this instance is used afterwards.
        If Form1.plfsrf_bFlattenSurface Then
            Form1.plfsrf_Reload_Unflattened()
        Else
            Form1.plfsrf_Reload_Flattened()
        End If
    End Sub

    Private Sub CB_Switch_Click(sender As Object, e As EventArgs) Handles CB_Switch.Click
        SwitchOverview()
    End Sub

    ''' <summary>
    ''' A left drag on a milled surface in the overview chooses the shown area.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        If Form1.plfsrf_Verfahren <> Form1.eplfsrfVerfahren.Planfraesen Or Form1.plfsrf_bAnimationControl Then Exit Sub
        bHaveMouse = True
        ptOriginal = plfsrf_PunktImBild(e.Location)
        ptLast = New Point(-1, -1)
    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If Not bHaveMouse Or e.Button <> MouseButtons.Left Then Exit Sub
        ptLast = plfsrf_PunktImBild(e.Location)
        PictureBox1.Invalidate()
    End Sub

    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        If Not bHaveMouse Then Exit Sub
        bHaveMouse = False
        ' Without a move (ptLast = -1) or with a rectangle under 4 pixels nothing changes.
        If ptLast.X <> -1 Then
            Dim rc As Rectangle = plfsrf_Rechteck(ptOriginal, ptLast)
            If rc.Width >= 4 And rc.Height >= 4 Then
                iAuswahl_Pixel_X0 = rc.X
                iAuswahl_Pixel_Y0 = rc.Y
                iAuswahl_Pixel_Breite = rc.Width
                iAuswahl_Pixel_Hoehe = rc.Height
                plfsrf_Berechnung_Darstellungsbereich(True)
            End If
        End If
        ptLast = New Point(-1, -1)
        ptOriginal = New Point(-1, -1)
        PictureBox1.Invalidate()
    End Sub

    Private Function plfsrf_PunktImBild(ByVal p As Point) As Point
        Return New Point(Math.Max(0, Math.Min(p.X, PictureBox1.ClientSize.Width)), Math.Max(0, Math.Min(p.Y, PictureBox1.ClientSize.Height)))
    End Function

    Private Function plfsrf_Rechteck(ByVal p1 As Point, ByVal p2 As Point) As Rectangle
        Return New Rectangle(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Abs(p2.X - p1.X), Math.Abs(p2.Y - p1.Y))
    End Function

    ''' <summary>
    ''' Draws the preview, the shown area of a cropped milled surface, the rectangle being dragged
    ''' and, in the animation control of a milled surface, the tool centre of the frame last drawn
    ''' (plfsrf_Tool_Center_X/Y; all three are 0 from Reset_All until a frame is drawn).
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint

        If bmpVorschau IsNot Nothing Then e.Graphics.DrawImage(bmpVorschau, 0, 0, bmpVorschau.Width, bmpVorschau.Height)

        If Form1.plfsrf_Verfahren <> Form1.eplfsrfVerfahren.Planfraesen Then Exit Sub

        If Not Form1.plfsrf_bAnimationControl Then
            If plfsrf_Planfraesen_IsCropped Then
                Using pen1 As New Pen(Form1.renlania_Orange, 2)
                    e.Graphics.DrawRectangle(pen1, iAuswahl_Pixel_X0, iAuswahl_Pixel_Y0, iAuswahl_Pixel_Breite - 1, iAuswahl_Pixel_Hoehe - 1)
                End Using
            End If
            If bHaveMouse And ptLast.X <> -1 Then
                Using pen2 As New Pen(Color.Black, 1)
                    pen2.DashStyle = Drawing2D.DashStyle.Dash
                    e.Graphics.DrawRectangle(pen2, plfsrf_Rechteck(ptOriginal, ptLast))
                End Using
            End If
            Exit Sub
        End If

        With Form1
            If .plfsrf_Tool_Center_X = 0 And .plfsrf_Tool_Center_Y = 0 And .plfsrf_Tool_Center_Z = 0 Then Exit Sub
            Dim nX As Integer = .plfsrf_X_X.Length
            Dim nY As Integer = .plfsrf_Y_TH.Length
            If nX < 2 Or nY < 2 Then Exit Sub
            Dim dX As Double = .plfsrf_X_X(nX - 1) - .plfsrf_X_X(0)
            Dim dY As Double = .plfsrf_Y_TH(nY - 1) - .plfsrf_Y_TH(0)
            If dX = 0 Or dY = 0 Then Exit Sub
            Dim px As Single = CSng((.plfsrf_Tool_Center_X - .plfsrf_X_X(0)) / dX * PictureBox1.ClientSize.Width)
            Dim py As Single = CSng(PictureBox1.ClientSize.Height - (.plfsrf_Tool_Center_Y - .plfsrf_Y_TH(0)) / dY * PictureBox1.ClientSize.Height)
            Using pen3 As New Pen(Color.Red, 2)
                e.Graphics.DrawEllipse(pen3, px - 5, py - 5, 10, 10)
                e.Graphics.DrawLine(pen3, px - 8, py, px + 8, py)
                e.Graphics.DrawLine(pen3, px, py - 8, px, py + 8)
            End Using
        End With

    End Sub

End Class
