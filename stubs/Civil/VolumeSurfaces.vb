' Stand-in for the host's volume and grid surfaces (Autodesk.Civil.DatabaseServices): a TIN volume
' surface triangulates the points of its base and comparison surfaces (and where their edges cross)
' with elevation = comparison - base; a grid surface samples elevations on a rotated grid; both
' compute cut (below zero) and fill (above zero) volumes for real.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil
    Public Enum SurfaceType
        Tin = 0
        Grid = 1
        GridVolume = 2
        TinVolume = 3
    End Enum
End Namespace

Namespace Autodesk.Civil.DatabaseServices

    Public Class VolumeSurfaceProperties
        Public Property BaseSurface As ObjectId
        Public Property ComparisonSurface As ObjectId
        ''' <summary>
        ''' These volumes can be set here, and GetVolumeProperties fills them from the stub's own
        ''' triangles. In Civil 3D the volume figures on this class are read-only values that the
        ''' host computes.
        ''' </summary>
        Public Property UnadjustedCutVolume As Double
        Public Property UnadjustedFillVolume As Double
        Public ReadOnly Property UnadjustedNetVolume As Double
            Get
                Return UnadjustedFillVolume - UnadjustedCutVolume
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This stub gives only the triangle and point counts. The Civil 3D class also reports triangle
    ''' statistics, such as the largest and smallest triangle areas and lengths, which callers
    ''' cannot read here.
    ''' </summary>
    Public Class TinSurfaceProperties
        Public Property NumberOfTriangles As Integer
        Public Property NumberOfPoints As Integer
    End Class

    Public Class GridSurfaceProperties
        Public Property SpacingX As Double
        Public Property SpacingY As Double
        Public Property Orientation As Double
    End Class

    Friend Module VolumeMath
        ''' <summary>Cut (volume below zero, positive) and fill of the plane through a, b, c over its plan triangle.</summary>
        Sub CutFill(a As Point3d, b As Point3d, c As Point3d, ByRef cut As Double, ByRef fill As Double)
            Dim area = Math.Abs(TinMath.Cross(a, b, c)) / 2
            Dim total = area * (a.Z + b.Z + c.Z) / 3
            Dim p = {a, b, c}
            For k = 0 To 2
                Dim z = p(k).Z, z1 = p((k + 1) Mod 3).Z, z2 = p((k + 2) Mod 3).Z
                ' The lone vertex on one side of zero cuts off a corner triangle of its own sign.
                If (z > 0 AndAlso z1 <= 0 AndAlso z2 <= 0 AndAlso (z1 < 0 OrElse z2 < 0)) OrElse (z < 0 AndAlso z1 >= 0 AndAlso z2 >= 0 AndAlso (z1 > 0 OrElse z2 > 0)) Then
                    Dim corner = area * (z / (z - z1)) * (z / (z - z2)) * z / 3
                    If z > 0 Then fill += corner : cut += corner - total Else cut -= corner : fill += total - corner
                    Return
                End If
            Next
            If total >= 0 Then fill += total Else cut -= total
        End Sub
    End Module

    Partial Public Class TinSurface
        Public Function GetTinProperties() As TinSurfaceProperties
            Return New TinSurfaceProperties With {.NumberOfTriangles = triangleList.Count, .NumberOfPoints = vertexList.Count}
        End Function
        ''' <summary>Drops the triangles that do not pass the test.</summary>
        Friend Sub KeepTriangles(keep As Func(Of TinSurfaceTriangle, Boolean))
            triangleList = triangleList.Where(keep).ToList()
            Dim used As New HashSet(Of TinSurfaceVertex)(triangleList.SelectMany(Function(t) {t.Vertex1, t.Vertex2, t.Vertex3}))
            vertexList = vertexList.Where(Function(v) used.Contains(v)).ToList()
        End Sub
    End Class

    <DxfName("AECC_TINVOLUME_SURFACE")>
    Public Class TinVolumeSurface
        Inherits TinSurface
        Private baseId, compId As ObjectId

        Public Shared Overloads Function Create(surfaceName As String, baseSurface As ObjectId, comparisonSurface As ObjectId) As ObjectId
            Dim s As New TinVolumeSurface With {.Name = surfaceName, .baseId = baseSurface, .compId = comparisonSurface}
            Dim id = baseSurface.Database.ModelSpace().AppendEntity(s)
            s.Rebuild()
            Return id
        End Function

        Private Shared Function Elevation(s As Surface, x As Double, y As Double) As Double
            Try
                Return s.FindElevationAtXY(x, y)
            Catch ex As PointNotOnEntityException
                Return Double.NaN
            End Try
        End Function

        ''' <summary>Points of both surfaces where both have an elevation, plus crossings of their edges; Z = comparison - base.</summary>
        Public Overrides Sub Rebuild()
            Dim b = DirectCast(baseId.GetObject(OpenMode.ForRead), TinSurface), c = DirectCast(compId.GetObject(OpenMode.ForRead), TinSurface)
            Dim pts As New List(Of Point3d)
            pts.AddRange(b.Vertices.Select(Function(v) v.Location)) : pts.AddRange(c.Vertices.Select(Function(v) v.Location))
            Dim edges = Function(s As TinSurface) s.GetTriangles(False).SelectMany(Function(t) {({t.Vertex1.Location, t.Vertex2.Location}), ({t.Vertex2.Location, t.Vertex3.Location}), ({t.Vertex3.Location, t.Vertex1.Location})}).ToList()
            Dim eb = edges(b), ec = edges(c)
            For Each e In eb
                For Each f In ec
                    Dim dx = e(1).X - e(0).X, dy = e(1).Y - e(0).Y, gx = f(1).X - f(0).X, gy = f(1).Y - f(0).Y
                    Dim den = dx * gy - dy * gx
                    If Math.Abs(den) < 0.000000001 Then Continue For
                    Dim t = ((f(0).X - e(0).X) * gy - (f(0).Y - e(0).Y) * gx) / den, u = ((f(0).X - e(0).X) * dy - (f(0).Y - e(0).Y) * dx) / den
                    If t > 0 AndAlso t < 1 AndAlso u > 0 AndAlso u < 1 Then pts.Add(New Point3d(e(0).X + t * dx, e(0).Y + t * dy, 0))
                Next
            Next
            SourcePoints.Clear()
            For Each p In pts
                Dim z = Elevation(c, p.X, p.Y) - Elevation(b, p.X, p.Y)
                If Not Double.IsNaN(z) Then SourcePoints.Add(New Point3d(p.X, p.Y, z))
            Next
            MyBase.Rebuild()
            KeepTriangles(Function(t)
                              Dim x = (t.Vertex1.Location.X + t.Vertex2.Location.X + t.Vertex3.Location.X) / 3
                              Dim y = (t.Vertex1.Location.Y + t.Vertex2.Location.Y + t.Vertex3.Location.Y) / 3
                              Return Not Double.IsNaN(Elevation(b, x, y)) AndAlso Not Double.IsNaN(Elevation(c, x, y))
                          End Function)
        End Sub

        Public Function GetVolumeProperties() As VolumeSurfaceProperties
            Dim cut = 0.0, fill = 0.0
            For Each t In GetTriangles(False)
                VolumeMath.CutFill(t.Vertex1.Location, t.Vertex2.Location, t.Vertex3.Location, cut, fill)
            Next
            Return New VolumeSurfaceProperties With {.BaseSurface = baseId, .ComparisonSurface = compId, .UnadjustedCutVolume = cut, .UnadjustedFillVolume = fill}
        End Function
    End Class

    ''' <summary>Elevations at the nodes (i * SpacingX, j * SpacingY) of a grid turned by Orientation about the origin.</summary>
    <DxfName("AECC_GRID_SURFACE")>
    Public Class GridSurface
        Inherits Surface
        Protected spacingX As Double = 1, spacingY As Double = 1, orientation As Double
        Friend ReadOnly Nodes As New Dictionary(Of String, Double)

        Friend Function NodePoint(i As Integer, j As Integer) As Point3d
            Dim u = i * spacingX, v = j * spacingY
            Return New Point3d(u * Math.Cos(orientation) - v * Math.Sin(orientation), u * Math.Sin(orientation) + v * Math.Cos(orientation), 0)
        End Function
        Private Function Node(i As Integer, j As Integer) As Point3d
            Dim p = NodePoint(i, j), z = 0.0
            If Not Nodes.TryGetValue(i & "," & j, z) Then Return New Point3d(p.X, p.Y, Double.NaN)
            Return New Point3d(p.X, p.Y, z)
        End Function
        ''' <summary>Grid coordinates (in spacings) of a drawing point.</summary>
        Friend Sub ToGrid(x As Double, y As Double, ByRef u As Double, ByRef v As Double)
            u = (x * Math.Cos(orientation) + y * Math.Sin(orientation)) / spacingX
            v = (-x * Math.Sin(orientation) + y * Math.Cos(orientation)) / spacingY
        End Sub
        ''' <summary>Each cell is two triangles split along its (i, j)-(i+1, j+1) diagonal; NaN where a corner is missing.</summary>
        Friend Iterator Function CellTriangles(i As Integer, j As Integer) As IEnumerable(Of Point3d())
            Dim a = Node(i, j), b = Node(i + 1, j), c = Node(i + 1, j + 1), d = Node(i, j + 1)
            Yield {a, b, c}
            Yield {a, c, d}
        End Function
        Public Overrides Function FindElevationAtXY(x As Double, y As Double) As Double
            Dim u, v As Double
            ToGrid(x, y, u, v)
            ' The cells on both sides of the nearest grid line: a point on a line lies in either.
            For Each i In {CInt(Math.Round(u)), CInt(Math.Round(u)) - 1}
                For Each j In {CInt(Math.Round(v)), CInt(Math.Round(v)) - 1}
                    For Each t In CellTriangles(i, j)
                        Dim z = New TinSurfaceTriangle(New TinSurfaceVertex(t(0)), New TinSurfaceVertex(t(1)), New TinSurfaceVertex(t(2))).ElevationAt(x, y)
                        If Not Double.IsNaN(z) Then Return z
                    Next
                Next
            Next
            Throw New PointNotOnEntityException("The point is outside the surface.")
        End Function
        Public Function GetGridProperties() As GridSurfaceProperties
            Return New GridSurfaceProperties With {.SpacingX = spacingX, .SpacingY = spacingY, .Orientation = orientation}
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Nodes.Select(Function(n)
                                    Dim k = n.Key.Split(","c)
                                    Dim p = NodePoint(CInt(k(0)), CInt(k(1)))
                                    Return New Point3d(p.X, p.Y, n.Value)
                                End Function).ToList()
        End Function
    End Class

    <DxfName("AECC_GRIDVOLUME_SURFACE")>
    Public Class GridVolumeSurface
        Inherits GridSurface
        Private baseId, compId As ObjectId

        ''' <summary>Samples comparison - base at every grid node over the base surface's extents where both have an elevation.</summary>
        Public Shared Function Create(surfaceName As String, baseSurface As ObjectId, comparisonSurface As ObjectId, xSpacing As Double, ySpacing As Double, orientation As Double) As ObjectId
            Dim s As New GridVolumeSurface With {.Name = surfaceName, .baseId = baseSurface, .compId = comparisonSurface, .spacingX = xSpacing, .spacingY = ySpacing, .orientation = orientation}
            Dim b = DirectCast(baseSurface.GetObject(OpenMode.ForRead), Surface), c = DirectCast(comparisonSurface.GetObject(OpenMode.ForRead), Surface)
            Dim ext = b.GeometricExtents
            Dim us As New List(Of Double), vs As New List(Of Double)
            For Each p In {ext.MinPoint, ext.MaxPoint, New Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0), New Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0)}
                Dim u, v As Double
                s.ToGrid(p.X, p.Y, u, v) : us.Add(u) : vs.Add(v)
            Next
            For i = CInt(Math.Floor(us.Min())) To CInt(Math.Ceiling(us.Max()))
                For j = CInt(Math.Floor(vs.Min())) To CInt(Math.Ceiling(vs.Max()))
                    Dim p = s.NodePoint(i, j)
                    Try
                        s.Nodes(i & "," & j) = c.FindElevationAtXY(p.X, p.Y) - b.FindElevationAtXY(p.X, p.Y)
                    Catch ex As PointNotOnEntityException
                    End Try
                Next
            Next
            Return baseSurface.Database.ModelSpace().AppendEntity(s)
        End Function

        Public Function GetVolumeProperties() As VolumeSurfaceProperties
            Dim cut = 0.0, fill = 0.0
            For Each k In Nodes.Keys
                Dim ij = k.Split(","c)
                For Each t In CellTriangles(CInt(ij(0)), CInt(ij(1)))
                    If t.All(Function(p) Not Double.IsNaN(p.Z)) Then VolumeMath.CutFill(t(0), t(1), t(2), cut, fill)
                Next
            Next
            Return New VolumeSurfaceProperties With {.BaseSurface = baseId, .ComparisonSurface = compId, .UnadjustedCutVolume = cut, .UnadjustedFillVolume = fill}
        End Function
    End Class
End Namespace
