' Stand-in for the OpenGL binding of the commercial 3-D control library the program draws with.
' There is no GL context: every call does nothing, buffer ids count up, queries answer 0.
Namespace OpenGL

    Public Enum EnableCap
        LineSmooth
        PointSmooth
    End Enum

    Public Enum BeginMode
        Points
        Lines
    End Enum

    Public NotInheritable Class gl
        Public Const GL_FALSE As Integer = 0
        Public Const GL_POINTS As Integer = 0, POINTS As Integer = 0
        Public Const GL_LINES As Integer = 1, LINES As Integer = 1
        Public Const GL_TRIANGLES As Integer = 4
        Public Const QUADS As Integer = 7
        Public Const GL_SRC_ALPHA As Integer = &H302, SRC_ALPHA As Integer = &H302
        Public Const GL_ONE_MINUS_SRC_ALPHA As Integer = &H303, ONE_MINUS_SRC_ALPHA As Integer = &H303
        Public Const GL_FRONT_AND_BACK As Integer = &H408, FRONT_AND_BACK As Integer = &H408
        Public Const OUT_OF_MEMORY As Integer = &H505
        Public Const LINE_STIPPLE As Integer = &HB24
        Public Const GL_LIGHT_MODEL_LOCAL_VIEWER As Integer = &HB51
        Public Const GL_LIGHT_MODEL_TWO_SIDE As Integer = &HB52, LIGHT_MODEL_TWO_SIDE As Integer = &HB52
        Public Const GL_COLOR_MATERIAL As Integer = &HB57, COLOR_MATERIAL As Integer = &HB57
        Public Const MAX_LIGHTS As Integer = &HD31
        Public Const MAX_TEXTURE_SIZE As Integer = &HD33
        Public Const GL_TEXTURE_1D As Integer = &HDE0
        Public Const GL_BLEND As Integer = &HBE2, BLEND As Integer = &HBE2
        Public Const GL_NORMALIZE As Integer = &HBA1, NORMALIZE As Integer = &HBA1
        Public Const GL_DIFFUSE As Integer = &H1201, DIFFUSE As Integer = &H1201
        Public Const GL_AMBIENT_AND_DIFFUSE As Integer = &H1602
        Public Const UNSIGNED_BYTE As Integer = &H1401
        Public Const GL_UNSIGNED_INT As Integer = &H1405, UNSIGNED_INT As Integer = &H1405
        Public Const GL_FLOAT As Integer = &H1406, FLOAT As Integer = &H1406
        Public Const GL_POLYGON_OFFSET_FILL As Integer = &H8037
        Public Const GL_VERTEX_ARRAY As Integer = &H8074, VERTEX_ARRAY As Integer = &H8074
        Public Const GL_NORMAL_ARRAY As Integer = &H8075, NORMAL_ARRAY As Integer = &H8075
        Public Const GL_COLOR_ARRAY As Integer = &H8076, COLOR_ARRAY As Integer = &H8076
        Public Const GL_TEXTURE_COORD_ARRAY As Integer = &H8078
        Public Const MAX_3D_TEXTURE_SIZE As Integer = &H8073
        Public Const MAX_ELEMENTS_VERTICES As Integer = &H80E8
        Public Const MAX_ELEMENTS_INDICES As Integer = &H80E9
        Public Const GL_TEXTURE0 As Integer = &H84C0
        Public Const MAX_TEXTURE_UNITS As Integer = &H84E2
        Public Const MAX_CUBE_MAP_TEXTURE_SIZE As Integer = &H851C
        Public Const MAX_TEXTURE_COORDS As Integer = &H8871
        Public Const MAX_TEXTURE_IMAGE_UNITS As Integer = &H8872
        Public Const GL_ARRAY_BUFFER As Integer = &H8892, ARRAY_BUFFER As Integer = &H8892, GL_ARRAY_BUFFER_ARB As Integer = &H8892
        Public Const GL_ELEMENT_ARRAY_BUFFER As Integer = &H8893, ELEMENT_ARRAY_BUFFER As Integer = &H8893, GL_ELEMENT_ARRAY_BUFFER_ARB As Integer = &H8893
        Public Const GL_STREAM_DRAW As Integer = &H88E0, STREAM_DRAW As Integer = &H88E0
        Public Const GL_STATIC_DRAW As Integer = &H88E4, STATIC_DRAW As Integer = &H88E4
        Public Const MAX_FRAGMENT_UNIFORM_COMPONENTS As Integer = &H8B49

        ''' <summary>
        ''' One counter serves the whole process, so ids run 1, 2, 3 and so on across every caller
        ''' and are never handed out again, since DeleteBuffersARB frees nothing; OpenGL's
        ''' glGenBuffers may give deleted names out again.
        ''' </summary>
        Private Shared LastBuffer As Integer

        Public Shared Function GenBuffersARB(n As Integer) As Integer()
            Dim ids(n - 1) As Integer
            For i As Integer = 0 To n - 1
                LastBuffer += 1
                ids(i) = LastBuffer
            Next
            Return ids
        End Function

        Public Shared Sub DeleteBuffersARB(ids As Integer())
        End Sub

        Public Shared Sub BindBufferARB(target As Integer, id As Integer)
        End Sub

        Public Shared Sub BufferData(target As Integer, size As Integer, data As Object, usage As Integer)
        End Sub

        Public Shared Sub BufferSubData(target As Integer, offset As Integer, size As Integer, data As Object)
        End Sub

        Public Shared Sub VertexPointer(size As Integer, type As Integer, stride As Integer, data As Object)
        End Sub

        Public Shared Sub NormalPointer(type As Integer, stride As Integer, data As Object)
        End Sub

        Public Shared Sub ColorPointer(size As Integer, type As Integer, stride As Integer, data As Object)
        End Sub

        Public Shared Sub TexCoordPointer(size As Integer, type As Integer, stride As Integer, data As Object)
        End Sub

        Public Shared Sub DrawArrays(mode As Integer, first As Integer, count As Integer)
        End Sub

        Public Shared Sub DrawElements(mode As Integer, count As Integer, type As Integer, offset As Integer)
        End Sub

        Public Shared Sub EnableClientState(cap As Integer)
        End Sub

        Public Shared Sub DisableClientState(cap As Integer)
        End Sub

        Public Shared Sub Enable(cap As Object)
        End Sub

        Public Shared Sub Disable(cap As Object)
        End Sub

        Public Shared Sub Begin(mode As Object)
        End Sub

        Public Shared Sub [End]()
        End Sub

        Public Shared Sub Vertex2d(x As Double, y As Double)
        End Sub

        Public Shared Sub Vertex3f(x As Single, y As Single, z As Single)
        End Sub

        Public Shared Sub Color4ub(r As Byte, g As Byte, b As Byte, a As Byte)
        End Sub

        Public Shared Sub ClearColor(r As Single, g As Single, b As Single, a As Single)
        End Sub

        Public Shared Sub LineWidth(width As Single)
        End Sub

        Public Shared Sub PointSize(size As Single)
        End Sub

        Public Shared Sub LineStipple(factor As Integer, pattern As Short)
        End Sub

        Public Shared Sub BlendFunc(source As Integer, destination As Integer)
        End Sub

        Public Shared Sub ColorMaterial(face As Integer, mode As Integer)
        End Sub

        Public Shared Sub LightModeli(name As Integer, value As Integer)
        End Sub

        Public Shared Sub PolygonOffset(factor As Single, units As Single)
        End Sub

        Public Shared Sub ActiveTexture(unit As Integer)
        End Sub

        ''' <summary>
        ''' Always answers 0, which is GL_NO_ERROR, so a check for OUT_OF_MEMORY never fires here; a
        ''' real OpenGL context reports each error flag it has set and then clears it.
        ''' </summary>
        Public Shared Function GetError() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Answers 0 for every name, where a real OpenGL context reports its implementation limits,
        ''' for example at least 8 for MAX_LIGHTS.
        ''' </summary>
        Public Shared Function GetIntegerv(name As Integer) As Integer
            Return 0
        End Function
    End Class

End Namespace
