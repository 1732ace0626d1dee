' Stand-in for the host's alignments and profiles (Autodesk.Civil.DatabaseServices): an alignment
' is a chain of straight and arc pieces that answers station/offset for a point and a point for a
' station/offset (offsets positive to the right); a profile answers elevations along it from its
' PVIs, joined by straight grades.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    <DxfName("AECC_ALIGNMENT")>
    Partial Public Class Alignment
        Inherits Entity
        Friend ReadOnly Pieces As New List(Of Seg)
        Public Property StartingStation As Double
        Public Property StationIndexIncrement As Double = 20
        Public Property SiteId As ObjectId

        ''' <summary>Makes an alignment whose pieces follow the given chain, starting at station 0.</summary>
        Friend Shared Function FromPieces(db As Database, name As String, pieces As IEnumerable(Of Seg)) As ObjectId
            Dim a As New Alignment With {.Name = name}
            a.Pieces.AddRange(pieces)
            Return db.ModelSpace().AppendEntity(a)
        End Function
        ''' <summary>Builds an alignment from a polyline, lines or arcs in the drawing (PolylineOptions).</summary>
        Public Shared Function Create(civilDocument As ApplicationServices.CivilDocument, options As PolylineOptions, name As String, siteId As ObjectId, layerId As ObjectId, styleId As ObjectId, labelSetId As ObjectId) As ObjectId
            ' The PolylineOptions flags, layerId and labelSetId are ignored in this stub. The
            ' pieces follow the curve as drawn, the source curve stays in the drawing, and the
            ' alignment keeps its default layer. The host adds curves between tangents and erases
            ' the source entities when those flags are set, and it places the alignment on the
            ' given layer.
            Dim c = DirectCast(options.PlineId.GetObject(OpenMode.ForRead), Curve)
            Dim id = FromPieces(civilDocument.Database, name, c.Segments().Select(Function(s) New Seg(New Point3d(s.P0.X, s.P0.Y, 0), New Point3d(s.P1.X, s.P1.Y, 0), s.Bulge)))
            Dim a = DirectCast(id.GetObject(OpenMode.ForWrite), Alignment)
            a.StyleId = styleId : a.SiteId = siteId
            Return id
        End Function
        Public Shared Function Create(civilDocument As ApplicationServices.CivilDocument, options As PolylineOptions, name As String, siteName As String, layerName As String, styleId As ObjectId, labelSetId As ObjectId) As ObjectId
            ' siteName and labelSetId are ignored here, so the alignment always has a null SiteId,
            ' whereas the host places it in the named site.
            Dim id = Create(civilDocument, options, name, ObjectId.Null, ObjectId.Null, styleId, labelSetId)
            If layerName <> "" Then DirectCast(id.GetObject(OpenMode.ForWrite), Alignment).Layer = layerName
            Return id
        End Function

        Public ReadOnly Property Length As Double
            Get
                Return Pieces.Sum(Function(s) s.Length)
            End Get
        End Property
        Public ReadOnly Property EndingStation As Double
            Get
                Return StartingStation + Length
            End Get
        End Property

        ''' <summary>Station and offset of (x, y); the host throws when the point lies beyond either end.</summary>
        Public Sub StationOffset(x As Double, y As Double, ByRef station As Double, ByRef offset As Double)
            Dim best = Double.MaxValue, acc = 0.0, found = False
            Dim p As New Point3d(x, y, 0)
            For Each s In Pieces
                Dim t = s.ClosestT(p, True)
                If t >= -0.000000001 AndAlso t <= 1.000000001 Then
                    t = Math.Max(0, Math.Min(1, t))
                    Dim q = s.PointAt(t), d = Math.Sqrt((q.X - x) ^ 2 + (q.Y - y) ^ 2)
                    If d < best Then
                        best = d : found = True
                        station = StartingStation + acc + s.Length * t
                        Dim dir = s.DirectionAt(t)
                        ' Right of the direction of travel is positive.
                        offset = If(dir.X * (y - q.Y) - dir.Y * (x - q.X) > 0, -d, d)
                    End If
                End If
                acc += s.Length
            Next
            If Not found Then Throw New PointNotOnEntityException("The point is beyond the alignment.")
        End Sub
        ''' <summary>The point at a station, offset to the right by offset.</summary>
        Public Sub PointLocation(station As Double, offset As Double, ByRef x As Double, ByRef y As Double)
            Dim d = station - StartingStation
            If d < -0.000001 OrElse d > Length + 0.000001 Then Throw New PointNotOnEntityException("The station is outside the alignment.")
            Dim acc = 0.0
            For i = 0 To Pieces.Count - 1
                Dim s = Pieces(i), l = s.Length
                If d <= acc + l + 0.000000001 OrElse i = Pieces.Count - 1 Then
                    Dim t = If(l = 0, 0, Math.Max(0, Math.Min(1, (d - acc) / l)))
                    Dim q = s.PointAt(t), dir = s.DirectionAt(t)
                    x = q.X + offset * dir.Y : y = q.Y - offset * dir.X
                    Return
                End If
                acc += l
            Next
        End Sub
        Public Function GetProfileIds() As ObjectIdCollection
            Return New ObjectIdCollection(Database.AllObjects().OfType(Of Profile)().Where(Function(p) p.AlignmentId = ObjectId).Select(Function(p) p.ObjectId).ToArray())
        End Function

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Pieces.SelectMany(Function(s) Enumerable.Range(0, 9).Select(Function(i) s.PointAt(i / 8)))
        End Function
    End Class

    Public Class PolylineOptions
        Public Property PlineId As ObjectId
        Public Property AddCurvesBetweenTangents As Boolean
        Public Property EraseExistingEntities As Boolean
    End Class

    Public Class ProfilePVI
        Public ReadOnly Property Station As Double
        Public ReadOnly Property Elevation As Double
        Friend Sub New(s As Double, e As Double)
            Station = s : Elevation = e
        End Sub
    End Class

    Public Class ProfilePVICollection
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of ProfilePVI)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ProfilePVI
            Get
                Return Items(index)
            End Get
        End Property
        ''' <summary>Adds a PVI, kept in station order.</summary>
        Public Function AddPVI(station As Double, elevation As Double) As ProfilePVI
            Dim p As New ProfilePVI(station, elevation)
            Items.Add(p)
            Items.Sort(Function(a, b) a.Station.CompareTo(b.Station))
            Return p
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    <DxfName("AECC_PROFILE")>
    Partial Public Class Profile
        Inherits Entity
        Public Property AlignmentId As ObjectId
        Public ReadOnly Property PVIs As New ProfilePVICollection
        Public ReadOnly Property StartingStation As Double
            Get
                Return If(PVIs.Count = 0, 0, PVIs(0).Station)
            End Get
        End Property
        Public ReadOnly Property EndingStation As Double
            Get
                Return If(PVIs.Count = 0, 0, PVIs(PVIs.Count - 1).Station)
            End Get
        End Property
        Friend Shared Function NewProfile(alignmentId As ObjectId, name As String) As Profile
            Dim p As New Profile With {.Name = name, .AlignmentId = alignmentId}
            alignmentId.Database.ModelSpace().AppendEntity(p)
            Return p
        End Function
        ''' <summary>A profile with no PVIs yet, for the caller to lay out.</summary>
        Public Shared Function CreateByLayout(name As String, alignmentId As ObjectId, layerId As ObjectId, styleId As ObjectId, labelSetId As ObjectId) As ObjectId
            ' layerId, styleId and labelSetId are ignored in this stub, whereas the host gives the
            ' new profile that layer, style and label set.
            Return NewProfile(alignmentId, name).ObjectId
        End Function
        ''' <summary>Elevation at a station, along the straight grade between the PVIs either side.</summary>
        Public Function ElevationAt(station As Double) As Double
            ' Elevations here follow straight grades between PVIs only, whereas the host also
            ' follows any vertical curves at the PVIs.
            If PVIs.Count = 0 OrElse station < StartingStation - 0.000001 OrElse station > EndingStation + 0.000001 Then
                Throw New ArgumentOutOfRangeException(NameOf(station), "The station is outside the profile.")
            End If
            For i = 1 To PVIs.Count - 1
                Dim a = PVIs(i - 1), b = PVIs(i)
                If station <= b.Station + 0.000001 Then
                    If b.Station = a.Station Then Return b.Elevation
                    Return a.Elevation + (b.Elevation - a.Elevation) * (station - a.Station) / (b.Station - a.Station)
                End If
            Next
            Return PVIs(PVIs.Count - 1).Elevation
        End Function
    End Class
End Namespace
