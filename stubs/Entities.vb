' Stand-in for the CAD host's drawn entities (Autodesk.AutoCAD.DatabaseServices): curves built
' from straight and arc segments that compute lengths, distances, parameters, closest points and
' intersections for real; points, texts, blocks with attributes and tables.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Models curves as lists of straight and bulged arc segments in plan, and every length,
    ''' distance, parameter, closest-point and intersection query walks those segments. Each curve
    ''' kind supplies its segments plus its own mapping between segment index and fraction and its
    ''' parameter through ParamOf and Locate. Line parameters are distances, Arc parameters are
    ''' angles, Circle parameters run to 2π, and the polylines count vertices. Transforms move
    ''' vertices through MoveVertices, and polyline vertices and block attributes join the owner's
    ''' database when appended or first enumerated. Points, texts, block references and tables
    ''' mostly hold properties and report points for extents.
    ''' </summary>
    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum
    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    ''' <summary>A straight piece (bulge 0) or an arc in plan (bulge = tan(sweep/4)) with Z varying linearly.</summary>
    Friend Structure Seg
        Public P0, P1 As Point3d
        Public Bulge As Double
        Public Sub New(p0 As Point3d, p1 As Point3d, Optional bulge As Double = 0)
            Me.P0 = p0 : Me.P1 = p1 : Me.Bulge = bulge
        End Sub
        Public ReadOnly Property IsArc As Boolean
            Get
                Return Math.Abs(Bulge) > 0.000000000001
            End Get
        End Property
        Public ReadOnly Property Sweep As Double
            Get
                Return 4 * Math.Atan(Bulge)
            End Get
        End Property
        Public ReadOnly Property Chord As Double
            Get
                Return Math.Sqrt((P1.X - P0.X) ^ 2 + (P1.Y - P0.Y) ^ 2)
            End Get
        End Property
        Public ReadOnly Property Radius As Double
            Get
                Return Chord / (2 * Math.Abs(Math.Sin(Sweep / 2)))
            End Get
        End Property
        Public ReadOnly Property Center As Point3d
            Get
                Dim mx = (P0.X + P1.X) / 2, my = (P0.Y + P1.Y) / 2
                Dim d = Chord, h = Radius * Math.Cos(Sweep / 2) * Math.Sign(Bulge)
                ' The centre lies left of the chord for a counter-clockwise (positive) bulge.
                Return New Point3d(mx - h * (P1.Y - P0.Y) / d, my + h * (P1.X - P0.X) / d, P0.Z)
            End Get
        End Property
        Public ReadOnly Property StartAngle As Double
            Get
                Dim c = Center
                Return Math.Atan2(P0.Y - c.Y, P0.X - c.X)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                If IsArc Then Return Math.Abs(Sweep) * Radius
                Return P0.DistanceTo(P1)
            End Get
        End Property
        Public Function PointAt(t As Double) As Point3d
            Dim z = P0.Z + (P1.Z - P0.Z) * t
            If Not IsArc Then Return New Point3d(P0.X + (P1.X - P0.X) * t, P0.Y + (P1.Y - P0.Y) * t, z)
            Dim c = Center, a = StartAngle + Sweep * t, r = Radius
            Return New Point3d(c.X + r * Math.Cos(a), c.Y + r * Math.Sin(a), z)
        End Function
        ''' <summary>Unit direction of travel at t.</summary>
        Public Function DirectionAt(t As Double) As Vector3d
            If Not IsArc Then Return (P1 - P0).GetNormal()
            Dim a = StartAngle + Sweep * t, s = Math.Sign(Sweep)
            Return New Vector3d(-Math.Sin(a) * s, Math.Cos(a) * s, 0)
        End Function
        ''' <summary>The fraction (0 to 1) of the closest point to p in plan, clamped unless extend.</summary>
        Public Function ClosestT(p As Point3d, Optional extend As Boolean = False) As Double
            Dim t As Double
            If Not IsArc Then
                Dim dx = P1.X - P0.X, dy = P1.Y - P0.Y, l2 = dx * dx + dy * dy
                t = If(l2 = 0, 0, ((p.X - P0.X) * dx + (p.Y - P0.Y) * dy) / l2)
            Else
                Dim c = Center, a = Math.Atan2(p.Y - c.Y, p.X - c.X) - StartAngle
                Dim s = Sweep
                If s > 0 Then
                    While a < 0 : a += 2 * Math.PI : End While
                    While a >= 2 * Math.PI : a -= 2 * Math.PI : End While
                    If a > s Then a = If(a - s < 2 * Math.PI - a, a, a - 2 * Math.PI)
                Else
                    While a > 0 : a -= 2 * Math.PI : End While
                    While a <= -2 * Math.PI : a += 2 * Math.PI : End While
                    If a < s Then a = If(s - a < a + 2 * Math.PI, a, a + 2 * Math.PI)
                End If
                t = a / s
            End If
            If extend Then Return t
            Return Math.Max(0, Math.Min(1, t))
        End Function
    End Structure

    ''' <summary>Curves measured along their segments. Parameters run 0, 1, 2 … at the vertices unless a kind says otherwise.</summary>
    Public MustInherit Class Curve
        Inherits Entity
        Friend MustOverride Function Segments() As List(Of Seg)
        Public Overridable Property Closed As Boolean
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d)
            For Each s In Segments()
                For i = 0 To If(s.IsArc, 16, 1)
                    pts.Add(s.PointAt(i / If(s.IsArc, 16, 1)))
                Next
            Next
            Return pts
        End Function
        Public Overridable ReadOnly Property StartPoint As Point3d
            Get
                Return Segments().First().P0
            End Get
        End Property
        Public Overridable ReadOnly Property EndPoint As Point3d
            Get
                Return Segments().Last().P1
            End Get
        End Property
        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public Overridable ReadOnly Property EndParam As Double
            Get
                Return Segments().Count
            End Get
        End Property
        ''' <summary>Maps a segment index and fraction to this kind's parameter, and back.</summary>
        Friend Overridable Function ParamOf(index As Integer, t As Double) As Double
            Return index + t
        End Function
        Friend Overridable Sub Locate(param As Double, ByRef index As Integer, ByRef t As Double)
            Dim n = Segments().Count
            index = Math.Max(0, Math.Min(n - 1, CInt(Math.Floor(param))))
            t = param - index
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return Segments().Sum(Function(s) s.Length)
            End Get
        End Property
        ''' <summary>
        ''' Distances are compared in plan only, so Z plays no part in which point wins, unlike
        ''' AutoCAD, which finds the closest point in 3D.
        ''' </summary>
        Private Function Closest(p As Point3d, ByRef index As Integer, ByRef t As Double) As Point3d
            Dim best = Double.MaxValue, segs = Segments(), res As Point3d
            For i = 0 To segs.Count - 1
                Dim tt = segs(i).ClosestT(p), q = segs(i).PointAt(tt)
                Dim d = (q.X - p.X) ^ 2 + (q.Y - p.Y) ^ 2
                If d < best - 0.000000000001 Then best = d : index = i : t = tt : res = q
            Next
            Return res
        End Function
        ''' <summary>
        ''' The extend flag is ignored and the result always lies on the curve itself, unlike
        ''' AutoCAD, which extends the curve when the flag is True.
        ''' </summary>
        Public Function GetClosestPointTo(p As Point3d, extend As Boolean) As Point3d
            Dim i As Integer, t As Double
            Return Closest(p, i, t)
        End Function
        ''' <summary>
        ''' The direction is ignored, so this gives the plan-closest point rather than AutoCAD's
        ''' projection of the point along that direction.
        ''' </summary>
        Public Function GetClosestPointTo(p As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            Return GetClosestPointTo(p, extend)
        End Function
        Public Function GetDistanceAtParameter(param As Double) As Double
            Dim i As Integer, t As Double
            Locate(param, i, t)
            Dim segs = Segments()
            Return segs.Take(i).Sum(Function(s) s.Length) + segs(i).Length * t
        End Function
        Public Function GetParameterAtDistance(dist As Double) As Double
            Dim segs = Segments(), acc = 0.0
            For i = 0 To segs.Count - 1
                Dim l = segs(i).Length
                If dist <= acc + l + 0.000000001 OrElse i = segs.Count - 1 Then
                    If dist > acc + l + 0.000001 OrElse dist < -0.000001 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput)
                    Return ParamOf(i, If(l = 0, 0, Math.Max(0, Math.Min(1, (dist - acc) / l))))
                End If
                acc += l
            Next
            Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput)
        End Function
        Public Function GetPointAtParameter(param As Double) As Point3d
            Dim i As Integer, t As Double
            Locate(param, i, t)
            Return Segments()(i).PointAt(t)
        End Function
        Public Function GetPointAtDist(dist As Double) As Point3d
            Return GetPointAtParameter(GetParameterAtDistance(dist))
        End Function
        Public Function GetParameterAtPoint(p As Point3d) As Double
            Dim i As Integer, t As Double
            Closest(p, i, t)
            Return ParamOf(i, t)
        End Function
        Public Function GetDistAtPoint(p As Point3d) As Double
            Return GetDistanceAtParameter(GetParameterAtPoint(p))
        End Function
        Public Function GetFirstDerivative(param As Double) As Vector3d
            Dim i As Integer, t As Double
            Locate(param, i, t)
            Return Segments()(i).DirectionAt(t)
        End Function
        Public Function GetFirstDerivative(p As Point3d) As Vector3d
            Return GetFirstDerivative(GetParameterAtPoint(p))
        End Function
        ''' <summary>Plan intersections of two curves' segments; an extended operand's straight ends run on without limit.</summary>
        Public Overloads Sub IntersectWith(other As Entity, mode As Intersect, points As Point3dCollection, thisGsMarker As IntPtr, otherGsMarker As IntPtr)
            Dim c = TryCast(other, Curve)
            If c Is Nothing Then Return
            Dim extThis = mode = Intersect.ExtendThis OrElse mode = Intersect.ExtendBoth
            Dim extOther = mode = Intersect.ExtendArgument OrElse mode = Intersect.ExtendBoth
            For Each a In Segments()
                For Each b In c.Segments()
                    For Each p In SegmentCrossings(a, b, extThis AndAlso TypeOf Me Is Line, extOther AndAlso TypeOf c Is Line)
                        If Not points.Any(Function(q) q.DistanceTo(p) < 0.000001) Then points.Add(p)
                    Next
                Next
            Next
        End Sub
        Private Shared Function SegmentCrossings(a As Seg, b As Seg, extA As Boolean, extB As Boolean) As List(Of Point3d)
            Dim res As New List(Of Point3d)
            ' A vertical piece (a point in plan) meets the other piece where that passes under it, at its height.
            If a.Chord < 0.000000001 AndAlso a.P0.Z <> a.P1.Z Then
                Dim q = b.PointAt(b.ClosestT(a.P0, extB AndAlso Not b.IsArc))
                If (q.X - a.P0.X) ^ 2 + (q.Y - a.P0.Y) ^ 2 < 0.000000000001 AndAlso (extA OrElse (q.Z >= Math.Min(a.P0.Z, a.P1.Z) AndAlso q.Z <= Math.Max(a.P0.Z, a.P1.Z))) Then res.Add(q)
                Return res
            End If
            If b.Chord < 0.000000001 AndAlso b.P0.Z <> b.P1.Z Then Return SegmentCrossings(b, a, extB, extA)
            If a.IsArc AndAlso b.IsArc Then
                ' Arc against arc: sample the first arc finely and refine crossings of the second's circle.
                Dim n = 256
                For i = 0 To n - 1
                    Dim s As New Seg(a.PointAt(i / n), a.PointAt((i + 1) / n))
                    res.AddRange(SegmentCrossings(s, b, False, False))
                Next
                Return res
            End If
            If a.IsArc Then
                For Each p In SegmentCrossings(b, a, extB, extA)
                    res.Add(New Point3d(p.X, p.Y, a.PointAt(a.ClosestT(p)).Z))
                Next
                Return res
            End If
            Dim dx = a.P1.X - a.P0.X, dy = a.P1.Y - a.P0.Y
            If Not b.IsArc Then
                Dim ex = b.P1.X - b.P0.X, ey = b.P1.Y - b.P0.Y, den = dx * ey - dy * ex
                If Math.Abs(den) < 0.000000000001 Then Return res
                Dim t = ((b.P0.X - a.P0.X) * ey - (b.P0.Y - a.P0.Y) * ex) / den
                Dim u = ((b.P0.X - a.P0.X) * dy - (b.P0.Y - a.P0.Y) * dx) / den
                Const e = 0.000000001
                If (extA OrElse (t >= -e AndAlso t <= 1 + e)) AndAlso (extB OrElse (u >= -e AndAlso u <= 1 + e)) Then res.Add(a.PointAt(t))
                Return res
            End If
            ' Straight piece against an arc: the line meets the circle, then the point must lie on the arc.
            Dim c = b.Center, r = b.Radius
            Dim fx = a.P0.X - c.X, fy = a.P0.Y - c.Y
            Dim qa = dx * dx + dy * dy, qb = 2 * (fx * dx + fy * dy), qc = fx * fx + fy * fy - r * r
            Dim disc = qb * qb - 4 * qa * qc
            If disc < 0 OrElse qa = 0 Then Return res
            For Each t In {(-qb - Math.Sqrt(disc)) / (2 * qa), (-qb + Math.Sqrt(disc)) / (2 * qa)}
                If Not extA AndAlso (t < -0.000000001 OrElse t > 1.000000001) Then Continue For
                Dim p = a.PointAt(t), tb = b.ClosestT(p, True)
                If tb >= -0.000000001 AndAlso tb <= 1.000000001 Then res.Add(p)
            Next
            Return res
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            MoveVertices(Function(p) p.TransformBy(m))
        End Sub
        Friend Overridable Sub MoveVertices(f As Func(Of Point3d, Point3d))
        End Sub
    End Class

    <DxfName("LINE")>
    Public Class Line
        Inherits Curve
        Public Sub New()
        End Sub
        Public Sub New(startPoint As Point3d, endPoint As Point3d)
            Me.StartPoint = startPoint : Me.EndPoint = endPoint
        End Sub
        Public Shadows Property StartPoint As Point3d
        Public Shadows Property EndPoint As Point3d
        Friend Overrides Function Segments() As List(Of Seg)
            Return New List(Of Seg) From {New Seg(StartPoint, EndPoint)}
        End Function
        Public ReadOnly Property Angle As Double
            Get
                Return (EndPoint - StartPoint).AngleOnPlane(New Plane())
            End Get
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return EndPoint - StartPoint
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return Length
            End Get
        End Property
        Friend Overrides Function ParamOf(index As Integer, t As Double) As Double
            Return t * Length
        End Function
        Friend Overrides Sub Locate(param As Double, ByRef index As Integer, ByRef t As Double)
            index = 0 : t = If(Length = 0, 0, param / Length)
        End Sub
        Friend Overrides Sub MoveVertices(f As Func(Of Point3d, Point3d))
            StartPoint = f(StartPoint) : EndPoint = f(EndPoint)
        End Sub
    End Class

    <DxfName("ARC")>
    Public Class Arc
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.Center = center : Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, radius, startAngle, endAngle)
            Me.Normal = normal
        End Sub
        ''' <summary>Counter-clockwise sweep from StartAngle to EndAngle, 0 to 2π.</summary>
        Public ReadOnly Property TotalAngle As Double
            Get
                Dim s = EndAngle - StartAngle
                While s <= 0 : s += 2 * Math.PI : End While
                While s > 2 * Math.PI : s -= 2 * Math.PI : End While
                Return s
            End Get
        End Property
        Private Function At(a As Double) As Point3d
            Return New Point3d(Center.X + Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a), Center.Z)
        End Function
        Friend Overrides Function Segments() As List(Of Seg)
            Return New List(Of Seg) From {New Seg(At(StartAngle), At(StartAngle + TotalAngle), Math.Tan(TotalAngle / 4))}
        End Function
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return StartAngle
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return StartAngle + TotalAngle
            End Get
        End Property
        Friend Overrides Function ParamOf(index As Integer, t As Double) As Double
            Return StartAngle + t * TotalAngle
        End Function
        Friend Overrides Sub Locate(param As Double, ByRef index As Integer, ByRef t As Double)
            index = 0 : t = (param - StartAngle) / TotalAngle
        End Sub
        ''' <summary>
        ''' Only the centre and the angles follow the transform, while Radius and Normal stay as
        ''' they were, so a scaling leaves the radius unchanged, unlike AutoCAD's Arc.TransformBy.
        ''' </summary>
        Friend Overrides Sub MoveVertices(f As Func(Of Point3d, Point3d))
            Dim p0 = f(At(StartAngle)), c = f(Center)
            Dim turn = Math.Atan2(p0.Y - c.Y, p0.X - c.X) - StartAngle
            Center = c : StartAngle += turn : EndAngle += turn
        End Sub
    End Class

    <DxfName("CIRCLE")>
    Public Class Circle
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Normal = normal : Me.Radius = radius
        End Sub
        Public ReadOnly Property Diameter As Double
            Get
                Return 2 * Radius
            End Get
        End Property
        Public Overrides Property Closed As Boolean
            Get
                Return True
            End Get
            Set(value As Boolean)
            End Set
        End Property
        Friend Overrides Function Segments() As List(Of Seg)
            Dim a = New Point3d(Center.X + Radius, Center.Y, Center.Z), b = New Point3d(Center.X - Radius, Center.Y, Center.Z)
            Return New List(Of Seg) From {New Seg(a, b, 1), New Seg(b, a, 1)}
        End Function
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return 2 * Math.PI
            End Get
        End Property
        Friend Overrides Function ParamOf(index As Integer, t As Double) As Double
            Return (index + t) * Math.PI
        End Function
        Friend Overrides Sub Locate(param As Double, ByRef index As Integer, ByRef t As Double)
            index = If(param >= Math.PI, 1, 0) : t = param / Math.PI - index
        End Sub
        ''' <summary>
        ''' Radius and Normal are not transformed, unlike AutoCAD, where scaling a circle also
        ''' scales its radius.
        ''' </summary>
        Friend Overrides Sub MoveVertices(f As Func(Of Point3d, Point3d))
            Center = f(Center)
        End Sub
    End Class

    ''' <summary>Light-weight polyline: plan vertices with bulges at one elevation.</summary>
    <DxfName("LWPOLYLINE")>
    Public Class Polyline
        Inherits Curve
        Private ReadOnly pts As New List(Of Point2d)
        Private ReadOnly bulges As New List(Of Double)
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return pts.Count
            End Get
        End Property
        ''' <summary>
        ''' Start and end widths are dropped, unlike AutoCAD, which keeps a width pair for each
        ''' vertex.
        ''' </summary>
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            pts.Insert(index, pt) : bulges.Insert(index, bulge)
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            pts.RemoveAt(index) : bulges.RemoveAt(index)
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            Return pts(index)
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Return New Point3d(pts(index).X, pts(index).Y, Elevation)
        End Function
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            pts(index) = pt
        End Sub
        Public Function GetBulgeAt(index As Integer) As Double
            Return bulges(index)
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            bulges(index) = bulge
        End Sub
        ''' <summary>Takes the vertices, bulges and elevation of an old-style 2D polyline.</summary>
        Public Sub ConvertFrom(source As Entity, transferId As Boolean)
            Dim p = DirectCast(source, Polyline2d)
            pts.Clear() : bulges.Clear()
            For Each v As Vertex2d In p.Vertices.Where(Function(x) Not x.IsErased)
                pts.Add(New Point2d(v.Position.X, v.Position.Y)) : bulges.Add(v.Bulge)
            Next
            Elevation = p.Elevation : Closed = p.Closed : Layer = p.Layer
        End Sub
        Friend Overrides Function Segments() As List(Of Seg)
            Dim s As New List(Of Seg)
            Dim n = If(Closed, pts.Count, pts.Count - 1)
            For i = 0 To n - 1
                s.Add(New Seg(GetPoint3dAt(i), GetPoint3dAt((i + 1) Mod pts.Count), bulges(i)))
            Next
            If s.Count = 0 AndAlso pts.Count = 1 Then s.Add(New Seg(GetPoint3dAt(0), GetPoint3dAt(0)))
            Return s
        End Function
        ''' <summary>
        ''' Elevation is left unchanged, so any Z movement of the transform is lost, unlike AutoCAD,
        ''' which moves the polyline's elevation with it.
        ''' </summary>
        Friend Overrides Sub MoveVertices(f As Func(Of Point3d, Point3d))
            For i = 0 To pts.Count - 1
                Dim p = f(GetPoint3dAt(i))
                pts(i) = New Point2d(p.X, p.Y)
            Next
        End Sub
    End Class

    ''' <summary>Vertices of the old-style polylines; they become drawing objects with their polyline.</summary>
    Public MustInherit Class PolylineVertex
        Inherits Entity
        Public Property Position As Point3d
    End Class
    Public Class Vertex2d
        Inherits PolylineVertex
        Public Property Bulge As Double
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, bulge As Double, startWidth As Double, endWidth As Double, tangent As Double)
            Me.Position = position : Me.Bulge = bulge
        End Sub
    End Class
    Public Class PolylineVertex3d
        Inherits PolylineVertex
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
    End Class

    Public MustInherit Class VertexPolyline
        Inherits Curve
        Implements IEnumerable
        Friend ReadOnly Vertices As New List(Of PolylineVertex)
        Protected Function AppendVertexEntity(v As PolylineVertex) As ObjectId
            Vertices.Add(v)
            If Database IsNot Nothing Then Database.AddObject(v) : v.OwnerId = ObjectId
            Return v.ObjectId
        End Function
        Friend Overrides Function Segments() As List(Of Seg)
            Dim s As New List(Of Seg), v = Vertices.Where(Function(x) Not x.IsErased).ToList()
            Dim n = If(Closed, v.Count, v.Count - 1)
            For i = 0 To n - 1
                Dim b = If(TypeOf v(i) Is Vertex2d, DirectCast(v(i), Vertex2d).Bulge, 0)
                s.Add(New Seg(v(i).Position, v((i + 1) Mod v.Count).Position, b))
            Next
            Return s
        End Function
        ''' <summary>Vertex ids; the vertices join the drawing when first listed.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            For Each v In Vertices
                If v.Database Is Nothing AndAlso Database IsNot Nothing Then Database.AddObject(v) : v.OwnerId = ObjectId
            Next
            Return Vertices.Where(Function(x) Not x.IsErased).Select(Function(x) x.ObjectId).ToList().GetEnumerator()
        End Function
        Friend Overrides Sub MoveVertices(f As Func(Of Point3d, Point3d))
            For Each v In Vertices
                v.Position = f(v.Position)
            Next
        End Sub
    End Class

    <DxfName("POLYLINE")>
    Public Class Polyline2d
        Inherits VertexPolyline
        Public Property Elevation As Double
        Public Property PolyType As Poly2dType
        Public Sub New()
        End Sub
        ''' <summary>
        ''' startWidth and endWidth are ignored, unlike AutoCAD, which applies them to the vertices.
        ''' </summary>
        Public Sub New(type As Poly2dType, vertices As Point3dCollection, elevation As Double, closed As Boolean,
                       startWidth As Double, endWidth As Double, bulges As DoubleCollection)
            PolyType = type : Me.Elevation = elevation : Me.Closed = closed
            For i = 0 To vertices.Count - 1
                Dim b = If(bulges IsNot Nothing AndAlso i < bulges.Count, bulges(i), 0)
                Me.Vertices.Add(New Vertex2d(New Point3d(vertices(i).X, vertices(i).Y, elevation), b, 0, 0, 0))
            Next
        End Sub
        Public Function AppendVertex(v As Vertex2d) As ObjectId
            Return AppendVertexEntity(v)
        End Function
    End Class

    <DxfName("POLYLINE")>
    Public Class Polyline3d
        Inherits VertexPolyline
        Public Property PolyType As Poly3dType
        Public Sub New()
        End Sub
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            PolyType = type : Me.Closed = closed
            For Each p In vertices
                Me.Vertices.Add(New PolylineVertex3d(p))
            Next
        End Sub
        Public Function AppendVertex(v As PolylineVertex3d) As ObjectId
            Return AppendVertexEntity(v)
        End Function
    End Class

    <DxfName("POINT")>
    Public Class DBPoint
        Inherits Entity
        Public Property Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Position = Position.TransformBy(m)
        End Sub
    End Class

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum
    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum
    Public Enum AttachmentPoint
        BaseLeft = 0
        BaseCenter = 1
        BaseRight = 2
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        TopLeft = 1 + 9
        TopCenter = 11
        TopRight = 12
    End Enum

    <DxfName("TEXT")>
    Partial Public Class DBText
        Inherits Entity
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double = 2.5
        Public Property Rotation As Double
        Public Property WidthFactor As Double = 1
        Public Property Oblique As Double
        Public Property TextStyleId As ObjectId
        Public Property HorizontalMode As TextHorizontalMode
        Public Property VerticalMode As TextVerticalMode
        Public Property Justify As AttachmentPoint
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim w = Height * WidthFactor * 0.8 * TextString.Length
            Dim ux = Math.Cos(Rotation), uy = Math.Sin(Rotation)
            Return {Position, New Point3d(Position.X + w * ux, Position.Y + w * uy, Position.Z),
                    New Point3d(Position.X - Height * uy, Position.Y + Height * ux, Position.Z),
                    New Point3d(Position.X + w * ux - Height * uy, Position.Y + w * uy + Height * ux, Position.Z)}
        End Function
        ''' <summary>
        ''' Height, Rotation and Normal are left as they were, unlike AutoCAD, which rotates and
        ''' scales text with the matrix.
        ''' </summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Position = Position.TransformBy(m) : AlignmentPoint = AlignmentPoint.TransformBy(m)
        End Sub
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Prompt As String = ""
        Public Property Constant As Boolean
        Public Property Invisible As Boolean
        Public Property Verifiable As Boolean
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, prompt As String, style As ObjectId)
            Me.Position = position : TextString = text : Me.Tag = tag : Me.Prompt = prompt : TextStyleId = style
        End Sub
    End Class

    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        ''' <summary>Copies the definition's tag, text and look, placed by the block's transform.</summary>
        Public Sub SetAttributeFromBlock(definition As AttributeDefinition, blockTransform As Matrix3d)
            Tag = definition.Tag : TextString = definition.TextString : Height = definition.Height
            Rotation = definition.Rotation : TextStyleId = definition.TextStyleId : Layer = definition.Layer
            HorizontalMode = definition.HorizontalMode : VerticalMode = definition.VerticalMode : Justify = definition.Justify
            Invisible = definition.Invisible
            Position = definition.Position.TransformBy(blockTransform)
            AlignmentPoint = definition.AlignmentPoint.TransformBy(blockTransform)
        End Sub
    End Class

    Public Class AttributeCollection
        Implements IEnumerable
        Private ReadOnly owner As BlockReference
        Private ReadOnly items As New List(Of AttributeReference)
        Friend Sub New(o As BlockReference)
            owner = o
        End Sub
        Public Function AppendAttribute(a As AttributeReference) As ObjectId
            items.Add(a)
            If owner.Database IsNot Nothing Then owner.Database.AddObject(a) : a.OwnerId = owner.ObjectId
            Return a.ObjectId
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            For Each a In items
                If a.Database Is Nothing AndAlso owner.Database IsNot Nothing Then owner.Database.AddObject(a) : a.OwnerId = owner.ObjectId
            Next
            Return items.Select(Function(a) a.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    <DxfName("INSERT")>
    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d
        Public Property BlockTableRecord As ObjectId
        Public Property Rotation As Double
        Public Property ScaleFactors As New Scale3d(1)
        Public ReadOnly Property AttributeCollection As AttributeCollection
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position : Me.BlockTableRecord = blockTableRecord
            AttributeCollection = New AttributeCollection(Me)
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return DirectCast(BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord).Name
            End Get
        End Property
        ''' <summary>Scale, then rotate about Z, then move to the insertion point.</summary>
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim s As Matrix3d = Matrix3d.Identity
                ' Unequal scale factors give no scaling at all here, whereas AutoCAD scales each
                ' axis by its own factor.
                If ScaleFactors.X = ScaleFactors.Y AndAlso ScaleFactors.Y = ScaleFactors.Z Then s = Matrix3d.Scaling(ScaleFactors.X, Point3d.Origin)
                Return Matrix3d.Displacement(Position - Point3d.Origin) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * s
            End Get
        End Property
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d) From {Position}
            Dim btr = TryCast(BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
            If btr IsNot Nothing Then
                For Each e In btr.Entities()
                    pts.AddRange(e.ExtentPoints().Select(Function(p) p.TransformBy(BlockTransform)))
                Next
            End If
            Return pts
        End Function
        ''' <summary>
        ''' Only Position moves, while Rotation, ScaleFactors and the attributes stay as they were,
        ''' unlike AutoCAD, which applies the whole matrix to the reference.
        ''' </summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Position = Position.TransformBy(m)
        End Sub
    End Class

    Public Enum CellAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    Partial Public Class Cell
        Public Property TextHeight As Double
        Public Property TextString As String = ""
        Public Property Alignment As CellAlignment
        ''' <summary>
        ''' The value is kept only as its text, so reading it back always gives a String, unlike
        ''' AutoCAD, which keeps a number's type.
        ''' </summary>
        Public Property Value As Object
            Get
                Return TextString
            End Get
            Set(v As Object)
                TextString = If(v Is Nothing, "", v.ToString())
            End Set
        End Property
    End Class

    Public Class CellRange
        Public ReadOnly TopRow, LeftColumn, BottomRow, RightColumn As Integer
        Private Sub New(t As Integer, l As Integer, b As Integer, r As Integer)
            TopRow = t : LeftColumn = l : BottomRow = b : RightColumn = r
        End Sub
        Public Shared Function Create(table As Table, topRow As Integer, leftColumn As Integer, bottomRow As Integer, rightColumn As Integer) As CellRange
            Return New CellRange(topRow, leftColumn, bottomRow, rightColumn)
        End Function
    End Class

    <DxfName("ACAD_TABLE")>
    Partial Public Class Table
        Inherits Entity
        Public Property Position As Point3d
        Public Property TableStyle As ObjectId
        Private cellGrid(-1, -1) As Cell
        Private rowHeight As Double = 1, columnWidth As Double = 1
        Friend ReadOnly Merged As New List(Of CellRange)
        Public ReadOnly Property Rows As Integer
            Get
                Return cellGrid.GetLength(0)
            End Get
        End Property
        Public ReadOnly Property Columns As Integer
            Get
                Return cellGrid.GetLength(1)
            End Get
        End Property
        Public Sub SetSize(rows As Integer, columns As Integer)
            ReDim cellGrid(rows - 1, columns - 1)
            For r = 0 To rows - 1
                For c = 0 To columns - 1
                    cellGrid(r, c) = New Cell()
                Next
            Next
        End Sub
        Public Sub SetRowHeight(h As Double)
            rowHeight = h
        End Sub
        Public Sub SetColumnWidth(w As Double)
            columnWidth = w
        End Sub
        Public ReadOnly Property Cells(row As Integer, column As Integer) As Cell
            Get
                Return cellGrid(row, column)
            End Get
        End Property
        Public Sub MergeCells(range As CellRange)
            Merged.Add(range)
        End Sub
        ''' <summary>
        ''' The body is empty and no layout is computed, unlike AutoCAD, which sizes rows and
        ''' columns to their contents.
        ''' </summary>
        Public Sub GenerateLayout()
        End Sub
        ''' <summary>The table hangs down and right from its position.</summary>
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position, New Point3d(Position.X + Columns * columnWidth, Position.Y - Rows * rowHeight, Position.Z)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Position = Position.TransformBy(m)
        End Sub
    End Class

End Namespace
