' Fills colour lookup tables and turns them into 1D colour textures. The first routine fills three
' byte arrays (red, green, blue) with a piecewise linear gradient. The gradient is chosen by the
' eColorScale value, and the routine then rebuilds the textures. The second routine reads the
' plfsim_FarbskalaR/G/B fields, or the per-group colours in pla_arrGroups, into plfall_texColors
' and creates plfsim_ColorTexture1D from the render context. It depends on plfsim_bContourPlot,
' plfsim_iNumberOfContourColors and plfsim_FEColors being set beforehand. The palette is filled
' before the texture is built, because the first routine calls the texture builders only after
' every gradient loop has finished.
Imports devDept.Graphics
Imports devDept.Eyeshot
Imports devDept.Geometry

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Farbskala "

    ''' <summary>
    ''' Each scale is a chain of four linear segments between colour stops, and each segment writes
    ''' indices i0 to i0+length inclusive. For every scale the four lengths add up to 255, so
    ''' indices 0 to 255 are written and each array must already hold at least 256 entries, since
    ''' nothing here resizes them. If iSkala matches none of the six blocks, the arrays are left as
    ''' they were. The texture builder reads plfsim_FarbskalaR/G/B rather than these parameters, so
    ''' the new palette shows only if those fields are the arrays passed in.
    ''' </summary>
    Public Sub plfall_Init_Farbskala(iSkala As eColorScale, bContourPlot As Boolean, ByRef arrR As Byte(),
                                     ByRef arrG As Byte(), ByRef arrB As Byte())
        ' Red channel values: start stop, end stop and the interpolated value for the current
        ' index. The G and B triples below follow the same pattern.
        Dim dRNEU, dR1, dR2 As Double
        Dim dGNEU, dG1, dG2 As Double
        Dim dBNEU, dB1, dB2 As Double
        ' i0 is the first index of the current segment, i1 to i3 are segment lengths, and i walks
        ' the palette index.
        Dim i, i0, i1, i2, i3, i4, i5 As Integer

        ' *************************************************************************
        ' FARBSKALA 0
        If iSkala = eColorScale._0_renlania Then

            'i0 : Hellgrau zu Dunkelgrau
            dR1 = 190
            dG1 = 190
            dB1 = 190

            dR2 = 60
            dG2 = 60
            dB2 = 60

            i0 = 0
            ' Segment stops for this scale fall at 0, 120, 180 and 212, and the scale ends at 255.
            ' The grey ramp therefore takes almost half of the palette.
            i1 = 120

            ' The loop bound is inclusive, so a segment of length 120 writes 121 entries. The last
            ' one is written again by the next segment with the same colour.
            For i = i0 To (i0 + i1)
                ' The value is start + offset * (end - start) / length. For example, at i = 60
                ' this gives 190 + 60 * (60 - 190) / 120 = 125.
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                ' The stops lie inside 0..255, so interpolation stays in range. The clamps still
                ' keep CByte from throwing an overflow if a stop is ever set outside that range.
                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                ' CByte rounds to the nearest integer, with halves going to the even value, rather
                ' than truncating.
                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            'i1 : Dunkelgrau zu Blau
            i0 = i0 + i1
            ' The previous end stop becomes the new start stop, so consecutive segments join
            ' without a jump in colour. At i = 120 the grey loop has already written 60,60,60, and
            ' this loop writes the same value again.
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 0
            dG2 = 60
            dB2 = 160

            ' The segment from dark grey to blue covers indices 120 to 180.
            i1 = 60

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i2 : Blau zu Schwarz
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2

            dR2 = 0
            dG2 = 0
            dB2 = 0

            ' Short blue-to-black ramp over indices 180 to 212. For example, at i = 196 the offset
            ' is 16, giving green 30 and blue 80.
            i2 = 32

            ' This segment and the next use their own length variable (i2, i3) instead of i1. The
            ' divisor in each formula has to match the loop's length variable.
            For i = i0 To (i0 + i2)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i2

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i2
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i2
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i3 : Schwarz zu Rot
            i0 = i0 + i2
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 200
            dG2 = 0
            dB2 = 0

            ' The final segment spans 212 to 255, which brings the total to 120+60+32+43 = 255. At
            ' i = 233 the red value is 21 * 200 / 43 = 97.67, which rounds to 98.
            i3 = 43

            For i = i0 To (i0 + i3)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i3

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i3
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i3
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            ' i0 ends at 255, the last index written by this scale.
            i0 = i0 + i3
        End If

        ' *************************************************************************
        ' FARBSKALA 1
        If iSkala = eColorScale._1_Iso Then

            'i0 : Blau zu Tuerkis
            dR1 = 0
            dG1 = 0
            dB1 = 255

            dR2 = 0
            dG2 = 255
            dB2 = 255

            i0 = 0
            ' The four segments are 65, 65, 65 and 60 long, which adds up to 255. Their stops fall
            ' at 0, 65, 130 and 195.
            i1 = 65

            ' Blue to cyan: only green rises. At i = 33, green is 33 * 255 / 65 = 129.46, which
            ' rounds to 129.
            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            'i1 : Tuerkis zu Gruen
            i0 = i0 + i1
            ' Chaining the stops the same way as in scale 0 keeps the cyan at index 65 identical
            ' for both loops.
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 0
            dG2 = 255
            dB2 = 0

            i1 = 65

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i2 : Gruen zu Gelb
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 255
            dG2 = 255
            dB2 = 0

            i2 = 65

            For i = i0 To (i0 + i2)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i2

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i2
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i2
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i3 : Gelb zu Rot
            i0 = i0 + i2
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 255
            dG2 = 0
            dB2 = 0

            ' The last segment is shorter (60), so that it ends exactly on index 255.
            i3 = 60

            For i = i0 To (i0 + i3)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i3

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i3
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i3
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            ' i0 is 255 again, matching the end of every other scale.
            i0 = i0 + i3
        End If 'Iso

        ' *************************************************************************
        ' FARBSKALA 2
        If iSkala = eColorScale._2_Pastel Then
            'i0 : Blau zu Tuerkis
            dR1 = 30
            dG1 = 30
            dB1 = 180

            dR2 = 50
            dG2 = 180
            dB2 = 180

            i0 = 0
            ' The segment lengths match scale 1 (65, 65, 65, 60), but the stops are softer: no
            ' channel reaches 0, and the end colour is a dark red instead of full red.
            i1 = 65

            For i = i0 To (i0 + i1)
                ' At i = 1, red is 30 + 1 * 20 / 65 = 30.31, which rounds back to 30. Small colour
                ' steps therefore repeat across neighbouring indices.
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            'i1 : Tuerkis zu Hellgruen
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            ' The light green stop keeps red and blue at 120, which lifts the middle of the scale.
            dR2 = 120
            dG2 = 255
            dB2 = 120

            i1 = 65

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i2 : Hellgruen zu Hellgelb
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 255
            dG2 = 255
            dB2 = 130

            i2 = 65

            For i = i0 To (i0 + i2)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i2

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i2
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i2
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i3 : Hellgelb zu Dunkelrot
            i0 = i0 + i2
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            ' The end stop (180,30,30) is reached at index 255 after a 60-step ramp from light
            ' yellow.
            dR2 = 180
            dG2 = 30
            dB2 = 30

            i3 = 60

            For i = i0 To (i0 + i3)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i3

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i3
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i3
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            ' i0 ends at 255 here as well.
            i0 = i0 + i3
        End If 'Pastel

        ' *************************************************************************
        ' FARBSKALA 3
        If iSkala = eColorScale._3_renlania_log Then

            'i0 : Hellgrau zu Dunkelgrau
            dR1 = 190
            dG1 = 190
            dB1 = 190

            dR2 = 60
            dG2 = 60
            dB2 = 60

            i0 = 0
            ' This scale uses the same stops as scale 0 with different segment widths. Its stops
            ' fall at 0, 60, 120 and 180, so the grey part is halved and the black-to-red ramp
            ' grows to 75 entries.
            i1 = 60

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            'i1 : Dunkelgrau zu Blau
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 0
            dG2 = 60
            dB2 = 160

            i1 = 60

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i2 : Blau zu Schwarz
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 0
            dG2 = 0
            dB2 = 0

            i2 = 60

            For i = i0 To (i0 + i2)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i2

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i2
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i2
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i3 : Schwarz zu Rot
            i0 = i0 + i2
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 200
            dG2 = 0
            dB2 = 0

            ' Adding up the widths, 60+60+60+75 = 255, so the last write lands on index 255.
            i3 = 75

            For i = i0 To (i0 + i3)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i3

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i3
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i3
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            ' i0 ends at 255.
            i0 = i0 + i3
        End If

        ' *************************************************************************
        ' FARBSKALA 4
        If iSkala = eColorScale._4_Iso_log Then

            'i0 : Blau zu Tuerkis
            dR1 = 0
            dG1 = 0
            dB1 = 255

            dR2 = 0
            dG2 = 255
            dB2 = 255

            i0 = 0
            ' This scale uses the same stops as scale 1 with unequal widths of 20, 30, 50 and 155.
            ' Its stops fall at 0, 20, 50 and 100, so the lower colours are packed into the first
            ' part of the palette.
            i1 = 20

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            'i1 : Tuerkis zu Gruen
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 0
            dG2 = 255
            dB2 = 0

            i1 = 30

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i2 : Gruen zu Gelb
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 255
            dG2 = 255
            dB2 = 0

            i2 = 50

            For i = i0 To (i0 + i2)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i2

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i2
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i2
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i3 : Gelb zu Rot
            i0 = i0 + i2
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 255
            dG2 = 0
            dB2 = 0

            ' The yellow-to-red ramp takes 155 entries, from 100 to 255. At i = 178 the offset is
            ' 78, and green is 255 - 78 * 255 / 155 = 126.68, which rounds to 127.
            i3 = 155

            For i = i0 To (i0 + i3)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i3

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i3
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i3
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            ' i0 ends at 255.
            i0 = i0 + i3
        End If 'Iso

        ' *************************************************************************
        ' FARBSKALA 5
        If iSkala = eColorScale._5_Pastel_log Then
            'i0 : Blau zu Tuerkis
            dR1 = 30
            dG1 = 30
            dB1 = 180

            dR2 = 50
            dG2 = 180
            dB2 = 180

            i0 = 0
            ' This scale uses the pastel stops of scale 2 with the same widths as scale 4 (20, 30,
            ' 50, 155). Its stops fall at 0, 20, 50 and 100.
            i1 = 20

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            'i1 : Tuerkis zu Hellgruen
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 120
            dG2 = 255
            dB2 = 120

            i1 = 30

            For i = i0 To (i0 + i1)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i1

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i1
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i1
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i2 : Hellgruen zu Hellgelb
            i0 = i0 + i1
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 255
            dG2 = 255
            dB2 = 130

            i2 = 50

            For i = i0 To (i0 + i2)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i2

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i2
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i2
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i


            'i3 : Hellgelb zu Dunkelrot
            i0 = i0 + i2
            dR1 = dR2
            dG1 = dG2
            dB1 = dB2


            dR2 = 180
            dG2 = 30
            dB2 = 30

            ' The light-yellow to dark-red ramp fills indices 100 to 255. The clamps cannot
            ' trigger here, because both ends lie inside 0..255.
            i3 = 155

            For i = i0 To (i0 + i3)
                dRNEU = dR1 + (i - i0) * (dR2 - dR1) / i3

                If dRNEU > 255 Then dRNEU = 255
                If dRNEU < 0 Then dRNEU = 0

                arrR(i) = CByte(dRNEU)

                dGNEU = dG1 + (i - i0) * (dG2 - dG1) / i3
                If dGNEU > 255 Then dGNEU = 255
                If dGNEU < 0 Then dGNEU = 0

                arrG(i) = CByte(dGNEU)

                dBNEU = dB1 + (i - i0) * (dB2 - dB1) / i3
                If dBNEU > 255 Then dBNEU = 255
                If dBNEU < 0 Then dBNEU = 0

                arrB(i) = CByte(dBNEU)
            Next i

            ' i0 ends at 255.
            i0 = i0 + i3
        End If 'Pastel

        ' Kenngrößen als Textur anbinden. Dadurch wird die Grafikkarte entlastet, da für 
        ' den Transfer nur mehr die Eckkoordinaten der Dreiecke übertragen werden müssen.
        plfsim_CreateTexture1D(1.0)
        ' Both textures are rebuilt only after the palette is complete. The first call passes a
        ' factor of 1.0, so each texture colour maps index for index to the palette without
        ' stretching.
        plfmod_CreateTexture1D()
    End Sub


    ''' <summary>
    ''' Builds plfsim_ColorTexture1D, either from the 256-entry palette or from the per-group
    ''' colours. dDeformationFactor scales the palette index before lookup. A factor of 2 sends k =
    ''' 128 to 256, which is clamped to 255, so the upper half of the texture becomes the last
    ''' palette colour. A factor below 1 uses only the lower part of the palette.
    ''' </summary>
    Public Sub plfsim_CreateTexture1D(dDeformationFactor As Double)
        Dim i, j, k As Integer
        Dim iSteps As Integer
        ' The default of 256 texture entries matches the palette size. It changes only for contour
        ' plots.
        iSteps = 256

        ' In contour mode the texture has one entry per contour colour instead of one per palette
        ' index.
        If plfsim_bContourPlot Then iSteps = plfsim_iNumberOfContourColors
        ' A contour count of zero falls back to 8 bands, so the ReDim below never gets a negative
        ' upper bound.
        If iSteps = 0 Then iSteps = 8

        ' This array is sized for the palette path. When plfsim_FEColors is False, the group path
        ' further down resizes it again.
        ReDim plfall_texColors(iSteps - 1)
        i = 0

        ' Einlesen der Farbskala
        If plfsim_FEColors Then 'Gradientenskalierung
            ' The two branches differ in the number of samples and in the filtering. Nearest
            ' filtering gives hard contour bands, while linear filtering blends neighbouring
            ' texels into a smooth gradient.
            If plfsim_bContourPlot Then 'Linienskalierung --> ContourPlot
                For k = 0 To iSteps - 1
                    ' Contour colours are spread evenly over the palette, including both ends.
                    ' With 8 steps the spacing is 255/7 = 36.43, so k = 3 picks index 109.29,
                    ' which rounds to 109, and k = 7 picks 255. Assigning to the Integer i rounds
                    ' the Double.
                    i = k * (255 / (iSteps - 1)) * dDeformationFactor
                    If i < 0 Then i = 0
                    ' The clamps matter when dDeformationFactor pushes the index past 255 or below
                    ' 0. Without them the palette lookup would go out of bounds.
                    If i > 255 Then i = 255

                    ' The palette bytes widen to the Integer arguments of Color.FromArgb, and
                    ' alpha is left opaque.
                    plfall_texColors(k) = Color.FromArgb(plfsim_FarbskalaR(i), plfsim_FarbskalaG(i), plfsim_FarbskalaB(i))
                Next k

                ' Bei der Textur ist das Repeat nicht erlaubt (Error)
                plfsim_ColorTexture1D = VP.renderContext.CreateTexture1D(plfall_texColors, textureFilteringFunctionType.Nearest, _
                                                                          textureFilteringFunctionType.Nearest, True, False)

            Else 'Normale Gradientenskalierung (iSteps spielt hier keine Rolle)

                ' This loop writes 256 entries. It relies on iSteps still being 256, which holds
                ' because iSteps changes only when plfsim_bContourPlot is set.
                For k = 0 To 255
                    ' The index is k times the factor, rounded to the nearest integer. With a
                    ' factor of 1.0 the texture is an exact copy of the palette.
                    i = k * dDeformationFactor
                    If i < 0 Then i = 0
                    If i > 255 Then i = 255

                    ' Consecutive entries form the smooth gradient that the Linear filtering then
                    ' interpolates across.
                    plfall_texColors(k) = Color.FromArgb(plfsim_FarbskalaR(i), plfsim_FarbskalaG(i), plfsim_FarbskalaB(i))
                Next k

                ' Bei der Textur ist das Repeat nicht erlaubt (Error)
                plfsim_ColorTexture1D = VP.renderContext.CreateTexture1D(plfall_texColors, textureFilteringFunctionType.Linear, _
                                                                          textureFilteringFunctionType.Linear, True, False)
            End If
        End If

        ' Farbvorgabe aus der renlania2D-Maske
        If plfsim_FEColors = False Then
            ' One texture entry per group, so a triangle's texture coordinate selects its group's
            ' colour.
            ReDim plfall_texColors(UBound(pla_arrGroups))

            ' The colours are copied straight from each group's ColorR/G/B, with no palette lookup
            ' or scaling. Nearest filtering keeps neighbouring groups from blending.
            For j = 0 To UBound(pla_arrGroups)
                plfall_texColors(j) = Color.FromArgb(pla_arrGroups(j).ColorR, pla_arrGroups(j).ColorG, pla_arrGroups(j).ColorB)
            Next j
            ' Bei der Textur ist das Repeat nicht erlaubt (Error)
            plfsim_ColorTexture1D = VP.renderContext.CreateTexture1D(plfall_texColors, textureFilteringFunctionType.Nearest, _
                                                                      textureFilteringFunctionType.Nearest, True, False)
        End If ' FEColors


    End Sub


#End Region


End Class
