' Stand-in for the geometry part (devDept.Geometry) of the commercial 3-D control library the
' program draws with. Only what the program uses; the arithmetic is real because the program's
' results are computed with it.
Namespace devDept.Geometry

    Public Class Point2D
        Public X As Double
        Public Y As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Function DistanceTo(p As Point2D) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2)
        End Function
    End Class

    Public Class Point3D
        Inherits Point2D
        Public Z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared ReadOnly Property MaxValue As Point3D
            Get
                Return New Point3D(Double.MaxValue, Double.MaxValue, Double.MaxValue)
            End Get
        End Property

        Public Shared ReadOnly Property MinValue As Point3D
            Get
                Return New Point3D(Double.MinValue, Double.MinValue, Double.MinValue)
            End Get
        End Property

        Public Function DistanceTo(p As Point3D) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2 + (p.Z - Z) ^ 2)
        End Function

        ''' <summary>Signed distance along the plane's unit normal.</summary>
        Public Function DistanceTo(pl As Plane) As Double
            Dim n As Vector3D = pl.AxisZ
            Return (X - pl.Origin.X) * n.X + (Y - pl.Origin.Y) * n.Y + (Z - pl.Origin.Z) * n.Z
        End Function

        Public Sub TransformBy(t As Transformation)
            Dim p As Point3D = t * Me
            X = p.X
            Y = p.Y
            Z = p.Z
        End Sub
    End Class

    Public Class Vector3D
        Public X As Double
        Public Y As Double
        Public Z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        ''' <summary>
        ''' AxisX, AxisY, AxisZ, Length, Normalize and Cross are Friend here, so only code in the
        ''' same assembly can reach them; the library's Vector3D exposes them publicly.
        ''' </summary>
        Friend Shared ReadOnly Property AxisX As Vector3D
            Get
                Return New Vector3D(1, 0, 0)
            End Get
        End Property

        Friend Shared ReadOnly Property AxisY As Vector3D
            Get
                Return New Vector3D(0, 1, 0)
            End Get
        End Property

        Friend Shared ReadOnly Property AxisZ As Vector3D
            Get
                Return New Vector3D(0, 0, 1)
            End Get
        End Property

        Friend ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Friend Sub Normalize()
            Dim l As Double = Length
            If l = 0 Then Exit Sub
            X /= l
            Y /= l
            Z /= l
        End Sub

        Friend Shared Function Cross(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function

        Public Shared Function Subtract(a As Point3D, b As Point3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Function
    End Class

    Public Class Quaternion
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public W As Double

        Public Sub New()
            W = 1
        End Sub

        Public Sub New(x As Double, y As Double, z As Double, w As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
            Me.W = w
        End Sub
    End Class

    Public Class Plane
        ''' <summary>
        ''' Origin and AxisZ are Friend fields here, while the library's Plane exposes its origin
        ''' and normal publicly.
        ''' </summary>
        Friend Origin As Point3D
        ''' <summary>Unit normal.</summary>
        Friend AxisZ As Vector3D

        Public Sub New(origin As Point3D, normal As Vector3D)
            Me.Origin = New Point3D(origin.X, origin.Y, origin.Z)
            AxisZ = New Vector3D(normal.X, normal.Y, normal.Z)
            AxisZ.Normalize()
        End Sub

        ''' <summary>The plane through three points, normal (p2-p1) x (p3-p1).</summary>
        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D)
            Me.New(p1, Vector3D.Cross(Vector3D.Subtract(p2, p1), Vector3D.Subtract(p3, p1)))
        End Sub

        Public Shared ReadOnly Property XY As Plane
            Get
                Return New Plane(New Point3D(0, 0, 0), Vector3D.AxisZ)
            End Get
        End Property

        Public Shared ReadOnly Property ZX As Plane
            Get
                Return New Plane(New Point3D(0, 0, 0), Vector3D.AxisY)
            End Get
        End Property
    End Class

    ''' <summary>A 4x4 affine transformation (row-major).</summary>
    Public Class Transformation
        Friend Matrix(3, 3) As Double

        Public Sub New()
            For i As Integer = 0 To 3
                Matrix(i, i) = 1
            Next
        End Sub

        Public Function IsIdentity() As Boolean
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    If Matrix(i, j) <> If(i = j, 1, 0) Then Return False
                Next
            Next
            Return True
        End Function

        Public Shared Operator *(a As Transformation, b As Transformation) As Transformation
            Dim r As New Transformation
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    Dim s As Double = 0
                    For k As Integer = 0 To 3
                        s += a.Matrix(i, k) * b.Matrix(k, j)
                    Next
                    r.Matrix(i, j) = s
                Next
            Next
            Return r
        End Operator

        Public Shared Operator *(t As Transformation, p As Point3D) As Point3D
            Dim m = t.Matrix
            Return New Point3D(m(0, 0) * p.X + m(0, 1) * p.Y + m(0, 2) * p.Z + m(0, 3),
                               m(1, 0) * p.X + m(1, 1) * p.Y + m(1, 2) * p.Z + m(1, 3),
                               m(2, 0) * p.X + m(2, 1) * p.Y + m(2, 2) * p.Z + m(2, 3))
        End Operator
    End Class

    Public Class Translation
        Inherits Transformation

        Public Sub New(dx As Double, dy As Double, dz As Double)
            Matrix(0, 3) = dx
            Matrix(1, 3) = dy
            Matrix(2, 3) = dz
        End Sub
    End Class

    ''' <summary>Rotation by an angle in radians about an axis through a point.</summary>
    Public Class Rotation
        Inherits Transformation

        Public Sub New(angle As Double, axis As Vector3D, center As Point3D)
            Dim u As New Vector3D(axis.X, axis.Y, axis.Z)
            u.Normalize()
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle), t As Double = 1 - c
            Dim r(,) As Double = {{t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y},
                                  {t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X},
                                  {t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c}}
            Dim p() As Double = {center.X, center.Y, center.Z}
            For i As Integer = 0 To 2
                Dim shift As Double = p(i)
                For j As Integer = 0 To 2
                    Matrix(i, j) = r(i, j)
                    shift -= r(i, j) * p(j)
                Next
                Matrix(i, 3) = shift
            Next
        End Sub
    End Class

    Public Class IndexLine
        Public V1 As Integer
        Public V2 As Integer

        Public Sub New(v1 As Integer, v2 As Integer)
            Me.V1 = v1
            Me.V2 = v2
        End Sub
    End Class

    Public Class SmoothTriangle
        Inherits IndexTriangle

        Public Sub New(v1 As Integer, v2 As Integer, v3 As Integer)
            MyBase.New(v1, v2, v3)
        End Sub
    End Class

    Public Class IndexTriangle
        Friend V1 As Integer
        Friend V2 As Integer
        Friend V3 As Integer

        Public Sub New(v1 As Integer, v2 As Integer, v3 As Integer)
            Me.V1 = v1
            Me.V2 = v2
            Me.V3 = v3
        End Sub
    End Class

End Namespace
