' Stand-in for the host's profile views (Autodesk.Civil.DatabaseServices), only the members that
' frmObj2Sections reads and Create: a grid from Location, one drawing unit per station and per elevation unit,
' spanning the alignment and the elevations of its profiles.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices
    <DxfName("AECC_PROFILE_VIEW")>
    Partial Public Class ProfileView
        Inherits Entity
        Public Property AlignmentId As ObjectId
        Public Property Location As Point3d
        Public Shared Function Create(alignmentId As ObjectId, insertPosition As Point3d) As ObjectId
            Dim al = DirectCast(alignmentId.GetObject(OpenMode.ForRead), Alignment)
            Return alignmentId.Database.ModelSpace().AppendEntity(New ProfileView With {.Name = al.Name & " PV", .AlignmentId = alignmentId, .Location = insertPosition})
        End Function
        Private ReadOnly Property Align As Alignment
            Get
                Return DirectCast(AlignmentId.GetObject(OpenMode.ForRead), Alignment)
            End Get
        End Property
        Public ReadOnly Property StationStart As Double
            Get
                Return Align.StartingStation
            End Get
        End Property
        Public ReadOnly Property StationEnd As Double
            Get
                Return Align.EndingStation
            End Get
        End Property
        Private Function Elevations() As List(Of Double)
            Return Align.GetProfileIds().Cast(Of ObjectId)().SelectMany(Function(id) DirectCast(id.GetObject(OpenMode.ForRead), Profile).PVIs.Items.Select(Function(p) p.Elevation)).ToList()
        End Function
        Public ReadOnly Property ElevationMin As Double
            Get
                Dim e = Elevations()
                Return If(e.Count = 0, 0, Math.Floor(e.Min()))
            End Get
        End Property
        Public ReadOnly Property ElevationMax As Double
            Get
                Dim e = Elevations()
                Return If(e.Count = 0, 1, Math.Floor(e.Min()) + Math.Max(1, Math.Ceiling(e.Max() - Math.Floor(e.Min()))))
            End Get
        End Property
        Public Sub FindXYAtStationAndElevation(station As Double, elevation As Double, ByRef x As Double, ByRef y As Double)
            x = Location.X + station - StationStart
            y = Location.Y + elevation - ElevationMin
        End Sub
    End Class
End Namespace
