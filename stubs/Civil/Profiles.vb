' Stand-in for the host's profile views, surface profiles and profile layout (Autodesk.Civil.*):
' a profile view maps station/elevation to drawing coordinates from its insertion point (one
' drawing unit per station unit, elevations exaggerated ten times, as the standard view style);
' a surface profile samples the surface along the alignment where its TIN edges cross it; fixed
' tangents laid out on a profile become its PVIs; alignments intersect in plan.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.Settings
    Public Class ProfileStyleSettings
        Public ReadOnly Property ProfileStyle As New StyleSetting("Standard")
        Public ReadOnly Property ProfileLabelSet As New StyleSetting("Standard")
        Public ReadOnly Property ProfileStyleId As New SettingsValue(Of ObjectId)(ObjectId.Null)
        Public ReadOnly Property ProfileLabelSetId As New SettingsValue(Of ObjectId)(ObjectId.Null)
    End Class
    Public Class SettingsProfile
        Public ReadOnly Property StyleSettings As New ProfileStyleSettings
    End Class
    Public Class SettingsProfileView
    End Class
End Namespace

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>A chain of alignment pieces seen as a curve, for plan intersections.</summary>
    Friend Class PieceChain
        Inherits Curve
        Private ReadOnly pieces As List(Of Seg)
        Friend Sub New(p As IEnumerable(Of Seg))
            pieces = p.ToList()
        End Sub
        Friend Overrides Function Segments() As List(Of Seg)
            Return pieces
        End Function
    End Class

    Partial Public Class Alignment
        Public Function GetProfileViewIds() As ObjectIdCollection
            Return New ObjectIdCollection(Database.AllObjects().OfType(Of ProfileView)().Where(Function(v) v.AlignmentId = ObjectId).Select(Function(v) v.ObjectId).ToArray())
        End Function

        ''' <summary>Crossings in plan of this alignment with another alignment or a curve.</summary>
        Public Overloads Sub IntersectWith(entityPointer As Autodesk.AutoCAD.DatabaseServices.Entity, intersectType As Intersect, projectionPlane As Plane, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            Dim other As Autodesk.AutoCAD.DatabaseServices.Entity = entityPointer
            Dim a = TryCast(entityPointer, Alignment)
            If a IsNot Nothing Then other = New PieceChain(a.Pieces)
            Dim own As New PieceChain(Pieces)
            own.IntersectWith(other, Intersect.OnBothOperands, points, IntPtr.Zero, IntPtr.Zero)
        End Sub
    End Class

    Partial Public Class Profile
        Private entityList As ProfileEntityCollection
        Public ReadOnly Property Entities As ProfileEntityCollection
            Get
                If entityList Is Nothing Then entityList = New ProfileEntityCollection(Me)
                Return entityList
            End Get
        End Property

        ''' <summary>
        ''' A profile of the surface along the alignment: elevations where the alignment's pieces
        ''' start and end and where it crosses the TIN's triangle edges (other surfaces every unit of
        ''' station); stations off the surface are left out.
        ''' </summary>
        Public Shared Function CreateFromSurface(profileName As String, alignmentId As ObjectId, surfaceId As ObjectId, layerId As ObjectId, styleId As ObjectId, labelSetId As ObjectId) As ObjectId
            Dim al = DirectCast(alignmentId.GetObject(OpenMode.ForRead), Alignment)
            Dim surf = DirectCast(surfaceId.GetObject(OpenMode.ForRead), Surface)
            Dim stations As New List(Of Double)
            Dim acc = al.StartingStation
            For Each s In al.Pieces
                stations.Add(acc) : acc += s.Length
            Next
            stations.Add(acc)
            Dim tin = TryCast(surf, TinSurface)
            If tin IsNot Nothing Then
                Dim chain As New PieceChain(al.Pieces), pts As New Point3dCollection
                For Each t As TinSurfaceTriangle In tin.GetTriangles(False)
                    For Each e In {New Line(t.Vertex1.Location, t.Vertex2.Location), New Line(t.Vertex2.Location, t.Vertex3.Location), New Line(t.Vertex3.Location, t.Vertex1.Location)}
                        chain.IntersectWith(e, Intersect.OnBothOperands, pts, IntPtr.Zero, IntPtr.Zero)
                    Next
                Next
                For Each p As Point3d In pts
                    Dim sta, off As Double
                    al.StationOffset(p.X, p.Y, sta, off)
                    stations.Add(sta)
                Next
            Else
                For sta = Math.Ceiling(al.StartingStation) To al.EndingStation
                    stations.Add(sta)
                Next
            End If
            Dim p0 = NewProfile(alignmentId, profileName)
            p0.StyleId = styleId
            Dim last = Double.NegativeInfinity
            For Each sta In stations.OrderBy(Function(v) v)
                If sta - last < 0.000001 Then Continue For
                Dim x, y As Double
                al.PointLocation(sta, 0, x, y)
                Try
                    p0.PVIs.AddPVI(sta, surf.FindElevationAtXY(x, y))
                    last = sta
                Catch ex As CivilException
                End Try
            Next
            Return p0.ObjectId
        End Function
    End Class

    ''' <summary>One piece of a profile's layout.</summary>
    Public Class ProfileEntity
        Public ReadOnly Property EntityId As UInteger
        Public ReadOnly Property StartPoint As Point2d
        Public ReadOnly Property EndPoint As Point2d
        Friend Sub New(id As UInteger, p0 As Point2d, p1 As Point2d)
            EntityId = id : StartPoint = p0 : EndPoint = p1
        End Sub
    End Class
    Public Class ProfileTangent
        Inherits ProfileEntity
        Friend Sub New(id As UInteger, p0 As Point2d, p1 As Point2d)
            MyBase.New(id, p0, p1)
        End Sub
    End Class

    ''' <summary>The layout pieces of a profile; each fixed tangent puts PVIs at its ends (station, elevation).</summary>
    Public Class ProfileEntityCollection
        Implements IEnumerable
        Private ReadOnly owner As Profile
        Private ReadOnly items As New List(Of ProfileEntity)
        Friend Sub New(p As Profile)
            owner = p
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Public Function AddFixedTangent(startPoint As Point2d, endPoint As Point2d) As ProfileTangent
            If endPoint.X <= startPoint.X Then Throw New ArgumentException("A tangent must run forward in station.")
            For Each p In {startPoint, endPoint}
                Dim st = p.X
                If Not owner.PVIs.Items.Any(Function(v) Math.Abs(v.Station - st) < 0.000001) Then owner.PVIs.AddPVI(p.X, p.Y)
            Next
            Dim t As New ProfileTangent(CUInt(items.Count + 1), startPoint, endPoint)
            items.Add(t)
            Return t
        End Function
        Public Function AddFixedTangentWithPreviousEntity(previousEntityId As UInteger, startPoint As Point2d, endPoint As Point2d) As ProfileTangent
            If Not items.Any(Function(e) e.EntityId = previousEntityId) Then Throw New ArgumentException("No such profile entity.")
            Return AddFixedTangent(startPoint, endPoint)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A grid for an alignment's profiles: its lower left corner is the insertion point at the
    ''' first station and lowest elevation; stations run right one to one, elevations up ten to one.
    ''' </summary>
    <DxfName("AECC_PROFILE_VIEW")>
    Public Class ProfileView
        Inherits Entity
        Friend Const VerticalExaggeration As Double = 10
        Public Property AlignmentId As ObjectId
        Public Property Location As Point3d
        Public Property StationStart As Double
        Public Property StationEnd As Double
        Public Property ElevationMin As Double
        Public Property ElevationMax As Double

        ''' <summary>A view of the whole alignment, as high as its profiles need (whole units).</summary>
        Public Shared Function Create(alignmentId As ObjectId, insertPosition As Point3d) As ObjectId
            Dim al = DirectCast(alignmentId.GetObject(OpenMode.ForRead), Alignment)
            Dim elevs = al.GetProfileIds().Cast(Of ObjectId)().SelectMany(Function(i) DirectCast(i.GetObject(OpenMode.ForRead), Profile).PVIs.Items.Select(Function(pv) pv.Elevation)).ToList()
            Dim v As New ProfileView With {.AlignmentId = alignmentId, .Location = insertPosition, .StationStart = al.StartingStation, .StationEnd = al.EndingStation}
            v.Name = al.Name & " - (" & (al.GetProfileViewIds().Count + 1) & ")"
            v.ElevationMin = If(elevs.Count = 0, 0, Math.Floor(elevs.Min()))
            v.ElevationMax = If(elevs.Count = 0, 0, Math.Ceiling(elevs.Max()))
            If v.ElevationMax <= v.ElevationMin Then v.ElevationMax = v.ElevationMin + 1
            Return al.Database.ModelSpace().AppendEntity(v)
        End Function

        Public Sub FindXYAtStationAndElevation(station As Double, elevation As Double, ByRef x As Double, ByRef y As Double)
            If station < StationStart - 0.000001 OrElse station > StationEnd + 0.000001 Then Throw New ArgumentException("The station is outside the profile view.")
            x = Location.X + (station - StationStart)
            y = Location.Y + (elevation - ElevationMin) * VerticalExaggeration
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Location, New Point3d(Location.X + StationEnd - StationStart, Location.Y + (ElevationMax - ElevationMin) * VerticalExaggeration, Location.Z)}
        End Function
    End Class
End Namespace
