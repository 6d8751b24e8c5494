' Stand-in for the entity part (devDept.Eyeshot.Entities) of the commercial 3-D control library the
' program draws with. Entities are data (geometry, colour, flags); nothing is rendered. The
' geometry the program reads back (mesh edges, cylinder and sphere tessellation, region meshes,
' circle through three points, triangle area) is computed for real.
Imports devDept.Eyeshot
Imports devDept.Geometry

Namespace devDept.Eyeshot.Entities

    Public Enum colorMethodType
        byLayer
        byEntity
        byParent
    End Enum

    Public Enum regenType
        None
        RegenAndCompile
        DoNotRegenAndCompile
    End Enum

    Public MustInherit Class Entity
        Public Property Visible As Boolean = True
        Public Property Color As Color = Color.Black
        Public Property ColorMethod As colorMethodType = colorMethodType.byLayer
        Public Property Selected As Boolean
        Public Property Selectable As Boolean = True
        Public Property LayerName As String = "Default"
        Public Property LineWeight As Single = 1
        Public Property LineWeightMethod As colorMethodType = colorMethodType.byLayer
        Public Property RegenMode As regenType = regenType.RegenAndCompile
        Public Property LightWeight As Boolean
        Public Overridable Property Vertices As Point3D() = New Point3D() {}
        Public Property BoxMin As Point3D
        Public Property BoxMax As Point3D

        ''' <summary>The box of Vertices, or what ComputeBoundingBox of a derived entity gives.</summary>
        Public Sub UpdateBoundingBox(data As TraversalParams)
            Dim bmin As Point3D = Nothing, bmax As Point3D = Nothing
            If ComputeBoundingBox(If(data, New TraversalParams), bmin, bmax) Then
                BoxMin = bmin
                BoxMax = bmax
            End If
        End Sub

        Protected Overridable Function ComputeBoundingBox(data As TraversalParams, ByRef boxMin As Point3D, ByRef boxMax As Point3D) As Boolean
            If Vertices Is Nothing OrElse Vertices.Length = 0 Then Return False
            boxMin = Point3D.MaxValue
            boxMax = Point3D.MinValue
            For Each p As Point3D In Vertices
                boxMin.X = Math.Min(boxMin.X, p.X) : boxMin.Y = Math.Min(boxMin.Y, p.Y) : boxMin.Z = Math.Min(boxMin.Z, p.Z)
                boxMax.X = Math.Max(boxMax.X, p.X) : boxMax.Y = Math.Max(boxMax.Y, p.Y) : boxMax.Z = Math.Max(boxMax.Z, p.Z)
            Next
            Return True
        End Function

        Public Sub Translate(dx As Double, dy As Double, dz As Double)
            For Each p As Point3D In Vertices
                p.X += dx : p.Y += dy : p.Z += dz
            Next
        End Sub

        Public Overridable Sub Compile(data As CompileParams)
        End Sub

        Protected Overridable Sub Render(data As RenderParams)
        End Sub

        ''' <summary>
        ''' This test, AllVerticesInFrustum and IsInFrustum always answer True here, so no entity is
        ''' ever culled. The library tests the entity against the view frustum.
        ''' </summary>
        Protected Overridable Function InsideOrCrossingFrustum(data As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overridable Function AllVerticesInFrustum(data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overridable Function IsInFrustum(data As FrustumParams, center As Point3D, radius As Double) As Boolean
            Return True
        End Function

        Public Overridable Sub Dispose()
        End Sub
    End Class

    Public Class Point
        Inherits Entity

        Public Sub New(x As Double, y As Double, z As Double, size As Single)
            Vertices = {New Point3D(x, y, z)}
        End Sub
    End Class

    Public Class Line
        Inherits Entity

        Public Sub New(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
            Vertices = {New Point3D(x1, y1, z1), New Point3D(x2, y2, z2)}
        End Sub
    End Class

    Public Class LinearPath
        Inherits Entity

        Public Sub New(points As Point3D())
            Vertices = points
        End Sub
    End Class

    ''' <summary>A beam between two points, drawn by the renderer as a tube.</summary>
    Public Class Bar
        Inherits Entity

        ''' <summary>
        ''' radius and slices are ignored and only the two end points are kept. The bounding box is
        ''' therefore that of the segment, not of the tube.
        ''' </summary>
        Public Sub New(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double, radius As Double, slices As Integer)
            Vertices = {New Point3D(x1, y1, z1), New Point3D(x2, y2, z2)}
        End Sub
    End Class

    Public Class Triangle
        Inherits Entity

        Public Sub New(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double, x3 As Double, y3 As Double, z3 As Double)
            Vertices = {New Point3D(x1, y1, z1), New Point3D(x2, y2, z2), New Point3D(x3, y3, z3)}
        End Sub

        Public Shared Function Area(p1 As Point3D, p2 As Point3D, p3 As Point3D) As Double
            Return Vector3D.Cross(Vector3D.Subtract(p2, p1), Vector3D.Subtract(p3, p1)).Length / 2
        End Function
    End Class

    ''' <summary>A circle by centre and radius, or through three points (in their plane).</summary>
    Public Class Circle
        Inherits Entity
        Public ReadOnly Center As Point3D
        Public ReadOnly Radius As Double
        Private Normal As Vector3D

        ''' <summary>Turns the circle's direction round (its normal flips).</summary>
        Public Sub Reverse()
            Normal = New Vector3D(-Normal.X, -Normal.Y, -Normal.Z)
        End Sub

        Public Sub New(center As Point3D, radius As Double)
            Me.Center = center
            Me.Radius = radius
            Normal = Vector3D.AxisZ
        End Sub

        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D)
            Dim a As Vector3D = Vector3D.Subtract(p2, p1), b As Vector3D = Vector3D.Subtract(p3, p1)
            Dim n As Vector3D = Vector3D.Cross(a, b)
            Dim n2 As Double = n.X * n.X + n.Y * n.Y + n.Z * n.Z
            ' centre = p1 + ((|a|^2 b - |b|^2 a) x n) / (2 |n|^2)
            Dim aa As Double = a.X * a.X + a.Y * a.Y + a.Z * a.Z, bb As Double = b.X * b.X + b.Y * b.Y + b.Z * b.Z
            Dim u As Vector3D = Vector3D.Cross(New Vector3D(aa * b.X - bb * a.X, aa * b.Y - bb * a.Y, aa * b.Z - bb * a.Z), n)
            Center = New Point3D(p1.X + u.X / (2 * n2), p1.Y + u.Y / (2 * n2), p1.Z + u.Z / (2 * n2))
            Radius = Center.DistanceTo(p1)
            Normal = n
            Normal.Normalize()
        End Sub
    End Class

    ''' <summary>A planar region: an outer circle with an inner hole.</summary>
    Public Class Region
        Inherits Entity
        Private ReadOnly Outer As Circle
        Private ReadOnly Inner As Circle

        Public Sub New(outer As Circle, inner As Circle)
            Me.Outer = outer
            Me.Inner = inner
        End Sub

        ''' <summary>Triangulates the ring between the two circles (same centre) with chords that stay within the tolerance of the outer circle.</summary>
        Public Function ConvertToMesh(tolerance As Double) As Mesh
            ' Only the circles' centres and radii are used, and the ring always lies parallel to
            ' the XY plane at each circle's centre Z, whatever the circles' normals are. The
            ' library meshes a region in its own plane.
            Dim n As Integer = Math.Max(8, CInt(Math.Ceiling(Math.PI / Math.Acos(Math.Max(-1, 1 - tolerance / Outer.Radius)))))
            Dim pts As New List(Of Point3D)
            Dim tris As New List(Of IndexTriangle)
            For i As Integer = 0 To n - 1
                Dim t As Double = 2 * Math.PI * i / n
                pts.Add(New Point3D(Outer.Center.X + Outer.Radius * Math.Cos(t), Outer.Center.Y + Outer.Radius * Math.Sin(t), Outer.Center.Z))
                pts.Add(New Point3D(Inner.Center.X + Inner.Radius * Math.Cos(t), Inner.Center.Y + Inner.Radius * Math.Sin(t), Inner.Center.Z))
            Next
            For i As Integer = 0 To n - 1
                Dim j As Integer = (i + 1) Mod n
                tris.Add(New IndexTriangle(2 * i, 2 * j, 2 * j + 1))
                tris.Add(New IndexTriangle(2 * i, 2 * j + 1, 2 * i + 1))
            Next
            Return New Mesh(pts, tris)
        End Function
    End Class

    Public Class Solid
        Inherits Entity
        Private Shared ReadOnly Empty As New List(Of IndexTriangle)
        Private Triangles As New List(Of IndexTriangle)

        ''' <summary>A cylinder of the radius from p1 to p2: first ring (around p1) first, then the second ring, slices points each.</summary>
        Public Shared Function CreateCylinder(radius As Double, p1 As Point3D, p2 As Point3D, slices As Integer) As Solid
            Dim axis As Vector3D = Vector3D.Subtract(p2, p1)
            axis.Normalize()
            Dim u As Vector3D = If(Math.Abs(axis.Z) < 0.9, Vector3D.Cross(axis, Vector3D.AxisZ), Vector3D.Cross(axis, Vector3D.AxisX))
            u.Normalize()
            Dim v As Vector3D = Vector3D.Cross(axis, u)
            Dim s As New Solid
            Dim pts(2 * slices - 1) As Point3D
            For ring As Integer = 0 To 1
                Dim c As Point3D = If(ring = 0, p1, p2)
                For i As Integer = 0 To slices - 1
                    Dim t As Double = 2 * Math.PI * i / slices
                    pts(ring * slices + i) = New Point3D(c.X + radius * (Math.Cos(t) * u.X + Math.Sin(t) * v.X),
                                                         c.Y + radius * (Math.Cos(t) * u.Y + Math.Sin(t) * v.Y),
                                                         c.Z + radius * (Math.Cos(t) * u.Z + Math.Sin(t) * v.Z))
                Next
            Next
            For i As Integer = 0 To slices - 1
                Dim j As Integer = (i + 1) Mod slices
                s.Triangles.Add(New IndexTriangle(i, j, slices + j))
                s.Triangles.Add(New IndexTriangle(i, slices + j, slices + i))
            Next
            s.Vertices = pts
            Return s
        End Function

        ''' <summary>
        ''' weldVertices is ignored, and the mesh takes the solid's points and triangles as they
        ''' stand, without merging any points.
        ''' </summary>
        Public Function ConvertToMesh(weldVertices As Boolean) As Mesh
            Return New Mesh(Vertices, Triangles)
        End Function
    End Class

    Public Class FastPointCloud
        Inherits Entity

        Public Sub New(points As Single(), size As Single)
            Dim pts((points.Length \ 3) - 1) As Point3D
            For i As Integer = 0 To pts.Length - 1
                pts(i) = New Point3D(points(3 * i), points(3 * i + 1), points(3 * i + 2))
            Next
            Vertices = pts
        End Sub
    End Class

    Public Class Mesh
        Inherits Entity

        Public Enum natureType
            Plain
            Smooth
            MulticolorSmooth
        End Enum

        Public Enum edgeStyleType
            None
            Sharp
        End Enum

        Public Enum normalAveragingType
            None
            Averaged
        End Enum

        Public Property Triangles As IndexTriangle() = New IndexTriangle() {}
        Public Property SmoothingAngle As Double = Math.PI / 6
        Public Property EdgeStyle As edgeStyleType = edgeStyleType.Sharp
        Public Property NormalAveragingMode As normalAveragingType = normalAveragingType.None

        Public Sub New()
        End Sub

        ''' <summary>
        ''' nature is ignored and the mesh starts with no vertices or triangles. The library keeps
        ''' the value as the mesh's nature.
        ''' </summary>
        Public Sub New(nature As natureType)
        End Sub

        Public Sub New(vertices As IList(Of Point3D), triangles As IEnumerable(Of IndexTriangle))
            Me.Vertices = vertices.ToArray
            Me.Triangles = triangles.ToArray
        End Sub

        ''' <summary>
        ''' The open edges (one triangle) and the sharp edges (two triangles whose normals differ by
        ''' more than SmoothingAngle), by vertex index.
        ''' </summary>
        Public ReadOnly Property Edges As IndexLine()
            Get
                Dim faces As New Dictionary(Of Long, List(Of Vector3D))
                For Each t As IndexTriangle In Triangles
                    Dim n As Vector3D = Vector3D.Cross(Vector3D.Subtract(Vertices(t.V2), Vertices(t.V1)), Vector3D.Subtract(Vertices(t.V3), Vertices(t.V1)))
                    n.Normalize()
                    For Each e As Integer() In {New Integer() {t.V1, t.V2}, New Integer() {t.V2, t.V3}, New Integer() {t.V3, t.V1}}
                        Dim key As Long = CLng(Math.Min(e(0), e(1))) << 32 Or Math.Max(e(0), e(1))
                        If Not faces.ContainsKey(key) Then faces(key) = New List(Of Vector3D)
                        faces(key).Add(n)
                    Next
                Next
                Dim result As New List(Of IndexLine)
                For Each kv In faces
                    Dim sharp As Boolean = kv.Value.Count <> 2
                    If Not sharp Then
                        Dim a As Vector3D = kv.Value(0), b As Vector3D = kv.Value(1)
                        sharp = Math.Acos(Math.Max(-1, Math.Min(1, a.X * b.X + a.Y * b.Y + a.Z * b.Z))) > SmoothingAngle
                    End If
                    If sharp Then result.Add(New IndexLine(CInt(kv.Key >> 32), CInt(kv.Key And &HFFFFFFFFL)))
                Next
                Return result.ToArray
            End Get
        End Property

        ''' <summary>An axis-aligned box from the origin to (width, depth, height).</summary>
        Public Shared Function CreateBox(width As Double, depth As Double, height As Double, nature As natureType) As Mesh
            ' nature is ignored here as well, so the box has the same kind of mesh for every
            ' value.
            Dim pts As New List(Of Point3D)
            For Each z As Double In {0, height}
                pts.Add(New Point3D(0, 0, z)) : pts.Add(New Point3D(width, 0, z))
                pts.Add(New Point3D(width, depth, z)) : pts.Add(New Point3D(0, depth, z))
            Next
            Dim q As Integer()() = {New Integer() {0, 3, 2, 1}, New Integer() {4, 5, 6, 7}, New Integer() {0, 1, 5, 4},
                                    New Integer() {1, 2, 6, 5}, New Integer() {2, 3, 7, 6}, New Integer() {3, 0, 4, 7}}
            Dim tris As New List(Of IndexTriangle)
            For Each f As Integer() In q
                tris.Add(New IndexTriangle(f(0), f(1), f(2)))
                tris.Add(New IndexTriangle(f(0), f(2), f(3)))
            Next
            Return New Mesh(pts.ToArray, tris)
        End Function

        ''' <summary>A UV sphere around the origin.</summary>
        Public Shared Function CreateSphere(radius As Double, slices As Integer, stacks As Integer, nature As natureType) As Mesh
            ' nature is ignored here too, as it is in the other mesh constructors.
            Dim pts As New List(Of Point3D)
            Dim tris As New List(Of IndexTriangle)
            For i As Integer = 0 To stacks
                Dim phi As Double = Math.PI * i / stacks
                For j As Integer = 0 To slices - 1
                    Dim th As Double = 2 * Math.PI * j / slices
                    pts.Add(New Point3D(radius * Math.Sin(phi) * Math.Cos(th), radius * Math.Sin(phi) * Math.Sin(th), radius * Math.Cos(phi)))
                Next
            Next
            For i As Integer = 0 To stacks - 1
                For j As Integer = 0 To slices - 1
                    Dim a As Integer = i * slices + j, b As Integer = i * slices + (j + 1) Mod slices
                    tris.Add(New IndexTriangle(a, a + slices, b + slices))
                    tris.Add(New IndexTriangle(a, b + slices, b))
                Next
            Next
            Return New Mesh(pts.ToArray, tris)
        End Function

        Protected Overridable Sub SetShader(data As DrawParams)
        End Sub

        Protected Overridable Sub DrawIsocurves(data As DrawParams)
        End Sub

        Protected Overridable Sub DrawWireframe(data As DrawParams)
        End Sub

        Protected Overridable Sub Draw(data As DrawParams)
        End Sub

        Protected Overridable Sub DrawSelected(data As DrawParams)
        End Sub

        Protected Overridable Sub DrawForShadow(data As RenderParams)
        End Sub

        Protected Overridable Sub DrawForSelection(data As GfxDrawForSelectionParams)
        End Sub

        Protected Overridable Sub ComputeOffsetOnCameraAxes(data As OffsetOnCameraAxesParams)
        End Sub
    End Class

End Namespace
