' Stand-in for the CAD host's geometry types (Autodesk.AutoCAD.Geometry): plain value types
' that compute for real. Only the members that the plug-in calls are written.
Imports Autodesk.AutoCAD.Geometry
Namespace Autodesk.AutoCAD.Geometry

    Public Class Tolerance
        Public Shared ReadOnly Property [Global] As New Tolerance
        Public ReadOnly Property EqualPoint As Double = 0.0000000001
        Public ReadOnly Property EqualVector As Double = 0.000000000001
    End Class

    Public Structure Point2d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property
        Public Function GetDistanceTo(p As Point2d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2)
        End Function
        Public Function GetVectorTo(p As Point2d) As Vector2d
            Return New Vector2d(p.X - X, p.Y - Y)
        End Function
        Public Function ToArray() As Double()
            Return {X, Y}
        End Function
        Public Function IsEqualTo(p As Point2d) As Boolean
            Return GetDistanceTo(p) <= Tolerance.Global.EqualPoint
        End Function
        Public Shared Operator +(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.X + v.X, p.Y + v.Y)
        End Operator
        Public Shared Operator -(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.X - v.X, p.Y - v.Y)
        End Operator
        Public Shared Operator -(a As Point2d, b As Point2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator
        Public Shared Operator =(a As Point2d, b As Point2d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator
        Public Shared Operator <>(a As Point2d, b As Point2d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Y.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure Vector2d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y)
            End Get
        End Property
        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(Y, X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
        Public Function GetNormal() As Vector2d
            Return New Vector2d(X / Length, Y / Length)
        End Function
        Public Shared Operator *(v As Vector2d, d As Double) As Vector2d
            Return New Vector2d(v.X * d, v.Y * d)
        End Operator
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(xyz As Double())
            Me.New(xyz(0), xyz(1), If(xyz.Length > 2, xyz(2), 0))
        End Sub
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Public Function DistanceTo(p As Point3d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2 + (p.Z - Z) ^ 2)
        End Function
        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - X, p.Y - Y, p.Z - Z)
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function
        ''' <summary>Coordinate by index: 0 X, 1 Y, 2 Z.</summary>
        Public ReadOnly Property Coordinate(index As Integer) As Double
            Get
                Return ToArray()(index)
            End Get
        End Property
        ''' <summary>
        ''' The plane argument is ignored here and Z is simply dropped, so (3,4,5) gives (3,4) for
        ''' any plane passed in. The host's Convert2d instead expresses the point in the plane's own
        ''' origin and axes, so the two agree only for the XY plane through the origin.
        ''' </summary>
        Public Function Convert2d(plane As Plane) As Point2d
            Return New Point2d(X, Y)
        End Function
        Public Function Add(v As Vector3d) As Point3d
            Return Me + v
        End Function
        Public Function IsEqualTo(p As Point3d) As Boolean
            Return DistanceTo(p) <= Tolerance.Global.EqualPoint
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(Me)
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Dim c = Globalization.CultureInfo.InvariantCulture
            Return "(" & X.ToString(c) & "," & Y.ToString(c) & "," & Z.ToString(c) & ")"
        End Function
    End Structure

    Partial Public Structure Vector3d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double
        Public ReadOnly Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property XAxis As New Vector3d(1, 0, 0)
        Public Shared ReadOnly Property YAxis As New Vector3d(0, 1, 0)
        Public Shared ReadOnly Property ZAxis As New Vector3d(0, 0, 1)
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Return Me / Length
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Function GetPerpendicularVector() As Vector3d
            Return New Vector3d(-Y, X, 0)
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-X, -Y, -Z)
        End Function
        ''' <summary>Angle of the vector's projection on the plane, measured from the X axis, 0 to 2π.</summary>
        Public Function AngleOnPlane(plane As Plane) As Double
            Dim a = Math.Atan2(Y, X)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function
        Public Function GetAngleTo(v As Vector3d) As Double
            Dim c = DotProduct(v) / (Length * v.Length)
            Return Math.Acos(Math.Max(-1, Math.Min(1, c)))
        End Function
        Public Function RotateBy(angle As Double, axis As Vector3d) As Vector3d
            Return Matrix3d.Rotation(angle, axis, Point3d.Origin).Apply(Point3d.Origin + Me) - Point3d.Origin
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return m.Apply(Point3d.Origin + Me) - m.Apply(Point3d.Origin)
        End Function
        ''' <summary>
        ''' As with Point3d.Convert2d, the plane is ignored and Z is dropped, so (1,2,9) gives
        ''' (1,2). The host expresses the vector in the given plane's axes instead, which matches
        ''' this only for the XY plane.
        ''' </summary>
        Public Function Convert2d(plane As Plane) As Vector2d
            Return New Vector2d(X, Y)
        End Function
        Public Shared Operator *(v As Vector3d, d As Double) As Vector3d
            Return New Vector3d(v.X * d, v.Y * d, v.Z * d)
        End Operator
        Public Shared Operator *(d As Double, v As Vector3d) As Vector3d
            Return v * d
        End Operator
        Public Shared Operator /(v As Vector3d, d As Double) As Vector3d
            Return New Vector3d(v.X / d, v.Y / d, v.Z / d)
        End Operator
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return a.Negate()
        End Operator
    End Structure

    Public Class Plane
        Public ReadOnly Property Origin As Point3d
        Public ReadOnly Property Normal As Vector3d
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub
        Public Sub New(origin As Point3d, normal As Vector3d)
            Me.Origin = origin : Me.Normal = normal
        End Sub
    End Class

    Public Structure Scale3d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double
        Public ReadOnly Z As Double
        Public Sub New(factor As Double)
            Me.New(factor, factor, factor)
        End Sub
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    ''' <summary>Affine transform held as a 4x4 row-major array.</summary>
    Partial Public Structure Matrix3d
        Private m As Double(,)
        Private Sub New(v As Double(,))
            m = v
        End Sub
        Private ReadOnly Property Values As Double(,)
            Get
                Return If(m, New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
            End Get
        End Property
        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d(New Double(,) {{1, 0, 0, v.X}, {0, 1, 0, v.Y}, {0, 0, 1, v.Z}, {0, 0, 0, 1}})
        End Function
        Public Shared Function Scaling(f As Double, center As Point3d) As Matrix3d
            Return New Matrix3d(New Double(,) {{f, 0, 0, center.X * (1 - f)}, {0, f, 0, center.Y * (1 - f)}, {0, 0, f, center.Z * (1 - f)}, {0, 0, 0, 1}})
        End Function
        ''' <summary>Rotation about an axis through center (Rodrigues' formula).</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal(), c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r(,) As Double = {
                {t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0},
                {t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0},
                {t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0},
                {0, 0, 0, 1}}
            Return Displacement(center - Point3d.Origin) * New Matrix3d(r) * Displacement(Point3d.Origin - center)
        End Function
        ''' <summary>Maps the coordinate system (fromOrigin, fromX, fromY, fromZ) onto (toOrigin, toX, toY, toZ).</summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromX As Vector3d, fromY As Vector3d, fromZ As Vector3d,
                                                     toOrigin As Point3d, toX As Vector3d, toY As Vector3d, toZ As Vector3d) As Matrix3d
            Dim a As New Matrix3d(New Double(,) {{fromX.X, fromY.X, fromZ.X, fromOrigin.X}, {fromX.Y, fromY.Y, fromZ.Y, fromOrigin.Y}, {fromX.Z, fromY.Z, fromZ.Z, fromOrigin.Z}, {0, 0, 0, 1}})
            Dim b As New Matrix3d(New Double(,) {{toX.X, toY.X, toZ.X, toOrigin.X}, {toX.Y, toY.Y, toZ.Y, toOrigin.Y}, {toX.Z, toY.Z, toZ.Z, toOrigin.Z}, {0, 0, 0, 1}})
            Return b * a.Inverse()
        End Function
        Public Function Inverse() As Matrix3d
            Dim v = Values, n = 4
            Dim a(n - 1, 2 * n - 1) As Double
            For i = 0 To n - 1
                For j = 0 To n - 1
                    a(i, j) = v(i, j)
                Next
                a(i, n + i) = 1
            Next
            For c = 0 To n - 1
                Dim p = c
                For r = c + 1 To n - 1
                    If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
                Next
                For j = 0 To 2 * n - 1
                    Dim tmp = a(c, j) : a(c, j) = a(p, j) : a(p, j) = tmp
                Next
                Dim d = a(c, c)
                For j = 0 To 2 * n - 1
                    a(c, j) /= d
                Next
                For r = 0 To n - 1
                    If r <> c Then
                        Dim f = a(r, c)
                        For j = 0 To 2 * n - 1
                            a(r, j) -= f * a(c, j)
                        Next
                    End If
                Next
            Next
            Dim res(n - 1, n - 1) As Double
            For i = 0 To n - 1
                For j = 0 To n - 1
                    res(i, j) = a(i, n + j)
                Next
            Next
            Return New Matrix3d(res)
        End Function
        Friend Function Apply(p As Point3d) As Point3d
            Dim v = Values
            Return New Point3d(v(0, 0) * p.X + v(0, 1) * p.Y + v(0, 2) * p.Z + v(0, 3),
                               v(1, 0) * p.X + v(1, 1) * p.Y + v(1, 2) * p.Z + v(1, 3),
                               v(2, 0) * p.X + v(2, 1) * p.Y + v(2, 2) * p.Z + v(2, 3))
        End Function
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim x = a.Values, y = b.Values
            Dim r(3, 3) As Double
            For i = 0 To 3
                For j = 0 To 3
                    For k = 0 To 3
                        r(i, j) += x(i, k) * y(k, j)
                    Next
                Next
            Next
            Return New Matrix3d(r)
        End Operator
    End Structure

    ''' <summary>A list of values that also copies itself out as an array.</summary>
    Public Class ValueCollection(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)
        Public Sub New()
        End Sub
        Public Sub New(values As IEnumerable(Of T))
            MyBase.New(values.ToList())
        End Sub
        Public Function ToArray() As T()
            Return Items.ToArray()
        End Function
    End Class

    Public Class Point3dCollection
        Inherits ValueCollection(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub New(points As Point3d())
            MyBase.New(points)
        End Sub
    End Class

    Public Class Point2dCollection
        Inherits ValueCollection(Of Point2d)
        Public Sub New()
        End Sub
        Public Sub New(points As Point2d())
            MyBase.New(points)
        End Sub
    End Class

    Public Class DoubleCollection
        Inherits System.Collections.ObjectModel.Collection(Of Double)
    End Class

End Namespace

' The host keeps its extents among the database services.
Namespace Autodesk.AutoCAD.DatabaseServices
    Public Structure Extents3d
        Public ReadOnly Property MinPoint As Point3d
        Public ReadOnly Property MaxPoint As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min : MaxPoint = max
        End Sub
        Public Sub AddPoint(p As Point3d)
            If MinPoint = Point3d.Origin AndAlso MaxPoint = Point3d.Origin Then
                _MinPoint = p : _MaxPoint = p
            Else
                _MinPoint = New Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z))
                _MaxPoint = New Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z))
            End If
        End Sub
    End Structure

End Namespace
