' Stand-in for the host's surfaces (Autodesk.Civil.DatabaseServices): a TIN surface triangulates
' its points and breaklines (Delaunay, with breaklines kept as edges by splitting them where
' needed), drops triangles longer than the maximum length and outside its boundaries, and answers
' elevations by interpolating in the triangle under a point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>A named point file layout such as "PENZ (space delimited)": letters give the columns.</summary>
    Public Class PointFileFormat
        Public ReadOnly Property Name As String
        Friend Sub New(n As String)
            Name = n
        End Sub
        ''' <summary>Reads easting, northing and elevation from each line that has them.</summary>
        Friend Function ReadPoints(fileName As String) As List(Of Point3d)
            Dim cols = Name.Split(" "c)(0).ToUpperInvariant()
            Dim sep = If(Name.ToLowerInvariant().Contains("comma"), {","c}, {" "c, ControlChars.Tab})
            Dim pts As New List(Of Point3d)
            For Each line In IO.File.ReadAllLines(fileName)
                Dim t = line.Split(sep, StringSplitOptions.RemoveEmptyEntries)
                If t.Length < cols.Length Then Continue For
                Dim x, y, z As Double
                Dim ok = Double.TryParse(t(cols.IndexOf("E"c)), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x) AndAlso
                         Double.TryParse(t(cols.IndexOf("N"c)), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, y) AndAlso
                         Double.TryParse(t(cols.IndexOf("Z"c)), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, z)
                If ok Then pts.Add(New Point3d(x, y, z))
            Next
            Return pts
        End Function
    End Class

    Public Class PointFileFormatCollection
        Public Shared Function GetPointFileFormats(db As Database) As PointFileFormatCollection
            Return New PointFileFormatCollection()
        End Function
        Default Public ReadOnly Property Item(name As String) As PointFileFormat
            Get
                Return New PointFileFormat(name)
            End Get
        End Property
    End Class

    Public Class SurfaceBuildOptions
        Public Property UseMaximumTriangleLength As Boolean
        Public Property MaximumTriangleLength As Double
    End Class

    Public Class SurfacePointFilesDefinition
        Private ReadOnly surface As TinSurface
        Friend Sub New(s As TinSurface)
            surface = s
        End Sub
        Public Sub AddPointFile(fileName As String, format As Object)
            surface.SourcePoints.AddRange(DirectCast(format, PointFileFormat).ReadPoints(fileName))
        End Sub
    End Class

    Partial Public Class SurfaceBreaklinesDefinition
        Private ReadOnly surface As TinSurface
        Friend Sub New(s As TinSurface)
            surface = s
        End Sub
        ''' <summary>
        ''' Reads a breakline file (FLT): each line holds X Y Z separated by spaces; a line that
        ''' starts with "S" starts a new breakline, the others continue the current one.
        ''' </summary>
        Public Sub AddBreaklinesFromFile(fileName As String)
            Dim cur As List(Of Point3d) = Nothing
            For Each line In IO.File.ReadAllLines(fileName)
                Dim starts = line.StartsWith("S", StringComparison.OrdinalIgnoreCase)
                Dim t = If(starts, line.Substring(1), line).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim v(2) As Double
                If t.Length < 3 OrElse Not Enumerable.Range(0, 3).All(Function(i) Double.TryParse(t(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v(i))) Then Continue For
                If starts OrElse cur Is Nothing Then
                    cur = New List(Of Point3d) : surface.Breaklines.Add(cur)
                End If
                cur.Add(New Point3d(v(0), v(1), v(2)))
            Next
            surface.Breaklines.RemoveAll(Function(b) b.Count < 2)
        End Sub
        Public Sub AddStandardBreaklines(ids As ObjectIdCollection, midOrdinate As Double, maxDistance As Double, weedingDistance As Double, weedingAngle As Double)
            ' The mid-ordinate, maximum distance and weeding arguments are ignored in this stub,
            ' and arcs are cut into a fixed 16 pieces by CurvePoints, while the host uses these
            ' values to tessellate and weed the breakline.
            For Each id In ids
                surface.Breaklines.Add(Surface.CurvePoints(id))
            Next
        End Sub
    End Class

    Public Class SurfaceBoundary
        Public ReadOnly Property BoundaryType As SurfaceBoundaryType
        Friend ReadOnly Polygon As List(Of Point3d)
        Friend Sub New(t As SurfaceBoundaryType, pts As List(Of Point3d))
            BoundaryType = t : Polygon = pts
        End Sub
    End Class

    Public Class SurfaceBoundariesDefinition
        Private ReadOnly surface As Surface
        Friend ReadOnly Items As New List(Of SurfaceBoundary)
        Friend Sub New(s As Surface)
            surface = s
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SurfaceBoundary
            Get
                Return Items(index)
            End Get
        End Property
        Public Sub RemoveAt(index As Integer)
            Items.RemoveAt(index)
        End Sub
        Public Sub AddBoundaries(ids As ObjectIdCollection, midOrdinate As Double, type As SurfaceBoundaryType, useNonDestructiveBreakline As Boolean)
            ' The mid-ordinate and non-destructive breakline arguments are ignored in this stub,
            ' and arcs are cut into a fixed 16 pieces, while the host tessellates by the
            ' mid-ordinate and can add the boundary as a non-destructive breakline.
            For Each id In ids
                Items.Add(New SurfaceBoundary(type, Surface.CurvePoints(id)))
            Next
        End Sub
        Public Sub AddBoundaries(points As Point3dCollection, midOrdinate As Double, type As SurfaceBoundaryType, useNonDestructiveBreakline As Boolean)
            ' As in the other overload, midOrdinate and useNonDestructiveBreakline have no effect
            ' in this stub.
            Items.Add(New SurfaceBoundary(type, points.ToList()))
        End Sub
    End Class

    ''' <summary>One triangle of a TIN, counter-clockwise.</summary>
    Partial Public Class TinSurfaceTriangle
        Public ReadOnly Property Vertex1 As TinSurfaceVertex
        Public ReadOnly Property Vertex2 As TinSurfaceVertex
        Public ReadOnly Property Vertex3 As TinSurfaceVertex
        Friend Sub New(a As TinSurfaceVertex, b As TinSurfaceVertex, c As TinSurfaceVertex)
            Vertex1 = a : Vertex2 = b : Vertex3 = c
        End Sub
        Friend ReadOnly Property Area As Double
            Get
                Return TinMath.Cross(Vertex1.Location, Vertex2.Location, Vertex3.Location) / 2
            End Get
        End Property
        ''' <summary>Plane through the three vertices at (x, y), or NaN when the point is outside.</summary>
        Friend Function ElevationAt(x As Double, y As Double) As Double
            Dim a = Vertex1.Location, b = Vertex2.Location, c = Vertex3.Location
            Dim d = TinMath.Cross(a, b, c)
            If d = 0 Then Return Double.NaN
            Dim p As New Point3d(x, y, 0)
            Dim l1 = TinMath.Cross(p, b, c) / d, l2 = TinMath.Cross(a, p, c) / d, l3 = 1 - l1 - l2
            Const e = -0.000000001
            If l1 < e OrElse l2 < e OrElse l3 < e Then Return Double.NaN
            Return l1 * a.Z + l2 * b.Z + l3 * c.Z
        End Function
    End Class

    Partial Public Class TinSurfaceVertex
        Public ReadOnly Property Location As Point3d
        Friend Sub New(p As Point3d)
            Location = p
        End Sub
    End Class

    Public Class TinSurfaceVertexCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of TinSurfaceVertex)
        Friend Sub New(items As IList(Of TinSurfaceVertex))
            MyBase.New(items)
        End Sub
    End Class

    Public Class TinSurfaceTriangleCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of TinSurfaceTriangle)
        Friend Sub New(items As IList(Of TinSurfaceTriangle))
            MyBase.New(items)
        End Sub
    End Class

    Friend Module TinMath
        ''' <summary>Twice the signed plan area of a, b, c (positive when counter-clockwise).</summary>
        Function Cross(a As Point3d, b As Point3d, c As Point3d) As Double
            Return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)
        End Function
        Function Inside(poly As List(Of Point3d), x As Double, y As Double) As Boolean
            Dim r = False, j = poly.Count - 1
            For i = 0 To poly.Count - 1
                If (poly(i).Y > y) <> (poly(j).Y > y) AndAlso x < (poly(j).X - poly(i).X) * (y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X Then r = Not r
                j = i
            Next
            Return r
        End Function
        ''' <summary>Bowyer-Watson Delaunay triangulation of distinct plan points; triangles as index triples.</summary>
        Function Delaunay(pts As List(Of Point3d)) As List(Of Integer())
            Dim n = pts.Count
            Dim tris As New List(Of Integer())
            If n < 3 Then Return tris
            Dim minX = pts.Min(Function(p) p.X), maxX = pts.Max(Function(p) p.X)
            Dim minY = pts.Min(Function(p) p.Y), maxY = pts.Max(Function(p) p.Y)
            Dim d = Math.Max(maxX - minX, maxY - minY) * 20 + 1, mx = (minX + maxX) / 2, my = (minY + maxY) / 2
            Dim all As New List(Of Point3d)(pts)
            all.Add(New Point3d(mx - d, my - d, 0)) : all.Add(New Point3d(mx + d, my - d, 0)) : all.Add(New Point3d(mx, my + d, 0))
            tris.Add({n, n + 1, n + 2})
            For i = 0 To n - 1
                Dim p = all(i)
                Dim bad = tris.Where(Function(t) InCircle(all(t(0)), all(t(1)), all(t(2)), p)).ToList()
                Dim edges As New List(Of Integer())
                For Each t In bad
                    For k = 0 To 2
                        Dim a = t(k), b = t((k + 1) Mod 3)
                        Dim shared_ = edges.FindIndex(Function(e) e(0) = b AndAlso e(1) = a)
                        If shared_ >= 0 Then edges.RemoveAt(shared_) Else edges.Add({a, b})
                    Next
                Next
                tris.RemoveAll(Function(t) bad.Contains(t))
                For Each e In edges
                    tris.Add({e(0), e(1), i})
                Next
            Next
            tris.RemoveAll(Function(t) t.Any(Function(v) v >= n))
            Return tris
        End Function
        Private Function InCircle(a As Point3d, b As Point3d, c As Point3d, p As Point3d) As Boolean
            Dim ax = a.X - p.X, ay = a.Y - p.Y, bx = b.X - p.X, by = b.Y - p.Y, cx = c.X - p.X, cy = c.Y - p.Y
            Dim det = (ax * ax + ay * ay) * (bx * cy - cx * by) - (bx * bx + by * by) * (ax * cy - cx * ay) + (cx * cx + cy * cy) * (ax * by - bx * ay)
            Return If(Cross(a, b, c) > 0, det > 0, det < 0)
        End Function
    End Module

    ''' <summary>Every kind of surface.</summary>
    Partial Public MustInherit Class Surface
        Inherits Entity
        Public ReadOnly Property BoundariesDefinition As New SurfaceBoundariesDefinition(Me)
        Public ReadOnly Property BuildOptions As New SurfaceBuildOptions
        ''' <summary>Elevation of the surface at (x, y); outside it the host throws.</summary>
        Public MustOverride Function FindElevationAtXY(x As Double, y As Double) As Double
        Public Overridable Sub Rebuild()
        End Sub
        ''' <summary>Plan vertices of a curve entity, densified along arcs.</summary>
        Friend Shared Function CurvePoints(id As ObjectId) As List(Of Point3d)
            Dim c = DirectCast(id.GetObject(OpenMode.ForRead), Curve)
            Dim pts As New List(Of Point3d)
            For Each s In c.Segments()
                Dim n = If(s.IsArc, 16, 1)
                For i = 0 To n - 1
                    pts.Add(s.PointAt(i / n))
                Next
            Next
            If Not c.Closed Then pts.Add(c.EndPoint)
            Return pts
        End Function
        ''' <summary>
        ''' Whether (x, y) lies within the outer/clip boundaries and is not hidden: boundaries apply
        ''' in the order added, a hide boundary hiding and a later show boundary showing again.
        ''' </summary>
        Friend Function WithinBoundaries(x As Double, y As Double) As Boolean
            Dim shown = True
            For Each b In BoundariesDefinition.Items
                Dim inside = TinMath.Inside(b.Polygon, x, y)
                If b.BoundaryType = SurfaceBoundaryType.Hide AndAlso inside Then shown = False
                If b.BoundaryType = SurfaceBoundaryType.Show AndAlso inside Then shown = True
                If (b.BoundaryType = SurfaceBoundaryType.Outer OrElse b.BoundaryType = SurfaceBoundaryType.DataClip) AndAlso Not inside Then Return False
            Next
            Return shown
        End Function
        Public Overrides Function Clone() As Object
            Dim c = DirectCast(MyBase.Clone(), Surface)
            c._BoundariesDefinition = New SurfaceBoundariesDefinition(c)
            c._BoundariesDefinition.Items.AddRange(BoundariesDefinition.Items)
            Return c
        End Function
    End Class

    <DxfName("AECC_TIN_SURFACE")>
    Partial Public Class TinSurface
        Inherits Surface
        Friend ReadOnly Property SourcePoints As New List(Of Point3d)
        Friend ReadOnly Property Breaklines As New List(Of List(Of Point3d))
        Private triangleList As New List(Of TinSurfaceTriangle)
        Private vertexList As New List(Of TinSurfaceVertex)
        Public ReadOnly Property PointFilesDefinition As SurfacePointFilesDefinition
            Get
                Return New SurfacePointFilesDefinition(Me)
            End Get
        End Property
        Public ReadOnly Property BreaklinesDefinition As SurfaceBreaklinesDefinition
            Get
                Return New SurfaceBreaklinesDefinition(Me)
            End Get
        End Property

        Public Shared Function Create(db As Database, name As String) As ObjectId
            Return db.ModelSpace().AppendEntity(New TinSurface With {.Name = name})
        End Function

        Public Sub AddVertices(points As Point3dCollection)
            SourcePoints.AddRange(points)
            Rebuild()
        End Sub

        ''' <summary>Triangulates points and breakline vertices; a breakline edge missing from the result is split at its middle until it is there.</summary>
        Public Overrides Sub Rebuild()
            Dim pts As New List(Of Point3d)
            Dim indexOf = Function(p As Point3d) As Integer
                              Dim i = pts.FindIndex(Function(q) Math.Abs(q.X - p.X) < 0.000001 AndAlso Math.Abs(q.Y - p.Y) < 0.000001)
                              If i < 0 Then pts.Add(p) : i = pts.Count - 1
                              Return i
                          End Function
            For Each p In SourcePoints
                indexOf(p)
            Next
            Dim constraints As New List(Of Integer())
            For Each bl In Breaklines
                For k = 0 To bl.Count - 2
                    constraints.Add({indexOf(bl(k)), indexOf(bl(k + 1))})
                Next
            Next
            constraints.RemoveAll(Function(c) c(0) = c(1))
            Dim tris = TinMath.Delaunay(pts)
            For round = 1 To 12
                Dim edges As New HashSet(Of Long)
                For Each t In tris
                    For k = 0 To 2
                        Dim a = t(k), b = t((k + 1) Mod 3)
                        edges.Add(CLng(Math.Min(a, b)) * 1000000 + Math.Max(a, b))
                    Next
                Next
                Dim missing = constraints.Where(Function(c) Not edges.Contains(CLng(Math.Min(c(0), c(1))) * 1000000 + Math.Max(c(0), c(1)))).ToList()
                If missing.Count = 0 Then Exit For
                For Each c In missing
                    Dim a = pts(c(0)), b = pts(c(1))
                    Dim m = indexOf(New Point3d((a.X + b.X) / 2, (a.Y + b.Y) / 2, (a.Z + b.Z) / 2))
                    constraints.Remove(c) : constraints.Add({c(0), m}) : constraints.Add({m, c(1)})
                Next
                tris = TinMath.Delaunay(pts)
            Next
            vertexList = pts.Select(Function(p) New TinSurfaceVertex(p)).ToList()
            triangleList = New List(Of TinSurfaceTriangle)
            For Each t In tris
                Dim a = pts(t(0)), b = pts(t(1)), c = pts(t(2))
                If BuildOptions.UseMaximumTriangleLength AndAlso BuildOptions.MaximumTriangleLength > 0 AndAlso
                   {a.DistanceTo(b), b.DistanceTo(c), c.DistanceTo(a)}.Select(Function(l) l).Max() > BuildOptions.MaximumTriangleLength Then Continue For
                If Not WithinBoundaries((a.X + b.X + c.X) / 3, (a.Y + b.Y + c.Y) / 3) Then Continue For
                triangleList.Add(If(TinMath.Cross(a, b, c) > 0,
                                    New TinSurfaceTriangle(vertexList(t(0)), vertexList(t(1)), vertexList(t(2))),
                                    New TinSurfaceTriangle(vertexList(t(0)), vertexList(t(2)), vertexList(t(1)))))
            Next
            Dim used As New HashSet(Of TinSurfaceVertex)(triangleList.SelectMany(Function(t) {t.Vertex1, t.Vertex2, t.Vertex3}))
            vertexList = vertexList.Where(Function(v) used.Contains(v)).ToList()
        End Sub

        Public ReadOnly Property Vertices As TinSurfaceVertexCollection
            Get
                Return New TinSurfaceVertexCollection(vertexList)
            End Get
        End Property
        Public Function GetTriangles(includeHiddenTriangles As Boolean) As TinSurfaceTriangleCollection
            ' The argument is ignored in this stub, because Rebuild already dropped triangles
            ' outside the boundaries; the host returns hidden triangles as well when
            ' includeHiddenTriangles is true.
            Return New TinSurfaceTriangleCollection(triangleList)
        End Function
        Public Overrides Function FindElevationAtXY(x As Double, y As Double) As Double
            If Not WithinBoundaries(x, y) Then Throw New PointNotOnEntityException("The point is outside the surface.")
            For Each t In triangleList
                Dim z = t.ElevationAt(x, y)
                If Not Double.IsNaN(z) Then Return z
            Next
            Throw New PointNotOnEntityException("The point is outside the surface.")
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return vertexList.Select(Function(v) v.Location)
        End Function
    End Class
End Namespace
