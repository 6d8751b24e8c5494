' Builds line-segment vertex buffers for the measuring scales drawn beside a workpiece, in a form
' that depends on plfsrf_Verfahren. plfsrf_Init_Scales must run first: it reduces plfsrf_X_X (and,
' for Planfraesen, plfsrf_Y_TH) to a scale length, rounded up to a multiple of
' plfsrf_Punktgroesse, plus an integer offset, and places the anchors plfsrf_Scale1Pos and
' plfsrf_Scale2Pos. Each CreateScaleX method then fills plfsrf_VBOScale1 with a straight scale of
' 1 mm ticks, and each CreateScaleRad method fills plfsrf_VBOScale2 with a 360-tick ring plus the
' ring outline. Every six consecutive values form one segment (start X, Y, Z, then end X, Y, Z),
' and each Create call replaces its buffer through ReDim.
Option Explicit On
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Windows
Imports System.Windows.Forms
Imports System.Management
Imports devDept.Serialization
Imports devDept.Eyeshot.Translators

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the branch matching plfsrf_Verfahren runs, so only that mode's ScaleX_mm, offset and
    ''' the two anchor positions are updated, and the other modes' values stay as they were.
    ''' </summary>
    Public Sub plfsrf_Init_Scales()
        Dim fMax As Double
        Dim fMin As Double
        Dim iX As Integer
        Dim iY As Integer


        ' Planfraesen sizes scales in both X and Y, while the turning modes below use plfsrf_X_X
        ' only.
        If (plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen) Then

            fMin = 1.0E+20
            fMax = -1.0E+20
            ' The ±1E+20 starting values mean the array needs at least one element; with none, the
            ' sentinels remain and the CInt of their span overflows.
            For iX = 0 To plfsrf_X_X.Length - 1

                If (plfsrf_X_X(iX) > fMax) Then fMax = plfsrf_X_X(iX)
                If (plfsrf_X_X(iX) < fMin) Then fMin = plfsrf_X_X(iX)

            Next iX
            ' The span is rounded to a whole number with CInt (ties to even) and then rounded up
            ' to a multiple of plfsrf_Punktgroesse, which must be nonzero because it is an integer
            ' divisor. Example: span 23.4 and Punktgroesse 10 give 23 \ 10 = 2, remainder 3, so (2
            ' + 1) * 10 = 30; a span of 20 stays 20.
            plfsrf_Planfraesen_ScaleX_mm = (CInt(Math.Abs(fMax - fMin)) \ plfsrf_Punktgroesse)

            If (CInt(Math.Abs(fMax - fMin)) Mod plfsrf_Punktgroesse <> 0) Then
                plfsrf_Planfraesen_ScaleX_mm = (plfsrf_Planfraesen_ScaleX_mm + 1) * plfsrf_Punktgroesse
            Else
                plfsrf_Planfraesen_ScaleX_mm = (plfsrf_Planfraesen_ScaleX_mm + 0) * plfsrf_Punktgroesse
            End If
            ' The offset is the rounded minimum, so the scale starts at the data's lowest value
            ' rather than at zero.
            plfsrf_Planfraesen_ScaleXOffset_mm = CInt(fMin)

            fMin = 1.0E+20
            fMax = -1.0E+20
            For iY = 0 To plfsrf_Y_TH.Length - 1
                If (plfsrf_Y_TH(iY) > fMax) Then fMax = plfsrf_Y_TH(iY)
                If (plfsrf_Y_TH(iY) < fMin) Then fMin = plfsrf_Y_TH(iY)
            Next iY
            plfsrf_Planfraesen_ScaleY_mm = (CInt(Math.Abs(fMax - fMin)) \ plfsrf_Punktgroesse)

            If (CInt(Math.Abs(fMax - fMin)) Mod plfsrf_Punktgroesse <> 0) Then
                plfsrf_Planfraesen_ScaleY_mm = (plfsrf_Planfraesen_ScaleY_mm + 1) * plfsrf_Punktgroesse
            Else
                plfsrf_Planfraesen_ScaleY_mm = (plfsrf_Planfraesen_ScaleY_mm + 0) * plfsrf_Punktgroesse
            End If

            plfsrf_Planfraesen_ScaleYOffset_mm = CInt(fMin)

            ' The first scale sits 5 mm to the left of the minimum X and the second 5 mm below the
            ' minimum Y, both in the Z = 0 plane.
            plfsrf_Scale1Pos.X = plfsrf_Planfraesen_ScaleXOffset_mm - 5
            plfsrf_Scale1Pos.Y = plfsrf_Planfraesen_ScaleYOffset_mm
            plfsrf_Scale1Pos.Z = 0

            plfsrf_Scale2Pos.X = plfsrf_Planfraesen_ScaleXOffset_mm
            plfsrf_Scale2Pos.Y = plfsrf_Planfraesen_ScaleYOffset_mm - 5
            plfsrf_Scale2Pos.Z = 0

        End If

        ' Here the X data run along the Z axis: scale 1 is anchored on the outer radius (diameter
        ' / 2) at height plus offset plus 5, and scale 2 sits 5 mm outside that radius at height
        ' plus offset.
        If (plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen) Then

            fMin = 1.0E+20
            fMax = -1.0E+20
            For iX = 0 To plfsrf_X_X.Length - 1

                If (plfsrf_X_X(iX) > fMax) Then fMax = plfsrf_X_X(iX)
                If (plfsrf_X_X(iX) < fMin) Then fMin = plfsrf_X_X(iX)

            Next iX
            plfsrf_Aussendrehen_ScaleX_mm = (CInt(Math.Abs(fMax - fMin)) \ plfsrf_Punktgroesse)

            If (CInt(Math.Abs(fMax - fMin)) Mod plfsrf_Punktgroesse <> 0) Then
                plfsrf_Aussendrehen_ScaleX_mm = (plfsrf_Aussendrehen_ScaleX_mm + 1) * plfsrf_Punktgroesse
            Else
                plfsrf_Aussendrehen_ScaleX_mm = (plfsrf_Aussendrehen_ScaleX_mm + 0) * plfsrf_Punktgroesse
            End If
            plfsrf_Aussendrehen_ScaleXOffset_mm = CInt(fMin)

            ' Y = 0 puts the anchor on the +X side, which is the direction the tick code later
            ' reads back via Atan2.
            plfsrf_Scale1Pos.X = plfsrf_Runddrehen_Durchmesser / 2.0
            plfsrf_Scale1Pos.Y = 0
            plfsrf_Scale1Pos.Z = plfsrf_Runddrehen_Hoehe + plfsrf_Aussendrehen_ScaleXOffset_mm + 5

            plfsrf_Scale2Pos.X = plfsrf_Runddrehen_Durchmesser / 2.0 + 5
            plfsrf_Scale2Pos.Y = 0
            plfsrf_Scale2Pos.Z = plfsrf_Runddrehen_Hoehe + plfsrf_Aussendrehen_ScaleXOffset_mm

        End If

        ' Innendrehen mirrors Aussendrehen onto the negative X side, so Atan2 of the anchor yields
        ' pi and its ticks can be turned toward the axis.
        If (plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen) Then

            fMin = 1.0E+20
            fMax = -1.0E+20
            For iX = 0 To plfsrf_X_X.Length - 1

                If (plfsrf_X_X(iX) > fMax) Then fMax = plfsrf_X_X(iX)
                If (plfsrf_X_X(iX) < fMin) Then fMin = plfsrf_X_X(iX)

            Next iX
            plfsrf_Innendrehen_ScaleX_mm = (CInt(Math.Abs(fMax - fMin)) \ plfsrf_Punktgroesse)

            If (CInt(Math.Abs(fMax - fMin)) Mod plfsrf_Punktgroesse <> 0) Then
                plfsrf_Innendrehen_ScaleX_mm = (plfsrf_Innendrehen_ScaleX_mm + 1) * plfsrf_Punktgroesse
            Else
                plfsrf_Innendrehen_ScaleX_mm = (plfsrf_Innendrehen_ScaleX_mm + 0) * plfsrf_Punktgroesse
            End If
            plfsrf_Innendrehen_ScaleXOffset_mm = CInt(fMin)

            ' Example: diameter 80 puts scale 1 at X = -40, and scale 2 at X = -(40 - 5) = -35,
            ' which is 5 mm inside the bore wall.
            plfsrf_Scale1Pos.X = -(plfsrf_Runddrehen_Durchmesser / 2.0)
            plfsrf_Scale1Pos.Y = 0
            plfsrf_Scale1Pos.Z = plfsrf_Runddrehen_Hoehe + plfsrf_Innendrehen_ScaleXOffset_mm + 5

            plfsrf_Scale2Pos.X = -(plfsrf_Runddrehen_Durchmesser / 2.0 - 5)
            plfsrf_Scale2Pos.Y = 0
            plfsrf_Scale2Pos.Z = plfsrf_Runddrehen_Hoehe + plfsrf_Innendrehen_ScaleXOffset_mm

        End If

        ' For Plandrehen scale 1 lies on the +Y axis 5 mm beyond the radius, so its Atan2 angle is
        ' pi/2, and scale 2 lies on +X; both are at height minus offset.
        If (plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen) Then


            fMin = 1.0E+20
            fMax = -1.0E+20
            For iX = 0 To plfsrf_X_X.Length - 1

                If (plfsrf_X_X(iX) > fMax) Then fMax = plfsrf_X_X(iX)
                If (plfsrf_X_X(iX) < fMin) Then fMin = plfsrf_X_X(iX)

            Next iX
            plfsrf_Plandrehen_ScaleX_mm = (CInt(Math.Abs(fMax - fMin)) \ plfsrf_Punktgroesse)

            If (CInt(Math.Abs(fMax - fMin)) Mod plfsrf_Punktgroesse <> 0) Then
                plfsrf_Plandrehen_ScaleX_mm = (plfsrf_Plandrehen_ScaleX_mm + 1) * plfsrf_Punktgroesse
            Else
                plfsrf_Plandrehen_ScaleX_mm = (plfsrf_Plandrehen_ScaleX_mm + 0) * plfsrf_Punktgroesse
            End If
            plfsrf_Plandrehen_ScaleXOffset_mm = CInt(fMin)

            plfsrf_Scale1Pos.X = 0
            plfsrf_Scale1Pos.Y = plfsrf_Runddrehen_Durchmesser / 2.0 + 5
            plfsrf_Scale1Pos.Z = plfsrf_Runddrehen_Hoehe - plfsrf_Innendrehen_ScaleXOffset_mm

            plfsrf_Scale2Pos.X = plfsrf_Runddrehen_Durchmesser / 2.0 + 5
            plfsrf_Scale2Pos.Y = 0
            plfsrf_Scale2Pos.Z = plfsrf_Runddrehen_Hoehe - plfsrf_Innendrehen_ScaleXOffset_mm

        End If
    End Sub

    ''' <summary>
    ''' The straight scale has one spine segment followed by N + 1 ticks (N =
    ''' plfsrf_Aussendrehen_ScaleX_mm) spaced 1 mm apart downward in Z from 5 mm below the anchor,
    ''' each pointing radially outward from the part.
    ''' </summary>
    Public Sub plfsrf_Aussendrehen_CreateScaleX(ByVal bShowDragpoints As Boolean)

        Dim dy As Double
        Dim dx As Double
        Dim curangl As Double
        Dim ix As Integer
        Dim iy As Integer

        Dim iSkal1tickl As Single

        ' A zero or negative length exits early, leaving plfsrf_VBOScale1 untouched.
        If (plfsrf_Aussendrehen_ScaleX_mm <= 0) Then Exit Sub

        ' Only the first (N + 1) * 6 + 6 entries are filled below; the rest keep the default of
        ' zero.
        ReDim plfsrf_VBOScale1((plfsrf_Aussendrehen_ScaleX_mm + 1) * 2 * 6 - 1 + 6)

        iy = 0
        iSkal1tickl = 0.0

        ' The spine runs from the anchor down to the last tick at Z - (5 + N). Example: Z = 50 and
        ' N = 30 give a spine ending at Z = 15.
        plfsrf_VBOScale1(iy + 0) = plfsrf_Scale1Pos.X
        plfsrf_VBOScale1(iy + 1) = plfsrf_Scale1Pos.Y
        plfsrf_VBOScale1(iy + 2) = plfsrf_Scale1Pos.Z
        ' Without drag points the spine starts 5 mm lower, level with tick 0, so nothing extends
        ' past the first tick.
        If (bShowDragpoints = False) Then plfsrf_VBOScale1(iy + 2) = plfsrf_VBOScale1(iy + 2) - 5
        plfsrf_VBOScale1(iy + 3) = plfsrf_Scale1Pos.X
        plfsrf_VBOScale1(iy + 4) = plfsrf_Scale1Pos.Y
        plfsrf_VBOScale1(iy + 5) = CSng(plfsrf_Scale1Pos.Z) - (5 + plfsrf_Aussendrehen_ScaleX_mm)
        iy = iy + 6

        For ix = 0 To plfsrf_Aussendrehen_ScaleX_mm

            iSkal1tickl = 2
            ' Tick length is 2 by default, 3 every 5 mm, and 4.5 on multiples of
            ' plfsrf_Punktgroesse; the last test wins, so with Punktgroesse 10, tick 10 gets 4.5.
            If (ix Mod 5 = 0) Then iSkal1tickl = 3
            If (ix Mod plfsrf_Punktgroesse = 0) Then iSkal1tickl = 4.5
            ' The tick direction is the anchor's bearing around the Z axis; for this anchor (X =
            ' radius, Y = 0) it is 0, so ticks extend along +X.
            curangl = Math.Atan2(plfsrf_Scale1Pos.Y, plfsrf_Scale1Pos.X)
            dx = Math.Cos(curangl) * iSkal1tickl
            dy = Math.Sin(curangl) * iSkal1tickl
            plfsrf_VBOScale1(iy + 0) = plfsrf_Scale1Pos.X
            plfsrf_VBOScale1(iy + 1) = plfsrf_Scale1Pos.Y
            plfsrf_VBOScale1(iy + 2) = CSng(plfsrf_Scale1Pos.Z) - (5 + ix)
            plfsrf_VBOScale1(iy + 3) = plfsrf_Scale1Pos.X + dx
            plfsrf_VBOScale1(iy + 4) = plfsrf_Scale1Pos.Y + dy
            plfsrf_VBOScale1(iy + 5) = CSng(plfsrf_Scale1Pos.Z) - (5 + ix)
            iy = iy + 6


        Next ix

    End Sub

    ''' <summary>
    ''' The ring is a circle of radius diameter / 2 at the height of scale 2, with one tick per
    ''' degree pointing outward, followed by 360 chords that join consecutive tick bases into the
    ''' circle outline.
    ''' </summary>
    Public Sub plfsrf_Aussendrehen_CreateScaleRad(ByVal bShowDragpoints As Boolean)

        Dim currad As Double
        Dim ix As Integer
        Dim iy As Integer
        Dim iSkal1tickl As Single

        ' This exits on the axial scale's length, so no ring is built whenever the straight scale
        ' would be empty.
        If (plfsrf_Aussendrehen_ScaleX_mm <= 0) Then Exit Sub

        ' The upper bound 721 * 6 gives 4327 slots: 6 for the lead segment plus 2160 for ticks
        ' plus 2160 for chords, which leaves one spare slot.
        ReDim plfsrf_VBOScale2((360 + 360 + 1) * 6)

        iy = 0
        iSkal1tickl = 0.0

        ' With drag points shown, the lead segment has zero length (start equals end); otherwise
        ' its start moves 5 mm toward -X, giving a visible 5 mm stub.
        plfsrf_VBOScale2(iy + 0) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iy + 1) = plfsrf_Scale2Pos.Y
        plfsrf_VBOScale2(iy + 2) = plfsrf_Scale2Pos.Z
        If (bShowDragpoints = False) Then plfsrf_VBOScale2(iy + 0) = plfsrf_VBOScale2(iy + 0) - 5

        plfsrf_VBOScale2(iy + 3) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iy + 4) = plfsrf_Scale2Pos.Y
        plfsrf_VBOScale2(iy + 5) = plfsrf_Scale2Pos.Z

        iy = iy + 6

        ' Degree ticks follow the same 2 / 3 / 4.5 length rule as the straight scale, here counted
        ' in degrees instead of millimetres.
        For ix = 0 To 359

            iSkal1tickl = 2
            If (ix Mod 5 = 0) Then iSkal1tickl = 3
            If (ix Mod plfsrf_Punktgroesse = 0) Then iSkal1tickl = 4.5

            ' This converts degrees to radians, for example ix = 90 gives pi / 2, so the tick base
            ' is (0, radius).
            currad = ix / 360.0 * Math.PI * 2.0

            plfsrf_VBOScale2(iy + 0) = plfsrf_Runddrehen_Durchmesser / 2.0 * Math.Cos(currad)
            plfsrf_VBOScale2(iy + 1) = plfsrf_Runddrehen_Durchmesser / 2.0 * Math.Sin(currad)
            plfsrf_VBOScale2(iy + 2) = plfsrf_Scale2Pos.Z

            plfsrf_VBOScale2(iy + 3) = (plfsrf_Runddrehen_Durchmesser / 2.0 + iSkal1tickl) * Math.Cos(currad)
            plfsrf_VBOScale2(iy + 4) = (plfsrf_Runddrehen_Durchmesser / 2.0 + iSkal1tickl) * Math.Sin(currad)
            plfsrf_VBOScale2(iy + 5) = plfsrf_Scale2Pos.Z
            iy = iy + 6

        Next ix

        ' Chord ix reads tick ix's base (offset 6 + ix * 6) and tick ix + 1's base. For ix = 359,
        ' index 2166 is already the start of chord 0, which is the 0-degree base, so the outline
        ' closes.
        For ix = 0 To 359

            plfsrf_VBOScale2(iy + 0) = plfsrf_VBOScale2((6 + (ix * 6)) + 0)
            plfsrf_VBOScale2(iy + 1) = plfsrf_VBOScale2((6 + (ix * 6)) + 1)
            plfsrf_VBOScale2(iy + 2) = plfsrf_VBOScale2((6 + (ix * 6)) + 2)
            plfsrf_VBOScale2(iy + 3) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 0)
            plfsrf_VBOScale2(iy + 4) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 1)
            plfsrf_VBOScale2(iy + 5) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 2)
            iy = iy + 6

        Next ix

    End Sub

    ''' <summary>
    ''' This works like the Aussendrehen straight scale, except that the ticks are subtracted,
    ''' turning them toward the rotation axis into the bore.
    ''' </summary>
    Public Sub plfsrf_Innendrehen_CreateScaleX(ByVal bShowDragpoints As Boolean)

        Dim dy As Double
        Dim dx As Double
        Dim curangl As Double
        Dim ix As Integer
        Dim iy As Integer
        Dim iSkal1tickl As Single

        If (plfsrf_Innendrehen_ScaleX_mm <= 0) Then Exit Sub
        ReDim plfsrf_VBOScale1((plfsrf_Innendrehen_ScaleX_mm + 1) * 2 * 6 - 1 + 6)

        iy = 0
        iSkal1tickl = 0.0

        plfsrf_VBOScale1(iy + 0) = plfsrf_Scale1Pos.X
        plfsrf_VBOScale1(iy + 1) = plfsrf_Scale1Pos.Y
        plfsrf_VBOScale1(iy + 2) = plfsrf_Scale1Pos.Z
        If (bShowDragpoints = False) Then plfsrf_VBOScale1(iy + 2) = plfsrf_VBOScale1(iy + 2) - 5
        plfsrf_VBOScale1(iy + 3) = plfsrf_Scale1Pos.X
        plfsrf_VBOScale1(iy + 4) = plfsrf_Scale1Pos.Y
        plfsrf_VBOScale1(iy + 5) = CSng(plfsrf_Scale1Pos.Z) - (5 + plfsrf_Innendrehen_ScaleX_mm)
        iy = iy + 6

        ' The spacing is again 1 mm per tick, starting 5 mm below the anchor height, with N + 1
        ' ticks from 0 through N.
        For ix = 0 To plfsrf_Innendrehen_ScaleX_mm

            iSkal1tickl = 2
            If (ix Mod 5 = 0) Then iSkal1tickl = 3
            If (ix Mod plfsrf_Punktgroesse = 0) Then iSkal1tickl = 4.5
            ' For the Innendrehen anchor (X = -radius, Y = 0) the angle is pi, so dx is negative
            ' and subtracting it moves the tick end toward X = 0. Example: radius 40 and tick 4.5
            ' give an end at X = -35.5.
            curangl = Math.Atan2(plfsrf_Scale1Pos.Y, plfsrf_Scale1Pos.X)
            dx = Math.Cos(curangl) * iSkal1tickl
            dy = Math.Sin(curangl) * iSkal1tickl
            plfsrf_VBOScale1(iy + 0) = plfsrf_Scale1Pos.X
            plfsrf_VBOScale1(iy + 1) = plfsrf_Scale1Pos.Y
            plfsrf_VBOScale1(iy + 2) = CSng(plfsrf_Scale1Pos.Z) - (5 + ix)
            plfsrf_VBOScale1(iy + 3) = plfsrf_Scale1Pos.X - dx
            plfsrf_VBOScale1(iy + 4) = plfsrf_Scale1Pos.Y - dy
            plfsrf_VBOScale1(iy + 5) = CSng(plfsrf_Scale1Pos.Z) - (5 + ix)
            iy = iy + 6

        Next ix

    End Sub


    ''' <summary>
    ''' This works like the Aussendrehen ring on the same radius, but the ticks point inward (radius
    ''' minus tick length).
    ''' </summary>
    Public Sub plfsrf_Innendrehen_CreateScaleRad(ByVal bShowDragpoints As Boolean)

        Dim currad As Double
        Dim ix As Integer
        Dim iy As Integer
        Dim iSkal1tickl As Single

        ' No ring is built when the Innendrehen axial scale length is zero or negative.
        If (plfsrf_Innendrehen_ScaleX_mm <= 0) Then Exit Sub

        ReDim plfsrf_VBOScale2((360 + 360 + 1) * 6)

        iy = 0
        iSkal1tickl = 0.0

        plfsrf_VBOScale2(iy + 0) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iy + 1) = plfsrf_Scale2Pos.Y
        plfsrf_VBOScale2(iy + 2) = plfsrf_Scale2Pos.Z
        If (bShowDragpoints = False) Then plfsrf_VBOScale2(iy + 0) = plfsrf_VBOScale2(iy + 0) - 5
        plfsrf_VBOScale2(iy + 3) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iy + 4) = plfsrf_Scale2Pos.Y
        plfsrf_VBOScale2(iy + 5) = plfsrf_Scale2Pos.Z

        iy = iy + 6

        For ix = 0 To 359

            iSkal1tickl = 2
            If (ix Mod 5 = 0) Then iSkal1tickl = 3
            If (ix Mod plfsrf_Punktgroesse = 0) Then iSkal1tickl = 4.5
            currad = ix / 360.0 * Math.PI * 2.0

            plfsrf_VBOScale2(iy + 0) = plfsrf_Runddrehen_Durchmesser / 2.0 * Math.Cos(currad)
            plfsrf_VBOScale2(iy + 1) = plfsrf_Runddrehen_Durchmesser / 2.0 * Math.Sin(currad)
            plfsrf_VBOScale2(iy + 2) = plfsrf_Scale2Pos.Z

            plfsrf_VBOScale2(iy + 3) = (plfsrf_Runddrehen_Durchmesser / 2.0 - iSkal1tickl) * Math.Cos(currad)
            plfsrf_VBOScale2(iy + 4) = (plfsrf_Runddrehen_Durchmesser / 2.0 - iSkal1tickl) * Math.Sin(currad)
            plfsrf_VBOScale2(iy + 5) = plfsrf_Scale2Pos.Z

            iy = iy + 6

        Next ix

        ' Closing chords reuse the tick bases exactly as in the Aussendrehen ring; the final chord
        ' ends on the first chord's start, which is the 0-degree base.
        For ix = 0 To 359

            plfsrf_VBOScale2(iy + 0) = plfsrf_VBOScale2((6 + (ix * 6)) + 0)
            plfsrf_VBOScale2(iy + 1) = plfsrf_VBOScale2((6 + (ix * 6)) + 1)
            plfsrf_VBOScale2(iy + 2) = plfsrf_VBOScale2((6 + (ix * 6)) + 2)
            plfsrf_VBOScale2(iy + 3) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 0)
            plfsrf_VBOScale2(iy + 4) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 1)
            plfsrf_VBOScale2(iy + 5) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 2)
            iy = iy + 6

        Next ix

    End Sub

    ''' <summary>
    ''' The face scale is laid radially in the plane at scale 1's height. Tick bases step 1 mm
    ''' inward from plfsrf_Aussendurchmesser / 2 along scale 1's bearing, and each tick points
    ''' perpendicular to that bearing.
    ''' </summary>
    Public Sub plfsrf_Plandrehen_CreateScaleX(ByVal bShowDragpoints As Boolean)

        Dim dy As Double
        Dim dx As Double
        Dim curangl As Double
        Dim ix As Integer
        Dim iy As Integer
        Dim iSkal1tickl As Single
        Dim curpos_x As Double

        If (plfsrf_Plandrehen_ScaleX_mm <= 0) Then Exit Sub
        ReDim plfsrf_VBOScale1((plfsrf_Plandrehen_ScaleX_mm + 1) * 2 * 6 - 1 + 6)

        iy = 0
        iSkal1tickl = 0.0

        ' The bearing is fixed once; with the Plandrehen anchor on +Y it is pi / 2, so the ticks
        ' walk along the Y axis.
        curangl = Math.Atan2(plfsrf_Scale1Pos.Y, plfsrf_Scale1Pos.X)

        plfsrf_VBOScale1(iy + 0) = plfsrf_Scale1Pos.X
        plfsrf_VBOScale1(iy + 1) = plfsrf_Scale1Pos.Y
        plfsrf_VBOScale1(iy + 2) = plfsrf_Scale1Pos.Z
        ' Without drag points the spine start is pulled 5 mm back toward the axis along the
        ' bearing, for example from (0, radius + 5) to (0, radius).
        If (bShowDragpoints = False) Then
            plfsrf_VBOScale1(iy + 0) = plfsrf_VBOScale1(iy + 0) - (5 * Math.Cos(curangl))
            plfsrf_VBOScale1(iy + 1) = plfsrf_VBOScale1(iy + 1) - (5 * Math.Sin(curangl))
        End If

        ' The spine end is a placeholder at the origin until it is replaced after the loop.
        plfsrf_VBOScale1(iy + 3) = 0
        plfsrf_VBOScale1(iy + 4) = 0
        plfsrf_VBOScale1(iy + 5) = 0
        iy = iy + 6

        For ix = 0 To plfsrf_Plandrehen_ScaleX_mm

            iSkal1tickl = 2
            If (ix Mod 5 = 0) Then iSkal1tickl = 3
            If (ix Mod plfsrf_Punktgroesse = 0) Then iSkal1tickl = 4.5


            ' Example: outer diameter 100 and N = 30 give tick bases at distances 50, 49, and so
            ' on down to 20 from the axis.
            curpos_x = plfsrf_Aussendurchmesser / 2 - ix

            ' The perpendicular direction at pi / 2 + pi / 2 = pi is (-1, 0), so subtracting it
            ' below makes each tick point toward +X.
            dx = Math.Cos(curangl + (Math.PI / 2)) * iSkal1tickl
            dy = Math.Sin(curangl + (Math.PI / 2)) * iSkal1tickl
            plfsrf_VBOScale1(iy + 0) = curpos_x * Math.Cos(curangl)
            plfsrf_VBOScale1(iy + 1) = curpos_x * Math.Sin(curangl)
            plfsrf_VBOScale1(iy + 2) = plfsrf_Scale1Pos.Z
            plfsrf_VBOScale1(iy + 3) = (curpos_x * Math.Cos(curangl)) - dx
            plfsrf_VBOScale1(iy + 4) = (curpos_x * Math.Sin(curangl)) - dy
            plfsrf_VBOScale1(iy + 5) = plfsrf_Scale1Pos.Z
            iy = iy + 6


        Next ix
        ' This steps back to the last tick written, which is the innermost one at distance
        ' Aussendurchmesser / 2 - N.
        iy = iy - 6

        ' The spine end is copied from that innermost tick base, so the spine spans from the
        ' anchor to the last tick (0, 20) in the example above.
        plfsrf_VBOScale1(3) = plfsrf_VBOScale1((iy + 0))
        plfsrf_VBOScale1(4) = plfsrf_VBOScale1((iy + 1))
        plfsrf_VBOScale1(5) = plfsrf_VBOScale1((iy + 2))

    End Sub

    ''' <summary>
    ''' This ring has the same three-part layout as the other rings, but its radius comes from scale
    ''' 2's X minus 5 instead of from the diameter directly.
    ''' </summary>
    Public Sub plfsrf_Plandrehen_CreateScaleRad(ByVal bShowDragpoints As Boolean)

        Dim currad As Double
        Dim ix As Integer
        Dim iy As Integer
        Dim iSkal1tickl As Single
        Dim curpos_x As Double

        If (plfsrf_Plandrehen_ScaleX_mm <= 0) Then Exit Sub

        ReDim plfsrf_VBOScale2((360 + 360 + 1) * 6)


        iy = 0
        iSkal1tickl = 0.0

        ' Since plfsrf_Init_Scales sets Scale2Pos.X to diameter / 2 + 5, this recovers the radius.
        ' Example: diameter 80 gives 45 - 5 = 40.
        curpos_x = plfsrf_Scale2Pos.X - 5

        plfsrf_VBOScale2(iy + 0) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iy + 1) = plfsrf_Scale2Pos.Y
        plfsrf_VBOScale2(iy + 2) = plfsrf_Scale2Pos.Z
        ' Without drag points the lead stub's start shifts 5 mm toward -X, landing on the ring at
        ' (radius, 0).
        If (bShowDragpoints = False) Then plfsrf_VBOScale2(iy + 0) = plfsrf_VBOScale2(iy + 0) - 5
        plfsrf_VBOScale2(iy + 3) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iy + 4) = plfsrf_Scale2Pos.Y
        plfsrf_VBOScale2(iy + 5) = plfsrf_Scale2Pos.Z

        iy = iy + 6

        For ix = 0 To 359

            iSkal1tickl = 2
            If (ix Mod 5 = 0) Then iSkal1tickl = 3
            If (ix Mod plfsrf_Punktgroesse = 0) Then iSkal1tickl = 4.5
            currad = ix / 360.0 * Math.PI * 2.0

            ' Each tick base sits on the ring and its end lies farther out by the tick length, so
            ' ticks point away from the axis.
            plfsrf_VBOScale2(iy + 0) = (curpos_x) * Math.Cos(currad)
            plfsrf_VBOScale2(iy + 1) = (curpos_x) * Math.Sin(currad)
            plfsrf_VBOScale2(iy + 2) = plfsrf_Scale2Pos.Z

            plfsrf_VBOScale2(iy + 3) = (curpos_x + iSkal1tickl) * Math.Cos(currad)
            plfsrf_VBOScale2(iy + 4) = (curpos_x + iSkal1tickl) * Math.Sin(currad)
            plfsrf_VBOScale2(iy + 5) = plfsrf_Scale2Pos.Z

            iy = iy + 6

        Next ix

        ' The 360 chords join consecutive tick bases, and the last one closes on the 0-degree base
        ' that chord 0 already stores.
        For ix = 0 To 359

            plfsrf_VBOScale2(iy + 0) = plfsrf_VBOScale2((6 + (ix * 6)) + 0)
            plfsrf_VBOScale2(iy + 1) = plfsrf_VBOScale2((6 + (ix * 6)) + 1)
            plfsrf_VBOScale2(iy + 2) = plfsrf_VBOScale2((6 + (ix * 6)) + 2)
            plfsrf_VBOScale2(iy + 3) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 0)
            plfsrf_VBOScale2(iy + 4) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 1)
            plfsrf_VBOScale2(iy + 5) = plfsrf_VBOScale2((6 + ((ix + 1) * 6)) + 2)

            iy = iy + 6

        Next ix

    End Sub

End Class
