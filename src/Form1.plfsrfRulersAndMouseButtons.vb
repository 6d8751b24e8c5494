' Builds the vertex buffers the viewport draws for this form: the tool's cutting-edge outlines in
' their nominal and actual positions for one animation frame, and two tick-mark rulers along X and
' Y. Each buffer is a flat array of six coordinates per line segment. The create methods write
' straight into form-level arrays. The Create_* methods must first run with bCompletelyNew set to
' True so the array exists before later calls refill it in place. Ruler visibility and positions
' are clamped before the ruler buffers are rebuilt. The mouse handlers start and end ruler drags,
' track the screenshot area and finish distance measurement.
Imports synoBex.Form1
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Drehen"


    ''' <summary>
    ''' Plandrehen Simulation
    ''' ReDim VBO Array and fill with coordinates
    ''' </summary>
    Sub plfsrf_Plandrehen_Create_DeformedLines(bCompletelyNew As Boolean, iFrame As Integer)

        'iFrame can be any value between 0 and plfsrf_Frames.Length-1
        If iFrame > plfsrf_Frames.Length - 1 Then iFrame = plfsrf_Frames.Length - 1

        'iFrame can be any value between 0 and plfsrf_Frames.Length-1
        If iFrame < 0 Then iFrame = 0


        'ReDim array
        If bCompletelyNew = True Then
            ' Every element is overwritten, and with N edges and P points per edge the upper bound
            ' is N*(P+1)*6. When bCompletelyNew is False the existing array is reused, so N and P
            ' must not have changed since it was allocated.
            ReDim plfsrf_VBODeformedLines(plfsrf_AnzahlSchneiden * (plfsrf_AnzahlSchneidenpunkte + 1) * 6)
        End If

        ' With zero edges ReDim(0) leaves a single element, so Length is 1 and nothing is written.
        If plfsrf_VBODeformedLines.Length < 6 Then Exit Sub

        Dim tx, ty, tz, d11, d12, d13, d21, d22, d23, d31, d32, d33 As Double
        Dim dFaktor As Double
        ' The same factor later scales only the Z of each transformed point, exaggerating depth
        ' while leaving X and Y true to size.
        dFaktor = plfsrf_iDeformationFactor

        'solange schneidet tool
        plfsrf_tx_ist = plfsrf_Frames(iFrame).tx_Ist
        plfsrf_ty_ist = plfsrf_Frames(iFrame).ty_Ist
        plfsrf_tz_ist = plfsrf_Frames(iFrame).tz_Ist
        ' The nine d values form a row-major 3x3 matrix, and the translation goes into form fields
        ' so other code can read the current frame's offset.
        d11 = plfsrf_Frames(iFrame).d11_Ist
        d12 = plfsrf_Frames(iFrame).d12_Ist
        d13 = plfsrf_Frames(iFrame).d13_Ist

        d21 = plfsrf_Frames(iFrame).d21_Ist
        d22 = plfsrf_Frames(iFrame).d22_Ist
        d23 = plfsrf_Frames(iFrame).d23_Ist

        d31 = plfsrf_Frames(iFrame).d31_Ist
        d32 = plfsrf_Frames(iFrame).d32_Ist
        d33 = plfsrf_Frames(iFrame).d33_Ist

        ' Runs through the array six values (one segment) at a time, while iCountToolCoords walks
        ' the tool geometry one point at a time.
        Dim pointCoordinate As Integer = 0
        Dim iCountToolCoords As Integer = 0

        ' The edges are stored one after another in plfsrf_Werkzeuggeometrie, and each edge uses P
        ' consecutive points.
        For i As Integer = 0 To plfsrf_AnzahlSchneiden - 1

            'Start-/Ecke Schneide
            '2D
            Dim x1, y1, z1, x2, y2, z2 As Double
            ' The first segment of an edge takes two fresh tool points; every later segment reuses
            ' the previous end point.
            x1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).X
            y1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Y
            z1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Z

            ' Applies p' = D*p + t to one tool point, with D the matrix rows d1x, d2x, d3x and t
            ' the frame translation.
            x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_ist
            y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_ist
            z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_ist

            plfsrf_VBODeformedLines(pointCoordinate + 0) = x2
            plfsrf_VBODeformedLines(pointCoordinate + 1) = y2
            plfsrf_VBODeformedLines(pointCoordinate + 2) = z2 * dFaktor

            '2D
            x1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords + 1).X
            y1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords + 1).Y
            z1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords + 1).Z

            x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_ist
            y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_ist
            z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_ist


            plfsrf_VBODeformedLines(pointCoordinate + 3) = x2
            plfsrf_VBODeformedLines(pointCoordinate + 4) = y2
            plfsrf_VBODeformedLines(pointCoordinate + 5) = z2 * dFaktor

            ' Two tool points were used, so the index moves by 2 while the array moves one
            ' segment.
            pointCoordinate += 6
            iCountToolCoords += 2

            ' Runs P-2 times, so with the first segment and the closing one below, each edge gets
            ' P segments. Example P=4: v0-v1, then v1-v2 and v2-v3 here, then v3-v0.
            For j As Integer = 1 To plfsrf_AnzahlSchneidenpunkte - 1 - 1

                ' Copies the previous segment's end point (three values back) as this segment's
                ' start, so the outline stays connected without transforming the point twice.
                plfsrf_VBODeformedLines(pointCoordinate + 0) = plfsrf_VBODeformedLines(pointCoordinate + 0 - 3)
                plfsrf_VBODeformedLines(pointCoordinate + 1) = plfsrf_VBODeformedLines(pointCoordinate + 1 - 3)
                plfsrf_VBODeformedLines(pointCoordinate + 2) = plfsrf_VBODeformedLines(pointCoordinate + 2 - 3)

                '2D
                x1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).X
                y1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Y
                z1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Z

                x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_ist
                y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_ist
                z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_ist


                plfsrf_VBODeformedLines(pointCoordinate + 3) = x2
                plfsrf_VBODeformedLines(pointCoordinate + 4) = y2
                plfsrf_VBODeformedLines(pointCoordinate + 5) = z2 * dFaktor

                pointCoordinate += 6
                iCountToolCoords += 1
            Next

            'Punkt und 1. Punkt
            plfsrf_VBODeformedLines(pointCoordinate + 0) = plfsrf_VBODeformedLines(pointCoordinate + 0 - 3)
            ' Closes the polygon: it starts at the last written end point and ends at the edge's
            ' first vertex.
            plfsrf_VBODeformedLines(pointCoordinate + 1) = plfsrf_VBODeformedLines(pointCoordinate + 1 - 3)
            plfsrf_VBODeformedLines(pointCoordinate + 2) = plfsrf_VBODeformedLines(pointCoordinate + 2 - 3)
            ' The edge's first vertex lies (P-1) segments back. With P=4, at pointCoordinate 18 it
            ' is read from 18-18=0, i.e. v0.
            plfsrf_VBODeformedLines(pointCoordinate + 3) = plfsrf_VBODeformedLines(pointCoordinate + 0 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBODeformedLines(pointCoordinate + 4) = plfsrf_VBODeformedLines(pointCoordinate + 1 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBODeformedLines(pointCoordinate + 5) = plfsrf_VBODeformedLines(pointCoordinate + 2 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            pointCoordinate += 6


        Next 'Für alle Schneide


    End Sub


    ''' <summary>
    ''' Plandrehen Simulation
    ''' ReDim VBO Array and fill with coordinates
    ''' </summary>
    Sub plfsrf_Plandrehen_Create_UndeformedLines(bCompletelyNew As Boolean, iFrame As Integer)

        'iFrame can be any value between 0 and plfsrf_Frames.Length-1
        If iFrame > plfsrf_Frames.Length - 1 Then iFrame = plfsrf_Frames.Length - 1

        'iFrame can be any value between 0 and plfsrf_Frames.Length-1
        If iFrame < 0 Then iFrame = 0


        'ReDim array
        If bCompletelyNew = True Then
            ' The extra +1 segment in the bound holds that leading reference line.
            ReDim plfsrf_VBOUndeformedLines(((plfsrf_AnzahlSchneiden) * (plfsrf_AnzahlSchneidenpunkte + 1) + 1) * 6)
        End If

        ' Because of the extra segment the array always has at least 6 elements after a
        ' reallocation, so this exits only if it was sized smaller elsewhere.
        If plfsrf_VBOUndeformedLines.Length < 6 Then Exit Sub


        Dim tx, ty, tz, d11, d12, d13, d21, d22, d23, d31, d32, d33 As Double
        Dim dFaktor As Double
        dFaktor = plfsrf_iDeformationFactor

        'solange schneidet tool
        plfsrf_tx_soll = plfsrf_Frames(iFrame).tx_Soll
        plfsrf_ty_soll = plfsrf_Frames(iFrame).ty_Soll
        plfsrf_tz_soll = plfsrf_Frames(iFrame).tz_Soll
        ' Soll fields give the nominal pose and translation, which is kept in form fields just
        ' like the Ist values in the deformed version.
        d11 = plfsrf_Frames(iFrame).d11_Soll
        d12 = plfsrf_Frames(iFrame).d12_Soll
        d13 = plfsrf_Frames(iFrame).d13_Soll

        d21 = plfsrf_Frames(iFrame).d21_Soll
        d22 = plfsrf_Frames(iFrame).d22_Soll
        d23 = plfsrf_Frames(iFrame).d23_Soll

        d31 = plfsrf_Frames(iFrame).d31_Soll
        d32 = plfsrf_Frames(iFrame).d32_Soll
        d33 = plfsrf_Frames(iFrame).d33_Soll

        Dim pointCoordinate, iCountToolCoords As Integer

        pointCoordinate = 0
        iCountToolCoords = 0

        Dim x1, y1, z1, x2, y2, z2 As Double


        'Extra Zielfeldlinie
        z1 = 0.0 - ((Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ)) / 1000) * 2
        ' The reference line runs along Z at X=0, Y=0 from -2 to +1 thousandths of the Z range.
        ' Example: MinZ 0, MaxZ 500 gives z from -1.0 to +0.5 before scaling.
        plfsrf_VBOUndeformedLines(pointCoordinate + 0) = 0
        plfsrf_VBOUndeformedLines(pointCoordinate + 1) = 0
        ' The Z is divided by -ZSkalierung/1000, so the sign flips. With factor 1 and ZSkalierung
        ' 1000 the example ends become +1.0 and -0.5.
        plfsrf_VBOUndeformedLines(pointCoordinate + 2) = z1 * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

        z1 = 0.0 + ((Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ)) / 1000) * 1
        plfsrf_VBOUndeformedLines(pointCoordinate + 3) = 0
        plfsrf_VBOUndeformedLines(pointCoordinate + 4) = 0
        plfsrf_VBOUndeformedLines(pointCoordinate + 5) = z1 * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

        ' Edge polygons start at the second segment slot, after the reference line.
        pointCoordinate += 6

        ' The loop is identical to the deformed version, so edge i's closing segment again reaches
        ' back (P-1) segments to its own first vertex.
        For i As Integer = 0 To plfsrf_AnzahlSchneiden - 1

            'Start-/Ecke Schneide
            '2D
            x1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).X
            y1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Y
            z1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Z

            x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_soll
            y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_soll
            z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_soll

            plfsrf_VBOUndeformedLines(pointCoordinate + 0) = x2
            plfsrf_VBOUndeformedLines(pointCoordinate + 1) = y2
            plfsrf_VBOUndeformedLines(pointCoordinate + 2) = z2 * dFaktor

            '2D
            x1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords + 1).X
            y1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords + 1).Y
            z1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords + 1).Z

            x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_soll
            y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_soll
            z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_soll

            plfsrf_VBOUndeformedLines(pointCoordinate + 3) = x2
            plfsrf_VBOUndeformedLines(pointCoordinate + 4) = y2
            plfsrf_VBOUndeformedLines(pointCoordinate + 5) = z2 * dFaktor

            pointCoordinate += 6
            iCountToolCoords += 2

            ' Runs P-2 times and adds one tool point each time, so each edge again uses P points
            ' and writes P segments.
            For j As Integer = 1 To plfsrf_AnzahlSchneidenpunkte - 1 - 1

                plfsrf_VBOUndeformedLines(pointCoordinate + 0) = plfsrf_VBOUndeformedLines(pointCoordinate + 0 - 3)
                plfsrf_VBOUndeformedLines(pointCoordinate + 1) = plfsrf_VBOUndeformedLines(pointCoordinate + 1 - 3)
                plfsrf_VBOUndeformedLines(pointCoordinate + 2) = plfsrf_VBOUndeformedLines(pointCoordinate + 2 - 3)

                '2D
                x1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).X
                y1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Y
                z1 = plfsrf_Werkzeuggeometrie.Item(iCountToolCoords).Z

                x2 = d11 * x1 + d12 * y1 + d13 * z1 + plfsrf_tx_soll
                y2 = d21 * x1 + d22 * y1 + d23 * z1 + plfsrf_ty_soll
                z2 = d31 * x1 + d32 * y1 + d33 * z1 + plfsrf_tz_soll


                plfsrf_VBOUndeformedLines(pointCoordinate + 3) = x2
                plfsrf_VBOUndeformedLines(pointCoordinate + 4) = y2
                plfsrf_VBOUndeformedLines(pointCoordinate + 5) = z2 * dFaktor

                pointCoordinate += 6
                iCountToolCoords += 1
            Next

            'Punkt und 1. Punkt
            plfsrf_VBOUndeformedLines(pointCoordinate + 0) = plfsrf_VBOUndeformedLines(pointCoordinate + 0 - 3)
            plfsrf_VBOUndeformedLines(pointCoordinate + 1) = plfsrf_VBOUndeformedLines(pointCoordinate + 1 - 3)
            plfsrf_VBOUndeformedLines(pointCoordinate + 2) = plfsrf_VBOUndeformedLines(pointCoordinate + 2 - 3)
            ' The first vertex offset does not depend on the leading reference line, because it is
            ' measured back from the current position.
            plfsrf_VBOUndeformedLines(pointCoordinate + 3) = plfsrf_VBOUndeformedLines(pointCoordinate + 0 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBOUndeformedLines(pointCoordinate + 4) = plfsrf_VBOUndeformedLines(pointCoordinate + 1 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBOUndeformedLines(pointCoordinate + 5) = plfsrf_VBOUndeformedLines(pointCoordinate + 2 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            pointCoordinate += 6

        Next 'Für alle Schneide


    End Sub

#End Region
#Region "Visibility"

    ''' <summary>
    ''' Builds the X ruler as one base line plus a tick at every whole millimetre from 0 to
    ''' ScaleX_mm. It exits without touching the array when the length is zero or negative.
    ''' </summary>
    Sub plfsrf_Planfraesen_CreateScaleX(bShowDragpoints As Boolean)

        'Prüfen, ob Maßstab angezeigt werden kann
        If plfsrf_Planfraesen_ScaleX_mm <= 0 Then Exit Sub

        Dim iCount As Integer

        Dim iScale1NumberOfLines As Integer
        Dim fScaleLineLength As Single

        'Desired number of reference points in lines
        '1mm 2mm 3 mm 4mm and so on must be on line          
        iScale1NumberOfLines = plfsrf_Planfraesen_ScaleX_mm
        ' The number of ticks is ScaleX_mm+1 (both ends included), plus the base segment. The
        ' bound reserves 12 values per tick plus 6, more than the 6 per tick written below.
        ReDim plfsrf_VBOScale1(((iScale1NumberOfLines + 1) * 2) * 6 - 1 + 6)


        iCount = 0
        fScaleLineLength = 0

        'Start Scale
        plfsrf_VBOScale1(iCount + 0) = plfsrf_Scale1Pos.X
        ' Without drag points, the base line starts at the zero tick instead of 5 units before it.
        If bShowDragpoints = False Then plfsrf_VBOScale1(iCount + 0) += 5 'Kann sein, daß er nicht draggbar zu zeichnen ist
        plfsrf_VBOScale1(iCount + 1) = plfsrf_Scale1Pos.Y
        plfsrf_VBOScale1(iCount + 2) = plfsrf_Scale1Pos.Z
        ' The base line ends at the last tick, ScaleX_mm past the zero tick at X+5.
        plfsrf_VBOScale1(iCount + 3) = CSng(plfsrf_Scale1Pos.X) + 5 + plfsrf_Planfraesen_ScaleX_mm
        plfsrf_VBOScale1(iCount + 4) = plfsrf_Scale1Pos.Y
        plfsrf_VBOScale1(iCount + 5) = plfsrf_Scale1Pos.Z
        iCount += 6

        ' Inclusive loop, so a 10 mm ruler gets 11 ticks at offsets 0 to 10.
        For iC As Integer = 0 To plfsrf_Planfraesen_ScaleX_mm

            fScaleLineLength = 2
            If iC Mod 5 = 0 Then fScaleLineLength = 3 'Every 5.
            ' Checked after the multiple-of-5 test, so it wins when both match. With Punktgroesse
            ' 10: iC=0 and 10 give 4.5, iC=5 gives 3, and iC=7 gives 2.
            If iC Mod plfsrf_Punktgroesse = 0 Then fScaleLineLength = 4.5

            plfsrf_VBOScale1(iCount + 0) = CSng(plfsrf_Scale1Pos.X) + 5 + iC
            plfsrf_VBOScale1(iCount + 1) = plfsrf_Scale1Pos.Y
            plfsrf_VBOScale1(iCount + 2) = plfsrf_Scale1Pos.Z
            plfsrf_VBOScale1(iCount + 3) = CSng(plfsrf_Scale1Pos.X) + 5 + iC
            ' X ruler ticks stand up in +Y from the base line, at constant Z.
            plfsrf_VBOScale1(iCount + 4) = CSng(plfsrf_Scale1Pos.Y) + fScaleLineLength
            plfsrf_VBOScale1(iCount + 5) = plfsrf_Scale1Pos.Z
            iCount += 6

        Next

    End Sub

    ''' <summary>
    ''' Mirror of the X ruler along Y: the base line and tick positions advance in Y and the ticks
    ''' extend in +X.
    ''' </summary>
    Sub plfsrf_Planfraesen_CreateScaleY(bShowDragpoints As Boolean)

        'Prüfen, ob Maßstab angezeigt werden kann
        If plfsrf_Planfraesen_ScaleY_mm <= 0 Then Exit Sub

        Dim iCount As Integer

        Dim iScale2NumberOfLines As Integer
        Dim fScaleLineLength As Single

        iScale2NumberOfLines = plfsrf_Planfraesen_ScaleY_mm
        ' Same sizing as the X ruler: ScaleY_mm+1 ticks plus one base segment.
        ReDim plfsrf_VBOScale2(((iScale2NumberOfLines + 1) * 2) * 6 - 1 + 6)


        iCount = 0
        fScaleLineLength = 0

        'Start Scale
        plfsrf_VBOScale2(iCount + 0) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iCount + 1) = plfsrf_Scale2Pos.Y
        ' The 5-unit lead-in is dropped along Y here, because this ruler runs in Y.
        If bShowDragpoints = False Then plfsrf_VBOScale2(iCount + 1) += 5 'Kann sein, daß er nicht draggbar zu zeichnen ist
        plfsrf_VBOScale2(iCount + 2) = plfsrf_Scale2Pos.Z
        plfsrf_VBOScale2(iCount + 3) = plfsrf_Scale2Pos.X
        plfsrf_VBOScale2(iCount + 4) = CSng(plfsrf_Scale2Pos.Y) + 5 + plfsrf_Planfraesen_ScaleY_mm
        plfsrf_VBOScale2(iCount + 5) = plfsrf_Scale2Pos.Z
        iCount += 6

        ' Tick lengths follow the same 2 / 3 / 4.5 rule, with the Punktgroesse multiple taking
        ' precedence.
        For iC As Integer = 0 To plfsrf_Planfraesen_ScaleY_mm

            fScaleLineLength = 2
            If iC Mod 5 = 0 Then fScaleLineLength = 3 'Every 5.
            If iC Mod plfsrf_Punktgroesse = 0 Then fScaleLineLength = 4.5

            plfsrf_VBOScale2(iCount + 0) = plfsrf_Scale2Pos.X
            plfsrf_VBOScale2(iCount + 1) = CSng(plfsrf_Scale2Pos.Y) + 5 + iC
            plfsrf_VBOScale2(iCount + 2) = plfsrf_Scale2Pos.Z
            ' Tick length is added to X, so the ticks point away from the base line in +X.
            plfsrf_VBOScale2(iCount + 3) = fScaleLineLength + CSng(plfsrf_Scale2Pos.X)
            plfsrf_VBOScale2(iCount + 4) = CSng(plfsrf_Scale2Pos.Y) + 5 + iC
            plfsrf_VBOScale2(iCount + 5) = plfsrf_Scale2Pos.Z
            iCount += 6

        Next

    End Sub

    ''' <summary>
    ''' Clamps the ruler positions into the range valid for the current process, shows or hides the
    ''' two ruler entities, then always rebuilds the ruler buffers.
    ''' </summary>
    Sub plfsrf_Visibility_Rulers(bShowDragpoints As Boolean)

        ' Clears any selection on entities and labels so that no ruler stays highlighted after it
        ' is moved or hidden.
        VP.Entities.ClearSelection()
        VP.Labels.ClearSelection()

        If plfsrf_ShowRulers = True Then

            If plfsrf_Verfahren = eplfsrfVerfahren.Planfraesen Then
                ' For face milling, Scale1 (the X ruler) may only move in Y within [YOffset,
                ' YOffset+ScaleY_mm], so it stays over the Y ruler's span.
                If plfsrf_Scale1Pos.Y < plfsrf_Planfraesen_ScaleYOffset_mm Then plfsrf_Scale1Pos.Y = plfsrf_Planfraesen_ScaleYOffset_mm
                If plfsrf_Scale1Pos.Y > plfsrf_Planfraesen_ScaleY_mm + plfsrf_Planfraesen_ScaleYOffset_mm Then
                    plfsrf_Scale1Pos.Y = plfsrf_Planfraesen_ScaleY_mm + plfsrf_Planfraesen_ScaleYOffset_mm
                End If

                ' Scale2 (the Y ruler) is likewise kept in X between XOffset and
                ' XOffset+ScaleX_mm.
                If plfsrf_Scale2Pos.X < plfsrf_Planfraesen_ScaleXOffset_mm Then plfsrf_Scale2Pos.X = plfsrf_Planfraesen_ScaleXOffset_mm
                If plfsrf_Scale2Pos.X > plfsrf_Planfraesen_ScaleX_mm + plfsrf_Planfraesen_ScaleXOffset_mm Then
                    plfsrf_Scale2Pos.X = plfsrf_Planfraesen_ScaleX_mm + plfsrf_Planfraesen_ScaleXOffset_mm
                End If
            End If

            If plfsrf_Verfahren = eplfsrfVerfahren.Aussendrehen Then
                ' For external turning, the ruler moves along Z within the offset and length of
                ' that process's X scale. Internal turning below uses the same rule with its own
                ' fields.
                If plfsrf_Scale2Pos.Z < plfsrf_Aussendrehen_ScaleXOffset_mm Then plfsrf_Scale2Pos.Z = plfsrf_Aussendrehen_ScaleXOffset_mm
                If plfsrf_Scale2Pos.Z > plfsrf_Aussendrehen_ScaleX_mm + plfsrf_Aussendrehen_ScaleXOffset_mm Then
                    plfsrf_Scale2Pos.Z = plfsrf_Aussendrehen_ScaleX_mm + plfsrf_Aussendrehen_ScaleXOffset_mm
                End If
            End If
            If plfsrf_Verfahren = eplfsrfVerfahren.Innendrehen Then
                If plfsrf_Scale2Pos.Z < plfsrf_Innendrehen_ScaleXOffset_mm Then plfsrf_Scale2Pos.Z = plfsrf_Innendrehen_ScaleXOffset_mm
                If plfsrf_Scale2Pos.Z > plfsrf_Innendrehen_ScaleX_mm + plfsrf_Innendrehen_ScaleXOffset_mm Then
                    plfsrf_Scale2Pos.Z = plfsrf_Innendrehen_ScaleX_mm + plfsrf_Innendrehen_ScaleXOffset_mm
                End If
            End If
            If plfsrf_Verfahren = eplfsrfVerfahren.Plandrehen Then

                'Planfläche für Durchdr und für den Scale

                If plfsrf_Scale2Pos.X - 5 > plfsrf_Aussendurchmesser / 2 Then
                    ' For face turning, X-5 is limited to the part's radius band. Example: outer
                    ' diameter 100 caps X at 55, inner 20 floors it at 15. The lower clamp runs
                    ' second, so it wins if the band is empty.
                    plfsrf_Scale2Pos.X = plfsrf_Aussendurchmesser / 2 + 5
                End If
                If plfsrf_Scale2Pos.X - 5 < plfsrf_Innendurchmesser / 2 Then
                    plfsrf_Scale2Pos.X = plfsrf_Innendurchmesser / 2 + 5
                End If

            End If

            'Skalen einschalten
            If VP.Entities.Count > 5 Then
                ' Entities 4 and 5 are the two rulers. The count check needs at least six entities
                ' so that index 5 exists.
                VP.Entities(4).Visible = True
                VP.Entities(5).Visible = True
            End If

        Else

            'Skalen ausschalten
            If VP.Entities.Count > 5 Then

                ' Hiding only changes visibility, and the buffers below are still rebuilt.
                VP.Entities(4).Visible = False
                VP.Entities(5).Visible = False

            End If
        End If

        ' Runs in both branches, so clamped positions reach the buffers even while the rulers are
        ' hidden.
        plfsrf_CreateScales(bShowDragpoints)

    End Sub

    ''' <summary>
    ''' Starts a ruler drag when a ruler is hit in this display mode and animation control is off;
    ''' it also records the start corner of a screenshot area.
    ''' </summary>
    Private Sub VP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VP.MouseDown


        'Drag Scale
        If plfall_iDisplayMode = eDisplaymode.plfsrf And plfsrf_bAnimationControl = False Then

            'Select Scale
            plfsrf_SelectedEntityID = plfsrf_GetScaleUnderMouse(e.X, e.Y)

            'Unselect Points
            Me.VP.Entities.ClearSelection()

            ' -1 from the hit test means no ruler, and DragID -1 then leaves the mouse to view
            ' rotation.
            If plfsrf_SelectedEntityID <> -1 Then

                'first record mouse location
                VP.ScreenToPlane(e.Location, Plane.XY, plfsrf_MouseMoveFromXY)
                ' Records the press point projected onto both the XY and the ZX plane, so the drag
                ' start is available in either plane.
                VP.ScreenToPlane(e.Location, Plane.ZX, plfsrf_MouseMoveFromXZ)

                ' DragID and HaveMouse stay set until MouseUp resets them.
                plfsrf_DragID = plfsrf_SelectedEntityID
                plfsrf_HaveMouse = True

            Else
                'No Scale was selected, activate view turning
                plfsrf_DragID = -1
            End If


        End If

        'Screenshot
        If view_bShowScreenshotArea = True Then

            ' The press location becomes the fixed corner of the screenshot rectangle while the
            ' button is held.
            view_MouseDownLocation = e.Location
            view_bMouseDown = True

        End If


    End Sub

    ''' <summary>
    ''' Ends ruler dragging and screenshot selection. In distance-measure mode, a right-button
    ''' release also finishes the measurement.
    ''' </summary>
    Private Sub VP_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VP.MouseUp

        'Drag Scale
        If plfall_iDisplayMode = eDisplaymode.plfsrf And plfsrf_bAnimationControl = False Then

            ' Runs on every release in this mode, whether or not a drag was active.
            plfsrf_DragID = -1
            ' Re-clamps the dropped ruler into its allowed range and rebuilds the buffers with
            ' drag points shown.
            plfsrf_Visibility_Rulers(True)

            plfsrf_HaveMouse = False

            ' Requests a repaint so the clamped ruler position appears at once.
            VP.Invalidate()

        End If

        'Screenshot
        If view_bShowScreenshotArea = True Then

            ' -1 means no screenshot frame line is under the mouse any more.
            view_iLineUnderMouse = -1
            view_bMouseDown = False
            VP.Invalidate()

        End If

        If plfsim_ActionMode = eActionMode.MeasureDistance Then
            ' Only the right button completes a measurement; other buttons leave the measure state
            ' as is.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                'Dest Coordinate recorded
                plfsim_MeasureDistance()
                StatusText = ""
            End If
        End If
    End Sub



#End Region

End Class
