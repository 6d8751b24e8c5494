' Builds the vertex buffer data for a cropped rectangular height grid (X from plfsrf_X_X, Y from
' plfsrf_Y_TH, heights from plfsrf_Z_DR), closes it with four side walls and a floor, collects the
' top edge points and wall outlines, and rebuilds the entity list of VP. The function first
' derives the bounding box and quad counts, allocates the shared plfsrf_ arrays, fills four
' vertices per grid quad with a grey shade and a flat normal, then averages those normals per grid
' point. Wall and floor geometry is read back out of the quad vertices, so the quad block must be
' filled before the walls are built. It returns False only when the buffers cannot be allocated.
Imports System.Management
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Besonders ablauf1 und plfsrf_Anzeigesteuerung"

    ''' <summary>
    ''' With bOnlyZCoordinates True, refreshing the quad vertices is handed to
    ''' Create_VBOplfsrfData_onlyZCoordinate and no buffers are reallocated; the normal smoothing,
    ''' walls, outlines and entity setup below still run in both modes.
    ''' </summary>
    Public Function plfsrf_CreateVBO_Planfraesen(ByVal bOnlyZCoordinates As Boolean) As Boolean

        'bOnlyZCoordinates = True --> In bestehendem VBO werden nur die z-Koordinaten aktualisiert

        Dim vstruct As plfsrf_Vertex

        ' The progress bar starts at 80 here, the quad loop moves it toward 92, and the normal
        ' smoothing ends it at 100.
        If plfall_bShowProgress Then
            plfall_Progressbar.Value = 80
            VP.Invalidate()
            Refresh()
        End If

        Dim col1, col2, col3, col4 As Byte
        Dim Faktor, scaleFactor As Single
        Dim index, index_VBO, i, j, k, iWand, indexX, indexY, m1, m2, m3, m4, n1, n2 As Integer
        Dim schritt1, schritt2, iAnzX, iAnzY, iAnzQuads, indexWand As Integer
        Dim iPoint, iXYZR, iOutline As Integer
        Dim Linke_Wand, Rechte_Wand, Hintere_Wand, Vordere_Wand, Random As List(Of Point3D)
        Dim x1, x2, y1, y2, z1, z2, z3, z4 As Single
        Dim nstruct As plfsrf_Normal
        Dim zMin As Double

        'Variablen für die Normalenberechnung
        Dim vx1, vy1, vz1, vx2 As Single
        Dim nx1, ny1, nz1, L1, nx2, ny2, nz2, L2 As Single
        Dim nx, ny, nz, length As Single
        Dim ErrMsg As String


        'BoundingBox anpassen

        Dim zMinTotal As Double = 1.0E+20
        Dim zMaxTotal As Double = -1.0E+20
        ' zMinTotal and zMaxTotal are reused for the X and then the Y extents. The start values of
        ' ±1e20 are replaced by the first element, and an empty array would leave them unchanged.
        ' Both extents are scaled by plfsrf_BoundingBoxFactor.
        For i = 0 To plfsrf_X_X.Length - 1
            If plfsrf_X_X(i) > zMaxTotal Then zMaxTotal = plfsrf_X_X(i)
            If plfsrf_X_X(i) < zMinTotal Then zMinTotal = plfsrf_X_X(i)
        Next
        plfsrf_BoundingBox_min.X = plfsrf_BoundingBoxFactor * zMinTotal
        plfsrf_BoundingBox_max.X = plfsrf_BoundingBoxFactor * zMaxTotal


        zMinTotal = 1.0E+20
        zMaxTotal = -1.0E+20
        For i = 0 To plfsrf_Y_TH.Length - 1
            If plfsrf_Y_TH(i) > zMaxTotal Then zMaxTotal = plfsrf_Y_TH(i)
            If plfsrf_Y_TH(i) < zMinTotal Then zMinTotal = plfsrf_Y_TH(i)
        Next
        plfsrf_BoundingBox_min.Y = plfsrf_BoundingBoxFactor * zMinTotal
        plfsrf_BoundingBox_max.Y = plfsrf_BoundingBoxFactor * zMaxTotal
        ' The Z range runs from the same depth later used for the walls and floor (-D-2, with D =
        ' plfsrf_iDeformationFactor) up to 0, which is the top of the surface because z = Faktor *
        ' Z_DR is at most 0 for non-negative raw values.
        plfsrf_BoundingBox_min.Z = -plfsrf_iDeformationFactor - 2
        plfsrf_BoundingBox_max.Z = 0


        'Anzahl der Quadrate im VBO:
        iAnzX = 0
        iAnzY = 0
        ' Each quad spans two neighbouring grid values, so iAnzY = Length - CropY0 - CropY1 - 1.
        ' For example, Length 10 with CropY0 = 1 and CropY1 = 2 runs j from 1 to 6, which gives 6
        ' quads. iAnzX is counted the same way.
        For j = plfsrf_Planfraesen_CropY0 To plfsrf_Y_TH.Length - plfsrf_Planfraesen_CropY1 - 1 - 1
            iAnzY += 1
        Next j
        For j = plfsrf_Planfraesen_CropX0 To plfsrf_X_X.Length - plfsrf_Planfraesen_CropX1 - 1 - 1
            iAnzX += 1
        Next j

        'Anzahl der Quads:
        iAnzQuads = iAnzX * iAnzY
        ' The count is clamped to 1 so that the arrays below never get a zero or negative size.
        ' The walls still check iAnzX and iAnzY separately.
        If iAnzQuads <= 0 Then iAnzQuads = 1
        plfsrf_iQuadsWithoutWalls = iAnzQuads

        'Indizes der Punkte in der Linienkomposition aller Umrisse (ohne VBO-Boxen und VBO-Waende):
        ReDim plfsrf_LineIndices(plfsrf_iQuadsWithoutWalls * 4)
        ' Each quad gets two line segments: vertex 0 to vertex 1 (along Y at x1) and vertex 1 to
        ' vertex 2 (along X at y2). ReDim takes an upper bound, so the array has one spare slot at
        ' the end.
        For i = 0 To plfsrf_iQuadsWithoutWalls - 1
            plfsrf_LineIndices(i * 4 + 0) = i * 4 + 0
            plfsrf_LineIndices(i * 4 + 1) = i * 4 + 1
            plfsrf_LineIndices(i * 4 + 2) = i * 4 + 1
            plfsrf_LineIndices(i * 4 + 3) = i * 4 + 2
        Next i
        'Faktor für den Farbtabellenzugriff und zur Skalierung der Originalwerte
        If plfsrf_iDeformationFactor = 0 Then
            ' A deformation factor of 0 would make Faktor zero. A tiny negative value keeps it
            ' nonzero, so scaleFactor and the later division by Faktor stay finite, and the
            ' surface comes out practically flat.
            Faktor = -1.525879E-08
        Else
            Faktor = -1 * plfsrf_iDeformationFactor / (256 * 256)
        End If
        If Faktor = 0 Then
            scaleFactor = 0
        Else
            ' scaleFactor cancels Faktor, so z * scaleFactor = Z_DR * 255 / 65536 and the colour
            ' index does not depend on the deformation factor. Example: Z_DR = 32768 gives 127.5,
            ' which CByte rounds to even, 128. Raw values from 0 to 65535 map to indices 0 to 255.
            scaleFactor = 255 / 65536 / Faktor
        End If

        ' These are extra quads reserved after the grid block for the wall strips and the floor
        ' quad written further down. For iAnzX = 3 and iAnzY = 2 that is 8 + 6 + 1 = 15 quads, or
        ' 60 vertices.
        Dim VBOAnzahlFurUmrisse As Integer = (iAnzX + 1) * 2 + (iAnzY + 1) * 2 + 1
        index = 0

        If bOnlyZCoordinates Then
            Create_VBOplfsrfData_onlyZCoordinate(index)
        Else
            Try
                ' The arrays are reallocated only when the required vertex count changes. ReDim
                ' without Preserve discards the old contents, while an unchanged size keeps the
                ' existing arrays, whose entries are overwritten by the loop below.
                If UBound(plfsrf_VBOVertexData) <> 4 * (iAnzQuads + VBOAnzahlFurUmrisse) - 1 Then
                    ReDim plfsrf_VBOVertexData(4 * (iAnzQuads + VBOAnzahlFurUmrisse) - 1)
                    ReDim plfsrf_VBOVertexData_CopyArray(4 * (VBOAnzahlFurUmrisse + iAnzY) - 1)
                    ReDim plfsrf_Normals(4 * (iAnzQuads + VBOAnzahlFurUmrisse) - 1)
                End If
            Catch ex As Exception
                ReDim plfsrf_VBOVertexData(0)
                If plfall_iLanguage = eLanguage.Deutsch Then
                    ErrMsg = "Der vorhandene Speicher reicht zum Öffnen der Datei nicht aus." + vbCrLf + vbCrLf +
                            "Die Datei kann eventuell mit verringerter Auflösung erfolgreich" + vbCrLf +
                            "angezeigt werden. Öffnen > Dateityp: " + vbCrLf + vbCrLf +
                            """renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/2 Auflösung"" oder" + vbCrLf +
                            """renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/4 Auflösung""" + vbCrLf
                Else
                    ErrMsg = "Insufficient memory to open the file." + vbCrLf + vbCrLf +
                            "The file may successfully be opened with a reduced resolution." + vbCrLf +
                            "Open > File Type: " + vbCrLf + vbCrLf +
                            """renlania/VIEW Machining Simulation (*.plfsrf) with 1/2 resolution"" or" + vbCrLf +
                            """renlania/VIEW Machining Simulation (*.plfsrf) with 1/4 resolution""" + vbCrLf
                End If
                MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.synoBex)
                plfall_Progressbar.Visible = False
                Return False
            End Try

            'VBO-Daten fuer die Quads bilden (4 Vertizes je Quad, Farbe je Punkt,
            'Normale als Mittelwert der Normalen der beiden Dreiecke des Quads)

            For i = plfsrf_Planfraesen_CropX0 To plfsrf_X_X.Length - plfsrf_Planfraesen_CropX1 - 1 - 1 'Schleife in X-Richtung
                ' plfsrf_Z_DR is a flat array with Y varying fastest, so grid value (i,j) sits at
                ' i * plfsrf_Y_TH.Length + j. indexX is the start of column i and indexY the start
                ' of column i+1.
                indexX = (i + 0) * plfsrf_Y_TH.Length 'Index zum aktuellen X-Wert
                indexY = (i + 1) * plfsrf_Y_TH.Length 'Index zum folg. X-Wert

                For j = plfsrf_Planfraesen_CropY0 To plfsrf_Y_TH.Length - plfsrf_Planfraesen_CropY1 - 1 - 1 'Schleife in Y-Richtung

                    x1 = plfsrf_X_X(i + 0)
                    y1 = plfsrf_Y_TH(j + 0)
                    x2 = plfsrf_X_X(i + 1)
                    y2 = plfsrf_Y_TH(j + 1)
                    ' index counts quads with i in the outer loop and j in the inner loop, so
                    ' cropped quad (i,j) lands at (i-CropX0)*iAnzY + (j-CropY0). The normal
                    ' smoothing and the wall indices below depend on this layout.
                    index_VBO = index * 4     'index_VBO enthält die Vertices
                    ' Heights are scaled by Faktor, so a raw value of 65535 reaches about -D and a
                    ' raw value of 0 stays at 0.
                    z1 = Faktor * plfsrf_Z_DR(indexX + (j + 0))
                    col1 = plfsrf_Colors_R(CByte(z1 * scaleFactor))   'R Wert ist relevant
                    z2 = Faktor * plfsrf_Z_DR(indexX + (j + 1))
                    col2 = plfsrf_Colors_R(CByte(z2 * scaleFactor))   'R Wert ist relevant
                    z3 = Faktor * plfsrf_Z_DR(indexY + (j + 0))
                    col3 = plfsrf_Colors_R(CByte(z3 * scaleFactor))   'R Wert ist relevant
                    z4 = Faktor * plfsrf_Z_DR(indexY + (j + 1))
                    col4 = plfsrf_Colors_R(CByte(z4 * scaleFactor))   'R Wert ist relevant

                    'Normale des ersten Dreiecks:
                    vx1 = y2 - y1
                    vy1 = z2 - z1
                    vz1 = x2 - x1
                    vx2 = z3 - z1
                    nx1 = vx1 * vx2
                    ny1 = vy1 * vz1
                    nz1 = -vx1 * vz1
                    L1 = Math.Sqrt(nx1 * nx1 + ny1 * ny1 + nz1 * nz1)

                    'Normale des zweiten Dreiecks:
                    vx1 = y1 - y2
                    vy1 = z3 - z4
                    vz1 = x1 - x2
                    vx2 = z2 - z4
                    nx2 = vx1 * vx2
                    ny2 = vy1 * vz1
                    nz2 = -vx1 * vz1
                    L2 = Math.Sqrt(nx2 * nx2 + ny2 * ny2 + nz2 * nz2)

                    ' Each normal is normalised before averaging, so both triangles weigh equally.
                    ' The lengths L1 and L2 are nonzero only when neighbouring X and Y coordinates
                    ' differ.
                    nx = (nx1 / L1 + nx2 / L2) / 2 'Mittelwert je Quad
                    ny = (ny1 / L1 + ny2 / L2) / 2
                    nz = (nz1 / L1 + nz2 / L2) / 2
                    length = Math.Sqrt(nx * nx + ny * ny + nz * nz)
                    nx /= length
                    ny /= length
                    nz /= length

                    'Punkte & Normale gemittelt - Farbe je Punkt:
                    vstruct.x = x1
                    vstruct.y = y1
                    vstruct.z = z1
                    vstruct.col_r = col1
                    vstruct.col_g = col1
                    vstruct.col_b = col1
                    vstruct.col_a = 128
                    nstruct.nx = nx
                    nstruct.ny = ny
                    nstruct.nz = nz
                    plfsrf_VBOVertexData(index_VBO) = vstruct
                    ' The flat quad normal is stored for all four vertices in plfsrf_Normals. The
                    ' smoothing step reads only from this array.
                    plfsrf_Normals(index_VBO) = nstruct
                    index_VBO = index_VBO + 1
                    vstruct.x = x1
                    vstruct.y = y2
                    vstruct.z = z2
                    vstruct.col_r = col2
                    vstruct.col_g = col2
                    vstruct.col_b = col2
                    plfsrf_VBOVertexData(index_VBO) = vstruct
                    plfsrf_Normals(index_VBO) = nstruct
                    index_VBO = index_VBO + 1
                    vstruct.x = x2
                    vstruct.y = y2
                    vstruct.z = z4
                    vstruct.col_r = col4
                    vstruct.col_g = col4
                    vstruct.col_b = col4
                    plfsrf_VBOVertexData(index_VBO) = vstruct
                    plfsrf_Normals(index_VBO) = nstruct
                    index_VBO = index_VBO + 1
                    vstruct.x = x2
                    vstruct.y = y1
                    vstruct.z = z3
                    vstruct.col_r = col3
                    vstruct.col_g = col3
                    vstruct.col_b = col3
                    plfsrf_VBOVertexData(index_VBO) = vstruct
                    plfsrf_Normals(index_VBO) = nstruct
                    index = index + 1
                Next j
                If plfall_bShowProgress Then
                    ' The bar is updated every 100 columns, moving from 80 toward 92 in proportion
                    ' to the cropped column count.
                    If i Mod 100 = 0 Then
                        plfall_Progressbar.Value = 80 + CInt(12 * (i - plfsrf_Planfraesen_CropX0) / (plfsrf_X_X.Length - plfsrf_Planfraesen_CropX0 - plfsrf_Planfraesen_CropX1))
                        VP.Invalidate()
                        Refresh()
                    End If
                End If

            Next i
        End If 'Ende von If bOnlyZCoordinates = True --> In bestehendem VBO werden nur die z-Koordinaten aktualisiert

        'Normale fuer die Ecken jedes Quadrates: Mittelwert der Normalen der angrenzenden Quads
        For i = 0 To iAnzX - 1 + 1 'alle i-Punkte (x-Richtung)
            schritt1 = 4 * (i + 0) * iAnzY   'Start im VBO fuer dieses i
            schritt2 = 4 * (i - 1) * iAnzY   'Start im VBO fuer vorh. i
            ' Column 0 has no previous column, so schritt2 falls back to column 0 itself and m3
            ' and m4 read quads of the same column.
            If i = 0 Then schritt2 = 4 * (i + 0) * iAnzY  'Sonderfall am Anfang

            For j = 0 To iAnzY 'alle j-Punkte (y-Richtung)
                n1 = 4 * (j + 0)   'jedes Quad besteht aus 4 Vertizes
                n2 = 4 * (j - 1)

                'Indexe fuer die Quadrat-Eckpunkte
                m1 = schritt1 + n1
                m2 = schritt1 + n2 + 1
                m3 = schritt2 + n2 + 2
                m4 = schritt2 + n1 + 3

                ' Row 0 has no previous row, so quad (i,0) vertex 0 and quad (i-1,0) vertex 3 are
                ' each counted twice in the division by 4.
                If j = 0 Then 'Sonderfall: am Anfang
                    m1 = schritt1 + n1
                    m2 = schritt1 + n1
                    m3 = schritt2 + n1 + 3
                    m4 = schritt2 + n1 + 3
                End If

                'Normale ist Mittelwert aus 4 Punkt-Normalen:
                nx = (plfsrf_Normals(m1).nx + plfsrf_Normals(m2).nx + plfsrf_Normals(m3).nx + plfsrf_Normals(m4).nx) / 4
                ny = (plfsrf_Normals(m1).ny + plfsrf_Normals(m2).ny + plfsrf_Normals(m3).ny + plfsrf_Normals(m4).ny) / 4
                nz = (plfsrf_Normals(m1).nz + plfsrf_Normals(m2).nz + plfsrf_Normals(m3).nz + plfsrf_Normals(m4).nz) / 4
                'die selbe Normale wird bei jedem Punkt eingesetzt:
                plfsrf_VBOVertexData(m1).nx = nx
                plfsrf_VBOVertexData(m1).ny = ny
                plfsrf_VBOVertexData(m1).nz = nz
                plfsrf_VBOVertexData(m2).nx = nx
                plfsrf_VBOVertexData(m2).ny = ny
                plfsrf_VBOVertexData(m2).nz = nz
                plfsrf_VBOVertexData(m3).nx = nx
                plfsrf_VBOVertexData(m3).ny = ny
                plfsrf_VBOVertexData(m3).nz = nz
                plfsrf_VBOVertexData(m4).nx = nx
                plfsrf_VBOVertexData(m4).ny = ny
                plfsrf_VBOVertexData(m4).nz = nz
            Next j
        Next i

        If plfall_bShowProgress Then
            plfall_Progressbar.Value = 100
            VP.Invalidate()
            Refresh()
        End If

        'Erzeugung der VBO-Wände und des Bodens um das Simulationsmodell
        indexWand = 0

        'Linke_Wand und Rechte_Wand werden über X geführt, Vordere_Wand und Hintere_Wand über Y
        Linke_Wand = New List(Of Point3D)
        Rechte_Wand = New List(Of Point3D)
        Hintere_Wand = New List(Of Point3D)
        Vordere_Wand = New List(Of Point3D)
        Random = New List(Of Point3D)

        ' zMin equals the bounding box minimum, 2 units below the deepest possible height of -D.
        zMin = -plfsrf_iDeformationFactor - 2

        ' Both counts must be positive. Otherwise the wall lists stay empty, the floor is skipped,
        ' and the top edge block below falls through to its Else branch.
        If iAnzX > 0 And iAnzY > 0 Then

            'Vordere_Wand:
            iWand = 0
            ' Each wall list forms a closed loop: a bottom point, the surface points along one
            ' grid edge, the bottom point under the last surface point, then the first bottom
            ' point again. That makes Count = (edge points) + 3. This wall runs along Y at the
            ' first X, using vertex 0 of every column-0 quad plus vertex 1 of the last one.
            Vordere_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand + 0).x, plfsrf_VBOVertexData(iWand + 0).y, zMin))
            For j = 0 To iAnzY - 1 'alle j-Punkte (y-Richtung)
                k = j * 4 + 0
                Vordere_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Next

            k = (iAnzY - 1) * 4 + 1
            Vordere_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Vordere_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))
            Vordere_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand + 0).x, plfsrf_VBOVertexData(iWand + 0).y, zMin))

            'Hintere_Wand:
            iWand = (iAnzX - 1) * iAnzY * 4 + 0 + 3
            Hintere_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand + 0).x, plfsrf_VBOVertexData(iWand + 0).y, zMin))

            For j = 0 To iAnzY - 1 'alle j-Punkte (y-Richtung)
                k = (iAnzX - 1) * iAnzY * 4 + j * 4 + 3
                Hintere_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Next

            k = (iAnzX - 1) * iAnzY * 4 + (iAnzY - 1) * 4 + 2
            Hintere_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Hintere_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))
            Hintere_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand + 0).x, plfsrf_VBOVertexData(iWand + 0).y, zMin))

            'Linke Wand:
            iWand = 0 * (iAnzY - 1) * 4 + 0
            Linke_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand + 0).x, plfsrf_VBOVertexData(iWand + 0).y, zMin))
            For j = 0 To iAnzX - 1 'alle j-Punkte (x-Richtung)
                ' k = 4 * j * iAnzY is vertex 0 of the first quad of column j, so this wall runs
                ' along X at the first Y. Example: iAnzY = 2, j = 2 gives k = 16.
                k = j * (iAnzY - 1) * 4 + j * 4 + 0
                Linke_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Next
            ' This is vertex 3 of the first quad in the last column, the point (last X, first Y).
            k = (iAnzX - 1) * (iAnzY - 1) * 4 + (iAnzX - 1) * 4 + 3
            Linke_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Linke_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))
            Linke_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand + 0).x, plfsrf_VBOVertexData(iWand + 0).y, zMin))

            'Rechte Wand:
            iWand = (iAnzY - 1) * 4 + 1
            Rechte_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand).x, plfsrf_VBOVertexData(iWand).y, zMin))
            For j = 0 To iAnzX - 1 'alle j-Punkte (x-Richtung)
                ' k = 4 * (j*iAnzY + iAnzY - 1) + 1 is vertex 1 of the last quad in column j, the
                ' point (x_j, last Y). Example: iAnzY = 2, j = 1 gives 4 + 4 + 5 = 13 = 4*3 + 1.
                k = (j + 1) * (iAnzY - 1) * 4 + j * 4 + 1
                Rechte_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Next
            ' This is vertex 2 of the very last quad, the point (last X, last Y). Example: iAnzX =
            ' 3, iAnzY = 2 gives 12 + 8 + 2 = 22 = 4*5 + 2.
            k = (iAnzX - 1 + 1) * (iAnzY - 1) * 4 + (iAnzX - 1) * 4 + 2
            Rechte_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, plfsrf_VBOVertexData(k).z))
            Rechte_Wand.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))
            Rechte_Wand.Add(New Point3D(plfsrf_VBOVertexData(iWand).x, plfsrf_VBOVertexData(iWand).y, zMin))

            'Rand für den Boden:
            'erste Ecke:
            k = 0
            ' The floor ring holds the four grid corners at zMin in the order (x0,y0), (x0,yLast),
            ' (xLast,yLast), (xLast,y0), then the first corner again. Only the first four are
            ' written as the floor quad.
            Random.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))

            'zweite Ecke:
            k = (iAnzY - 1) * 4 + 1
            Random.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))

            'dritte Ecke:
            k = (iAnzX - 1 + 1) * (iAnzY - 1) * 4 + (iAnzX - 1) * 4 + 2
            Random.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))

            'vierte Ecke:
            k = (iAnzX - 1) * iAnzY * 4 + 0 + 3
            Random.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))

            'erste Ecke wieder:
            k = 0
            Random.Add(New Point3D(plfsrf_VBOVertexData(k).x, plfsrf_VBOVertexData(k).y, zMin))


            'Hier wird die VBO-Externbox erzeugt:
            Quads_fuer_Waende(index, Vordere_Wand, 4,
                                                      -1, 0, 0,
                                                      zMin)

            Quads_fuer_Waende(index, Hintere_Wand, 4,
                                                      1, 0, 0,
                                                      zMin)

            Quads_fuer_Waende(index, Linke_Wand, 4,
                                                      0, -1, 0,
                                                      zMin)
            Quads_fuer_Waende(index, Rechte_Wand, 4,
                                                      0, 1, 0,
                                                      zMin)

            'Boden als Quad aufzeichnen
            'Punkte und Farbe aufzeichnen:

            vstruct.col_r = plfsrf_MaxColor
            vstruct.col_g = plfsrf_MaxColor
            vstruct.col_b = plfsrf_MaxColor
            vstruct.col_a = 255

            vstruct.nx = 0
            vstruct.ny = 0
            vstruct.nz = -1

            index_VBO = index * 4     'index_VBO enthält die Vertices

            vstruct.x = Random(0).X
            vstruct.y = Random(0).Y
            vstruct.z = Random(0).Z
            plfsrf_VBOVertexData(index_VBO) = vstruct
            index_VBO = index_VBO + 1

            vstruct.x = Random(1).X
            vstruct.y = Random(1).Y
            vstruct.z = Random(1).Z
            plfsrf_VBOVertexData(index_VBO) = vstruct
            index_VBO = index_VBO + 1

            vstruct.x = Random(2).X
            vstruct.y = Random(2).Y
            vstruct.z = Random(2).Z
            plfsrf_VBOVertexData(index_VBO) = vstruct
            index_VBO = index_VBO + 1

            vstruct.x = Random(3).X
            vstruct.y = Random(3).Y
            vstruct.z = Random(3).Z
            plfsrf_VBOVertexData(index_VBO) = vstruct
            index_VBO = index_VBO + 1

        End If

        'Punkte der Oberkanten werden als Verlauf in einem Array gesammelt:
        ReDim plfsrf_Points(0)
        ' Each list holds at least 5 points once built, so this test is true exactly when the wall
        ' block above ran.
        If Vordere_Wand.Count > 3 And Hintere_Wand.Count > 3 And Linke_Wand.Count > 3 And Rechte_Wand.Count > 3 And Random.Count > 3 Then
            ' Each wall contributes its Count - 3 surface points (indices 1 to Count-3), 3 floats
            ' each. Example: iAnzX = 3, iAnzY = 2 gives 6 + 6 + 7 + 7 - 12 = 14 points, or 42
            ' floats. Corner points sit on two walls, so they appear twice.
            ReDim plfsrf_Points((Vordere_Wand.Count + Hintere_Wand.Count + Linke_Wand.Count + Rechte_Wand.Count - 12) * 3 - 1)
            ReDim plfsrf_Points_XYZR((Vordere_Wand.Count + Hintere_Wand.Count + Linke_Wand.Count + Rechte_Wand.Count - 12) * 4 - 1)
            iPoint = 0
            For i = 1 To Vordere_Wand.Count - 3
                plfsrf_Points(iPoint) = Vordere_Wand(i).X
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Vordere_Wand(i).Y
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Vordere_Wand(i).Z
                iPoint = iPoint + 1
            Next

            For i = 1 To Hintere_Wand.Count - 3
                plfsrf_Points(iPoint) = Hintere_Wand(i).X
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Hintere_Wand(i).Y
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Hintere_Wand(i).Z
                iPoint = iPoint + 1
            Next

            For i = 1 To Linke_Wand.Count - 3
                plfsrf_Points(iPoint) = Linke_Wand(i).X
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Linke_Wand(i).Y
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Linke_Wand(i).Z
                iPoint = iPoint + 1
            Next

            For i = 1 To Rechte_Wand.Count - 3
                plfsrf_Points(iPoint) = Rechte_Wand(i).X
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Rechte_Wand(i).Y
                iPoint = iPoint + 1
                plfsrf_Points(iPoint) = Rechte_Wand(i).Z
                iPoint = iPoint + 1
            Next
            ' ---- Anfang: Erweitern des Arrays  um Sensor-Felder
            iXYZR = 0
            ' plfsrf_Points.Length is a multiple of 3, so stepping by 3 up to Length - 2 visits
            ' each point exactly once.
            For i = 0 To plfsrf_Points.Length - 2 Step 3
                plfsrf_Points_XYZR(iXYZR + 0) = plfsrf_Points(i + 0)
                plfsrf_Points_XYZR(iXYZR + 1) = plfsrf_Points(i + 1)
                ' Dividing by Faktor * 65536 turns z back into Z_DR / 65536, which is then scaled
                ' by plfsrf_ZSkalierung and shifted by plfsrf_ZSkalierung_MaxZ. The fourth entry
                ' starts at 0.
                plfsrf_Points_XYZR(iXYZR + 2) = plfsrf_Points(i + 2) / (Faktor * 256 * 256) * plfsrf_ZSkalierung + plfsrf_ZSkalierung_MaxZ
                plfsrf_Points_XYZR(iXYZR + 3) = 0
                iXYZR = iXYZR + 4
            Next i
            ' ---- Ende: Erweitern des Arrays  um Sensor-Felder

            'Umrisslinien der Wände:
            ReDim plfsrf_VBOOutlines((Vordere_Wand.Count + Hintere_Wand.Count + Linke_Wand.Count + Rechte_Wand.Count - 4) * 6 - 1)
            iOutline = 0
            For i = 0 To Vordere_Wand.Count - 2
                plfsrf_VBOOutlines(iOutline + 0) = Vordere_Wand(i).X
                plfsrf_VBOOutlines(iOutline + 1) = Vordere_Wand(i).Y
                plfsrf_VBOOutlines(iOutline + 2) = Vordere_Wand(i).Z
                plfsrf_VBOOutlines(iOutline + 3) = Vordere_Wand(i + 1).X
                plfsrf_VBOOutlines(iOutline + 4) = Vordere_Wand(i + 1).Y
                plfsrf_VBOOutlines(iOutline + 5) = Vordere_Wand(i + 1).Z
                iOutline = iOutline + 6
            Next

            For i = 0 To Hintere_Wand.Count - 2
                plfsrf_VBOOutlines(iOutline + 0) = Hintere_Wand(i).X
                plfsrf_VBOOutlines(iOutline + 1) = Hintere_Wand(i).Y
                plfsrf_VBOOutlines(iOutline + 2) = Hintere_Wand(i).Z
                plfsrf_VBOOutlines(iOutline + 3) = Hintere_Wand(i + 1).X
                plfsrf_VBOOutlines(iOutline + 4) = Hintere_Wand(i + 1).Y
                plfsrf_VBOOutlines(iOutline + 5) = Hintere_Wand(i + 1).Z
                iOutline = iOutline + 6
            Next

            For i = 0 To Linke_Wand.Count - 2
                plfsrf_VBOOutlines(iOutline + 0) = Linke_Wand(i).X
                plfsrf_VBOOutlines(iOutline + 1) = Linke_Wand(i).Y
                plfsrf_VBOOutlines(iOutline + 2) = Linke_Wand(i).Z
                plfsrf_VBOOutlines(iOutline + 3) = Linke_Wand(i + 1).X
                plfsrf_VBOOutlines(iOutline + 4) = Linke_Wand(i + 1).Y
                plfsrf_VBOOutlines(iOutline + 5) = Linke_Wand(i + 1).Z
                iOutline = iOutline + 6
            Next

            For i = 0 To Rechte_Wand.Count - 2
                plfsrf_VBOOutlines(iOutline + 0) = Rechte_Wand(i).X
                plfsrf_VBOOutlines(iOutline + 1) = Rechte_Wand(i).Y
                plfsrf_VBOOutlines(iOutline + 2) = Rechte_Wand(i).Z
                plfsrf_VBOOutlines(iOutline + 3) = Rechte_Wand(i + 1).X
                plfsrf_VBOOutlines(iOutline + 4) = Rechte_Wand(i + 1).Y
                plfsrf_VBOOutlines(iOutline + 5) = Rechte_Wand(i + 1).Z
                iOutline = iOutline + 6
            Next
        Else
            ' Without walls the previous outline array keeps its size but is zeroed.
            For i = 0 To plfsrf_VBOOutlines.Length - 1
                plfsrf_VBOOutlines(i) = 0
            Next
        End If

        'Damit beim Zusammenfügen ein vordefinierter Regler nicht wieder auf 0 gestellt wird:
        If plfsrf_isAnimation And plfsrf_bAnimationControl And plfsrf_AnzahlSchneiden > 0 And plfsrf_AnzahlSchneidenpunkte > 0 Then
            plfsrf_Linien_und_Kraefte_zeichnen(True)
        End If


        ' The entity list is cleared and then refilled in a fixed order, because the visibility
        ' code below addresses entities by position.
        VP.Clear()

        plfsrf_VBO.UpdateBoundingBox(Nothing)
        ' The VBO entity is marked for no regeneration or compilation, lightweight and not
        ' selectable before being re-added.
        plfsrf_VBO.RegenMode = regenType.DoNotRegenAndCompile
        plfsrf_VBO.LightWeight = True
        plfsrf_VBO.Selectable = False

        'Entitäten erzeugen und aufzeichnen
        Dim SRFOutlines As New Module2.SRFOutlines
        Dim SRFUndeformedLines As New Module2.SRFUndeformedLines
        Dim SRFDeformedLines As New Module2.SRFDeformedLines
        Dim SRFScaleX As New Module2.SRFScaleX
        Dim SRFScaleY As New Module2.SRFScaleY
        Dim SRFForces As New Module2.SRFForces

        SRFOutlines.Selectable = False
        SRFUndeformedLines.Selectable = False
        SRFDeformedLines.Selectable = False
        SRFScaleX.Selectable = False
        SRFScaleY.Selectable = False
        SRFForces.Selectable = False


        ' The resulting positions are 0 VBO, 1 outlines, 2 undeformed lines, 3 deformed lines, 4
        ' and 5 scales, 6 forces. The indices 2, 3 and 6 used below rely on this order.
        VP.Entities.Add(plfsrf_VBO)
        VP.Entities.Add(SRFOutlines)
        VP.Entities.Add(SRFUndeformedLines)
        VP.Entities.Add(SRFDeformedLines)
        VP.Entities.Add(SRFScaleX)
        VP.Entities.Add(SRFScaleY)
        VP.Entities.Add(SRFForces)

        '---- Anfang: Zeigen/Verstecken der unverformten/verformten Lage und der Kräfte -----
        If plfsrf_isAnimation And plfsrf_bAnimationControl Then
            'unverformte Lage des Werkzeugs:
            If plfsrf_ShowUndeformedTool Then
                ' After the seven Add calls the Count guards are always met.
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = False
            End If
            'verformte Lage des Werkzeugs:
            If plfsrf_ShowDeformedTool Then
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = True
            Else
                If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = False
            End If

            'Kräfte:
            If VP.Entities.Count >= 7 Then VP.Entities(6).Visible = True
        Else
            If VP.Entities.Count >= 4 Then
                VP.Entities(2).Visible = False
                VP.Entities(3).Visible = False
            End If
            If VP.Entities.Count >= 7 Then VP.Entities(6).Visible = False
        End If
        '---- Ende: Zeigen/Verstecken der unverformten/verformten Lage und der Kräfte -----


        'Rulers abhängig von bAnimationControl setzen.
        If plfsrf_bAnimationControl Then
            plfsrf_Visibility_Rulers(False)
        Else
            plfsrf_Visibility_Rulers(True)
        End If

        ' True is returned once the buffers, outlines and entity list have been rebuilt.
        Return True

    End Function
#End Region

End Class
