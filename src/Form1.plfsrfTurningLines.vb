' Builds the vertex buffers for two wireframe views of a turning tool: one from the nominal (Soll)
' transform of an animation frame and one from the actual (Ist) transform. Both methods walk the
' tool geometry in blocks of plfsrf_AnzahlSchneidenpunkte points per cutting edge. Each point is
' mapped with the frame's 3×3 matrix and translation, its radial distance from plfsrf_ZSoll(0) is
' exaggerated by plfsrf_iDeformationFactor, and the results are written as closed loops of
' independent six-value line segments. Every vertex is stored in the order Z, Y, X. The counts,
' geometry and frame array must be filled before either method runs, and a buffer is resized only
' when bCompletelyNew is True.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports System.ComponentModel

Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#Region "Definitionen für Geometrievergleich soll/ist Flächenplan"



#End Region


#End Region


#Region "Darstellungsroutinen für Geometrie-Vergleich Soll/Ist Flächenplan"

    ''' <summary>
    ''' Fills plfsrf_VBOUndeformedLines from the Soll transform of frame iFrame: first one axis
    ''' segment, then a closed loop of plfsrf_AnzahlSchneidenpunkte segments for each cutting edge.
    ''' </summary>
    Public Sub plfsrf_Runddrehen_Create_UndeformedLines(bCompletelyNew As Boolean, ByVal iFrame As Integer)

        ' Out-of-range frame numbers are clamped rather than rejected: with 10 frames, iFrame 25
        ' becomes 9 and -3 becomes 0.
        If iFrame > plfsrf_Frames.Length - 1 Then
            iFrame = plfsrf_Frames.Length - 1
        End If
        If iFrame < 0 Then
            iFrame = 0
        End If

        ' ReDim takes an upper bound, so the array holds (S*(P+1)+1)*6+1 values; with 3 edges of
        ' 20 points that is 385, of which the axis and the 60 loop segments use 366. Passing False
        ' keeps the existing buffer, so the counts must not have grown since it was sized.
        If bCompletelyNew Then
            ReDim plfsrf_VBOUndeformedLines((plfsrf_AnzahlSchneiden * (plfsrf_AnzahlSchneidenpunkte + 1) + 1) * 6)
        End If

        ' Returns without writing when the buffer cannot hold even one six-value segment.
        If plfsrf_VBOUndeformedLines.Length < 6 Then Exit Sub


        ' The translation is written into form fields, so after the call they hold the Soll
        ' translation of the chosen frame; the matrix entries stay local.
        plfsrf_tx_soll = plfsrf_Frames(iFrame).tx_Soll
        plfsrf_ty_soll = plfsrf_Frames(iFrame).ty_Soll
        plfsrf_tz_soll = plfsrf_Frames(iFrame).tz_Soll
        Dim d11_Soll As Double = plfsrf_Frames(iFrame).d11_Soll
        Dim d12_Soll As Double = plfsrf_Frames(iFrame).d12_Soll
        Dim d13_Soll As Double = plfsrf_Frames(iFrame).d13_Soll
        Dim d21_Soll As Double = plfsrf_Frames(iFrame).d21_Soll
        Dim d22_Soll As Double = plfsrf_Frames(iFrame).d22_Soll
        Dim d23_Soll As Double = plfsrf_Frames(iFrame).d23_Soll
        Dim d31_Soll As Double = plfsrf_Frames(iFrame).d31_Soll
        Dim d32_Soll As Double = plfsrf_Frames(iFrame).d32_Soll
        Dim d33_Soll As Double = plfsrf_Frames(iFrame).d33_Soll

        Dim n As Integer
        Dim zw As Integer
        Dim iOffset As Integer = 0

        ' The first segment is the rotation axis: both ends have Y and Z at zero, and the third
        ' slot carries X.
        plfsrf_VBOUndeformedLines(iOffset + 0) = 0.0F
        plfsrf_VBOUndeformedLines(iOffset + 1) = 0.0F
        ' The axis extends 10 percent of the plfsrf_X_X span beyond each end; for X_X from 0 to
        ' 100 it runs from -10 to 110.
        plfsrf_VBOUndeformedLines(iOffset + 2) = plfsrf_X_X(0) - 0.1 * (plfsrf_X_X(plfsrf_X_X.Length - 1) - plfsrf_X_X(0))
        plfsrf_VBOUndeformedLines(iOffset + 3) = 0.0F
        plfsrf_VBOUndeformedLines(iOffset + 4) = 0.0F
        plfsrf_VBOUndeformedLines(iOffset + 5) = plfsrf_X_X(plfsrf_X_X.Length - 1) + 0.1 * (plfsrf_X_X(plfsrf_X_X.Length - 1) - plfsrf_X_X(0))
        iOffset += 6

        n = 0
        Dim zSchneideX, zSchneideY, zSchneideZ As Double
        Dim zRadiusX, zRadiusY, zRadiusZ As Double
        Dim zWinkel As Double
        Dim zRadius As Double
        Dim zRadius0 As Double
        ' Reference radius for the exaggeration; a point lying exactly on this radius stays in
        ' place whatever the factor.
        zRadius0 = plfsrf_ZSoll(0)

        ' n indexes plfsrf_Werkzeuggeometrie and advances by exactly plfsrf_AnzahlSchneidenpunkte
        ' per edge (2 for the first segment, then 1 per inner segment), so the geometry must hold
        ' at least AnzahlSchneiden times that many points.
        For zw = 0 To plfsrf_AnzahlSchneiden - 1

            'Koordinaten erster Messpunkt neue Schneide (im Rotationssystem)
            zSchneideX = plfsrf_Werkzeuggeometrie(n).X
            zSchneideY = plfsrf_Werkzeuggeometrie(n).Y
            zSchneideZ = plfsrf_Werkzeuggeometrie(n).Z

            'Transformationsrechnung vom Rotationssystem in Messsystem (z.B. B12)
            zRadiusX = d11_Soll * zSchneideX + d12_Soll * zSchneideY + d13_Soll * zSchneideZ + plfsrf_tx_soll
            zRadiusY = d21_Soll * zSchneideX + d22_Soll * zSchneideY + d23_Soll * zSchneideZ + plfsrf_ty_soll
            zRadiusZ = d31_Soll * zSchneideX + d32_Soll * zSchneideY + d33_Soll * zSchneideZ + plfsrf_tz_soll

            'Skalierung des Radius
            zRadius = zRadius0 + (Math.Sqrt(zRadiusY * zRadiusY + zRadiusZ * zRadiusZ) - zRadius0) * plfsrf_iDeformationFactor

            'Richtung ermitteln (0..359 Grad)
            zWinkel = Math.Atan2(zRadiusZ, zRadiusY)

            'Punkte im X-Y-Z-Messsystem
            zRadiusY = zRadius * Math.Cos(zWinkel)
            ' Only the distance from the X axis is scaled; the direction is kept. With reference
            ' radius 50, a transformed radius of 50.02 and factor 100, the point moves to 52 at
            ' the same angle. Factor 1 leaves it unchanged, and factor 0 puts it on the reference
            ' circle. Math.Atan2 returns radians from -π to π, and only its cosine and sine are
            ' used.
            zRadiusZ = zRadius * Math.Sin(zWinkel)


            ' Slots are filled in reverse, with X in slot 2 and Z in slot 0, matching the axis
            ' segment above, which keeps X in the third slot.
            plfsrf_VBOUndeformedLines(iOffset + 2) = zRadiusX
            plfsrf_VBOUndeformedLines(iOffset + 1) = zRadiusY
            plfsrf_VBOUndeformedLines(iOffset + 0) = zRadiusZ

            'Koordinaten zweiter Messpunkt neue Schneide (im Rotationssystem)
            zSchneideX = plfsrf_Werkzeuggeometrie(n + 1).X
            zSchneideY = plfsrf_Werkzeuggeometrie(n + 1).Y
            zSchneideZ = plfsrf_Werkzeuggeometrie(n + 1).Z

            'Transformationsrechnung vom Rotationssystem in Messsystem (z.B. B12)
            zRadiusX = d11_Soll * zSchneideX + d12_Soll * zSchneideY + d13_Soll * zSchneideZ + plfsrf_tx_soll
            zRadiusY = d21_Soll * zSchneideX + d22_Soll * zSchneideY + d23_Soll * zSchneideZ + plfsrf_ty_soll
            zRadiusZ = d31_Soll * zSchneideX + d32_Soll * zSchneideY + d33_Soll * zSchneideZ + plfsrf_tz_soll

            'Skalierung des Radius
            zRadius = zRadius0 + (Math.Sqrt(zRadiusY * zRadiusY + zRadiusZ * zRadiusZ) - zRadius0) * plfsrf_iDeformationFactor

            'Richtung ermitteln (0..359 Grad)
            zWinkel = Math.Atan2(zRadiusZ, zRadiusY)

            'Punkte im X-Y-Z-Messsystem
            zRadiusY = zRadius * Math.Cos(zWinkel)
            zRadiusZ = zRadius * Math.Sin(zWinkel)

            ' The second point closes the edge's first segment in slots 3 to 5.
            plfsrf_VBOUndeformedLines(iOffset + 5) = zRadiusX
            plfsrf_VBOUndeformedLines(iOffset + 4) = zRadiusY
            plfsrf_VBOUndeformedLines(iOffset + 3) = zRadiusZ

            ' Each segment occupies six values: two vertices of three coordinates.
            iOffset += 6
            n += 2

            ' Each inner point becomes the end of a new segment; with P points this loop runs P-2
            ' times, and not at all when P is 2.
            For z = 1 To plfsrf_AnzahlSchneidenpunkte - 2
                ' A segment's start repeats the previous segment's end, three values back, because
                ' the buffer is drawn as separate line pairs rather than as a strip.
                plfsrf_VBOUndeformedLines(iOffset + 0) = plfsrf_VBOUndeformedLines(iOffset + 0 - 3)
                plfsrf_VBOUndeformedLines(iOffset + 1) = plfsrf_VBOUndeformedLines(iOffset + 1 - 3)
                plfsrf_VBOUndeformedLines(iOffset + 2) = plfsrf_VBOUndeformedLines(iOffset + 2 - 3)

                'Koordinaten 2. Messpunkt neue Schneide (im Rotationssystem)
                zSchneideX = plfsrf_Werkzeuggeometrie(n).X
                zSchneideY = plfsrf_Werkzeuggeometrie(n).Y
                zSchneideZ = plfsrf_Werkzeuggeometrie(n).Z

                'Transformationsrechnung vom Rotationssystem in Messsystem (z.B. B12)
                zRadiusX = d11_Soll * zSchneideX + d12_Soll * zSchneideY + d13_Soll * zSchneideZ + plfsrf_tx_soll
                zRadiusY = d21_Soll * zSchneideX + d22_Soll * zSchneideY + d23_Soll * zSchneideZ + plfsrf_ty_soll
                zRadiusZ = d31_Soll * zSchneideX + d32_Soll * zSchneideY + d33_Soll * zSchneideZ + plfsrf_tz_soll

                'Skalierung des Radius
                zRadius = zRadius0 + (Math.Sqrt(zRadiusY * zRadiusY + zRadiusZ * zRadiusZ) - zRadius0) * plfsrf_iDeformationFactor

                'Richtung ermitteln (0..359 Grad)
                zWinkel = Math.Atan2(zRadiusZ, zRadiusY)

                'Punkte im X-Y-Z-Messsystem
                zRadiusY = zRadius * Math.Cos(zWinkel)
                zRadiusZ = zRadius * Math.Sin(zWinkel)

                plfsrf_VBOUndeformedLines(iOffset + 5) = zRadiusX
                plfsrf_VBOUndeformedLines(iOffset + 4) = zRadiusY
                plfsrf_VBOUndeformedLines(iOffset + 3) = zRadiusZ
                iOffset += 6
                n += 1
            Next z

            ' The closing segment starts at the last computed point of the edge.
            plfsrf_VBOUndeformedLines(iOffset + 0) = plfsrf_VBOUndeformedLines(iOffset + 0 - 3)
            plfsrf_VBOUndeformedLines(iOffset + 1) = plfsrf_VBOUndeformedLines(iOffset + 1 - 3)
            plfsrf_VBOUndeformedLines(iOffset + 2) = plfsrf_VBOUndeformedLines(iOffset + 2 - 3)

            ' After P-1 segments, iOffset is (P-1)*6 past the edge's first segment, so this
            ' reaches back to its start vertex and closes the loop; with P equal to 2, the closing
            ' segment runs back over the single open one.
            plfsrf_VBOUndeformedLines(iOffset + 3) = plfsrf_VBOUndeformedLines(iOffset + 0 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBOUndeformedLines(iOffset + 4) = plfsrf_VBOUndeformedLines(iOffset + 1 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBOUndeformedLines(iOffset + 5) = plfsrf_VBOUndeformedLines(iOffset + 2 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            iOffset += 6
        Next zw
    End Sub
    ''' <summary>
    ''' Fills plfsrf_VBODeformedLines from the Ist transform of frame iFrame, using the same loop
    ''' layout as the undeformed lines but without a leading axis segment, so the loops start at
    ''' offset 0.
    ''' </summary>
    Public Sub plfsrf_Runddrehen_Create_DeformedLines(bCompletelyNew As Boolean, ByVal iFrame As Integer)

        'Note: MeasurePlan: This function is common and can be part of another class instead of the MainForm
        If iFrame > plfsrf_Frames.Length - 1 Then
            iFrame = plfsrf_Frames.Length - 1
        End If
        If iFrame < 0 Then
            iFrame = 0
        End If

        If bCompletelyNew Then
            ' With no axis segment, the size is S*(P+1)*6+1 values; with zero edges that is a
            ' single value, and the length check below exits.
            ReDim plfsrf_VBODeformedLines(plfsrf_AnzahlSchneiden * (plfsrf_AnzahlSchneidenpunkte + 1) * 6)
        End If

        ' Returns when fewer than six values are available, as with zero edges or a kept buffer
        ' that is too small.
        If plfsrf_VBODeformedLines.Length < 6 Then Exit Sub


        'unterschiedliches, gewähltes Skalierungsmaß bezogen auf bereits interpolierte Well-Datei
        Dim iKF As Double = plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)


        ' The Ist translation replaces whatever the form fields held. The radius exaggeration
        ' below uses the same factor and reference radius as the Soll lines, so the two views can
        ' be compared.
        plfsrf_tx_ist = plfsrf_Frames(iFrame).tx_Ist
        plfsrf_ty_ist = plfsrf_Frames(iFrame).ty_Ist
        plfsrf_tz_ist = plfsrf_Frames(iFrame).tz_Ist
        Dim d11_Ist As Double = plfsrf_Frames(iFrame).d11_Ist
        Dim d12_Ist As Double = plfsrf_Frames(iFrame).d12_Ist
        Dim d13_Ist As Double = plfsrf_Frames(iFrame).d13_Ist
        Dim d21_Ist As Double = plfsrf_Frames(iFrame).d21_Ist
        Dim d22_Ist As Double = plfsrf_Frames(iFrame).d22_Ist
        Dim d23_Ist As Double = plfsrf_Frames(iFrame).d23_Ist
        Dim d31_Ist As Double = plfsrf_Frames(iFrame).d31_Ist
        Dim d32_Ist As Double = plfsrf_Frames(iFrame).d32_Ist
        Dim d33_Ist As Double = plfsrf_Frames(iFrame).d33_Ist


        Dim n As Integer
        Dim iOffset As Integer
        iOffset = 0
        n = 0

        Dim zSchneideX, zSchneideY, zSchneideZ As Double
        Dim zRadiusX, zRadiusY, zRadiusZ As Double
        Dim zWinkel As Double
        Dim zRadius As Double
        Dim zRadius0 As Double
        zRadius0 = plfsrf_ZSoll(0)
        Dim zw As Integer
        For zw = 0 To plfsrf_AnzahlSchneiden - 1

            'Koordinaten erster Messpunkt neue Schneide (im Rotationssystem)
            zSchneideX = plfsrf_Werkzeuggeometrie(n).X
            zSchneideY = plfsrf_Werkzeuggeometrie(n).Y
            zSchneideZ = plfsrf_Werkzeuggeometrie(n).Z

            'Transformationsrechnung vom Rotationssystem in Messsystem (z.B. B12)
            zRadiusX = d11_Ist * zSchneideX + d12_Ist * zSchneideY + d13_Ist * zSchneideZ + plfsrf_tx_ist
            zRadiusY = d21_Ist * zSchneideX + d22_Ist * zSchneideY + d23_Ist * zSchneideZ + plfsrf_ty_ist
            zRadiusZ = d31_Ist * zSchneideX + d32_Ist * zSchneideY + d33_Ist * zSchneideZ + plfsrf_tz_ist

            'Skalierung des Radius
            zRadius = zRadius0 + (Math.Sqrt(zRadiusY * zRadiusY + zRadiusZ * zRadiusZ) - zRadius0) * plfsrf_iDeformationFactor

            'Richtung ermitteln (0..359 Grad)
            zWinkel = Math.Atan2(zRadiusZ, zRadiusY)

            'Punkte im X-Y-Z-Messsystem
            zRadiusY = zRadius * Math.Cos(zWinkel)
            zRadiusZ = zRadius * Math.Sin(zWinkel)

            ' Uses the same reversed Z, Y, X slot order as the undeformed buffer, so both can be
            ' drawn with one layout.
            plfsrf_VBODeformedLines(iOffset + 2) = zRadiusX
            plfsrf_VBODeformedLines(iOffset + 1) = zRadiusY
            plfsrf_VBODeformedLines(iOffset + 0) = zRadiusZ

            'Koordinaten zweiter Messpunkt neue Schneide (im Rotationssystem)
            zSchneideX = plfsrf_Werkzeuggeometrie(n + 1).X
            zSchneideY = plfsrf_Werkzeuggeometrie(n + 1).Y
            zSchneideZ = plfsrf_Werkzeuggeometrie(n + 1).Z

            'Transformationsrechnung vom Rotationssystem in Messsystem (z.B. B12)
            zRadiusX = d11_Ist * zSchneideX + d12_Ist * zSchneideY + d13_Ist * zSchneideZ + plfsrf_tx_ist
            zRadiusY = d21_Ist * zSchneideX + d22_Ist * zSchneideY + d23_Ist * zSchneideZ + plfsrf_ty_ist
            zRadiusZ = d31_Ist * zSchneideX + d32_Ist * zSchneideY + d33_Ist * zSchneideZ + plfsrf_tz_ist

            'Skalierung des Radius
            zRadius = zRadius0 + (Math.Sqrt(zRadiusY * zRadiusY + zRadiusZ * zRadiusZ) - zRadius0) * plfsrf_iDeformationFactor

            'Richtung ermitteln (0..359 Grad)
            zWinkel = Math.Atan2(zRadiusZ, zRadiusY)

            'Punkte im X-Y-Z-Messsystem
            zRadiusY = zRadius * Math.Cos(zWinkel)
            zRadiusZ = zRadius * Math.Sin(zWinkel)

            plfsrf_VBODeformedLines(iOffset + 5) = zRadiusX
            plfsrf_VBODeformedLines(iOffset + 4) = zRadiusY
            plfsrf_VBODeformedLines(iOffset + 3) = zRadiusZ

            iOffset += 6
            n += 2

            ' Chains segments as in the undeformed lines: each inner point ends a segment whose
            ' start copies the previous end.
            For z = 1 To plfsrf_AnzahlSchneidenpunkte - 2
                plfsrf_VBODeformedLines(iOffset + 0) = plfsrf_VBODeformedLines(iOffset + 0 - 3)
                plfsrf_VBODeformedLines(iOffset + 1) = plfsrf_VBODeformedLines(iOffset + 1 - 3)
                plfsrf_VBODeformedLines(iOffset + 2) = plfsrf_VBODeformedLines(iOffset + 2 - 3)

                'Koordinaten 2. Messpunkt neue Schneide (im Rotationssystem)
                zSchneideX = plfsrf_Werkzeuggeometrie(n).X
                zSchneideY = plfsrf_Werkzeuggeometrie(n).Y
                zSchneideZ = plfsrf_Werkzeuggeometrie(n).Z

                'Transformationsrechnung vom Rotationssystem in Messsystem (z.B. B12)
                zRadiusX = d11_Ist * zSchneideX + d12_Ist * zSchneideY + d13_Ist * zSchneideZ + plfsrf_tx_ist
                zRadiusY = d21_Ist * zSchneideX + d22_Ist * zSchneideY + d23_Ist * zSchneideZ + plfsrf_ty_ist
                zRadiusZ = d31_Ist * zSchneideX + d32_Ist * zSchneideY + d33_Ist * zSchneideZ + plfsrf_tz_ist

                'Skalierung des Radius
                zRadius = zRadius0 + (Math.Sqrt(zRadiusY * zRadiusY + zRadiusZ * zRadiusZ) - zRadius0) * plfsrf_iDeformationFactor

                'Richtung ermitteln (0..359 Grad)
                zWinkel = Math.Atan2(zRadiusZ, zRadiusY)

                'Punkte im X-Y-Z-Messsystem
                zRadiusY = zRadius * Math.Cos(zWinkel)
                zRadiusZ = zRadius * Math.Sin(zWinkel)

                plfsrf_VBODeformedLines(iOffset + 5) = zRadiusX
                plfsrf_VBODeformedLines(iOffset + 4) = zRadiusY
                plfsrf_VBODeformedLines(iOffset + 3) = zRadiusZ
                iOffset += 6
                n += 1
            Next z

            ' Closes the edge's loop back to its first vertex, which lies (P-1)*6 values before
            ' this segment.
            plfsrf_VBODeformedLines(iOffset + 0) = plfsrf_VBODeformedLines(iOffset + 0 - 3)
            plfsrf_VBODeformedLines(iOffset + 1) = plfsrf_VBODeformedLines(iOffset + 1 - 3)
            plfsrf_VBODeformedLines(iOffset + 2) = plfsrf_VBODeformedLines(iOffset + 2 - 3)

            plfsrf_VBODeformedLines(iOffset + 3) = plfsrf_VBODeformedLines(iOffset + 0 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBODeformedLines(iOffset + 4) = plfsrf_VBODeformedLines(iOffset + 1 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            plfsrf_VBODeformedLines(iOffset + 5) = plfsrf_VBODeformedLines(iOffset + 2 - (plfsrf_AnzahlSchneidenpunkte - 1) * 6)
            ' The next edge starts right after its predecessor's P segments, and its geometry
            ' points continue at index n.
            iOffset += 6
        Next zw

    End Sub


#End Region


End Class
