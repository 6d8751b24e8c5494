' Keeps module-level OpenGL buffer handles and sizes shared by three custom Eyeshot entities, plus
' helpers that convert a window position and size to and from a space-separated string, and a
' context-menu renderer. VBOMesh.Compile creates the three buffers once. It fills one array buffer
' with vertex positions, normals and 1D texture coordinates placed back to back, and two element
' buffers with line indices. VBOSIMLines draws edge and FE-mesh lines from that vertex buffer
' through the two index buffers, while VBOSIMUndeformedLines draws a client-side float array but
' only once the buffers exist. A zero handle means "not created", so both line entities skip
' drawing until Compile has run, and VBOMesh.Dispose deletes the buffers and zeros the handles
' again. All three entities switch off frustum culling and take their bounds from Form1 data
' rather than from their own empty base geometry.
Imports OpenGL


Module Module1
    ''' <summary>
    ''' Handle of the element buffer with edge line indices; zero until Compile creates it and again
    ''' after Dispose.
    ''' </summary>
    Private VBOlinebuffer As Integer
    ''' <summary>
    ''' Handle of the element buffer with FE-mesh line indices, created and deleted together with
    ''' the other two buffers.
    ''' </summary>
    Private VBOlinebufferFE As Integer
    ''' <summary>
    ''' Byte sizes set in Compile as array length times 4, since each float takes four bytes. They
    ''' also act as the byte offsets of the sections inside the shared array buffer.
    ''' </summary>
    Private VBOverticesSize As Integer
    Private VBOnormalsSize As Integer
    Private VBOTextureCoordsSize As Integer
    ''' <summary>
    ''' Byte sizes of the two index buffers; each 32-bit index takes four bytes, so DrawElements
    ''' divides these by 4 to get index counts.
    ''' </summary>
    Private VBOlineSize As Integer
    Private VBOlineSizeFE As Integer

    'Buffer reference.
    Friend VBOvertexBuffer As Integer = 0

    ''' <summary>
    ''' Parses four space-separated numbers in the order left, top, width, height; for example " 10
    ''' 20 800 600 " is trimmed, splits into four parts and yields a valid record. Empty input
    ''' returns all zeros with IsValid False, and so does any part count other than four or any
    ''' non-numeric part.
    ''' </summary>
    Friend Function ter_ConvertPositionStringToPosition(ByVal s As String) As Form1.eFormPositionAndSize
        Dim sret As Form1.eFormPositionAndSize = New Form1.eFormPositionAndSize

        sret.Left = 0
        sret.Top = 0
        sret.Width = 0
        sret.Height = 0
        sret.IsValid = False

        If s.Length = 0 Then
            Return sret
        End If

        ' Splits on single spaces, so a double space adds an empty part and the count check
        ' rejects the string; "10  20 800 600" gives five parts.
        Dim a() As String = Split(Trim(s), " ")

        If a.Length <> 4 Then
            'String Not valid
            Return sret
        End If

        If IsNumeric(a(0)) = False Then
            'String Not valid
            Return sret
        End If
        If IsNumeric(a(1)) = False Then
            'String Not valid
            Return sret
        End If
        If IsNumeric(a(2)) = False Then
            'String Not valid
            Return sret
        End If
        If IsNumeric(a(3)) = False Then
            'String Not valid
            Return sret
        End If

        ' These are implicit string-to-number conversions, relying on the four IsNumeric checks
        ' above having passed.
        sret.Left = a(0)
        sret.Top = a(1)
        sret.Width = a(2)
        sret.Height = a(3)

        ' A zero width or height leaves IsValid False but keeps the parsed numbers in the record.
        If sret.Width = 0 Then
            Return sret
        End If
        If sret.Height = 0 Then
            Return sret
        End If

        sret.IsValid = True

        Return sret
    End Function

    ''' <summary>
    ''' Inverse of the parser: each field is formatted with no decimals and joined with single
    ''' spaces, so 10, 20, 800, 600 becomes "10 20 800 600". An all-zero record or one with IsValid
    ''' False gives an empty string, which the parser reads back as an invalid record.
    ''' </summary>
    Friend Function ConvertPositionToPositionString(ByVal pos As Form1.eFormPositionAndSize) As String
        Dim s As String

        s = Format(pos.Left, "0") & " " & Format(pos.Top, "0") & " " & Format(pos.Width, "0") & " " & Format(pos.Height, "0")

        If s = "0 0 0 0" Then
            s = ""
        End If

        If pos.IsValid = False Then
            s = ""
        End If

        Return s
    End Function

#Region "Classes"
    ''' <summary> 
    ''' Class VBOLines will hold the vbo buffer and rendering method for lines 
    ''' </summary> 
    Public Class VBOSIMUndeformedLines
        Inherits devDept.Eyeshot.Entities.LinearPath
        ''' <summary>
        ''' Gives the base path an empty point array, so the entity has no geometry of its own and
        ''' both drawing and bounds come from Form1.
        ''' </summary>
        Public Sub New()
            MyBase.New(New devDept.Geometry.Point3D(-1) {})
        End Sub

        ''' <summary>
        ''' Draws plfsim_VBOUndeformedLines straight from the managed array at three floats per
        ''' vertex, with every two vertices forming one line. The buffer-handle checks only make it
        ''' wait until Compile has run. Fewer than 6 floats is less than one segment, so nothing is
        ''' drawn.
        ''' </summary>
        Protected Overrides Sub Render(rrenderparams As devDept.Eyeshot.RenderParams)
            If VBOvertexBuffer = 0 Then Exit Sub
            If VBOlinebuffer = 0 Then Exit Sub
            If Form1.plfsim_VBOUndeformedLines.Length < 6 Then Exit Sub

            If Form1.plfsim_EdgesUndeformedStructure Then
                gl.EnableClientState(gl.GL_VERTEX_ARRAY)
                ' The last argument is the float array itself, not a buffer offset. With 12
                ' floats, Length \ 3 gives 4 vertices, which is 2 lines.
                gl.VertexPointer(3, gl.GL_FLOAT, 0, Form1.plfsim_VBOUndeformedLines)
                gl.LineWidth(1)
                gl.ClearColor(0, 0, 0, 0)
                ' Lines are drawn black with zero alpha; ClearColor affects only later clears, not
                ' this draw.
                gl.Color4ub(0, 0, 0, 0)
                gl.DrawArrays(gl.GL_LINES, 0, Form1.plfsim_VBOUndeformedLines.Length \ 3)
                gl.DisableClientState(gl.GL_VERTEX_ARRAY)
            End If
        End Sub

        ''' <summary>
        ''' Returns the two corners stored in Form1 unchanged, or each corner multiplied by the
        ''' traversal transformation when one is set and not identity. Only those two points are
        ''' transformed, not all eight corners of the box.
        ''' </summary>
        Protected Overrides Function ComputeBoundingBox(tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean
            Dim bounds_min As devDept.Geometry.Point3D = devDept.Geometry.Point3D.MaxValue
            Dim bounds_max As devDept.Geometry.Point3D = devDept.Geometry.Point3D.MinValue

            If tTraversalParams.Transformation Is Nothing OrElse (tTraversalParams.Transformation.IsIdentity()) Then
                bounds_min = Form1.plfsim_BoundingBox_min
                bounds_max = Form1.plfsim_BoundingBox_max
            Else
                bounds_min = tTraversalParams.Transformation * Form1.plfsim_BoundingBox_min
                bounds_max = tTraversalParams.Transformation * Form1.plfsim_BoundingBox_max
            End If

            boxMin = bounds_min
            boxMax = bounds_max
            Return True
        End Function

        ''' <summary>
        ''' This override and the two below always answer True, so Eyeshot treats the entity as
        ''' visible in every view and never culls it.
        ''' </summary>
        Protected Overrides Function InsideOrCrossingFrustum(ffrustumparams As devDept.Eyeshot.FrustumParams) As Boolean
            Return True
        End Function

        Protected Overrides Function AllVerticesInFrustum(data As devDept.Eyeshot.FrustumParams) As Boolean
            Return True
        End Function

        Public Overrides Function IsInFrustum(data As devDept.Eyeshot.FrustumParams, center As devDept.Geometry.Point3D, radius As Double) As Boolean
            Return True 'kein Culling
        End Function

    End Class

    ''' <summary>
    ''' Draws line sets from the shared vertex buffer through the two index buffers: structure edges
    ''' when plfsim_EdgesDeformedStructure is set and FE-mesh lines when plfsim_FEMesh is set. Each
    ''' set is drawn in one call when every group is shown, or group by group when any group in
    ''' pla_arrGroups is hidden.
    ''' </summary>
    Public Class VBOSIMLines
        Inherits devDept.Eyeshot.Entities.LinearPath
        Public Sub New()
            MyBase.New(New devDept.Geometry.Point3D(-1) {})
        End Sub

        Protected Overrides Sub Render(rrenderparams As devDept.Eyeshot.RenderParams)
            If VBOvertexBuffer = 0 Then Exit Sub
            If VBOlinebuffer = 0 Then Exit Sub
            '*************** Render the Object **********************

            If Form1.plfsim_EdgesDeformedStructure = True Then
                ' Positions come from the shared array buffer at offset 0, three floats per
                ' vertex; VBOMesh rewrites these same positions in its render pass.
                gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
                gl.EnableClientState(gl.GL_VERTEX_ARRAY)
                gl.VertexPointer(3, gl.GL_FLOAT, 0, 0)

                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlinebuffer)
                gl.LineWidth(Form1.plfsim_iLineThickness)
                'Render the vertex buffer data
                gl.ClearColor(0, 0, 0, 0)
                gl.Color4ub(0, 0, 0, 0)

                'SwitchedOff?
                Dim SomethingIsSwitchedOff As Boolean = False
                ' Any group with bShow False switches from one draw of the whole index buffer to
                ' per-group draws. An empty group array counts as nothing switched off.
                For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                    If Not Form1.pla_arrGroups(i).bShow Then SomethingIsSwitchedOff = True
                Next
                'Full Set
                If SomethingIsSwitchedOff = False Then
                    ' VBOlineSize is in bytes, so \ 4 gives the index count; for example, 4000
                    ' bytes draw 1000 indices, which is 500 lines.
                    gl.DrawElements(gl.GL_LINES, VBOlineSize \ 4, gl.GL_UNSIGNED_INT, 0)
                Else
                    'Partly
                    Dim EdgeStart As Integer
                    Dim EdgeEnde As Integer
                    For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                        EdgeStart = Form1.pla_arrGroups(i).EdgeStart
                        EdgeEnde = Form1.pla_arrGroups(i).EdgeEnde

                        'SwitchedOn or bShowAll For hidden bodies
                        If (Form1.pla_arrGroups(i).bShow = True Or Form1.plfsim_bShowEdgesofHiddenParts = True) AndAlso (EdgeStart > 0 Or EdgeEnde > 0) Then
                            ' The offset is in bytes, so it is EdgeStart * 4, and the count is the
                            ' span plus 2. EdgeStart 10 and EdgeEnde 20 draw 12 indices starting
                            ' at byte 40.
                            gl.DrawElements(gl.GL_LINES, (EdgeEnde - EdgeStart) + 2, gl.GL_UNSIGNED_INT, EdgeStart * 4)
                        End If
                    Next i
                End If

                ' With the FE mesh on, its lines are drawn after the edges. They use the same
                ' bound vertex buffer but switch to the FE index buffer.
                If Form1.plfsim_FEMesh = True Then
                    '*************** FE mesh with Deformations *********************
                    If SomethingIsSwitchedOff = False Then
                        'alle Knoten anzeigen
                        gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, 0)
                        ' Binding the FE index buffer replaces the edge index buffer for the draws
                        ' that follow.
                        gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlinebufferFE)

                        gl.LineWidth(1)
                        'Render the vertex buffer data
                        gl.ClearColor(0, 0, 0, 0) 'Hintergrund schwarz
                        gl.Color4ub(0, 0, 0, 0)   'Zeichnen schwarz


                        ' Full FE set: byte size \ 4 indices from the start of the FE index
                        ' buffer.
                        gl.DrawElements(gl.GL_LINES, VBOlineSizeFE \ 4, gl.GL_UNSIGNED_INT, 0)
                    Else
                        gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlinebufferFE)

                        gl.LineWidth(1)
                        'Render the vertex buffer data
                        gl.ClearColor(0, 0, 0, 0) 'Hintergrund schwarz
                        gl.Color4ub(0, 0, 0, 0)   'Zeichnen schwarz

                        Dim EdgeStart As Integer
                        Dim EdgeEnde As Integer
                        For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                            EdgeStart = Form1.pla_arrGroups(i).FEEdgeStart
                            EdgeEnde = Form1.pla_arrGroups(i).FEEdgeEnde

                            ' Unlike the edge pass, this pass draws shown groups only, even when
                            ' plfsim_bShowEdgesofHiddenParts is set. The count is the plain span
                            ' FEEdgeEnde - FEEdgeStart with nothing added.
                            If (Form1.pla_arrGroups(i).bShow = True) AndAlso (EdgeStart > 0 Or EdgeEnde > 0) Then
                                gl.DrawElements(gl.GL_LINES, EdgeEnde - EdgeStart, gl.GL_UNSIGNED_INT, EdgeStart * 4)
                            End If
                        Next i
                    End If
                End If

                ' Disables the vertex array and unbinds both buffers, so later drawing that passes
                ' client-side arrays does not read them as offsets into these buffers.
                gl.DisableClientState(gl.GL_VERTEX_ARRAY)
                gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)
                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, 0)
                '*************** Mit Deformation ****************** Ende
            End If

            ' FE mesh without edges uses the same setup, but only the FE index buffer. This branch
            ' and the one above test opposite values of plfsim_EdgesDeformedStructure, so at most
            ' one of them runs.
            If Form1.plfsim_EdgesDeformedStructure = False And Form1.plfsim_FEMesh = True Then
                '*************** FE mesh ohne Deformations *********************
                gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
                gl.EnableClientState(gl.GL_VERTEX_ARRAY)
                gl.VertexPointer(3, gl.GL_FLOAT, 0, 0)

                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlinebufferFE)
                gl.LineWidth(1)
                'Render the vertex buffer data
                gl.ClearColor(0, 0, 0, 0) 'Hintergrund schwarz
                gl.Color4ub(0, 0, 0, 0)   'Zeichnen schwarz

                'SwitchedOff?
                Dim SomethingIsSwitchedOff As Boolean = False
                For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                    If Not Form1.pla_arrGroups(i).bShow Then SomethingIsSwitchedOff = True
                Next
                'Full Set
                If SomethingIsSwitchedOff = False Then
                    gl.DrawElements(gl.GL_LINES, VBOlineSizeFE \ 4, gl.GL_UNSIGNED_INT, 0)
                Else
                    'Partly
                    Dim EdgeStart As Integer
                    Dim EdgeEnde As Integer
                    For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                        EdgeStart = Form1.pla_arrGroups(i).FEEdgeStart
                        EdgeEnde = Form1.pla_arrGroups(i).FEEdgeEnde
                        ' Per-group FE draw as in the pass above: shown groups only, FEEdgeEnde -
                        ' FEEdgeStart indices starting at byte FEEdgeStart * 4.
                        If (Form1.pla_arrGroups(i).bShow = True AndAlso (EdgeStart > 0 Or EdgeEnde > 0)) Then
                            gl.DrawElements(gl.GL_LINES, (EdgeEnde - EdgeStart), gl.GL_UNSIGNED_INT, EdgeStart * 4)
                        End If
                    Next i
                End If

                gl.DisableClientState(gl.GL_VERTEX_ARRAY)
                gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)
                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, 0)
            End If

            '*************** Render the Object **********************
            'RESET
            gl.Color4ub(0, 0, 0, 255)
        End Sub

        ''' <summary>
        ''' Same box logic as VBOSIMUndeformedLines: Form1's stored corners, transformed only when a
        ''' non-identity transformation is given.
        ''' </summary>
        Protected Overrides Function ComputeBoundingBox(tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean
            Dim bounds_min As devDept.Geometry.Point3D = devDept.Geometry.Point3D.MaxValue
            Dim bounds_max As devDept.Geometry.Point3D = devDept.Geometry.Point3D.MinValue

            If tTraversalParams.Transformation Is Nothing OrElse (tTraversalParams.Transformation.IsIdentity()) Then
                bounds_min = Form1.plfsim_BoundingBox_min
                bounds_max = Form1.plfsim_BoundingBox_max
            Else
                bounds_min = tTraversalParams.Transformation * Form1.plfsim_BoundingBox_min
                bounds_max = tTraversalParams.Transformation * Form1.plfsim_BoundingBox_max
            End If

            boxMin = bounds_min
            boxMax = bounds_max
            Return True
        End Function

        ''' <summary>
        ''' Always True, together with the two overrides below, so this entity is never culled.
        ''' </summary>
        Protected Overrides Function InsideOrCrossingFrustum(ffrustumparams As devDept.Eyeshot.FrustumParams) As Boolean
            Return True
        End Function

        Protected Overrides Function AllVerticesInFrustum(data As devDept.Eyeshot.FrustumParams) As Boolean
            Return True
        End Function

        Public Overrides Function IsInFrustum(data As devDept.Eyeshot.FrustumParams, center As devDept.Geometry.Point3D, radius As Double) As Boolean
            Return True 'kein Culling
        End Function

    End Class

    ''' <summary>
    ''' Mesh entity whose triangles live in the shared array buffer instead of the base mesh. It
    ''' creates and owns all three module buffers, draws the triangles colored through a 1D texture,
    ''' and supplies bounds and camera offsets from Form1 vertex arrays.
    ''' </summary>
    Public Class VBOMesh
        Inherits devDept.Eyeshot.Entities.Mesh
        ''' <summary>
        ''' Starts with no triangles and no vertices, so the base mesh holds no geometry; all
        ''' rendering reads the shared buffers.
        ''' </summary>
        Public Sub New()
            MyBase.New(CType(4, devDept.Eyeshot.Entities.Mesh.natureType)) 'ignored
            Triangles = New devDept.Geometry.IndexTriangle(-1) {}
            Vertices = New devDept.Geometry.Point3D(-1) {}
        End Sub

        ''' <summary>
        ''' Creates the buffers only while VBOvertexBuffer is zero, so repeated compiles reuse them
        ''' and a compile after Dispose creates new ones. The byte sizes are fixed from the array
        ''' lengths at this moment, and later updates write those same byte counts.
        ''' </summary>
        Public Overrides Sub Compile(cCompileParams As devDept.Eyeshot.CompileParams)
            If VBOvertexBuffer = 0 Then
                'Generate the buffer
                Dim bufferids() As Integer = gl.GenBuffersARB(3)
                VBOvertexBuffer = bufferids(0)
                VBOlinebuffer = bufferids(1)
                VBOlinebufferFE = bufferids(2)

                ' Each length times 4 bytes; 9000 position floats give 36000 bytes.
                VBOverticesSize = Form1.plfsim_VBOverticesRESULT.Length * 4
                VBOnormalsSize = Form1.plfsim_VBOnormals.Length * 4
                VBOlineSize = Form1.plfsim_VBOlines.Length * 4
                VBOlineSizeFE = Form1.plfsim_VBOlinesFE.Length * 4
                VBOTextureCoordsSize = Form1.plfsim_VBOTextureCoords.Length * 4

                gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
                ' Reserves one block for all three sections without data, then fills them in
                ' order: positions at 0, normals at VBOverticesSize, texture coordinates after
                ' both. With 36000 bytes each of positions and normals, the texture coordinates
                ' start at byte 72000. Stream draw suits the position section, which the render
                ' passes rewrite on every call.
                gl.BufferData(gl.GL_ARRAY_BUFFER, VBOverticesSize + VBOnormalsSize + VBOTextureCoordsSize, IntPtr.Zero, gl.GL_STREAM_DRAW)
                gl.BufferSubData(gl.GL_ARRAY_BUFFER, 0, VBOverticesSize, Form1.plfsim_VBOverticesRESULT)
                gl.BufferSubData(gl.GL_ARRAY_BUFFER, VBOverticesSize, VBOnormalsSize, Form1.plfsim_VBOnormals)
                gl.BufferSubData(gl.GL_ARRAY_BUFFER, VBOverticesSize + VBOnormalsSize, VBOTextureCoordsSize, Form1.plfsim_VBOTextureCoords)
                gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)

                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlinebuffer)
                ' Each index set goes into its own element buffer, which is unbound after the
                ' upload so the binding does not carry into later drawing.
                gl.BufferData(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlineSize, Form1.plfsim_VBOlines, gl.GL_STATIC_DRAW)
                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, 0)

                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlinebufferFE)
                gl.BufferData(gl.GL_ELEMENT_ARRAY_BUFFER, VBOlineSizeFE, Form1.plfsim_VBOlinesFE, gl.GL_STATIC_DRAW)
                gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, 0)
            End If
            ' The base compile runs whether or not buffers were created in this call.
            MyBase.Compile(cCompileParams)
        End Sub

        ''' <summary>
        ''' Rewrites the position and normal sections in place from the current Form1 arrays,
        ''' leaving the texture coordinates alone. It does nothing before Compile has created the
        ''' buffer.
        ''' </summary>
        Public Sub Assign_New_Data()
            If VBOvertexBuffer = 0 Then Exit Sub
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
            gl.BufferSubData(gl.GL_ARRAY_BUFFER, 0, VBOverticesSize, Form1.plfsim_VBOverticesRESULT)
            gl.BufferSubData(gl.GL_ARRAY_BUFFER, VBOverticesSize, VBOnormalsSize, Form1.plfsim_VBOnormals)
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)
        End Sub

        ''' <summary>
        ''' Rewrites only the normals section, at offset VBOverticesSize.
        ''' </summary>
        Public Sub Assign_Normals()
            If VBOvertexBuffer = 0 Then Exit Sub
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
            gl.BufferSubData(gl.GL_ARRAY_BUFFER, VBOverticesSize, VBOnormalsSize, Form1.plfsim_VBOnormals)
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)
        End Sub

        ''' <summary>
        ''' Rewrites only the texture-coordinate section, which starts after positions and normals.
        ''' </summary>
        Public Sub Assign_TexCoords()
            If VBOvertexBuffer = 0 Then Exit Sub
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
            gl.BufferSubData(gl.GL_ARRAY_BUFFER, VBOverticesSize + VBOnormalsSize, VBOTextureCoordsSize, Form1.plfsim_VBOTextureCoords)
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)
        End Sub

        Protected Overrides Sub Render(rrenderparams As devDept.Eyeshot.RenderParams)
            ' All drawing of this entity goes through plfsim_Render.
            plfsim_Render(rrenderparams)
        End Sub

        ''' <summary>
        ''' Draws the triangles lit on both faces, with their color taken from a 1D texture through
        ''' one texture coordinate per vertex; the color array stays disabled. Positions are
        ''' re-uploaded on every call, so changes to plfsim_VBOverticesRESULT show without a
        ''' separate update. The capabilities enabled here are disabled again at the end.
        ''' </summary>
        Public Sub plfsim_Render(rrenderparams As devDept.Eyeshot.RenderParams)
            '## Render nodes##
            gl.ColorMaterial(gl.GL_FRONT_AND_BACK, gl.GL_DIFFUSE)
            gl.LightModeli(gl.GL_LIGHT_MODEL_TWO_SIDE, 1)
            ' The polygon offset pushes filled triangles slightly back in depth, so lines drawn at
            ' the same positions by VBOSIMLines are not lost to depth fighting.
            gl.PolygonOffset(1, 1)
            gl.Enable(gl.GL_POLYGON_OFFSET_FILL)
            gl.Enable(gl.GL_COLOR_MATERIAL)
            gl.Enable(gl.GL_NORMALIZE)
            gl.Color4ub(255, 255, 255, 255) 'set the color
            rrenderparams.RenderContext.SetTexture(Form1.plfsim_ColorTexture1D) 'Die Texture im Initialize-Schritt gesetzt

            '******** Ab hier VBO für Nodes *************************

            gl.ActiveTexture(gl.GL_TEXTURE0)
            gl.Enable(gl.GL_TEXTURE_1D)

            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
            gl.BufferSubData(gl.GL_ARRAY_BUFFER, 0, VBOverticesSize, Form1.plfsim_VBOverticesRESULT)

            'Configure This with pointers to the rendering data.

            'Enable Vertex Arrays
            gl.EnableClientState(gl.GL_VERTEX_ARRAY)
            gl.EnableClientState(gl.GL_NORMAL_ARRAY)
            gl.DisableClientState(gl.GL_COLOR_ARRAY)
            gl.EnableClientState(gl.GL_TEXTURE_COORD_ARRAY)

            ' These are byte offsets into the bound buffer and match the layout set in Compile:
            ' positions at 0, normals after the positions, and one texture coordinate per vertex
            ' after the normals.
            gl.VertexPointer(3, gl.GL_FLOAT, 0, 0)
            gl.NormalPointer(gl.GL_FLOAT, 0, VBOverticesSize)
            gl.TexCoordPointer(1, gl.GL_FLOAT, 0, VBOverticesSize + VBOnormalsSize)

            'Render the vertex buffer data

            Dim SomethingIsSwitchedOff As Boolean = False
            For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                If Not Form1.pla_arrGroups(i).bShow Then SomethingIsSwitchedOff = True
            Next
            'Full Set
            If SomethingIsSwitchedOff = False Then
                ' VBOverticesSize \ 12 is bytes divided by 12 bytes per vertex, so it is the
                ' vertex count DrawArrays expects; 36000 bytes give 3000 vertices, which is 1000
                ' triangles.
                Dim total_triangles As Integer = VBOverticesSize \ (4 * 3)
                gl.DrawArrays(gl.GL_TRIANGLES, 0, total_triangles)
            Else
                'Partly
                Dim TriangleStart As Integer
                Dim TriangleEnde As Integer
                ' Per-group draw from vertex TriangleStart with the span plus 3 as count.
                ' TriangleStart 30 and TriangleEnde 57 draw 30 vertices, which is ten triangles.
                For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                    TriangleStart = Form1.pla_arrGroups(i).TriangleStart
                    TriangleEnde = Form1.pla_arrGroups(i).TriangleEnde

                    If Form1.pla_arrGroups(i).bShow Then gl.DrawArrays(gl.GL_TRIANGLES, TriangleStart, (TriangleEnde - TriangleStart) + 3)
                Next

                'Beams
                SomethingIsSwitchedOff = True
                For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                    If Form1.pla_arrGroups(i).bShow Then SomethingIsSwitchedOff = False
                Next
                If SomethingIsSwitchedOff = False AndAlso Form1.plfsim_arrEdgeBeams.Count > 0 Then
                    ' Beam vertices follow iplfsim_VBOVerticesCount_WithoutBeams floats, and
                    ' dividing float counts by 3 gives vertex indices. With 9000 and 10800 floats
                    ' this draws vertices 3000 to 3599.
                    TriangleStart = Form1.iplfsim_VBOVerticesCount_WithoutBeams \ 3
                    TriangleEnde = Form1.plfsim_VBOverticesRESULT.Length \ 3
                    gl.DrawArrays(gl.GL_TRIANGLES, TriangleStart, TriangleEnde - TriangleStart)
                End If
            End If

            ' Switches texture unit 0 back to no 1D texture before the client arrays are disabled.
            gl.ActiveTexture(gl.GL_TEXTURE0)
            gl.Disable(gl.GL_TEXTURE_1D)

            '*******ENDE ************
            gl.DisableClientState(gl.GL_TEXTURE_COORD_ARRAY)
            gl.DisableClientState(gl.GL_NORMAL_ARRAY)
            gl.DisableClientState(gl.GL_COLOR_ARRAY)
            gl.DisableClientState(gl.GL_VERTEX_ARRAY)

            gl.Disable(gl.GL_POLYGON_OFFSET_FILL)
            gl.Disable(gl.GL_COLOR_MATERIAL)
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)
            gl.BindBufferARB(gl.GL_ELEMENT_ARRAY_BUFFER, 0)
            gl.Disable(gl.GL_NORMALIZE)

            '##RESET
            gl.Color4ub(0, 0, 0, 255)
        End Sub

        ''' <summary>
        ''' When the entity is not selected, Texture1D is forced on for the base shader setup and
        ''' restored afterwards, so the change does not outlast this call. When it is selected, no
        ''' shader setup happens here.
        ''' </summary>
        Protected Overrides Sub SetShader(data As devDept.Eyeshot.DrawParams)
            If Not (Selected) Then
                Dim temp As Boolean = data.ShaderParams.Texture1D
                data.ShaderParams.Texture1D = True
                MyBase.SetShader(data)
                data.ShaderParams.Texture1D = temp
            End If
        End Sub

        ''' <summary>
        ''' This override and the two below are left empty, so the base mesh's isocurve, wireframe
        ''' and regular draw paths produce nothing for this entity.
        ''' </summary>
        Protected Overrides Sub DrawIsocurves(data As devDept.Eyeshot.DrawParams)
            'keine isokurven
        End Sub

        Protected Overrides Sub DrawWireframe(ddrawParams As devDept.Eyeshot.DrawParams)
            'keine drahtgittermodelle
        End Sub

        Protected Overrides Sub Draw(ddrawParams As devDept.Eyeshot.DrawParams)
        End Sub

        ''' <summary>
        ''' Shadow pass: draws positions only, and only when plfall_bShadows is set. Positions are
        ''' re-uploaded first, as in plfsim_Render. Unlike plfsim_Render, the partial path here adds
        ''' no beam triangles.
        ''' </summary>
        Protected Overrides Sub DrawForShadow(data As devDept.Eyeshot.RenderParams)
            If Form1.plfall_bShadows = False Then Exit Sub
            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, VBOvertexBuffer)
            gl.BufferSubData(gl.GL_ARRAY_BUFFER, 0, VBOverticesSize, Form1.plfsim_VBOverticesRESULT)

            'Enable Vertices array
            gl.EnableClientState(gl.GL_VERTEX_ARRAY)

            'Configure This with pointers to the rendering data.
            gl.VertexPointer(3, gl.GL_FLOAT, 0, 0)

            'Render the vertex buffer data

            Dim SomethingIsSwitchedOff As Boolean = False
            For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                If Not Form1.pla_arrGroups(i).bShow Then SomethingIsSwitchedOff = True
            Next
            'Full Set
            If SomethingIsSwitchedOff = False Then
                Dim total_triangles As Integer = VBOverticesSize \ (4 * 3)
                gl.DrawArrays(gl.GL_TRIANGLES, 0, total_triangles)
            Else
                'Partly
                Dim TriangleStart As Integer
                Dim TriangleEnde As Integer

                For i As Integer = 0 To Form1.pla_arrGroups.Length - 1
                    TriangleStart = Form1.pla_arrGroups(i).TriangleStart
                    TriangleEnde = Form1.pla_arrGroups(i).TriangleEnde

                    If Form1.pla_arrGroups(i).bShow Then gl.DrawArrays(gl.GL_TRIANGLES, TriangleStart, (TriangleEnde - TriangleStart) + 3)
                Next
            End If

            gl.DisableClientState(gl.GL_VERTEX_ARRAY)

            gl.BindBufferARB(gl.GL_ARRAY_BUFFER, 0)
            '##RESET
            gl.Color4ub(0, 0, 0, 255)
        End Sub

        ''' <summary>
        ''' Empty, so the entity adds nothing to the selection pass.
        ''' </summary>
        Protected Overrides Sub DrawForSelection(data As devDept.Eyeshot.GfxDrawForSelectionParams)
        End Sub

        ''' <summary>
        ''' Empty, so the entity has no separate selected appearance.
        ''' </summary>
        Protected Overrides Sub DrawSelected(ddata As devDept.Eyeshot.DrawParams)
        End Sub

        ''' <summary>
        ''' Deletes all three shared buffers and zeros their handles. Both line entities then stop
        ''' drawing, and a later Compile creates fresh buffers.
        ''' </summary>
        Public Overrides Sub Dispose()
            'Delete the Vertex Buffer Object from the memory (GPU memory)
            gl.DeleteBuffersARB({VBOvertexBuffer, VBOlinebuffer, VBOlinebufferFE})
            VBOvertexBuffer = 0
            VBOlinebuffer = 0
            VBOlinebufferFE = 0
            MyBase.Dispose()
        End Sub

        ''' <summary>
        ''' ersetzt, um passende buffergrösse einzustellen
        ''' </summary>
        Protected Overrides Function ComputeBoundingBox(tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean
            ' Reads plfsim_VBOvertices, not the RESULT array, and takes only the first point of
            ' each 9-float group, which is the first vertex of each triangle. With fewer than 9
            ' floats the loop does not run and the box stays at Double.MaxValue and
            ' Double.MinValue.
            Dim bounds_min As devDept.Geometry.Point3D = devDept.Geometry.Point3D.MaxValue
            Dim bounds_max As devDept.Geometry.Point3D = devDept.Geometry.Point3D.MinValue

            Dim p As devDept.Geometry.Point3D = New devDept.Geometry.Point3D()

            Dim minX As Double = Double.MaxValue
            Dim minY As Double = Double.MaxValue
            Dim minZ As Double = Double.MaxValue
            Dim maxX As Double = Double.MinValue
            Dim maxY As Double = Double.MinValue
            Dim maxZ As Double = Double.MinValue

            If tTraversalParams.Transformation Is Nothing OrElse (tTraversalParams.Transformation.IsIdentity()) Then
                Dim x As Double, y As Double, z As Double

                ' With 27 floats, t takes the values 0, 9 and 18, so the points at floats 0, 9 and
                ' 18 are read.
                For t As Integer = 0 To Form1.plfsim_VBOvertices.Length - 9 Step 9
                    x = Form1.plfsim_VBOvertices(t + 0)
                    y = Form1.plfsim_VBOvertices(t + 1)
                    z = Form1.plfsim_VBOvertices(t + 2)

                    If minX > x Then minX = x
                    If maxX < x Then maxX = x

                    If minY > y Then minY = y
                    If maxY < y Then maxY = y

                    If minZ > z Then minZ = z
                    If maxZ < z Then maxZ = z
                Next t

                bounds_min.X = minX
                bounds_min.Y = minY
                bounds_min.Z = minZ

                bounds_max.X = maxX
                bounds_max.Y = maxY
                bounds_max.Z = maxZ
            Else
                Dim x As Double, y As Double, z As Double
                For t As Integer = 0 To Form1.plfsim_VBOvertices.Length - 9 Step 9
                    p.X = Form1.plfsim_VBOvertices(t + 0)
                    p.Y = Form1.plfsim_VBOvertices(t + 1)
                    p.Z = Form1.plfsim_VBOvertices(t + 2)

                    ' Each sampled point is transformed before it is compared, so the box encloses
                    ' the transformed points rather than transformed corners.
                    p = tTraversalParams.Transformation * p
                    x = p.X
                    y = p.Y
                    z = p.Z

                    If minX > x Then minX = x
                    If maxX < x Then maxX = x

                    If minY > y Then minY = y
                    If maxY < y Then maxY = y

                    If minZ > z Then minZ = z
                    If maxZ < z Then maxZ = z
                Next t

                bounds_min.X = minX
                bounds_min.Y = minY
                bounds_min.Z = minZ

                bounds_max.X = maxX
                bounds_max.Y = maxY
                bounds_max.Z = maxZ
            End If

            boxMin = bounds_min
            boxMax = bounds_max
            Return True
        End Function

        ''' <summary>
        ''' Passes the first vertex of each triangle in plfsim_VBOverticesRESULT, multiplied by the
        ''' transformation, to Camera.ComputeOffsetOnCameraAxes with the same m1, m2, MinQ and MaxQ
        ''' arguments each time.
        ''' </summary>
        Protected Overrides Sub ComputeOffsetOnCameraAxes(oOffsetOnCameraAxesParams As devDept.Eyeshot.OffsetOnCameraAxesParams)
            Dim v As New devDept.Geometry.Point3D()

            For i As Integer = 0 To Form1.plfsim_VBOverticesRESULT.Length - 9 Step 9
                v.X = Form1.plfsim_VBOverticesRESULT(i)
                v.Y = Form1.plfsim_VBOverticesRESULT(i + 1)
                v.Z = Form1.plfsim_VBOverticesRESULT(i + 2)
                devDept.Eyeshot.Camera.ComputeOffsetOnCameraAxes(oOffsetOnCameraAxesParams.Transformation * v, oOffsetOnCameraAxesParams.m1, oOffsetOnCameraAxesParams.m2, oOffsetOnCameraAxesParams.MinQ, oOffsetOnCameraAxesParams.MaxQ)
            Next i
        End Sub

        ''' <summary>
        ''' Always True, together with the two overrides below, so the mesh is never culled.
        ''' </summary>
        Protected Overrides Function InsideOrCrossingFrustum(ffrustumparams As devDept.Eyeshot.FrustumParams) As Boolean
            Return True
        End Function

        Protected Overrides Function AllVerticesInFrustum(data As devDept.Eyeshot.FrustumParams) As Boolean
            Return True
        End Function

        Public Overrides Function IsInFrustum(data As devDept.Eyeshot.FrustumParams, center As devDept.Geometry.Point3D, radius As Double) As Boolean
            Return True 'kein Culling
        End Function

    End Class
#End Region

    ''' <summary>
    ''' Sorgt dafür, dass die Menupunkte des Kontextmenues weiss hinterlegt werden.
    ''' </summary>
    Friend Class MyMenuRenderer
        Inherits ToolStripProfessionalRenderer

        ''' <summary>
        ''' Fills the whole item white, then fills an inner area one pixel smaller on each side,
        ''' which leaves a white border. The inner fill is white, light grey when the item is
        ''' selected, or the item's own back color at alpha 180 when that color is not white. The
        ''' back-color test runs last, so it wins over the selection grey.
        ''' </summary>
        Protected Overrides Sub OnRenderMenuItemBackground(e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            Dim z As Rectangle
            Dim c As Color

            z = New Rectangle(New Point(0, 0), New Size(e.Item.Size.Width, e.Item.Height))
            c = Color.White
            Using LB As New SolidBrush(c)
                e.Graphics.FillRectangle(LB, z)
            End Using

            z = New Rectangle(New Point(1, 1), New Size(e.Item.Size.Width - 2, e.Item.Height - 2))
            If e.Item.Selected Then
                c = Color.FromArgb(240, 240, 240)
            End If
            If e.Item.BackColor <> Color.White Then
                c = Color.FromArgb(180, e.Item.BackColor.R, e.Item.BackColor.G, e.Item.BackColor.B)
            End If
            Using LB As New SolidBrush(c)
                e.Graphics.FillRectangle(LB, z)
            End Using
        End Sub

        'Separator normal anzeigen
        Protected Overrides Sub OnRenderSeparator(e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)
            ' Paints the separator's area white first, then lets the base renderer draw the
            ' separator line over it.
            Dim z As Rectangle
            Dim c As Color

            z = New Rectangle(New Point(0, 0), New Size(e.Item.Width, e.Item.Height))
            c = Color.White
            Using LB As New SolidBrush(c)
                e.Graphics.FillRectangle(LB, z)
            End Using

            MyBase.OnRenderSeparator(e)
            Exit Sub

        End Sub


    End Class
End Module
