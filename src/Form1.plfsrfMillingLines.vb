' Fills the form's shared vertex buffers for a 3D view. Two line builders take one entry of
' plfsrf_Frames, apply its rotation matrix and translation to an axis segment and to one closed
' polygon per cut from plfsrf_Werkzeuggeometrie, and write flat x,y,z start/end pairs into
' plfsrf_VBOUndeformedLines (Soll pose) or plfsrf_VBODeformedLines (Ist pose). The quad builders
' write four vertices per quad into plfsrf_VBOVertexData starting at quadcount*4, then advance the
' caller's ByRef quadcount, so consecutive calls append to one buffer. That buffer must already
' hold 4 vertices for every quad that will be written.
Imports synoBex.Form1
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports System.Runtime.InteropServices
Imports System
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "UserCoordinateSystem"


    ''' <summary>
    ''' Builds a line list of 6 doubles per segment: one axis segment, then
    ''' plfsrf_AnzahlSchneidenpunkte segments per cut that close a polygon through that many
    ''' consecutive points of plfsrf_Werkzeuggeometrie. Every point is mapped as R*p + t with the
    ''' Soll matrix d11..d33 and the Soll translation.
    ''' </summary>
    Public Sub plfsrf_Planfraesen_Create_UndeformedLines(ByVal bCompletelyNew As Boolean, ByVal iFrame As Integer)
        ' Clamps iFrame into 0..Length-1, so an index past either end uses the last or the first
        ' frame.
        If iFrame > plfsrf_Frames.Length - 1 Then iFrame = plfsrf_Frames.Length - 1
        If iFrame < 0 Then iFrame = 0

        ' Reserves room for AnzahlSchneiden*(Schneidenpunkte+1)+1 segments. Filling needs 1 +
        ' AnzahlSchneiden*Schneidenpunkte segments, so part of the array stays unwritten. Example:
        ' 2 cuts with 3 points gives a bound of 54 (55 doubles), of which 42 are written.
        If bCompletelyNew = True Then
            ReDim plfsrf_VBOUndeformedLines((plfsrf_AnzahlSchneiden * (plfsrf_AnzahlSchneidenpunkte + 1) + 1) * 6)
        End If

        If plfsrf_VBOUndeformedLines.Length < 6 Then Exit Sub 'teach noch nicht geladen

        Dim tx, ty, tz, xi, yi, zi, xorig, yorig, zorig As Double
        Dim d11, d12, d13, d21, d22, d23, d31, d32, d33 As Double

        Dim iFactor As Double = plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

        ' The translation goes into form fields rather than locals, so it is still available after
        ' the call.
        plfsrf_tx_soll = plfsrf_Frames(iFrame).tx_Soll
        plfsrf_ty_soll = plfsrf_Frames(iFrame).ty_Soll
        plfsrf_tz_soll = plfsrf_Frames(iFrame).tz_Soll

        d11 = plfsrf_Frames(iFrame).d11_Soll
        d12 = plfsrf_Frames(iFrame).d12_Soll
        d13 = plfsrf_Frames(iFrame).d13_Soll
        d21 = plfsrf_Frames(iFrame).d21_Soll
        d22 = plfsrf_Frames(iFrame).d22_Soll
        d23 = plfsrf_Frames(iFrame).d23_Soll
        d31 = plfsrf_Frames(iFrame).d31_Soll
        d32 = plfsrf_Frames(iFrame).d32_Soll
        d33 = plfsrf_Frames(iFrame).d33_Soll

        Dim pi, iv As Integer

        iv = 0

        xorig = 0.0
        yorig = 0.0
        ' The axis segment runs from -2 to +2 times the z range divided by 1000 along the frame's
        ' local z axis. Example: MinZ 0 and MaxZ 500 give -1 to +1.
        zorig = 0.0 - (2.0 * (Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ) / 1000.0))

        xi = xorig
        yi = yorig
        zi = zorig

        ' Rotation plus translation. Every point below uses the same three lines.
        tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_soll
        ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_soll
        tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_soll

        plfsrf_VBOUndeformedLines(iv + 0) = tx
        plfsrf_VBOUndeformedLines(iv + 1) = ty
        ' Only z is rescaled, by factor / (-ZSkalierung/1000). Example: factor 2 and ZSkalierung
        ' 1000 divide by -1, so tz 0.3 is stored as -0.6.
        plfsrf_VBOUndeformedLines(iv + 2) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)


        xi = xorig
        yi = yorig
        zi = zorig + (4.0 * (Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ) / 1000.0))

        ' When forces are shown together with tool forces or moments, the axis ends at the local
        ' origin instead of above it.
        If plfsrf_isForces = True And (plfsrf_CuttingForcesOnTool = True Or plfsrf_CuttingMomentsOnTool = True) Then
            zi = 0.0
        End If


        tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_soll
        ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_soll
        tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_soll

        plfsrf_VBOUndeformedLines(iv + 3) = tx
        plfsrf_VBOUndeformedLines(iv + 4) = ty
        plfsrf_VBOUndeformedLines(iv + 5) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)
        iv += 6

        pi = 0
        ' pi walks through plfsrf_Werkzeuggeometrie without a reset, so each cut uses the next
        ' Schneidenpunkte points. The array needs AnzahlSchneiden*Schneidenpunkte entries.
        For cut = 0 To plfsrf_AnzahlSchneiden - 1
            ' The first segment of a cut takes two fresh points. Each later segment reuses the
            ' previous end point and adds one new point.
            xi = plfsrf_Werkzeuggeometrie(pi).X
            yi = plfsrf_Werkzeuggeometrie(pi).Y
            zi = plfsrf_Werkzeuggeometrie(pi).Z

            tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_soll
            ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_soll
            tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_soll

            plfsrf_VBOUndeformedLines(iv + 0) = tx
            plfsrf_VBOUndeformedLines(iv + 1) = ty
            plfsrf_VBOUndeformedLines(iv + 2) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

            xi = plfsrf_Werkzeuggeometrie(pi + 1).X
            yi = plfsrf_Werkzeuggeometrie(pi + 1).Y
            zi = plfsrf_Werkzeuggeometrie(pi + 1).Z

            tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_soll
            ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_soll
            tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_soll

            plfsrf_VBOUndeformedLines(iv + 3) = tx
            plfsrf_VBOUndeformedLines(iv + 4) = ty
            plfsrf_VBOUndeformedLines(iv + 5) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)
            iv += 6
            pi = pi + 2

            ' Runs Schneidenpunkte-2 times. With 3 points it runs once, and p0-p1, p1-p2 plus the
            ' closing segment form a triangle. With 2 points it does not run, and the closing
            ' segment doubles back onto the first one.
            For i = 1 To plfsrf_AnzahlSchneidenpunkte - 1 - 1
                'zwei Werte startpunkt
                plfsrf_VBOUndeformedLines(iv + 0) = plfsrf_VBOUndeformedLines(iv + 0 - 3)
                ' iv-3 is the end point of the segment written just before, which keeps the strip
                ' connected.
                plfsrf_VBOUndeformedLines(iv + 1) = plfsrf_VBOUndeformedLines(iv + 1 - 3)
                plfsrf_VBOUndeformedLines(iv + 2) = plfsrf_VBOUndeformedLines(iv + 2 - 3)

                'zweiter Wert Endpunkt
                xi = plfsrf_Werkzeuggeometrie(pi).X
                yi = plfsrf_Werkzeuggeometrie(pi).Y
                zi = plfsrf_Werkzeuggeometrie(pi).Z

                tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_soll
                ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_soll
                tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_soll

                plfsrf_VBOUndeformedLines(iv + 3) = tx
                plfsrf_VBOUndeformedLines(iv + 4) = ty
                plfsrf_VBOUndeformedLines(iv + 5) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)
                iv += 6
                pi = pi + 1
            Next

            ' nochmal den ersten Wert drauf um das dreieck zu schliessen
            plfsrf_VBOUndeformedLines(iv + 0) = plfsrf_VBOUndeformedLines(iv + 0 - 3)
            plfsrf_VBOUndeformedLines(iv + 1) = plfsrf_VBOUndeformedLines(iv + 1 - 3)
            plfsrf_VBOUndeformedLines(iv + 2) = plfsrf_VBOUndeformedLines(iv + 2 - 3)

            ' The cut has written Schneidenpunkte-1 segments so far, and each is 6 doubles wide.
            ' Stepping back that far lands on the start of the cut's first segment, which is its
            ' first point. Example: with 3 points, iv-12 is the start of p0-p1.
            plfsrf_VBOUndeformedLines(iv + 3) = plfsrf_VBOUndeformedLines(iv + 0 - ((plfsrf_AnzahlSchneidenpunkte - 1) * 6))
            plfsrf_VBOUndeformedLines(iv + 4) = plfsrf_VBOUndeformedLines(iv + 1 - ((plfsrf_AnzahlSchneidenpunkte - 1) * 6))
            plfsrf_VBOUndeformedLines(iv + 5) = plfsrf_VBOUndeformedLines(iv + 2 - ((plfsrf_AnzahlSchneidenpunkte - 1) * 6))
            iv += 6
        Next

    End Sub

    ''' <summary>
    ''' Same layout and steps as the Soll builder, but uses the frame's Ist matrix and translation
    ''' and writes plfsrf_VBODeformedLines. Both buffers therefore line up segment for segment and
    ''' can be drawn side by side.
    ''' </summary>
    Public Sub plfsrf_Planfraesen_Create_DeformedLines(ByVal bCompletelyNew As Boolean, ByVal iFrame As Integer)
        If iFrame > plfsrf_Frames.Length - 1 Then iFrame = plfsrf_Frames.Length - 1
        If iFrame < 0 Then iFrame = 0

        If bCompletelyNew = True Then
            ReDim plfsrf_VBODeformedLines((plfsrf_AnzahlSchneiden * (plfsrf_AnzahlSchneidenpunkte + 1) + 1) * 6)
        End If

        If plfsrf_VBODeformedLines.Length < 6 Then Exit Sub 'teach noch nicht geladen

        Dim tx, ty, tz, xi, yi, zi, xorig, yorig, zorig As Double
        Dim d11, d12, d13, d21, d22, d23, d31, d32, d33 As Double

        Dim iFactor As Double = plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

        ' The Ist translation is kept in form fields, in the same way as the Soll values in the
        ' other builder.
        plfsrf_tx_ist = plfsrf_Frames(iFrame).tx_Ist
        plfsrf_ty_ist = plfsrf_Frames(iFrame).ty_Ist
        plfsrf_tz_ist = plfsrf_Frames(iFrame).tz_Ist

        d11 = plfsrf_Frames(iFrame).d11_Ist
        d12 = plfsrf_Frames(iFrame).d12_Ist
        d13 = plfsrf_Frames(iFrame).d13_Ist
        d21 = plfsrf_Frames(iFrame).d21_Ist
        d22 = plfsrf_Frames(iFrame).d22_Ist
        d23 = plfsrf_Frames(iFrame).d23_Ist
        d31 = plfsrf_Frames(iFrame).d31_Ist
        d32 = plfsrf_Frames(iFrame).d32_Ist
        d33 = plfsrf_Frames(iFrame).d33_Ist

        Dim pi, iv As Integer

        iv = 0

        xorig = 0.0
        yorig = 0.0
        zorig = 0.0 - (2.0 * (Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ) / 1000.0))

        xi = xorig
        yi = yorig
        zi = zorig

        tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_ist
        ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_ist
        tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_ist

        plfsrf_VBODeformedLines(iv + 0) = tx
        plfsrf_VBODeformedLines(iv + 1) = ty
        plfsrf_VBODeformedLines(iv + 2) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)


        xi = xorig
        yi = yorig
        zi = zorig + (4.0 * (Abs(plfsrf_ZSkalierung_MaxZ - plfsrf_ZSkalierung_MinZ) / 1000.0))

        ' Same axis shortening as the Soll builder, so the two axis segments stay comparable.
        If plfsrf_isForces = True And (plfsrf_CuttingForcesOnTool = True Or plfsrf_CuttingMomentsOnTool = True) Then
            zi = 0.0
        End If


        tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_ist
        ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_ist
        tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_ist

        plfsrf_VBODeformedLines(iv + 3) = tx
        plfsrf_VBODeformedLines(iv + 4) = ty
        plfsrf_VBODeformedLines(iv + 5) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)
        iv += 6

        pi = 0
        ' Point consumption and polygon closing match the Soll builder exactly. A change to one
        ' builder has to be made in the other as well.
        For cut = 0 To plfsrf_AnzahlSchneiden - 1
            xi = plfsrf_Werkzeuggeometrie(pi).X
            yi = plfsrf_Werkzeuggeometrie(pi).Y
            zi = plfsrf_Werkzeuggeometrie(pi).Z

            tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_ist
            ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_ist
            tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_ist

            plfsrf_VBODeformedLines(iv + 0) = tx
            plfsrf_VBODeformedLines(iv + 1) = ty
            plfsrf_VBODeformedLines(iv + 2) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)

            xi = plfsrf_Werkzeuggeometrie(pi + 1).X
            yi = plfsrf_Werkzeuggeometrie(pi + 1).Y
            zi = plfsrf_Werkzeuggeometrie(pi + 1).Z

            tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_ist
            ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_ist
            tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_ist

            plfsrf_VBODeformedLines(iv + 3) = tx
            plfsrf_VBODeformedLines(iv + 4) = ty
            plfsrf_VBODeformedLines(iv + 5) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)
            iv += 6
            pi = pi + 2

            For i = 1 To plfsrf_AnzahlSchneidenpunkte - 1 - 1
                'zwei Werte startpunkt
                plfsrf_VBODeformedLines(iv + 0) = plfsrf_VBODeformedLines(iv + 0 - 3)
                plfsrf_VBODeformedLines(iv + 1) = plfsrf_VBODeformedLines(iv + 1 - 3)
                plfsrf_VBODeformedLines(iv + 2) = plfsrf_VBODeformedLines(iv + 2 - 3)

                'zweiter Wert Endpunkt
                xi = plfsrf_Werkzeuggeometrie(pi).X
                yi = plfsrf_Werkzeuggeometrie(pi).Y
                zi = plfsrf_Werkzeuggeometrie(pi).Z

                tx = d11 * xi + d12 * yi + d13 * zi + plfsrf_tx_ist
                ty = d21 * xi + d22 * yi + d23 * zi + plfsrf_ty_ist
                tz = d31 * xi + d32 * yi + d33 * zi + plfsrf_tz_ist

                plfsrf_VBODeformedLines(iv + 3) = tx
                plfsrf_VBODeformedLines(iv + 4) = ty
                plfsrf_VBODeformedLines(iv + 5) = tz * plfsrf_iDeformationFactor / (-1 * plfsrf_ZSkalierung / 1000)
                iv += 6
                pi = pi + 1
            Next

            ' nochmal den ersten Wert drauf um das dreieck zu schliessen
            plfsrf_VBODeformedLines(iv + 0) = plfsrf_VBODeformedLines(iv + 0 - 3)
            plfsrf_VBODeformedLines(iv + 1) = plfsrf_VBODeformedLines(iv + 1 - 3)
            plfsrf_VBODeformedLines(iv + 2) = plfsrf_VBODeformedLines(iv + 2 - 3)

            ' Closes the polygon back to the first point of this cut, using the same
            ' (Schneidenpunkte-1)*6 offset as the Soll builder.
            plfsrf_VBODeformedLines(iv + 3) = plfsrf_VBODeformedLines(iv + 0 - ((plfsrf_AnzahlSchneidenpunkte - 1) * 6))
            plfsrf_VBODeformedLines(iv + 4) = plfsrf_VBODeformedLines(iv + 1 - ((plfsrf_AnzahlSchneidenpunkte - 1) * 6))
            plfsrf_VBODeformedLines(iv + 5) = plfsrf_VBODeformedLines(iv + 2 - ((plfsrf_AnzahlSchneidenpunkte - 1) * 6))
            iv += 6
        Next

    End Sub


    ''' <summary>
    ''' Refreshes only z and the normals of existing vertices for a cropped grid. X comes from
    ''' plfsrf_X_X, Y from plfsrf_Y_TH, and the raw heights from plfsrf_Z_DR. Vertex x, y and
    ''' colours are left as they are, so quadcount must match the order in which the grid quads were
    ''' first created.
    ''' </summary>
    Public Sub Create_VBOplfsrfData_onlyZCoordinate(ByRef quadcount As Integer)
        Dim pi As Integer
        Dim nx, ny, nz, lnx, lny, lnz, nxq, nyq, nzq, n1, n2 As Single
        Dim ny1x, ny1y, ny1z, ny2x As Single
        Dim a1x, a1y, a2x, a2y As Single
        Dim a1z, a2z, a3z, a4z As Single

        Dim mean As Single
        Dim iab_neu, iab_alt As Integer
        ' Maps raw heights to z. Example: factor 2 turns a raw value of 65535 into z = -2, and a
        ' value of 0 into z = 0.
        mean = -1 * plfsrf_iDeformationFactor / 65535

        ' The upper bound leaves out CropX1 columns plus one, so that iangle+1 still exists.
        ' Example: 10 X values and no crop give iangle 0..8, which is 9 quads per row.
        For iangle = plfsrf_Planfraesen_CropX0 To Me.plfsrf_X_X.Length - plfsrf_Planfraesen_CropX1 - 1 - 1
            ' plfsrf_Z_DR is row-major with one row of Y_TH.Length values per X entry. iab_alt is
            ' the start of the next row.
            iab_neu = (iangle + 0) * Me.plfsrf_Y_TH.Length
            iab_alt = (iangle + 1) * Me.plfsrf_Y_TH.Length

            For iy = plfsrf_Planfraesen_CropY0 To plfsrf_Y_TH.Length - plfsrf_Planfraesen_CropY1 - 1 - 1
                a1x = plfsrf_X_X(iangle + 0)
                a1y = Me.plfsrf_Y_TH(iy + 0)
                a2x = plfsrf_X_X(iangle + 1)
                a2y = plfsrf_Y_TH(iy + 1)
                ' Vertex order is (x,y), (x,y+1), (x+1,y+1), (x+1,y). This is the same fixed slot
                ' of four that the quad held before.
                pi = quadcount * 4

                a1z = mean * plfsrf_Z_DR(iab_neu + (iy + 0))
                a2z = mean * plfsrf_Z_DR(iab_neu + (iy + 1))
                a3z = mean * plfsrf_Z_DR(iab_alt + (iy + 0))
                a4z = mean * plfsrf_Z_DR(iab_alt + (iy + 1))

                ' Cross product of the edge along y, (0, dy, a2z-a1z), with the edge along x, (dx,
                ' 0, a3z-a1z). This gives the normal of the triangle at the first corner.
                ny1x = a2y - a1y
                ny1y = a2z - a1z
                ny1z = a2x - a1x
                ny2x = a3z - a1z
                nx = ny1x * ny2x
                ny = ny1y * ny1z
                nz = -ny1x * ny1z
                n1 = Sqrt(nx * nx + ny * ny + nz * nz)

                ' The same cross product taken at the opposite corner a4, with both edges negated.
                ' Its z component is again -dy*dx, so both normals point to the same side.
                ny1x = a1y - a2y
                ny1y = a3z - a4z
                ny1z = a1x - a2x
                ny2x = a2z - a4z
                lnx = ny1x * ny2x
                lny = ny1y * ny1z
                lnz = -ny1x * ny1z
                n2 = Sqrt(lnx * lnx + lny * lny + lnz * lnz)

                ' Averages the two unit normals and renormalises the result. The whole quad gets
                ' one flat normal.
                nxq = ((nx / n1 + lnx / n2) / 2)
                nyq = ((ny / n1 + lny / n2) / 2)
                nzq = ((nz / n1 + lnz / n2) / 2)
                n1 = Sqrt(nxq * nxq + nyq * nyq + nzq * nzq)
                nxq = nxq / n1
                nyq = nyq / n1
                nzq = nzq / n1

                '1. Punkt

                plfsrf_VBOVertexData(pi).z = a1z
                plfsrf_VBOVertexData(pi).nx = nxq
                plfsrf_VBOVertexData(pi).ny = nyq
                plfsrf_VBOVertexData(pi).nz = nzq
                pi = pi + 1

                plfsrf_VBOVertexData(pi).z = a2z
                plfsrf_VBOVertexData(pi).nx = nxq
                plfsrf_VBOVertexData(pi).ny = nyq
                plfsrf_VBOVertexData(pi).nz = nzq
                pi = pi + 1

                plfsrf_VBOVertexData(pi).z = a4z
                plfsrf_VBOVertexData(pi).nx = nxq
                plfsrf_VBOVertexData(pi).ny = nyq
                plfsrf_VBOVertexData(pi).nz = nzq
                pi = pi + 1

                plfsrf_VBOVertexData(pi).z = a3z
                plfsrf_VBOVertexData(pi).nx = nxq
                plfsrf_VBOVertexData(pi).ny = nyq
                plfsrf_VBOVertexData(pi).nz = nzq

                quadcount += 1
            Next
        Next
    End Sub


    ''' <summary>
    ''' Adds one wall quad for each step along a point list. The top edge follows the points, and
    ''' the bottom edge lies at zboden. The normal passed in is used for every vertex.
    ''' </summary>
    Public Sub Quads_fuer_Waende(ByRef quadcount As Integer, ByVal lp As List(Of devDept.Geometry.Point3D), ByVal nolast As Integer, _
                                 ByVal nx As Single, ByVal ny As Single, ByVal nz As Single, ByVal zboden As Single)

        Dim c As Byte
        Dim mean As Double
        Dim pi As Integer
        Dim px, py, pz, py2, px2, pz2 As Single

        ' Converts z to a colour index. Example: factor 2 gives -63.75, so z = -1 maps to index
        ' 64. CByte rounds to the nearest value and throws OverflowException outside 0..255, so z
        ' must stay between 0 and -(factor+2).
        mean = (-1 / (plfsrf_iDeformationFactor + 2)) * 255

        ' lp(i+1) is read, so nolast must be at least 2. With 2, a list of n points yields n-1
        ' quads.
        For i = 0 To lp.Count - nolast
            px = lp(i).X
            py = lp(i).Y
            pz = lp(i).Z
            px2 = lp(i + 1).X
            py2 = lp(i + 1).Y
            pz2 = lp(i + 1).Z

            '1. Punkt
            pi = quadcount * 4

            plfsrf_VBOVertexData(pi).x = px
            plfsrf_VBOVertexData(pi).y = py
            plfsrf_VBOVertexData(pi).z = pz
            ' The same table value goes to r, g and b, which gives grey shading by height.
            c = plfsrf_Colors_R(CByte(pz * mean))
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c
            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz
            pi = pi + 1

            plfsrf_VBOVertexData(pi).x = px
            plfsrf_VBOVertexData(pi).y = py
            plfsrf_VBOVertexData(pi).z = zboden
            c = plfsrf_Colors_R(CByte(zboden * mean))
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c
            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz
            pi = pi + 1

            ' The second bottom vertex reuses the colour of the first one, because both lie at
            ' zboden.
            plfsrf_VBOVertexData(pi).x = px2
            plfsrf_VBOVertexData(pi).y = py2
            plfsrf_VBOVertexData(pi).z = zboden
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c
            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz
            pi = pi + 1

            plfsrf_VBOVertexData(pi).x = px2
            plfsrf_VBOVertexData(pi).y = py2
            plfsrf_VBOVertexData(pi).z = pz2
            c = plfsrf_Colors_R(CByte(pz2 * mean))
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c
            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz

            quadcount += 1
        Next

    End Sub

    ''' <summary>
    ''' Builds the same wall quads from an array instead of a List. Positions and colours are
    ''' written first, and normals in a second pass over the same four slots. The result matches
    ''' Quads_fuer_Waende.
    ''' </summary>
    Public Sub Quads_fuer_Waende_Animation(ByRef quadcount As Integer, ByVal lp() As devDept.Geometry.Point3D, ByVal nolast As Integer, _
                                 ByVal nx As Single, ByVal ny As Single, ByVal nz As Single, ByVal zboden As Single)

        Dim c As Byte
        Dim mean As Double
        Dim pi As Integer
        Dim px, py, pz, py2, px2, pz2 As Single

        mean = (-1 / (plfsrf_iDeformationFactor + 2)) * 255

        ' Has the same bound rule as the List version: nolast of at least 2 keeps lp(i+1) inside
        ' the array.
        For i = 0 To lp.Length - nolast
            px = lp(i).X
            py = lp(i).Y
            pz = lp(i).Z
            px2 = lp(i + 1).X
            py2 = lp(i + 1).Y
            pz2 = lp(i + 1).Z

            '1. Punkt
            pi = quadcount * 4

            plfsrf_VBOVertexData(pi).x = px
            plfsrf_VBOVertexData(pi).y = py
            plfsrf_VBOVertexData(pi).z = pz
            c = plfsrf_Colors_R(CByte(pz * mean))
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c
            pi = pi + 1

            plfsrf_VBOVertexData(pi).x = px
            plfsrf_VBOVertexData(pi).y = py
            plfsrf_VBOVertexData(pi).z = zboden
            c = plfsrf_Colors_R(CByte(zboden * mean))
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c
            pi = pi + 1

            plfsrf_VBOVertexData(pi).x = px2
            plfsrf_VBOVertexData(pi).y = py2
            plfsrf_VBOVertexData(pi).z = zboden
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c
            pi = pi + 1

            plfsrf_VBOVertexData(pi).x = px2
            plfsrf_VBOVertexData(pi).y = py2
            plfsrf_VBOVertexData(pi).z = pz2
            c = plfsrf_Colors_R(CByte(pz2 * mean))
            plfsrf_VBOVertexData(pi).col_r = c
            plfsrf_VBOVertexData(pi).col_g = c
            plfsrf_VBOVertexData(pi).col_b = c

            ' Goes back to the quad's first slot so that the normals land on the four vertices
            ' just filled.
            pi = quadcount * 4

            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz

            pi = pi + 1

            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz

            pi = pi + 1

            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz

            pi = pi + 1

            plfsrf_VBOVertexData(pi).nx = nx
            plfsrf_VBOVertexData(pi).ny = ny
            plfsrf_VBOVertexData(pi).nz = nz

            quadcount += 1
        Next

    End Sub

#End Region


End Class
