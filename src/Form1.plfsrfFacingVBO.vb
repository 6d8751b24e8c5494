' Builds the vertex data for a faced turning part shown as a solid ring. The ring has a top
' surface whose height and grey value come from a radius-by-angle depth grid, an inner wall, an
' outer wall and a flat bottom. When only part of the angle table is shown, two flat cut faces are
' added as well. One method does all of this on shared form fields: it reads the radii, the cosine
' and sine tables and the depth grid, and fills the vertex, normal, line index, outline and
' cut-point arrays. It then rebuilds the viewport's entity list. Quads are written four vertices
' at a time in a fixed order (surface bands, inner wall, outer wall, bottom, cut faces), and later
' steps find earlier vertices by index arithmetic on that layout.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Math
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Trimming
Partial Public Class Form1
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns False only when the vertex arrays cannot be allocated, after showing a message and
	''' hiding the progress bar; otherwise it fills the arrays, rebuilds the viewport entities and
	''' returns True. plfsrf_Z_DR must hold one row of plfsrf_Y_TH.Length depth values per radius in
	''' plfsrf_X_X, and the cosine and sine tables must reach at least the last angle index used.
	''' </summary>
	Public Function plfsrf_CreateVBO_Plandrehen() As Boolean
		' The progress bar starts this stage at 80 and the viewport and form are repainted so the
		' value shows during the long loops below.
		If plfall_bShowProgress Then plfall_Progressbar.Value = 80 : VP.Invalidate() : Me.Refresh()

		Dim col_index As Byte
		Dim col_index2 As Byte
		Dim col_index3 As Byte
		Dim col_index4 As Byte
		Dim dMinZ As Double = +1.0E+20
		Dim dMaxZ As Double = -1.0E+20
		Dim r As Single
		Dim i, j, java, javb, k As Integer
		Dim iAnzahlX, iAnzahlTH, iAnzahlWandlinien, iVBOSize, iDaten, iOhneWand As Integer

		' Scans all radii for the smallest and largest; with an empty array both keep their
		' ±1.0E+20 start values and carry them into the diameters below.
		For i = 0 To plfsrf_X_X.Length - 1
			If plfsrf_X_X(i) > dMaxZ Then dMaxZ = plfsrf_X_X(i)
			If plfsrf_X_X(i) < dMinZ Then dMinZ = plfsrf_X_X(i)
		Next i

		' Radii are doubled into diameters: the largest radius gives both the turning and the
		' outer diameter, the smallest the inner one, e.g. radii 5 to 40 give 10 and 80.
		plfsrf_Runddrehen_Durchmesser = dMaxZ * 2.0
		plfsrf_Aussendurchmesser = dMaxZ * 2.0
		plfsrf_Innendurchmesser = dMinZ * 2.0

		' The X/Y box is a square centred on the axis with half-width largest radius times
		' plfsrf_BoundingBoxFactor, so it encloses the whole circle even when only part of it is
		' drawn.
		plfsrf_BoundingBox_min.Y = -dMaxZ * plfsrf_BoundingBoxFactor
		plfsrf_BoundingBox_max.Y = dMaxZ * plfsrf_BoundingBoxFactor
		plfsrf_BoundingBox_min.X = -dMaxZ * plfsrf_BoundingBoxFactor
		plfsrf_BoundingBox_max.X = dMaxZ * plfsrf_BoundingBoxFactor

		r = (CSng(plfsrf_iDeformationFactor))										'!!! notwendig, sonst overflow
		' The base level r works out to f * 65536 - 3, with f as computed further down, i.e. 3
		' units below the z that a raw depth of 65536 would reach. It is the z of the wall
		' bottoms, the bottom face and the cut faces' lower edges. Example: scaling 1000 and
		' deformation factor 100 give r = 97.
		r = r * plfsrf_ZSkalierung / 1000.0F - 3.0F
		plfsrf_BoundingBox_min.Z = r
		plfsrf_BoundingBox_max.Z = 0.0

		'from the imported XZR Values the corresponding starting and ending values of theta are searched -----------------
		Select Case plfsrf_Drehen_Winkeldarstellung
			' Angle indices used run from jStart to jEnde - 1; with 360 angle values this case
			' uses 0 to 180, the first 181 entries of the table.
			Case 2						'Single plan ----------------------------------------------------------------------
				plfsrf_Drehen_jStart = 0
				plfsrf_Drehen_jEnde = (plfsrf_Y_TH.Length \ 2) + 1

			' With 360 values this picks indices 90 to 270, the middle half of the table; like
			' case 2 it is treated as a cut view further down because the range is not the whole
			' table.
			Case 1					'Schnittdarstellung ---------------------------------------------------------------------
				plfsrf_Drehen_jStart = 1 * (plfsrf_Y_TH.Length \ 4)
				plfsrf_Drehen_jEnde = 3 * (plfsrf_Y_TH.Length \ 4) + 1

			' Whole table, 0 to 359; the last angle is later joined back to index 0 to close the
			' ring.
			Case Else								'Complete --------------------------------------------------------------------
				plfsrf_Drehen_jStart = 0
				plfsrf_Drehen_jEnde = plfsrf_Y_TH.Length

		End Select

		'------------------------------------------------------- Daten anpassen !!!
		Dim vertex As plfsrf_Vertex = Nothing
		Dim normal As plfsrf_Normal = Nothing

		'Vorbereitung ----------------------------------------------------------------------------------------------
		iAnzahlX = plfsrf_X_X.Length - 1											'Radius Linien ohne Wand
		' Example with 101 radii and the full 360-value table: iAnzahlX = 100 bands, iAnzahlTH =
		' 359 angle steps, iVBOSize = 100 * 360 = 36000 surface quads, since every band carries
		' one extra quad (closing quad or zero quad) after its iAnzahlTH regular ones.
		iAnzahlTH = (plfsrf_Drehen_jEnde - plfsrf_Drehen_jStart - 1)						'Theta Linien ohne Wand
		iAnzahlWandlinien = iAnzahlX + 0											'Wand Linien !!!
		iVBOSize = iAnzahlWandlinien * (iAnzahlTH + 1)										'Quadrate die der VBO Körper ja benötigt

		plfsrf_iQuadsWithoutWalls = iVBOSize
		' Four entries per surface quad, plus one spare from ReDim's upper bound. Taken two at a
		' time, they pair corner 0 with corner 1 (the edge along the angle at the inner radius)
		' and corner 1 with corner 2 (the radial edge), so the quads together trace the grid
		' lines.
		ReDim plfsrf_LineIndices(plfsrf_iQuadsWithoutWalls * 4)

		For i = 0 To plfsrf_iQuadsWithoutWalls - 1
			plfsrf_LineIndices(i * 4 + 0) = i * 4 + 0										'line 0
			plfsrf_LineIndices(i * 4 + 1) = i * 4 + 1										'line 1
			plfsrf_LineIndices(i * 4 + 2) = i * 4 + 1										'line 2
			plfsrf_LineIndices(i * 4 + 3) = i * 4 + 2										'line 3
		Next i

		'VBO Vertexdaten Vorbereitung -------------------------------------------------------------------------------
		If plfsrf_Drehen_jStart = 0 And plfsrf_Drehen_jEnde = plfsrf_Y_TH.Length Then			'no cut surface
			plfsrf_Drehen_Schnittdarstellung = False
			' iDaten counts quads beyond the surface: one ring of iAnzahlTH + 1 quads each for the
			' inner wall, the outer wall and the bottom.
			iDaten = (iAnzahlTH + 1) * 3													'bottom 0 - 2 - 3 
			iOhneWand = 0															'anfang bei Wand

		Else																'cut surface
			plfsrf_Drehen_Schnittdarstellung = True
			' The cut view adds about two quads per band for the start and end cut faces. Example,
			' case 1 with 101 radii and 360 angles: iDaten = 181 * 3 + 99 * 2 = 741, and the loops
			' below fill 18100 + 3 * 180 + 2 * 100 = 18840 quads, one fewer than the 18841
			' reserved.
			iDaten = (iAnzahlTH + 1) * 3 + (iAnzahlWandlinien - 1) * 2						'bottom 0 - 2 - 3 Wand
			' iOhneWand = 1 makes the wall and bottom loops stop one quad early, leaving out the
			' zero quad that ends each band in the cut view.
			iOhneWand = 1															'ohne Wand (!!! ohne die beiden Wandlinien nomal berechnet werden) zuerst vorderes Anfangsdreieck

		End If

		' Arrays are reallocated only when the size changes; at an equal size they keep their
		' previous contents and only the entries written below change. plfsrf_Normals and the copy
		' array are sized like the vertex array.
		If UBound(plfsrf_VBOVertexData) <> 4 * (iVBOSize + iDaten) Then
			Try
				' Upper bound is four vertices per quad, plus the one spare element ReDim adds;
				' full view example: 4 * (36000 + 1080) = 148320.
				ReDim plfsrf_VBOVertexData(4 * (iVBOSize + iDaten))
				ReDim plfsrf_VBOVertexData_CopyArray(4 * (iVBOSize + iDaten))
				ReDim plfsrf_Normals(4 * (iVBOSize + iDaten))
			Catch ex As Exception

				' On an allocation exception, the vertex array shrinks to one element and a
				' message in the current language suggests opening the file at reduced resolution.
				' The progress bar is hidden, and False tells the caller nothing was built; the
				' viewport entities stay as they were.
				ReDim plfsrf_VBOVertexData(0)
				Dim strMsg As String
				If plfall_iLanguage = eLanguage.Deutsch Then

					strMsg = "Der vorhandene Speicher reicht zum Öffnen der Datei nicht aus." _
					+ ControlChars.NewLine _
					+ ControlChars.NewLine _
					+ "Die Datei kann eventuell mit verringerter Auflösung erfolgreich" _
					+ ControlChars.NewLine _
					+ "angezeigt werden. Öffnen > Dateityp: " _
					+ ControlChars.NewLine _
					+ ControlChars.NewLine _
					+ """renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/2 Auflösung"" oder" _
					+ ControlChars.NewLine _
					+ """renlania/VIEW Zerspansimulation (*.plfsrf) mit 1/4 Auflösung""" & ControlChars.NewLine

				Else
					strMsg = "Insufficient memory to open the file." _
					+ ControlChars.NewLine _
					+ ControlChars.NewLine _
					+ "The file may successfully be opened with a reduced resolution." _
					+ ControlChars.NewLine _
					+ "Open > File Type: " _
					+ ControlChars.NewLine _
					+ ControlChars.NewLine _
					+ """renlania/VIEW Machining Simulation (*.plfsrf) with 1/2 resolution"" or" _
					+ ControlChars.NewLine _
					+ """renlania/VIEW Machining Simulation (*.plfsrf) with 1/4 resolution""" & ControlChars.NewLine

				End If
				MsgBox(strMsg, MsgBoxStyle.Exclamation, Me.synoBex)
				plfall_Progressbar.Visible = False
				Return False
			End Try
		End If
		' Records the full vertex array length, spare element included.
		plfsrf_Drehen_VBOLength_notcut = plfsrf_VBOVertexData.Length

		'Vorbereitungen ---------------------------------------------------------------------------------------------
		'Zukünftige Daten verteilen -------------------------------------------------------------------------------------------
		Dim f As Single
		Dim fContrast As Single
		' f scales raw depths to display z. fContrast is chosen so that a * fContrast equals raw *
		' 255 / 65536, an index 0 to 255 for raw values 0 to 65535, whatever the scaling. Example:
		' scaling 1000, factor 100 give f ≈ 0.001526; raw 32768 becomes z = 50 and index 127.5,
		' which CByte rounds to 128.
		f = CSng(plfsrf_ZSkalierung / 1000.0F * plfsrf_iDeformationFactor / 65536)
		' A zero f would make the division infinite, so the contrast becomes 0 and every colour
		' lookup uses entry 0.
		If f = 0.0 Then
			fContrast = 0.0
		Else
			fContrast = (255.0 / 65536.0) / f
		End If

		' Outline line count: two lines (top and bottom edge) per quad of the inner and outer
		' wall, plus in the cut view three closing lines and one line per band on each cut face.
		' For the case 1 example the loops write 4 * 180 + 2 * (3 + 100) = 926 lines, exactly the
		' 4 * 181 + 4 + 2 * 99 reserved.
		iDaten = (iAnzahlTH + 1) * 2
		iDaten = iDaten + (iAnzahlTH + 1) * 2									'Ursprüngliche Seiten wieder anlegen (Oberer und unterer Ring)
		If plfsrf_Drehen_Schnittdarstellung = True Then
			iDaten = iDaten + 4												'Wie oben (3 Dreiecke für Anfang und Ende)
			iDaten = iDaten + (iAnzahlWandlinien - 1) * 2									'Innere Linien
			' One point per radius on each of the two cut faces, as xyz in plfsrf_Points and as
			' four values in plfsrf_Points_XYZR; without a cut both get a single element.
			ReDim plfsrf_Points((iAnzahlX + 1) * 3 * 2 - 1)									'Punkte der Linien
			ReDim plfsrf_Points_XYZR((iAnzahlX + 1) * 4 * 2 - 1)

		Else
			ReDim plfsrf_Points(0)
			ReDim plfsrf_Points_XYZR(0)

		End If

		' Six Singles per line: start and end point, each x, y, z.
		ReDim plfsrf_VBOOutlines(iDaten * 6 - 1)											'*2 für Start und Endpunkt * 3 für xyz

		'Indexe initialisieren für das Abtragen:---------------------------------------------------------------------------
		Dim z_array_MaxIndex As Integer

		' Row stride of plfsrf_Z_DR: the depth for radius i and angle js sits at i *
		' plfsrf_Y_TH.Length + js.
		z_array_MaxIndex = plfsrf_Y_TH.Length												'Parameter neu einsetzen

		Dim ThetaStart, ThetaEnde, K1, K2 As Integer

		ThetaStart = plfsrf_Drehen_jStart
		' ThetaEnde is jEnde - 2 because each quad also reads angle js + 1, which then ends at
		' jEnde - 1, the last index in range.
		ThetaEnde = plfsrf_Drehen_jEnde - 1 - 1
		Dim iVBOIndexStart, iVBOIndexEnde As Integer
		iVBOIndexStart = 0
		' The last radius is reached only as the outer edge i + 1 of the last band.
		iVBOIndexEnde = plfsrf_X_X.Length - 1 - 1

		k = 0
		Dim js As Integer
		Dim a, b, c, d As Single
		Dim x0, y0, z0, x1, y1, z1, x2, y2, z2, x3, y3, z3 As Single
		Dim iVBOOutlinesIndex As Integer
		iVBOOutlinesIndex = 0
		' Surface pass: quad (band i, step n) lands at quad index i * (iAnzahlTH + 1) + n through
		' the running counter k, the layout the smoothing, wall, bottom and cut-face loops below
		' rely on.
		For i = iVBOIndexStart To iVBOIndexEnde

			j = (i + 0) * z_array_MaxIndex
			K1 = (i + 1) * z_array_MaxIndex

			For js = ThetaStart To ThetaEnde						'zweite bis vorletzte Linie

				' Corner order of every surface quad: 0 = (inner radius, this angle), 1 = (inner,
				' next angle), 2 = (outer, next angle), 3 = (outer, this angle).
				K2 = k * 4 + 0										'Vertex Index [!]  

				' Each corner's z is its scaled depth and its grey value the colour table entry
				' picked by that depth. CByte rounds the index and throws OverflowException
				' outside -0.5 to 255.5, i.e. for raw values below about -128 or above about
				' 65664.
				a = f * plfsrf_Z_DR(j + (js + 0))
				col_index = plfsrf_Colors_R(CByte(a * fContrast))

				b = f * plfsrf_Z_DR(j + (js + 1))
				col_index2 = plfsrf_Colors_R(CByte(b * fContrast))

				c = f * plfsrf_Z_DR(K1 + (js + 1))
				col_index3 = plfsrf_Colors_R(CByte(c * fContrast))

				d = f * plfsrf_Z_DR(K1 + (js + 0))
				col_index4 = plfsrf_Colors_R(CByte(d * fContrast))

				' Corners are placed from the radius and the cosine and sine of the angle index,
				' so x and y depend only on the grid and z only on the depth.
				x0 = plfsrf_X_X(i + 0) * plfsrf_COS_TH(js + 0)
				y0 = plfsrf_X_X(i + 0) * plfsrf_SIN_TH(js + 0)
				z0 = a

				x1 = plfsrf_X_X(i + 0) * plfsrf_COS_TH(js + 1)
				y1 = plfsrf_X_X(i + 0) * plfsrf_SIN_TH(js + 1)
				z1 = b

				x2 = plfsrf_X_X(i + 1) * plfsrf_COS_TH(js + 1)
				y2 = plfsrf_X_X(i + 1) * plfsrf_SIN_TH(js + 1)
				z2 = c

				x3 = plfsrf_X_X(i + 1) * plfsrf_COS_TH(js + 0)
				y3 = plfsrf_X_X(i + 1) * plfsrf_SIN_TH(js + 0)
				z3 = d

				' Normal from the triangles 0-1-2 and 0-1-3: each cross product is normalised, the
				' two are averaged, and the result is normalised again. Example: a flat quad with
				' radii 1 and 2 at angles 0 and 90 degrees gives (0,0,-1) from both triangles, the
				' same direction the bottom face uses.
				Dim tmp_x1_x0 As Single = x1 - x0
				Dim tmp_y1_y0 As Single = y1 - y0
				Dim tmp_z1_z0 As Single = z1 - z0
				Dim tmp_x2_x0 As Single = x2 - x0
				Dim tmp_y2_y0 As Single = y2 - y0
				Dim tmp_z2_z0 As Single = z2 - z0

				Dim _tempNormalX As Single = tmp_y1_y0 * tmp_z2_z0 - tmp_z1_z0 * tmp_y2_y0
				Dim _tempNormalY As Single = tmp_z1_z0 * tmp_x2_x0 - tmp_x1_x0 * tmp_z2_z0
				Dim _tempNormalZ As Single = tmp_x1_x0 * tmp_y2_y0 - tmp_y1_y0 * tmp_x2_x0
				' If a triangle has zero area, e.g. at radius 0 where corners 0 and 1 coincide,
				' this length is 0 and the Single divisions below give NaN.
				Dim _tempNormal As Single = CSng(Sqrt(_tempNormalX * _tempNormalX + _tempNormalY * _tempNormalY + _tempNormalZ * _tempNormalZ))
				tmp_x1_x0 = x1 - x0
				tmp_y1_y0 = y1 - y0
				tmp_z1_z0 = z1 - z0
				Dim tmp_x3_x0 As Single = x3 - x0
				Dim tmp_y3_y0 As Single = y3 - y0
				Dim tmp_z3_z0 As Single = z3 - z0

				Dim _tempNormalX2 As Single = tmp_y1_y0 * tmp_z3_z0 - tmp_z1_z0 * tmp_y3_y0
				Dim _tempNormalY2 As Single = tmp_z1_z0 * tmp_x3_x0 - tmp_x1_x0 * tmp_z3_z0
				Dim _tempNormalZ2 As Single = tmp_x1_x0 * tmp_y3_y0 - tmp_y1_y0 * tmp_x3_x0
				Dim _tempNormal2 As Single = CSng(Sqrt(_tempNormalX2 * _tempNormalX2 + _tempNormalY2 * _tempNormalY2 + _tempNormalZ2 * _tempNormalZ2))

				Dim _avgNormalX As Single = (_tempNormalX / _tempNormal + _tempNormalX2 / _tempNormal2) / 2.0
				Dim _avgNormalY As Single = (_tempNormalY / _tempNormal + _tempNormalY2 / _tempNormal2) / 2.0
				Dim _avgNormalZ As Single = (_tempNormalZ / _tempNormal + _tempNormalZ2 / _tempNormal2) / 2.0

				'center normal
				Dim finalnormal As Single = CSng(Sqrt(_avgNormalX * _avgNormalX + _avgNormalY * _avgNormalY + _avgNormalZ * _avgNormalZ))
				_avgNormalX /= finalnormal
				_avgNormalY /= finalnormal
				_avgNormalZ /= finalnormal

				' All four corners get the quad normal in plfsrf_Normals; the vertex's own nx, ny,
				' nz are set later by the smoothing pass from these values.
				plfsrf_VBOVertexData(K2).x = x0
				plfsrf_VBOVertexData(K2).y = y0
				plfsrf_VBOVertexData(K2).z = z0

				plfsrf_VBOVertexData(K2).col_r = col_index			'01
				plfsrf_VBOVertexData(K2).col_g = col_index			'01
				plfsrf_VBOVertexData(K2).col_b = col_index			'01
				plfsrf_Normals(K2).nx = _avgNormalX
				plfsrf_Normals(K2).ny = _avgNormalY
				plfsrf_Normals(K2).nz = _avgNormalZ

				K2 = (k * 4) + 1

				plfsrf_VBOVertexData(K2).x = x1
				plfsrf_VBOVertexData(K2).y = y1
				plfsrf_VBOVertexData(K2).z = z1

				plfsrf_VBOVertexData(K2).col_r = col_index2			'11
				plfsrf_VBOVertexData(K2).col_g = col_index2			'11
				plfsrf_VBOVertexData(K2).col_b = col_index2			'11
				plfsrf_Normals(K2).nx = _avgNormalX
				plfsrf_Normals(K2).ny = _avgNormalY
				plfsrf_Normals(K2).nz = _avgNormalZ

				K2 = (k * 4) + 2

				plfsrf_VBOVertexData(K2).x = x2
				plfsrf_VBOVertexData(K2).y = y2
				plfsrf_VBOVertexData(K2).z = z2

				plfsrf_VBOVertexData(K2).col_r = col_index3			'12
				plfsrf_VBOVertexData(K2).col_g = col_index3			'12
				plfsrf_VBOVertexData(K2).col_b = col_index3			'12
				plfsrf_Normals(K2).nx = _avgNormalX
				plfsrf_Normals(K2).ny = _avgNormalY
				plfsrf_Normals(K2).nz = _avgNormalZ

				K2 = (k * 4) + 3

				plfsrf_VBOVertexData(K2).x = x3
				plfsrf_VBOVertexData(K2).y = y3
				plfsrf_VBOVertexData(K2).z = z3

				plfsrf_VBOVertexData(K2).col_r = col_index4			'10
				plfsrf_VBOVertexData(K2).col_g = col_index4			'10
				plfsrf_VBOVertexData(K2).col_b = col_index4			'10
				plfsrf_Normals(K2).nx = _avgNormalX
				plfsrf_Normals(K2).ny = _avgNormalY
				plfsrf_Normals(K2).nz = _avgNormalZ

				k = k + 1
			Next js

			' Uncut view: one more quad per band joins the last angle index back to the first and
			' closes the ring; corners 0 and 3 use the last angle and 1 and 2 the first, keeping
			' the regular corner order.
			If plfsrf_Drehen_Schnittdarstellung = False Then							'we need to draw the last theta line for complete plan into the VBO

				j = (i + 0) * z_array_MaxIndex
				K1 = (i + 1) * z_array_MaxIndex

				K2 = k * 4 + 0										'Vertex Index [!]  

				' ThetaEnde + 1 is the last angle index of the table here, ThetaStart is 0.
				a = f * plfsrf_Z_DR(j + (ThetaEnde + 1))
				col_index = plfsrf_Colors_R(CByte(a * fContrast))

				b = f * plfsrf_Z_DR(j + (ThetaStart))
				col_index2 = plfsrf_Colors_R(CByte(b * fContrast))

				c = f * plfsrf_Z_DR(K1 + (ThetaStart))
				col_index3 = plfsrf_Colors_R(CByte(c * fContrast))

				d = f * plfsrf_Z_DR(K1 + (ThetaEnde + 1))
				col_index4 = plfsrf_Colors_R(CByte(d * fContrast))

				x0 = plfsrf_X_X(i + 0) * plfsrf_COS_TH(ThetaEnde + 1)
				y0 = plfsrf_X_X(i + 0) * plfsrf_SIN_TH(ThetaEnde + 1)
				z0 = a

				x1 = plfsrf_X_X(i + 0) * plfsrf_COS_TH(ThetaStart)
				y1 = plfsrf_X_X(i + 0) * plfsrf_SIN_TH(ThetaStart)
				z1 = b

				x2 = plfsrf_X_X(i + 1) * plfsrf_COS_TH(ThetaStart)
				y2 = plfsrf_X_X(i + 1) * plfsrf_SIN_TH(ThetaStart)
				z2 = c

				x3 = plfsrf_X_X(i + 1) * plfsrf_COS_TH(ThetaEnde + 1)
				y3 = plfsrf_X_X(i + 1) * plfsrf_SIN_TH(ThetaEnde + 1)
				z3 = d

				Dim tmp_x1_x0 As Single = x1 - x0
				Dim tmp_y1_y0 As Single = y1 - y0
				Dim tmp_z1_z0 As Single = z1 - z0
				Dim tmp_x2_x0 As Single = x2 - x0
				Dim tmp_y2_y0 As Single = y2 - y0
				Dim tmp_z2_z0 As Single = z2 - z0

				Dim _tempNormalX As Single = tmp_y1_y0 * tmp_z2_z0 - tmp_z1_z0 * tmp_y2_y0
				Dim _tempNormalY As Single = tmp_z1_z0 * tmp_x2_x0 - tmp_x1_x0 * tmp_z2_z0
				Dim _tempNormalZ As Single = tmp_x1_x0 * tmp_y2_y0 - tmp_y1_y0 * tmp_x2_x0
				Dim _tempNormal As Single = CSng(Sqrt(_tempNormalX * _tempNormalX + _tempNormalY * _tempNormalY + _tempNormalZ * _tempNormalZ))
				tmp_x1_x0 = x1 - x0
				tmp_y1_y0 = y1 - y0
				tmp_z1_z0 = z1 - z0
				Dim tmp_x3_x0 As Single = x3 - x0
				Dim tmp_y3_y0 As Single = y3 - y0
				Dim tmp_z3_z0 As Single = z3 - z0

				Dim _tempNormalX2 As Single = tmp_y1_y0 * tmp_z3_z0 - tmp_z1_z0 * tmp_y3_y0
				Dim _tempNormalY2 As Single = tmp_z1_z0 * tmp_x3_x0 - tmp_x1_x0 * tmp_z3_z0
				Dim _tempNormalZ2 As Single = tmp_x1_x0 * tmp_y3_y0 - tmp_y1_y0 * tmp_x3_x0
				Dim _tempNormal2 As Single = CSng(Sqrt(_tempNormalX2 * _tempNormalX2 + _tempNormalY2 * _tempNormalY2 + _tempNormalZ2 * _tempNormalZ2))

				Dim _avgNormalX As Single = (_tempNormalX / _tempNormal + _tempNormalX2 / _tempNormal2) / 2.0
				Dim _avgNormalY As Single = (_tempNormalY / _tempNormal + _tempNormalY2 / _tempNormal2) / 2.0
				Dim _avgNormalZ As Single = (_tempNormalZ / _tempNormal + _tempNormalZ2 / _tempNormal2) / 2.0

				'center normal
				Dim finalnormal As Single = CSng(Sqrt(_avgNormalX * _avgNormalX + _avgNormalY * _avgNormalY + _avgNormalZ * _avgNormalZ))
				_avgNormalX /= finalnormal
				_avgNormalY /= finalnormal
				_avgNormalZ /= finalnormal

				' Unlike the regular quads, this one is written through the vertex and normal
				' variables, and all four corners share one normal.
				vertex.x = x0
				vertex.y = y0
				vertex.z = z0

				vertex.col_r = col_index			'01
				vertex.col_g = col_index			'01
				vertex.col_b = col_index			'01
				normal.nx = _avgNormalX
				normal.ny = _avgNormalY
				normal.nz = _avgNormalZ

				K2 = (k * 4) + 0
				plfsrf_VBOVertexData(K2) = vertex
				plfsrf_Normals(K2) = normal

				K2 = (k * 4) + 1

				vertex.x = x1
				vertex.y = y1
				vertex.z = z1

				vertex.col_r = col_index2			'11
				vertex.col_g = col_index2			'11
				vertex.col_b = col_index2			'11

				plfsrf_VBOVertexData(K2) = vertex
				plfsrf_Normals(K2) = normal

				K2 = (k * 4) + 2

				vertex.x = x2
				vertex.y = y2
				vertex.z = z2

				vertex.col_r = col_index3			'12
				vertex.col_g = col_index3			'12
				vertex.col_b = col_index3			'12
				plfsrf_VBOVertexData(K2) = vertex
				plfsrf_Normals(K2) = normal

				K2 = (k * 4) + 3

				vertex.x = x3
				vertex.y = y3
				vertex.z = z3

				vertex.col_r = col_index4			'10
				vertex.col_g = col_index4			'10
				vertex.col_b = col_index4			'10

				plfsrf_VBOVertexData(K2) = vertex
				plfsrf_Normals(K2) = normal

				k = k + 1
			Else										'we look only at the points of the theta lines, as we cut into the workpiece
				' Cut view: the band's extra quad is four vertices at the origin, a zero-area quad
				' that keeps every band at iAnzahlTH + 1 quads so the index arithmetic below holds
				' in both views.
				K2 = k * 4												'Vertex Index [!]  
				vertex.x = 0.0
				vertex.y = 0.0
				vertex.z = 0.0
				plfsrf_VBOVertexData(K2 + 0) = vertex
				plfsrf_VBOVertexData(K2 + 1) = vertex
				plfsrf_VBOVertexData(K2 + 2) = vertex
				plfsrf_VBOVertexData(K2 + 3) = vertex
				k = k + 1
			End If

			'Progressbar dependent from X loop
			If plfall_bShowProgress Then
				' Every 100th radius, the bar moves between 80 and 92 in proportion to the radius
				' index.
				If i Mod 100 = 0 Then
					plfall_Progressbar.Value = 80 + CInt(12.0 * (i - iVBOIndexStart) / (iVBOIndexEnde - iVBOIndexStart))
					VP.Invalidate() : Me.Refresh()
				End If
			End If

		Next i
		'Kopieren und Glätten...... ---------------------------------------------------
		For i = 0 To iAnzahlX - 1
			' Smoothing pass: grid point (radius i + 1, angle js + 1) is shared by four quads, as
			' corner 2 of (i, js), corner 3 of (i, js + 1), corner 0 of (i + 1, js + 1) and corner
			' 1 of (i + 1, js). Their stored quad normals are summed, divided by 4 and written to
			' all four vertices.
			For js = 0 To iAnzahlTH

				'Geklautes dreieck davor sichern
				java = (i + 0) * (iAnzahlTH + 1) * 4 + ((js + 0) * 4) + 2
				' For the last band, row i + 1 indexes past the surface into the first quads the
				' wall loops write next, so what lands there is replaced afterwards.
				javb = (i + 0) * (iAnzahlTH + 1) * 4 + ((js + 1) * 4) + 3
				K1 = (i + 1) * (iAnzahlTH + 1) * 4 + ((js + 1) * 4) + 0
				K2 = (i + 1) * (iAnzahlTH + 1) * 4 + ((js + 0) * 4) + 1

				' At the last step the neighbour at js + 1 wraps to quad 0 of the row; in the
				' uncut view the four corners chosen here again coincide, at the first angle on
				' radius i + 1.
				If js = iAnzahlTH Then
					java = (i + 0) * (iAnzahlTH + 1) * 4 + ((js + 0) * 4) + 2
					javb = (i + 0) * (iAnzahlTH + 1) * 4 + 0 + 3						'Anfang
					K1 = (i + 1) * (iAnzahlTH + 1) * 4 + 0 + 0						'Anfang
					K2 = (i + 1) * (iAnzahlTH + 1) * 4 + ((js + 0) * 4) + 1
				End If

				'verbindende Dreieck Y ebene
				Dim Nx, Ny, Nz As Single
				' The sum of four unit normals divided by 4 is not renormalised, so where the
				' normals differ the result is shorter than 1.
				Nx = plfsrf_Normals(java).nx
				Nx = Nx + plfsrf_Normals(javb).nx
				Nx = Nx + plfsrf_Normals(K1).nx
				Nx = Nx + plfsrf_Normals(K2).nx

				Ny = plfsrf_Normals(java).ny
				Ny = Ny + plfsrf_Normals(javb).ny
				Ny = Ny + plfsrf_Normals(K1).ny
				Ny = Ny + plfsrf_Normals(K2).ny

				Nz = plfsrf_Normals(java).nz
				Nz = Nz + plfsrf_Normals(javb).nz
				Nz = Nz + plfsrf_Normals(K1).nz
				Nz = Nz + plfsrf_Normals(K2).nz

				plfsrf_VBOVertexData(java).nx = Nx / 4
				plfsrf_VBOVertexData(java).ny = Ny / 4
				plfsrf_VBOVertexData(java).nz = Nz / 4

				plfsrf_VBOVertexData(javb).nx = Nx / 4
				plfsrf_VBOVertexData(javb).ny = Ny / 4
				plfsrf_VBOVertexData(javb).nz = Nz / 4

				plfsrf_VBOVertexData(K1).nx = Nx / 4
				plfsrf_VBOVertexData(K1).ny = Ny / 4
				plfsrf_VBOVertexData(K1).nz = Nz / 4

				plfsrf_VBOVertexData(K2).nx = Nx / 4
				plfsrf_VBOVertexData(K2).ny = Ny / 4
				plfsrf_VBOVertexData(K2).nz = Nz / 4

				'Ende
			Next js

		Next i

		'Prüfen ob Wand genau -------------------------------------------------------------
		For js = 0 To iAnzahlTH

			' Corners 0 and 1 of the innermost band are not reached by the smoothing pass, so they
			' take the smoothed normals of corners 3 and 2 at the next radius out, on the same
			' angles.
			java = js * 4 + 0
			javb = js * 4 + 1
			K1 = js * 4 + 2
			K2 = js * 4 + 3

			plfsrf_VBOVertexData(java).nx = plfsrf_VBOVertexData(K2).nx
			plfsrf_VBOVertexData(java).ny = plfsrf_VBOVertexData(K2).ny
			plfsrf_VBOVertexData(java).nz = plfsrf_VBOVertexData(K2).nz

			plfsrf_VBOVertexData(javb).nx = plfsrf_VBOVertexData(K1).nx
			plfsrf_VBOVertexData(javb).ny = plfsrf_VBOVertexData(K1).ny
			plfsrf_VBOVertexData(javb).nz = plfsrf_VBOVertexData(K1).nz

		Next js

		'Progressbar
		If plfall_bShowProgress Then plfall_Progressbar.Value = 100 : VP.Invalidate() : Me.Refresh()

		Dim Drehen_VBOLength_EndeFlaeche_cut As Integer						'!!! ?? nötig ??
		'---------------------------------------------------------------------------------------------------------------------------------
		Drehen_VBOLength_EndeFlaeche_cut = k
		'---------------------------------------------------------------------------------------------------------------------------------

		'Kanten Linien setzen für Farbverlauf
		Dim VBOFaceVerticesIndexStart As Integer

		'Ende einstufen Punkt und Farbe
		col_index3 = plfsrf_MinColor
		' Wall quads copy their top edge from the surface; the bottom edge drops to the base z r
		' with the minimum colour.
		col_index4 = plfsrf_MinColor
		z2 = r
		z3 = r

		' Inner wall: one quad below each top edge of the innermost band, corners 0 and 1 of quads
		' 0 onward, with two outline lines each, the top edge and the bottom edge.
		For i = 0 To iAnzahlTH - iOhneWand

			K2 = (k * 4) + 0
			' Row 0 holds the innermost band, so quad i's corners 0 and 1 lie on the smallest
			' radius.
			x0 = plfsrf_VBOVertexData(i * 4 + 0).x				'VBO Vertexdaten
			y0 = plfsrf_VBOVertexData(i * 4 + 0).y
			z0 = plfsrf_VBOVertexData(i * 4 + 0).z
			col_index = plfsrf_VBOVertexData(i * 4 + 0).col_r

			x1 = plfsrf_VBOVertexData(i * 4 + 1).x
			y1 = plfsrf_VBOVertexData(i * 4 + 1).y
			z1 = plfsrf_VBOVertexData(i * 4 + 1).z
			col_index2 = plfsrf_VBOVertexData(i * 4 + 1).col_r

			x2 = x1
			y2 = y1
			x3 = x0
			y3 = y0
			'------------------------------------------------------------------------------------------------------------------
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = x0					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = y0					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = z0					'0.0

			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = x1					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = y1					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = z1					'0.0

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = x2			'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = y2			'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = z2

			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = x3			'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = y3			'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = z3

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			'Cross product of 2 vectors from 3 points -------------------------------------------------------------------------------------------
			'get a normal from the first triangle
			Dim tmp_x1_x0 As Single = x1 - x0
			Dim tmp_y1_y0 As Single = y1 - y0
			Dim tmp_z1_z0 As Single = z1 - z0
			Dim tmp_x2_x0 As Single = x2 - x0
			Dim tmp_y2_y0 As Single = y2 - y0
			Dim tmp_z2_z0 As Single = z2 - z0

			Dim _tempNormalX As Single = tmp_y1_y0 * tmp_z2_z0 - tmp_z1_z0 * tmp_y2_y0
			Dim _tempNormalY As Single = tmp_z1_z0 * tmp_x2_x0 - tmp_x1_x0 * tmp_z2_z0
			Dim _tempNormalZ As Single = tmp_x1_x0 * tmp_y2_y0 - tmp_y1_y0 * tmp_x2_x0
			Dim _tempNormal As Single = CSng(Sqrt(_tempNormalX * _tempNormalX + _tempNormalY * _tempNormalY + _tempNormalZ * _tempNormalZ))
			'get a normal from the second triangle
			tmp_x1_x0 = x1 - x0
			tmp_y1_y0 = y1 - y0
			tmp_z1_z0 = z1 - z0
			Dim tmp_x3_x0 As Single = x3 - x0
			Dim tmp_y3_y0 As Single = y3 - y0
			Dim tmp_z3_z0 As Single = z3 - z0

			Dim _tempNormalX2 As Single = tmp_y1_y0 * tmp_z3_z0 - tmp_z1_z0 * tmp_y3_y0
			Dim _tempNormalY2 As Single = tmp_z1_z0 * tmp_x3_x0 - tmp_x1_x0 * tmp_z3_z0
			Dim _tempNormalZ2 As Single = tmp_x1_x0 * tmp_y3_y0 - tmp_y1_y0 * tmp_x3_x0
			Dim _tempNormal2 As Single = CSng(Sqrt(_tempNormalX2 * _tempNormalX2 + _tempNormalY2 * _tempNormalY2 + _tempNormalZ2 * _tempNormalZ2))
			'center normal
			Dim _avgNormalX As Single = (_tempNormalX / _tempNormal + _tempNormalX2 / _tempNormal2) / 2.0
			Dim _avgNormalY As Single = (_tempNormalY / _tempNormal + _tempNormalY2 / _tempNormal2) / 2.0
			Dim _avgNormalZ As Single = (_tempNormalZ / _tempNormal + _tempNormalZ2 / _tempNormal2) / 2.0

			'center normal
			Dim finalnormal As Single = CSng(Sqrt(_avgNormalX * _avgNormalX + _avgNormalY * _avgNormalY + _avgNormalZ * _avgNormalZ))
			_avgNormalX /= finalnormal
			_avgNormalY /= finalnormal
			_avgNormalZ /= finalnormal
			'Cross product of 2 vectors from 3 points End ---------------------------------------------------------------------------------------------------------
			vertex.x = x0
			vertex.y = y0
			vertex.z = z0

			vertex.col_r = col_index			'01
			vertex.col_g = col_index			'01
			vertex.col_b = col_index			'01
			' Wall normals go straight into the vertex and are not smoothed.
			vertex.nx = _avgNormalX
			vertex.ny = _avgNormalY
			vertex.nz = _avgNormalZ

			K2 = (k * 4) + 0
			plfsrf_VBOVertexData(K2) = vertex

			K2 = (k * 4) + 1

			vertex.x = x1
			vertex.y = y1
			vertex.z = z1

			vertex.col_r = col_index2			'11
			vertex.col_g = col_index2			'11
			vertex.col_b = col_index2			'11

			plfsrf_VBOVertexData(K2) = vertex

			K2 = (k * 4) + 2

			vertex.x = x2
			vertex.y = y2
			vertex.z = z2

			vertex.col_r = col_index3			'12
			vertex.col_g = col_index3			'12
			vertex.col_b = col_index3			'12
			plfsrf_VBOVertexData(K2) = vertex

			K2 = (k * 4) + 3

			vertex.x = x3
			vertex.y = y3
			vertex.z = z3

			vertex.col_r = col_index4			'10
			vertex.col_g = col_index4			'10
			vertex.col_b = col_index4			'10

			plfsrf_VBOVertexData(K2) = vertex

			k = k + 1

		Next i
		'Hinteres Ende -------------------------------------------------------------------------------------------
		Dim VBOIndexEnde_Start As Integer
		Dim iEndeMitteOffset As Integer
		VBOIndexEnde_Start = k
		' iEndeMitteOffset is the first quad of the outermost band, whose corners 2 and 3 lie on
		' the largest radius; e.g. 100 bands of 360 quads give 99 * 360 = 35640.
		iEndeMitteOffset = (iAnzahlX - 1) * (iAnzahlTH + 1)
		col_index3 = plfsrf_MinColor
		col_index4 = plfsrf_MinColor
		z2 = r
		z3 = r

		' Outer wall: same quad and outline construction as the inner wall, built on the largest
		' radius.
		For i = 0 To iAnzahlTH - iOhneWand

			K2 = (k * 4)
			' Each wall vertex takes the colour of its own point. The vertex order is reversed
			' against the inner wall, which turns the cross-product normal to the other side.
			x0 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 2).x			'VBO Vertexdaten
			y0 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 2).y
			z0 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 2).z
			col_index = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 2).col_r

			x1 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 3).x
			y1 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 3).y
			z1 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 3).z
			col_index2 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 3).col_r

			x2 = x1
			y2 = y1
			x3 = x0
			y3 = y0
			'------------------------------------------------------------------------------------------------------------------
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = x0					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = y0					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = z0					'0.0

			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = x1					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = y1					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = z1					'0.0

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = x2			'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = y2			'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = z2

			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = x3			'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = y3			'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = z3

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			'Cross product of 2 vectors from 3 points -------------------------------------------------------------------------------------------
			'get a normal from the first triangle
			Dim tmp_x1_x0 As Single = x1 - x0
			Dim tmp_y1_y0 As Single = y1 - y0
			Dim tmp_z1_z0 As Single = z1 - z0
			Dim tmp_x2_x0 As Single = x2 - x0
			Dim tmp_y2_y0 As Single = y2 - y0
			Dim tmp_z2_z0 As Single = z2 - z0

			Dim _tempNormalX As Single = tmp_y1_y0 * tmp_z2_z0 - tmp_z1_z0 * tmp_y2_y0
			Dim _tempNormalY As Single = tmp_z1_z0 * tmp_x2_x0 - tmp_x1_x0 * tmp_z2_z0
			Dim _tempNormalZ As Single = tmp_x1_x0 * tmp_y2_y0 - tmp_y1_y0 * tmp_x2_x0
			Dim _tempNormal As Single = CSng(Sqrt(_tempNormalX * _tempNormalX + _tempNormalY * _tempNormalY + _tempNormalZ * _tempNormalZ))
			'get a normal from the second triangle
			tmp_x1_x0 = x1 - x0
			tmp_y1_y0 = y1 - y0
			tmp_z1_z0 = z1 - z0
			Dim tmp_x3_x0 As Single = x3 - x0
			Dim tmp_y3_y0 As Single = y3 - y0
			Dim tmp_z3_z0 As Single = z3 - z0

			Dim _tempNormalX2 As Single = tmp_y1_y0 * tmp_z3_z0 - tmp_z1_z0 * tmp_y3_y0
			Dim _tempNormalY2 As Single = tmp_z1_z0 * tmp_x3_x0 - tmp_x1_x0 * tmp_z3_z0
			Dim _tempNormalZ2 As Single = tmp_x1_x0 * tmp_y3_y0 - tmp_y1_y0 * tmp_x3_x0
			Dim _tempNormal2 As Single = CSng(Sqrt(_tempNormalX2 * _tempNormalX2 + _tempNormalY2 * _tempNormalY2 + _tempNormalZ2 * _tempNormalZ2))
			'center normal
			Dim _avgNormalX As Single = (_tempNormalX / _tempNormal + _tempNormalX2 / _tempNormal2) / 2.0
			Dim _avgNormalY As Single = (_tempNormalY / _tempNormal + _tempNormalY2 / _tempNormal2) / 2.0
			Dim _avgNormalZ As Single = (_tempNormalZ / _tempNormal + _tempNormalZ2 / _tempNormal2) / 2.0

			'center normal
			Dim finalnormal As Single = CSng(Sqrt(_avgNormalX * _avgNormalX + _avgNormalY * _avgNormalY + _avgNormalZ * _avgNormalZ))
			_avgNormalX /= finalnormal
			_avgNormalY /= finalnormal
			_avgNormalZ /= finalnormal
			'Cross product of 2 vectors from 3 points End ---------------------------------------------------------------------------------------------------------
			vertex.x = x0
			vertex.y = y0
			vertex.z = z0

			vertex.col_r = col_index			'01
			vertex.col_g = col_index			'01
			vertex.col_b = col_index			'01
			vertex.nx = _avgNormalX
			vertex.ny = _avgNormalY
			vertex.nz = _avgNormalZ

			K2 = (k * 4) + 0
			plfsrf_VBOVertexData(K2) = vertex

			K2 = (k * 4) + 1

			vertex.x = x1
			vertex.y = y1
			vertex.z = z1

			vertex.col_r = col_index2			'11
			vertex.col_g = col_index2			'11
			vertex.col_b = col_index2			'11

			plfsrf_VBOVertexData(K2) = vertex

			K2 = (k * 4) + 2

			vertex.x = x2
			vertex.y = y2
			vertex.z = z2

			vertex.col_r = col_index3			'12
			vertex.col_g = col_index3			'12
			vertex.col_b = col_index3			'12
			plfsrf_VBOVertexData(K2) = vertex

			K2 = (k * 4) + 3

			vertex.x = x3
			vertex.y = y3
			vertex.z = z3

			vertex.col_r = col_index4			'10
			vertex.col_g = col_index4			'10
			vertex.col_b = col_index4			'10

			plfsrf_VBOVertexData(K2) = vertex

			k = k + 1

		Next i

		'Standardwerte am Index DrehenVBO beim Überarbeiten setzen Anfang -------------------------------------------------------------------------------
		vertex.nx = 0.0
		vertex.ny = 0.0
		vertex.nz = -1.0

		vertex.col_r = plfsrf_MinColor
		vertex.col_g = plfsrf_MinColor
		vertex.col_b = plfsrf_MinColor
		' Bottom face: z, colour and the downward normal stay fixed for every vertex of the loop
		' below; only x and y change.
		vertex.z = r

		VBOFaceVerticesIndexStart = k

		' Each bottom quad spans from the inner radius (corners 0 and 1 of the innermost band) to
		' the outer radius (corners 2 and 3 of the outermost band) on the same angle step, giving
		' a flat ring at z = r.
		For i = 0 To iAnzahlTH - iOhneWand

			K2 = (k * 4)
			y0 = plfsrf_VBOVertexData((i + 0) * 4 + 0).y			'VBO Vertexdaten Zerspannungsscreen
			x0 = plfsrf_VBOVertexData((i + 0) * 4 + 0).x
			y1 = plfsrf_VBOVertexData((i + 0) * 4 + 1).y
			x1 = plfsrf_VBOVertexData((i + 0) * 4 + 1).x

			x2 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 2).x
			y2 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 2).y
			x3 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 3).x
			y3 = plfsrf_VBOVertexData((i + iEndeMitteOffset) * 4 + 3).y

			vertex.x = x0
			vertex.y = y0
			plfsrf_VBOVertexData(K2 + 0) = vertex

			vertex.y = y1
			vertex.x = x1
			plfsrf_VBOVertexData(K2 + 1) = vertex

			vertex.y = y2
			vertex.x = x2
			plfsrf_VBOVertexData(K2 + 2) = vertex

			vertex.y = y3
			vertex.x = x3
			plfsrf_VBOVertexData(K2 + 3) = vertex

			k = k + 1
		Next i
		'Standardwerte die sich nicht ändern
		Dim iVBOIndex As Integer

		' Cut view only: two flat faces close the section at the first and the last angle, each
		' made of one quad per band running from the surface down to r.
		If plfsrf_Drehen_Schnittdarstellung Then
			'Anfangsflächen
			Dim iVBOLinecount As Integer

			' iVBOLinecount is the vertex count of one band, 4 * (iAnzahlTH + 1), so i *
			' iVBOLinecount is the first vertex of band i; 181 quads per band give 724.
			iVBOLinecount = (ThetaEnde - ThetaStart + 2) * 4

			Dim iPointCount As Integer

			iPointCount = 0
			' iPointCount and iVBOIndex are the write positions in plfsrf_Points and
			' plfsrf_Points_XYZR, carried on from the start face into the end face.
			iVBOIndex = 0

			'Erste Werte ------------------------------------------------------------
			'Vorderseite
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = plfsrf_VBOVertexData(0 * iVBOLinecount + 0).x					'0.0
			' Three closing outlines of the start face: a vertical line at the inner radius from
			' surface to r, one at the outer radius, and the bottom line joining them at r. Vertex
			' 0 is band 0's inner corner, vertex (iAnzahlX - 1) * iVBOLinecount + 3 the last
			' band's outer corner, both on the first angle.
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = plfsrf_VBOVertexData(0 * iVBOLinecount + 0).y					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = plfsrf_VBOVertexData(0 * iVBOLinecount + 0).z
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = plfsrf_VBOVertexData(0 * iVBOLinecount + 0).x					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = plfsrf_VBOVertexData(0 * iVBOLinecount + 0).y					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = r

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			'Rückseite
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = plfsrf_VBOVertexData((iAnzahlX - 1) * iVBOLinecount + 3).x				'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = plfsrf_VBOVertexData((iAnzahlX - 1) * iVBOLinecount + 3).y				'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = plfsrf_VBOVertexData((iAnzahlX - 1) * iVBOLinecount + 3).z
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = plfsrf_VBOVertexData((iAnzahlX - 1) * iVBOLinecount + 3).x				'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = plfsrf_VBOVertexData((iAnzahlX - 1) * iVBOLinecount + 3).y				'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = r

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			'Vorderseite NOT
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = plfsrf_VBOVertexData(0 * iVBOLinecount + 0).x					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = plfsrf_VBOVertexData(0 * iVBOLinecount + 0).y					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = r
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = plfsrf_VBOVertexData((iAnzahlX - 1) * iVBOLinecount + 3).x				'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = plfsrf_VBOVertexData((iAnzahlX - 1) * iVBOLinecount + 3).y				'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = r

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			'Ende ------------------------------------------------------------------
			'Vorderseite and Rückseite
			For i = 0 To iAnzahlX - 1

				' Start face: one quad per band from corner 0 (radius i) and corner 3 (radius i +
				' 1) of the band's first quad, both on the first angle, with a copy of the pair at
				' z = r.
				K2 = (k * 4)
				'1 und 0 vertauscht -----------------------------------------------------------------------------------------------------------------------------------
				x0 = plfsrf_VBOVertexData(i * iVBOLinecount + 0).x						'Flächen Anfang Vorderseite
				y0 = plfsrf_VBOVertexData(i * iVBOLinecount + 0).y
				z0 = plfsrf_VBOVertexData(i * iVBOLinecount + 0).z

				x1 = plfsrf_VBOVertexData(i * iVBOLinecount + 3).x
				y1 = plfsrf_VBOVertexData(i * iVBOLinecount + 3).y
				z1 = plfsrf_VBOVertexData(i * iVBOLinecount + 3).z

				x2 = x1
				y2 = y1
				z2 = r
				x3 = x0
				y3 = y0
				z3 = r

				' Each band adds its inner point; the last band also adds its outer point, giving
				' iAnzahlX + 1 points per face.
				plfsrf_Points(iPointCount + 0) = x0
				plfsrf_Points(iPointCount + 1) = y0
				plfsrf_Points(iPointCount + 2) = z0
				iPointCount = iPointCount + 3
				j = (i + iVBOIndexStart + 0) * z_array_MaxIndex
				js = ThetaStart
				plfsrf_Points_XYZR(iVBOIndex + 0) = x0
				plfsrf_Points_XYZR(iVBOIndex + 1) = y0
				' The stored z negates z0, divides it by the deformation factor, multiplies by
				' 1000 and adds plfsrf_ZSkalierung_MaxZ; e.g. z0 = 50 with factor 100 gives MaxZ -
				' 500. The fourth value is written as 0.
				plfsrf_Points_XYZR(iVBOIndex + 2) = -1.0F * z0 / plfsrf_iDeformationFactor * 1000.0F + plfsrf_ZSkalierung_MaxZ
				plfsrf_Points_XYZR(iVBOIndex + 3) = 0
				iVBOIndex = iVBOIndex + 4

				If i = iAnzahlX - 1 Then
					plfsrf_Points(iPointCount + 0) = x1
					plfsrf_Points(iPointCount + 1) = y1
					plfsrf_Points(iPointCount + 2) = z1
					iPointCount = iPointCount + 3
					j = (i + 1) * z_array_MaxIndex
					js = ThetaStart
					plfsrf_Points_XYZR(iVBOIndex + 0) = x1
					plfsrf_Points_XYZR(iVBOIndex + 1) = y1
					plfsrf_Points_XYZR(iVBOIndex + 2) = -1.0F * z1 / plfsrf_iDeformationFactor * 1000.0F + plfsrf_ZSkalierung_MaxZ
					plfsrf_Points_XYZR(iVBOIndex + 3) = 0
					iVBOIndex = iVBOIndex + 4
				End If

				plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = x0					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = y0					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = z0					'0.0

				plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = x1					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = y1					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = z1					'0.0

				iVBOOutlinesIndex = iVBOOutlinesIndex + 6

				' All quads of one cut face lie in the plane through the axis at that angle, so
				' the normal is computed once from band 0 and stays in vertex for the remaining
				' bands.
				If i = 0 Then
					'get a normal from the first triangle
					Dim tmp_x1_x0 As Single = x1 - x0
					Dim tmp_y1_y0 As Single = y1 - y0
					Dim tmp_z1_z0 As Single = z1 - z0
					Dim tmp_x2_x0 As Single = x2 - x0
					Dim tmp_y2_y0 As Single = y2 - y0
					Dim tmp_z2_z0 As Single = z2 - z0

					Dim _tempNormalX As Single = tmp_y1_y0 * tmp_z2_z0 - tmp_z1_z0 * tmp_y2_y0
					Dim _tempNormalY As Single = tmp_z1_z0 * tmp_x2_x0 - tmp_x1_x0 * tmp_z2_z0
					Dim _tempNormalZ As Single = tmp_x1_x0 * tmp_y2_y0 - tmp_y1_y0 * tmp_x2_x0
					Dim _tempNormal As Single = CSng(Sqrt(_tempNormalX * _tempNormalX + _tempNormalY * _tempNormalY + _tempNormalZ * _tempNormalZ))
					'get a normal from the second triangle
					tmp_x1_x0 = x1 - x0
					tmp_y1_y0 = y1 - y0
					tmp_z1_z0 = z1 - z0
					Dim tmp_x3_x0 As Single = x3 - x0
					Dim tmp_y3_y0 As Single = y3 - y0
					Dim tmp_z3_z0 As Single = z3 - z0

					Dim _tempNormalX2 As Single = tmp_y1_y0 * tmp_z3_z0 - tmp_z1_z0 * tmp_y3_y0
					Dim _tempNormalY2 As Single = tmp_z1_z0 * tmp_x3_x0 - tmp_x1_x0 * tmp_z3_z0
					Dim _tempNormalZ2 As Single = tmp_x1_x0 * tmp_y3_y0 - tmp_y1_y0 * tmp_x3_x0
					Dim _tempNormal2 As Single = CSng(Sqrt(_tempNormalX2 * _tempNormalX2 + _tempNormalY2 * _tempNormalY2 + _tempNormalZ2 * _tempNormalZ2))
					'center normal
					Dim _avgNormalX As Single = (_tempNormalX / _tempNormal + _tempNormalX2 / _tempNormal2) / 2.0
					Dim _avgNormalY As Single = (_tempNormalY / _tempNormal + _tempNormalY2 / _tempNormal2) / 2.0
					Dim _avgNormalZ As Single = (_tempNormalZ / _tempNormal + _tempNormalZ2 / _tempNormal2) / 2.0

					'center normal
					Dim finalnormal As Single = CSng(Sqrt(_avgNormalX * _avgNormalX + _avgNormalY * _avgNormalY + _avgNormalZ * _avgNormalZ))
					_avgNormalX /= finalnormal
					_avgNormalY /= finalnormal
					_avgNormalZ /= finalnormal

					vertex.nx = _avgNormalX
					vertex.ny = _avgNormalY
					vertex.nz = _avgNormalZ

				End If

				vertex.x = x0
				vertex.y = y0
				vertex.z = z0

				' Unlike the walls, the upper corners of a cut face use plfsrf_MinColor and the
				' lower corners at r use plfsrf_MaxColor.
				vertex.col_r = plfsrf_MinColor			'01
				vertex.col_g = plfsrf_MinColor			'01
				vertex.col_b = plfsrf_MinColor			'01
				plfsrf_VBOVertexData(K2 + 0) = vertex

				K2 = K2 + 1

				vertex.x = x1
				vertex.y = y1
				vertex.z = z1

				plfsrf_VBOVertexData(K2) = vertex

				K2 = K2 + 1

				vertex.x = x2
				vertex.y = y2
				vertex.z = z2

				vertex.col_r = plfsrf_MaxColor			'01
				vertex.col_g = plfsrf_MaxColor			'01
				vertex.col_b = plfsrf_MaxColor			'01

				plfsrf_VBOVertexData(K2) = vertex

				K2 = K2 + 1

				vertex.x = x3
				vertex.y = y3
				vertex.z = z3

				plfsrf_VBOVertexData(K2) = vertex

				k = k + 1

			Next i

			'new line -----------------------------------------------------------------------------------------------
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = plfsrf_VBOVertexData(1 * iVBOLinecount - 8 + 1).x					'0.0
			' End face: the last eight vertices of a band are its last regular quad and its zero
			' quad, so (i + 1) * iVBOLinecount - 8 + 1 and + 2 are corners 1 and 2 of the last
			' regular quad, radius i and i + 1 on the last angle. The three closing outlines
			' repeat those of the start face there.
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = plfsrf_VBOVertexData(1 * iVBOLinecount - 8 + 1).y					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = plfsrf_VBOVertexData(1 * iVBOLinecount - 8 + 1).z
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = plfsrf_VBOVertexData(1 * iVBOLinecount - 8 + 1).x					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = plfsrf_VBOVertexData(1 * iVBOLinecount - 8 + 1).y					'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = r									'!!!deformation faktor !!!

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			' iAnzahlX * iVBOLinecount - 8 + 2 is corner 2 of the last regular quad in the
			' outermost band, the outer corner on the last angle.
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = plfsrf_VBOVertexData((iAnzahlX - 1 + 1) * iVBOLinecount - 8 + 2).x		'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = plfsrf_VBOVertexData((iAnzahlX - 1 + 1) * iVBOLinecount - 8 + 2).y		'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = plfsrf_VBOVertexData((iAnzahlX - 1 + 1) * iVBOLinecount - 8 + 2).z
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = plfsrf_VBOVertexData((iAnzahlX - 1 + 1) * iVBOLinecount - 8 + 2).x		'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = plfsrf_VBOVertexData((iAnzahlX - 1 + 1) * iVBOLinecount - 8 + 2).y		'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = r

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6


			'new line -----------------------------------------------------------------------------------------------
			'Vorderseite NOT
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = plfsrf_VBOVertexData(1 * iVBOLinecount - 8 + 1).x						'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = plfsrf_VBOVertexData(1 * iVBOLinecount - 8 + 1).y						'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = r
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = plfsrf_VBOVertexData((iAnzahlX - 1 + 1) * iVBOLinecount - 8 + 2).x		'100.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = plfsrf_VBOVertexData((iAnzahlX - 1 + 1) * iVBOLinecount - 8 + 2).y		'0.0
			plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = r

			iVBOOutlinesIndex = iVBOOutlinesIndex + 6

			'Ende ------------------------------------------------------------------
			'Vorderseite and Rückseite
			For i = 0 To iAnzahlX - 1

				K2 = (k * 4)
				'1 und 0 vertauscht -----------------------------------------------------------------------------------------------------------------------------------
				x0 = plfsrf_VBOVertexData((i + 1) * iVBOLinecount - 8 + 1).x						'Flächen Anfang Vorderseite
				' Same quad, point and outline construction as the start face, on the last angle;
				' points continue after those of the start face.
				y0 = plfsrf_VBOVertexData((i + 1) * iVBOLinecount - 8 + 1).y
				z0 = plfsrf_VBOVertexData((i + 1) * iVBOLinecount - 8 + 1).z

				x1 = plfsrf_VBOVertexData((i + 1) * iVBOLinecount - 8 + 2).x
				y1 = plfsrf_VBOVertexData((i + 1) * iVBOLinecount - 8 + 2).y
				z1 = plfsrf_VBOVertexData((i + 1) * iVBOLinecount - 8 + 2).z

				x2 = x1
				y2 = y1
				z2 = r
				x3 = x0
				y3 = y0
				z3 = r

				plfsrf_Points(iPointCount + 0) = x0
				plfsrf_Points(iPointCount + 1) = y0
				plfsrf_Points(iPointCount + 2) = z0
				iPointCount = iPointCount + 3
				j = (i + iVBOIndexStart + 0) * z_array_MaxIndex
				js = ThetaStart
				plfsrf_Points_XYZR(iVBOIndex + 0) = x0
				plfsrf_Points_XYZR(iVBOIndex + 1) = y0
				plfsrf_Points_XYZR(iVBOIndex + 2) = -1.0F * z0 / plfsrf_iDeformationFactor * 1000.0F + plfsrf_ZSkalierung_MaxZ
				plfsrf_Points_XYZR(iVBOIndex + 3) = 0
				iVBOIndex = iVBOIndex + 4

				If i = iAnzahlX - 1 Then
					plfsrf_Points(iPointCount + 0) = x1
					plfsrf_Points(iPointCount + 1) = y1
					plfsrf_Points(iPointCount + 2) = z1
					iPointCount = iPointCount + 3
					j = (i + 1) * z_array_MaxIndex
					js = ThetaStart
					plfsrf_Points_XYZR(iVBOIndex + 0) = x1
					plfsrf_Points_XYZR(iVBOIndex + 1) = y1
					plfsrf_Points_XYZR(iVBOIndex + 2) = -1.0F * z1 / plfsrf_iDeformationFactor * 1000.0F + plfsrf_ZSkalierung_MaxZ
					plfsrf_Points_XYZR(iVBOIndex + 3) = 0
					iVBOIndex = iVBOIndex + 4
				End If

				plfsrf_VBOOutlines(iVBOOutlinesIndex + 0) = x0					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 1) = y0					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 2) = z0					'0.0

				plfsrf_VBOOutlines(iVBOOutlinesIndex + 3) = x1					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 4) = y1					'0.0
				plfsrf_VBOOutlines(iVBOOutlinesIndex + 5) = z1					'0.0

				iVBOOutlinesIndex = iVBOOutlinesIndex + 6

				If i = 0 Then
					'get a normal from the first triangle
					Dim tmp_x1_x0 As Single = x1 - x0
					Dim tmp_y1_y0 As Single = y1 - y0
					Dim tmp_z1_z0 As Single = z1 - z0
					Dim tmp_x2_x0 As Single = x2 - x0
					Dim tmp_y2_y0 As Single = y2 - y0
					Dim tmp_z2_z0 As Single = z2 - z0

					Dim _tempNormalX As Single = tmp_y1_y0 * tmp_z2_z0 - tmp_z1_z0 * tmp_y2_y0
					Dim _tempNormalY As Single = tmp_z1_z0 * tmp_x2_x0 - tmp_x1_x0 * tmp_z2_z0
					Dim _tempNormalZ As Single = tmp_x1_x0 * tmp_y2_y0 - tmp_y1_y0 * tmp_x2_x0
					Dim _tempNormal As Single = CSng(Sqrt(_tempNormalX * _tempNormalX + _tempNormalY * _tempNormalY + _tempNormalZ * _tempNormalZ))
					'get a normal from the second triangle
					tmp_x1_x0 = x1 - x0
					tmp_y1_y0 = y1 - y0
					tmp_z1_z0 = z1 - z0
					Dim tmp_x3_x0 As Single = x3 - x0
					Dim tmp_y3_y0 As Single = y3 - y0
					Dim tmp_z3_z0 As Single = z3 - z0

					Dim _tempNormalX2 As Single = tmp_y1_y0 * tmp_z3_z0 - tmp_z1_z0 * tmp_y3_y0
					Dim _tempNormalY2 As Single = tmp_z1_z0 * tmp_x3_x0 - tmp_x1_x0 * tmp_z3_z0
					Dim _tempNormalZ2 As Single = tmp_x1_x0 * tmp_y3_y0 - tmp_y1_y0 * tmp_x3_x0
					Dim _tempNormal2 As Single = CSng(Sqrt(_tempNormalX2 * _tempNormalX2 + _tempNormalY2 * _tempNormalY2 + _tempNormalZ2 * _tempNormalZ2))
					'center normal
					Dim _avgNormalX As Single = (_tempNormalX / _tempNormal + _tempNormalX2 / _tempNormal2) / 2.0
					Dim _avgNormalY As Single = (_tempNormalY / _tempNormal + _tempNormalY2 / _tempNormal2) / 2.0
					Dim _avgNormalZ As Single = (_tempNormalZ / _tempNormal + _tempNormalZ2 / _tempNormal2) / 2.0

					'center normal
					Dim finalnormal As Single = CSng(Sqrt(_avgNormalX * _avgNormalX + _avgNormalY * _avgNormalY + _avgNormalZ * _avgNormalZ))
					_avgNormalX /= finalnormal
					_avgNormalY /= finalnormal
					_avgNormalZ /= finalnormal

					vertex.nx = _avgNormalX
					vertex.ny = _avgNormalY
					vertex.nz = _avgNormalZ

				End If

				vertex.x = x0
				vertex.y = y0
				vertex.z = z0

				vertex.col_r = plfsrf_MinColor			'01
				vertex.col_g = plfsrf_MinColor			'01
				vertex.col_b = plfsrf_MinColor			'01
				plfsrf_VBOVertexData(K2 + 0) = vertex

				K2 = K2 + 1

				vertex.x = x1
				vertex.y = y1
				vertex.z = z1

				plfsrf_VBOVertexData(K2) = vertex

				K2 = K2 + 1

				vertex.x = x2
				vertex.y = y2
				vertex.z = z2

				vertex.col_r = plfsrf_MaxColor			'01
				vertex.col_g = plfsrf_MaxColor			'01
				vertex.col_b = plfsrf_MaxColor			'01

				plfsrf_VBOVertexData(K2) = vertex

				K2 = K2 + 1

				vertex.x = x3
				vertex.y = y3
				vertex.z = z3

				plfsrf_VBOVertexData(K2) = vertex

				k = k + 1
			Next i
		End If

		' During animation with cut data present, lines and forces are drawn and the tool centre
		' is set from the target position of the current frame.
		If plfsrf_isAnimation And plfsrf_bAnimationControl And plfsrf_AnzahlSchneiden > 0 And plfsrf_AnzahlSchneidenpunkte > 0 Then
			plfsrf_Linien_und_Kraefte_zeichnen(True)
			plfsrf_Tool_Center_X = plfsrf_Frames(plfsrf_iFrameNumber).tx_Soll
			plfsrf_Tool_Center_Y = plfsrf_Frames(plfsrf_iFrameNumber).ty_Soll
			plfsrf_Tool_Center_Z = plfsrf_Frames(plfsrf_iFrameNumber).tz_Soll
		End If

		VP.Clear()
		plfsrf_VBO.UpdateBoundingBox(Nothing)

		plfsrf_VBO.RegenMode = CType(2, regenType)
		plfsrf_VBO.LightWeight = True
		plfsrf_VBO.Selectable = False

		'Frames ---------------------------------------------------------------------------------------------------------------------------------------------
		Dim Linien As New SRFOutlines
		Dim Messlinie As New SRFUndeformedLines
		Dim qDeformedLine As New SRFDeformedLines
		Dim qScaleX As New SRFScaleX
		Dim qScaleY As New SRFScaleY
		Dim qForces As New SRFForces

		' None of the added entities can be picked in the viewport.
		Linien.Selectable = False
		Messlinie.Selectable = False
		qDeformedLine.Selectable = False
		qScaleX.Selectable = False
		qScaleY.Selectable = False
		qForces.Selectable = False

		' Counting from an emptied list, the add order fixes the indices used below: 0 surface, 1
		' outlines, 2 undeformed lines, 3 deformed lines, 4 and 5 the scales, 6 forces.
		VP.Entities.Add(Me.plfsrf_VBO)
		VP.Entities.Add(Linien)
		VP.Entities.Add(Messlinie)
		VP.Entities.Add(qDeformedLine)
		VP.Entities.Add(qScaleX)
		VP.Entities.Add(qScaleY)
		VP.Entities.Add(qForces)

		' In animation-control mode entities 2 and 3 follow the tool flags and entity 6 is shown;
		' otherwise 2, 3 and 6 are hidden. The count checks guard the index access.
		If plfsrf_isAnimation = True And plfsrf_bAnimationControl = True Then	'in case
			If plfsrf_ShowUndeformedTool = True Then
				If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = True
			Else
				If VP.Entities.Count >= 4 Then VP.Entities(2).Visible = False
			End If
			If plfsrf_ShowDeformedTool = True Then
				If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = True
			Else
				If VP.Entities.Count >= 4 Then VP.Entities(3).Visible = False
			End If
			If VP.Entities.Count >= 7 Then VP.Entities(6).Visible = True
		Else
			If VP.Entities.Count >= 4 Then
				VP.Entities(2).Visible = False
				VP.Entities(3).Visible = False
			End If
			If VP.Entities.Count >= 7 Then
				VP.Entities(6).Visible = False
			End If
		End If

		' Rulers are hidden while animation control is on and shown otherwise.
		If plfsrf_bAnimationControl = True Then
			plfsrf_Visibility_Rulers(False)
		Else
			plfsrf_Visibility_Rulers(True)
		End If

		' True means the arrays are filled and the viewport holds the new entities.
		Return True
	End Function

End Class
