' Two Eyeshot entities draw data held in Form1's shared arrays with direct OpenGL calls; their own
' vertex lists stay empty. plftda_VBOSegmentLines draws, in immediate mode, up to four sets:
' displacement points, lines joining pairs of measurement points, line-trail segments and one
' highlighted measurement point. Each takes its color from an RGBA byte quadruple in
' plftda_LineColors. plfmod_VBOMesh creates one vertex buffer in Compile and uploads
' plfmod_VBOData into it again before each Render or DrawForShadow, then draws it as a triangle
' list colored through a 1D texture. Both entities always report themselves inside the frustum and
' take their bounding box from plfmod_VBOData, so Form1's arrays must be filled before the
' viewport compiles or draws them.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Structures
Imports devDept.Serialization
Imports OpenGL

Module Module3
    ''' <summary>
    ''' Holds no points of its own; what Render draws and which sets appear depend only on Form1's
    ''' arrays and flags.
    ''' </summary>
    Public Class plftda_VBOSegmentLines
        Inherits LinearPath
        ''' <summary>
        ''' Cached bounding-box corners shared across calls. When the caller passes Nothing,
        ''' ComputeBoundingBox hands out these same objects, so a later call changes the points that
        ''' caller holds.
        ''' </summary>
        Private bbmin As New Point3D
        Private bbmax As New Point3D

        Public Sub New()
            ' The base path starts with an empty point array because the geometry is read from
            ' Form1 on every Render.
            MyBase.New(New Point3D() {})
        End Sub

        Public Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            ' Always True, so the entity is never culled for any camera, whatever the positions in
            ' the Form1 arrays.
            Return True
        End Function
        ''' <summary>
        ''' Four independent passes, each guarded by its own Form1 flag. Each pass is one
        ''' gl.Begin/gl.End block, and a vertex whose color alpha byte is 0 is skipped, which hides
        ''' it.
        ''' </summary>
        Protected Overrides Sub Render(ByVal rrenderparams As RenderParams)

            Dim iStart As Integer
            Dim iNi As Integer


            ' Needs at least one full xyz triple; the point count is Length \ 3. Point NI reads
            ' coordinates 3*NI..3*NI+2 and color bytes 4*NI..4*NI+3. For example, point 2 uses
            ' coordinates 6..8 and colors 8..11.
            If Form1.plftda_DisplacementPoints.Length >= 3 And Form1.plftda_bDisplacementPoint Then
                If Form1.plfall_AntiAliasing Then
                    gl.PointSize(12)
                Else
                    gl.PointSize(9)
                End If
                gl.ClearColor(200, 0, 0, 0)
                gl.Color4ub(200, 0, 0, 0)
                gl.Begin(gl.GL_POINTS)
                ' Trailing values that do not make up a whole triple are ignored by the integer
                ' division.
                For NI As Integer = 0 To Form1.plftda_DisplacementPoints.Length \ 3 - 1
                    If Form1.plftda_LineColors(NI * 4 + 3) > 0 Then
                        gl.Color4ub(Form1.plftda_LineColors(NI * 4 + 0), Form1.plftda_LineColors(NI * 4 + 1), Form1.plftda_LineColors(NI * 4 + 2), Form1.plftda_LineColors(NI * 4 + 3))

                        gl.Vertex3f(Form1.plftda_DisplacementPoints(3 * NI + 0), Form1.plftda_DisplacementPoints(3 * NI + 1), Form1.plftda_DisplacementPoints(3 * NI + 2))
                    End If
                Next
                gl.End()
            End If
            'Duktverbindungslinien
            If Form1.plftda_bConnectingLines And Form1.plftda_Result.arrMesspunktverbindungen.Count >= 2 Then
                gl.LineWidth(2)
                gl.ClearColor(0, 0, 0, 0)
                gl.Begin(gl.GL_LINES)
                ' An odd final entry has no partner and is dropped by the \ 2.
                For iAnz As Integer = 0 To Form1.plftda_Result.arrMesspunktverbindungen.Count \ 2 - 1
                    iNi = Form1.plftda_Result.arrMesspunktverbindungen(2 * iAnz + 0)
                    gl.Color4ub(Form1.plftda_LineColors(iNi * 4 + 0), Form1.plftda_LineColors(iNi * 4 + 1), Form1.plftda_LineColors(iNi * 4 + 2), Form1.plftda_LineColors(iNi * 4 + 3))
                    If Form1.plftda_LineColors(iNi * 4 + 3) > 0 Then
                        gl.Vertex3f(Form1.plftda_DisplacementPoints(3 * Form1.plftda_Result.arrMesspunktverbindungen(2 * iAnz + 0) + 0), Form1.plftda_DisplacementPoints(3 * Form1.plftda_Result.arrMesspunktverbindungen(2 * iAnz + 0) + 1), Form1.plftda_DisplacementPoints(3 * Form1.plftda_Result.arrMesspunktverbindungen(2 * iAnz + 0) + 2))
                        gl.Vertex3f(Form1.plftda_DisplacementPoints(3 * Form1.plftda_Result.arrMesspunktverbindungen(2 * iAnz + 1) + 0), Form1.plftda_DisplacementPoints(3 * Form1.plftda_Result.arrMesspunktverbindungen(2 * iAnz + 1) + 1), Form1.plftda_DisplacementPoints(3 * Form1.plftda_Result.arrMesspunktverbindungen(2 * iAnz + 1) + 2))
                    End If
                Next
                gl.End()
            End If
            'Duktschläuche
            If Form1.plftda_Lines.Length >= 6 And Form1.plftda_bLineTrail Then
                gl.LineWidth(2)
                gl.ClearColor(0, 0, 0, 0)

                ' Alpha blending is turned on only in plftda display mode when faces are not set
                ' to _2_Transparency. Otherwise segment alpha only decides whether a segment is
                ' drawn, not how faint it is.
                If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
                    If Not Form1.plftda_iTransparentFaces = Form1.eTransparentFaces._2_Transparency Then
                        gl.BlendFunc(gl.GL_SRC_ALPHA, gl.GL_ONE_MINUS_SRC_ALPHA)
                        gl.Enable(gl.GL_BLEND)
                    End If

                End If
                gl.Begin(gl.GL_LINES)

                For NI As Integer = 0 To Form1.plftda_iNumberofLineSegments * Form1.plftda_Result.iAnzahl_Messpunkte - 1

                    ' Here plftda_LineColors is indexed by segment number, whereas the point
                    ' passes index the same array by point number.
                    If Form1.plftda_LineColors(NI * 4 + 3) > 0 Then
                        gl.Color4ub(Form1.plftda_LineColors(NI * 4 + 0), Form1.plftda_LineColors(NI * 4 + 1), Form1.plftda_LineColors(NI * 4 + 2), Form1.plftda_LineColors(NI * 4 + 3))
                        gl.Vertex3f(Form1.plftda_Lines(NI * 6 + 0), Form1.plftda_Lines(NI * 6 + 1), Form1.plftda_Lines(NI * 6 + 2))
                        gl.Vertex3f(Form1.plftda_Lines(NI * 6 + 3), Form1.plftda_Lines(NI * 6 + 4), Form1.plftda_Lines(NI * 6 + 5))
                    End If
                Next
                gl.End()


                ' Blending is switched off after the trail pass in every case, so the highlight
                ' pass and later drawing start without it.
                gl.BlendFunc(gl.GL_SRC_ALPHA, gl.GL_ONE_MINUS_SRC_ALPHA)
                gl.Disable(gl.GL_BLEND)
            End If
            'MEsspunkt highlighten
            If Form1.plftda_HighlightMeasurementPoint Then
                If Form1.plftda_Result.arrMesspunkte.Count > 0 Then

                    iStart = -1
                    For NI As Integer = 0 To Form1.plftda_Result.arrMesspunkte.Count - 1
                        If Form1.plftda_Result.arrMesspunkte(NI) = Form1.plftda_Result.iMesspunktPlot Then
                            iStart = NI
                        End If
                    Next
                    If iStart > -1 Then
                        ' Larger than the ordinary displacement points (20/16 against 12/9), so
                        ' the highlighted point stands out over the point drawn at the same spot.
                        If Form1.plfall_AntiAliasing Then
                            gl.PointSize(20)
                        Else
                            gl.PointSize(16)
                        End If
                        gl.ClearColor(200, 0, 0, 0)
                        gl.Color4ub(200, 0, 0, 0)
                        gl.Begin(gl.GL_POINTS)

                        If Form1.plftda_LineColors(iStart * 4 + 3) > 0 Then
                            gl.Color4ub(Form1.plftda_LineColors(iStart * 4 + 0), Form1.plftda_LineColors(iStart * 4 + 1), Form1.plftda_LineColors(iStart * 4 + 2), Form1.plftda_LineColors(iStart * 4 + 3))

                            gl.Vertex3f(Form1.plftda_DisplacementPoints(3 * iStart + 0), Form1.plftda_DisplacementPoints(3 * iStart + 1), Form1.plftda_DisplacementPoints(3 * iStart + 2))
                        End If

                        gl.End()
                    End If
                End If
            End If

            ' Leaves the current GL color as opaque black rather than the last per-vertex color.
            gl.Color4ub(0, 0, 0, 255)
        End Sub
        ''' <summary>Gets the 3D bounding box of the entity.</summary>
        ''' <param name="tTraversalParams">Used to handle transformations in block references.</param>
        ''' <param name="boxMin">Bounding box lower coordinates.</param>
        ''' <param name="boxMax">Bounding box upper coordinates.</param>
        ''' <returns>Boolean value: True if the entity can be selectable, False otherwise (example visible=false).</returns>
        Protected Overrides Function ComputeBoundingBox(ByVal tTraversalParams As TraversalParams, ByRef boxMin As Point3D, ByRef boxMax As Point3D) As Boolean
            ' The box comes from the mesh vertex data in plfmod_VBOData, not from this entity's
            ' own arrays. If that array exists but is empty, the minimums stay at Double.MaxValue
            ' and the maximums at Double.MinValue, and True is still returned.
            If Form1.plfmod_VBOData Is Nothing Then Return False

            Dim tmp As New Point3D
            Dim xMin As Double = Double.MaxValue
            Dim yMin As Double = Double.MaxValue
            Dim zMin As Double = Double.MaxValue
            Dim xMax As Double = Double.MinValue
            Dim yMax As Double = Double.MinValue
            Dim zMax As Double = Double.MinValue

            Dim x, y, z As Double

            ' With no transformation or an identity one, raw coordinates are used. Otherwise every
            ' vertex is transformed before its extremes are taken, so the box fits the transformed
            ' set. For example, vertices (0,0,0) and (2,1,3) give min (0,0,0) and max (2,1,3).
            If tTraversalParams.Transformation Is Nothing OrElse tTraversalParams.Transformation.IsIdentity Then

                For t As Integer = 0 To Form1.plfmod_VBOData.Length - 1
                    x = Form1.plfmod_VBOData(t).x
                    y = Form1.plfmod_VBOData(t).y
                    z = Form1.plfmod_VBOData(t).z

                    If xMin > x Then xMin = x
                    If xMax < x Then xMax = x
                    If yMin > y Then yMin = y
                    If yMax < y Then yMax = y
                    If zMin > z Then zMin = z
                    If zMax < z Then zMax = z
                Next

                bbmin.X = xMin
                bbmin.Y = yMin
                bbmin.Z = zMin
                bbmax.X = xMax
                bbmax.Y = yMax
                bbmax.Z = zMax
            Else
                For t As Integer = 0 To Form1.plfmod_VBOData.Length - 1
                    tmp.X = Form1.plfmod_VBOData(t).x
                    tmp.Y = Form1.plfmod_VBOData(t).y
                    tmp.Z = Form1.plfmod_VBOData(t).z

                    tmp = tTraversalParams.Transformation * tmp

                    x = tmp.X
                    y = tmp.Y
                    z = tmp.Z

                    If xMin > x Then xMin = x
                    If xMax < x Then xMax = x
                    If yMin > y Then yMin = y
                    If yMax < y Then yMax = y
                    If zMin > z Then zMin = z
                    If zMax < z Then zMax = z
                Next

                bbmin.X = xMin
                bbmin.Y = yMin
                bbmin.Z = zMin
                bbmax.X = xMax
                bbmax.Y = yMax
                bbmax.Z = zMax
            End If

            ' A Nothing argument receives references to the cached fields. An existing point has
            ' its components overwritten instead, so the caller keeps its own objects.
            If boxMin Is Nothing Then
                boxMin = bbmin
                boxMax = bbmax
            Else
                boxMin.X = bbmin.X
                boxMin.Y = bbmin.Y
                boxMin.Z = bbmin.Z
                boxMax.X = bbmax.X
                boxMax.Y = bbmax.Y
                boxMax.Z = bbmax.Z
            End If

            Return True
        End Function

        ''' <summary>Releases all resources used by the Entity.</summary>
        Public Overrides Sub Dispose()
            MyBase.Dispose()
        End Sub

        Protected Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function
    End Class
    ''' <summary>The Class used to draw Treeview Rohrleitung in Eyeshot Form.</summary>
    Public Class plfmod_VBOMesh
        Inherits Mesh
        ''' <summary>
        ''' OpenGL buffer name; 0 means none has been generated yet. Compile creates it, and Dispose
        ''' deletes it and sets it back to 0.
        ''' </summary>
        Dim VBOvertexBuffer As Integer
        ''' <summary>
        ''' Byte size of the uploaded data: 32 bytes per vertex, read as position at offset 0 (3
        ''' floats), normal at 12 (3 floats) and texture coordinate at 28 (1 float). For example,
        ''' 1,000 vertices take 32,000 bytes.
        ''' </summary>
        Dim VBOverticesSize As Integer

        Public Sub New()
            ' Triangles and Vertices stay empty because every draw reads the buffer filled from
            ' plfmod_VBOData.
            MyBase.New(natureType.MulticolorSmooth)

            ' with IndexTriangles
            Me.Triangles = New IndexTriangle() {}
            Me.Vertices = New Point3D() {}
        End Sub
        ''' <summary>
        ''' Creates and sizes the buffer only on the first compile. Render and DrawForShadow later
        ''' upload VBOverticesSize bytes but draw plfmod_VBOData.Length vertices, so the array
        ''' length must match the first compile until Dispose resets the buffer.
        ''' </summary>
        Public Overrides Sub Compile(ByVal ccompileparams As CompileParams)
            If VBOvertexBuffer = 0 Then
                Dim ids() As Integer = gl.GenBuffersARB(1)
                ' generates Vertex buffer id	(to hold vertices and colors)

                VBOvertexBuffer = ids(0)

                'Vertex Buffer wird gefüllt
                VBOverticesSize = Form1.plfmod_VBOData.Length * 32 '(8 Elemente x 4 Byte )
                gl.BindBufferARB(gl.GL_ARRAY_BUFFER_ARB, VBOvertexBuffer)
                ' Reserves the storage with a null pointer, then fills it with BufferSubData. The
                ' stream-draw hint fits data that is uploaded again on each draw.
                gl.BufferData(gl.GL_ARRAY_BUFFER_ARB, VBOverticesSize, IntPtr.Zero, gl.GL_STREAM_DRAW)
                gl.BufferSubData(gl.GL_ARRAY_BUFFER_ARB, 0, VBOverticesSize, Form1.plfmod_VBOData) ' set vertex color data
                ' Unbinds so later client-array calls do not read their pointers as offsets into
                ' this buffer.
                gl.BindBufferARB(gl.GL_ARRAY_BUFFER_ARB, 0)
            End If
        End Sub
        ''' <summary>
        ''' Faces are hidden when the active mode's ShowFaces flag is off or its transparency mode
        ''' is _2_Transparency. In any other display mode they are always drawn.
        ''' </summary>
        Protected Overrides Sub Render(ByVal rrenderparams As RenderParams)
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then

                If Not Form1.plfmod_bShowFaces Then Exit Sub
                If Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._2_Transparency Then Exit Sub

            End If
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then

                If Not Form1.plftda_bShowFaces Then Exit Sub
                If Form1.plftda_iTransparentFaces = Form1.eTransparentFaces._2_Transparency Then Exit Sub
            End If

            'Color Buffer umdefinieren
            gl.ColorMaterial(gl.GL_FRONT_AND_BACK, gl.GL_AMBIENT_AND_DIFFUSE)

            'Lichtkranzeffekt unterbinden
            gl.LightModeli(gl.GL_LIGHT_MODEL_LOCAL_VIEWER, gl.GL_FALSE)

            'Z_Buffer Offset ( Verhindert, dass Flächen an desselben Stelle gezeichnet werden )
            gl.PolygonOffset(1.0, 1.0)


            gl.Enable(gl.GL_POLYGON_OFFSET_FILL)


            gl.Enable(gl.GL_COLOR_MATERIAL)
            gl.Enable(gl.GL_NORMALIZE)

            'Transparenz
            gl.Disable(gl.GL_BLEND)

            gl.Color4ub(255, 255, 255, 255)

            ' Per-vertex color comes from this 1D texture. The float at offset 28 is the
            ' coordinate that picks a color along it, and the color array is disabled below.
            rrenderparams.RenderContext.SetTexture(Form1.plfmod_ColorTexture1D, TextureBase.textureUnitType.Primary)

            gl.ActiveTexture(gl.GL_TEXTURE0)
            gl.Enable(gl.GL_TEXTURE_1D)
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER_ARB, VBOvertexBuffer)
            ' Uploading again on every render makes changes to the values in plfmod_VBOData
            ' visible without recompiling.
            gl.BufferSubData(gl.GL_ARRAY_BUFFER_ARB, 0, VBOverticesSize, Form1.plfmod_VBOData) ' set vertex color data
            gl.EnableClientState(gl.GL_VERTEX_ARRAY)
            gl.EnableClientState(gl.GL_NORMAL_ARRAY)
            gl.EnableClientState(gl.GL_TEXTURE_COORD_ARRAY)
            gl.DisableClientState(gl.GL_COLOR_ARRAY)
            ' While a buffer is bound, the last argument is a byte offset into it, and stride 32
            ' steps one vertex at a time.
            gl.VertexPointer(3, gl.GL_FLOAT, 32, 0)
            gl.NormalPointer(gl.GL_FLOAT, 32, 12)

            gl.TexCoordPointer(1, gl.GL_FLOAT, 32, 28) ' set vertex color data
            ' Independent triangles: each three consecutive entries form one triangle, so a count
            ' that is not a multiple of 3 leaves the last vertices unused.
            gl.DrawArrays(gl.GL_TRIANGLES, 0, Form1.plfmod_VBOData.Length)
            gl.ActiveTexture(gl.GL_TEXTURE0)
            gl.Disable(gl.GL_TEXTURE_1D)

            gl.DisableClientState(gl.GL_VERTEX_ARRAY)
            gl.DisableClientState(gl.GL_NORMAL_ARRAY)
            gl.DisableClientState(gl.GL_TEXTURE_COORD_ARRAY)


            ' Both buffer targets are unbound and the enabled states are turned back off, so later
            ' entities start from plain client arrays.
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER_ARB, 0)
            gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER_ARB, 0)
            gl.Disable(gl.GL_COLOR_MATERIAL)
            gl.Disable(gl.GL_NORMALIZE)

            'Transparenz
            gl.Disable(gl.GL_POLYGON_OFFSET_FILL)
            gl.Disable(gl.GL_BLEND)
            gl.Color4ub(0, 0, 0, 255)

        End Sub
        ''' <summary>Gets whether the entity is in the specified frustum or not.</summary>
        Public Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            ' Always True, so the mesh is never culled; its own vertex list is empty in any case.
            Return True
        End Function

        ''' <summary>
        ''' Left empty, so no isocurves or wireframe are drawn for this mesh.
        ''' </summary>
        Protected Overrides Sub DrawIsocurves(ByVal data As DrawParams)
        End Sub

        Protected Overrides Sub DrawWireframe(ByVal ddata As DrawParams)
        End Sub

        Protected Overrides Sub Draw(ByVal ddata As DrawParams)
            ' Normal drawing goes through Render, including its visibility checks.
            Render(ddata)
        End Sub
        ''' <summary>
        ''' Uses the same visibility rules as Render but sends only positions, since the shadow pass
        ''' needs no normals or texture.
        ''' </summary>
        Protected Overrides Sub DrawForShadow(ByVal data As RenderParams)
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plfmod Then
                If Form1.plfmod_iTransparentFaces = Form1.eTransparentFaces._2_Transparency Then Exit Sub
                If Not Form1.plfmod_bShowFaces Then Exit Sub
            End If
            If Form1.plfall_iDisplayMode = Form1.eDisplaymode.plftda Then
                If Form1.plftda_iTransparentFaces = Form1.eTransparentFaces._2_Transparency Then Exit Sub
                If Not Form1.plftda_bShowFaces Then Exit Sub
            End If
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER_ARB, VBOvertexBuffer)
            gl.BufferSubData(gl.GL_ARRAY_BUFFER_ARB, 0, VBOverticesSize, Form1.plfmod_VBOData) ' set vertex color data

            gl.EnableClientState(gl.GL_VERTEX_ARRAY)
            gl.VertexPointer(3, gl.GL_FLOAT, 32, 0)


            gl.DrawArrays(gl.GL_TRIANGLES, 0, Form1.plfmod_VBOData.Length)


            gl.DisableClientState(gl.GL_VERTEX_ARRAY)
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER_ARB, 0)

            gl.Color4ub(0, 0, 0, 255)
        End Sub

        ''' <summary>
        ''' Nothing is drawn in the selection pass.
        ''' </summary>
        Protected Overrides Sub DrawForSelection(ByVal data As GfxDrawForSelectionParams)
        End Sub

        ''' <summary>
        ''' Turns on the 1D texture flag only while the base class sets up the shader, so it samples
        ''' the color texture, then restores the flag for the other entities. While the mesh is
        ''' selected no shader is set here.
        ''' </summary>
        Protected Overrides Sub SetShader(ByVal data As DrawParams)
            If Not Me.Selected Then
                Dim texture1d As Boolean = data.ShaderParams.Texture1D
                data.ShaderParams.Texture1D = True
                MyBase.SetShader(data)
                data.ShaderParams.Texture1D = texture1d
            End If
        End Sub

        Protected Overrides Sub DrawSelected(ByVal ddata As DrawParams)
        End Sub
        ''' <summary>Releases all resources used by the Entity.</summary>
        Public Overrides Sub Dispose()
            ' Deletes the GL buffer and sets the id back to 0, so a later Compile would create a
            ' new one.
            Dim ids() As Integer = New Integer(0) {}
            ids(0) = VBOvertexBuffer
            gl.DeleteBuffersARB(ids)
            VBOvertexBuffer = 0
            MyBase.Dispose()
        End Sub
        ''' <summary>
        ''' Same extreme-value scan as in plftda_VBOSegmentLines. Here it builds new Point3D objects
        ''' on each call and always replaces the caller's references instead of copying into them.
        ''' </summary>
        Protected Overrides Function ComputeBoundingBox(ByVal tTraversalParams As TraversalParams, ByRef boxMin As Point3D, ByRef boxMax As Point3D) As Boolean
            Dim tmp As New Point3D
            Dim bbmin As New Point3D
            Dim bbmax As New Point3D
            Dim xMin As Double = Double.MaxValue
            Dim yMin As Double = Double.MaxValue
            Dim zMin As Double = Double.MaxValue
            Dim xMax As Double = Double.MinValue
            Dim yMax As Double = Double.MinValue
            Dim zMax As Double = Double.MinValue

            Dim x, y, z As Double

            If tTraversalParams.Transformation Is Nothing OrElse tTraversalParams.Transformation.IsIdentity Then

                For t As Integer = 0 To Form1.plfmod_VBOData.Length - 1
                    x = Form1.plfmod_VBOData(t).x
                    y = Form1.plfmod_VBOData(t).y
                    z = Form1.plfmod_VBOData(t).z

                    If xMin > x Then xMin = x
                    If xMax < x Then xMax = x
                    If yMin > y Then yMin = y
                    If yMax < y Then yMax = y
                    If zMin > z Then zMin = z
                    If zMax < z Then zMax = z
                Next

                bbmin.X = xMin
                bbmin.Y = yMin
                bbmin.Z = zMin
                bbmax.X = xMax
                bbmax.Y = yMax
                bbmax.Z = zMax
            Else
                For t As Integer = 0 To Form1.plfmod_VBOData.Length - 1
                    tmp.X = Form1.plfmod_VBOData(t).x
                    tmp.Y = Form1.plfmod_VBOData(t).y
                    tmp.Z = Form1.plfmod_VBOData(t).z

                    tmp = tTraversalParams.Transformation * tmp

                    x = tmp.X
                    y = tmp.Y
                    z = tmp.Z

                    If xMin > x Then xMin = x
                    If xMax < x Then xMax = x
                    If yMin > y Then yMin = y
                    If yMax < y Then yMax = y
                    If zMin > z Then zMin = z
                    If zMax < z Then zMax = z
                Next

                bbmin.X = xMin
                bbmin.Y = yMin
                bbmin.Z = zMin
                bbmax.X = xMax
                bbmax.Y = yMax
                bbmax.Z = zMax
            End If

            boxMin = bbmin
            boxMax = bbmax

            Return True
        End Function
        ''' <summary>
        ''' The base mesh vertices are empty, so every plfmod_VBOData vertex is passed, transformed,
        ''' to the camera helper together with the shared m1, m2, MinQ and MaxQ values.
        ''' </summary>
        Protected Overrides Sub ComputeOffsetOnCameraAxes(ByVal oOffsetOnCameraAxesParams As OffsetOnCameraAxesParams)

            Dim point As New Point3D


            ' vertices


            For t As Integer = 0 To Form1.plfmod_VBOData.Length - 1
                point.X = Form1.plfmod_VBOData(t).x
                point.Y = Form1.plfmod_VBOData(t).y
                point.Z = Form1.plfmod_VBOData(t).z

                ' Only the transformed product is passed on, so reusing the one point object
                ' across iterations does not change earlier results.
                Camera.ComputeOffsetOnCameraAxes(oOffsetOnCameraAxesParams.Transformation * point, oOffsetOnCameraAxesParams.m1, oOffsetOnCameraAxesParams.m2, oOffsetOnCameraAxesParams.MinQ, oOffsetOnCameraAxesParams.MaxQ)
            Next

        End Sub
        Protected Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            ' Always True, matching IsInFrustum, so frustum tests accept the mesh whatever its
            ' vertex data.
            Return True
        End Function

        Protected Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function
    End Class
End Module
