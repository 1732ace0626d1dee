' Stand-in for the host's sample lines, sections and section views (Autodesk.Civil.DatabaseServices):
' a sample line group belongs to an alignment; a sample line crosses it (its vertices run from the
' left side through the alignment to the right side, offsets measured along the line, negative on
' the left); a section samples a surface along the line; a section view maps offset/elevation to
' drawing coordinates.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Partial Public Class Alignment
        Public Function GetSampleLineGroupIds() As ObjectIdCollection
            Return New ObjectIdCollection(Database.AllObjects().OfType(Of SampleLineGroup)().Where(Function(g) g.ParentAlignmentId = ObjectId).Select(Function(g) g.ObjectId).ToArray())
        End Function
    End Class

    ''' <summary>A surface that sections can be taken from; IsSampled makes every sample line of the group carry its section.</summary>
    Public Class SectionSource
        Private ReadOnly group As SampleLineGroup
        Public ReadOnly Property SourceId As ObjectId
        Friend Sub New(g As SampleLineGroup, id As ObjectId)
            group = g : SourceId = id
        End Sub
        Public Property IsSampled As Boolean
            Get
                Return group.Sampled.Contains(SourceId)
            End Get
            Set(value As Boolean)
                If value Then
                    If Not group.Sampled.Contains(SourceId) Then group.Sampled.Add(SourceId)
                Else
                    group.Sampled.Remove(SourceId)
                End If
            End Set
        End Property
    End Class

    Public Class SectionSourceCollection
        Inherits List(Of SectionSource)
    End Class

    <DxfName("AECC_SAMPLE_LINE_GROUP")>
    Public Class SampleLineGroup
        Inherits Entity
        Public Property ParentAlignmentId As ObjectId
        Friend ReadOnly Sampled As New List(Of ObjectId)
        Public Shared Function Create(groupName As String, alignmentId As ObjectId) As ObjectId
            Return alignmentId.Database.AddObject(New SampleLineGroup With {.Name = groupName, .ParentAlignmentId = alignmentId})
        End Function
        ''' <summary>Every surface of the drawing is a possible source.</summary>
        Public Function GetSectionSources() As SectionSourceCollection
            ' Only surfaces become section sources in this stub, whereas the host's collection
            ' also lists other kinds of source, such as corridors.
            Dim res As New SectionSourceCollection
            For Each s In Database.AllObjects().OfType(Of Surface)()
                res.Add(New SectionSource(Me, s.ObjectId))
            Next
            Return res
        End Function
    End Class

    Public Enum SampleLineVertexSideType
        OffsetLeft = 0
        Origin = 1
        OffsetRight = 2
    End Enum

    Public Class SampleLineVertex
        Public ReadOnly Property Location As Point3d
        Public ReadOnly Property Side As SampleLineVertexSideType
        Friend Sub New(p As Point3d, s As SampleLineVertexSideType)
            Location = p : Side = s
        End Sub
    End Class

    Public Class SampleLineVertexCollection
        Inherits List(Of SampleLineVertex)
    End Class

    <DxfName("AECC_SAMPLE_LINE")>
    Public Class SampleLine
        Inherits Entity
        Public ReadOnly Property GroupId As ObjectId
        Public ReadOnly Property Station As Double
        Private ReadOnly pts As New List(Of Point3d)
        Private originIndex As Integer
        Private ReadOnly sections As New Dictionary(Of ObjectId, ObjectId)

        Private Sub New(groupId As ObjectId, station As Double)
            Me.GroupId = groupId : Me.Station = station
        End Sub

        ''' <summary>A sample line through the given plan points; it must cross the group's alignment. The vertex on the alignment is added.</summary>
        Public Shared Function Create(sampleLineName As String, sampleLineGroupId As ObjectId, points As Point2dCollection) As ObjectId
            Dim g = DirectCast(sampleLineGroupId.GetObject(OpenMode.ForRead), SampleLineGroup)
            Dim al = DirectCast(g.ParentAlignmentId.GetObject(OpenMode.ForRead), Alignment)
            Dim p As List(Of Point3d) = points.Cast(Of Point2d)().Select(Function(q) New Point3d(q.X, q.Y, 0)).ToList()
            Dim offs = p.Select(Function(q) OffsetOf(al, q)).ToList()
            If offs.First() > offs.Last() Then p.Reverse() : offs.Reverse()
            For i = 0 To p.Count - 1
                If Math.Abs(offs(i)) < 0.000000001 Then Return Make(sampleLineName, sampleLineGroupId, al, p, i)
                If i < p.Count - 1 AndAlso offs(i) < 0 AndAlso offs(i + 1) > 0 Then
                    ' Secant steps along the segment until the point lies on the alignment.
                    Dim a = p(i), b = p(i + 1), oa = offs(i), ob = offs(i + 1), c = a
                    For k = 1 To 50
                        Dim t = oa / (oa - ob)
                        c = New Point3d(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t, 0)
                        Dim oc = OffsetOf(al, c)
                        If Math.Abs(oc) < 0.000000001 Then Exit For
                        If oc < 0 Then a = c : oa = oc Else b = c : ob = oc
                    Next
                    p.Insert(i + 1, c)
                    Return Make(sampleLineName, sampleLineGroupId, al, p, i + 1)
                End If
            Next
            Throw New ArgumentException("The sample line does not cross the alignment.")
        End Function
        Private Shared Function OffsetOf(al As Alignment, p As Point3d) As Double
            Dim s, o As Double
            al.StationOffset(p.X, p.Y, s, o)
            Return o
        End Function
        Private Shared Function Make(name As String, groupId As ObjectId, al As Alignment, p As List(Of Point3d), origin As Integer) As ObjectId
            Dim s, o As Double
            al.StationOffset(p(origin).X, p(origin).Y, s, o)
            Dim l As New SampleLine(groupId, s) With {.Name = name, .originIndex = origin}
            l.pts.AddRange(p)
            Return groupId.Database.ModelSpace().AppendEntity(l)
        End Function

        Public ReadOnly Property Vertices As SampleLineVertexCollection
            Get
                Dim res As New SampleLineVertexCollection
                For i = 0 To pts.Count - 1
                    res.Add(New SampleLineVertex(pts(i), If(i < originIndex, SampleLineVertexSideType.OffsetLeft, If(i = originIndex, SampleLineVertexSideType.Origin, SampleLineVertexSideType.OffsetRight))))
                Next
                Return res
            End Get
        End Property

        Private Function LengthTo(index As Integer) As Double
            Dim d = 0.0
            For i = 1 To index
                d += Math.Sqrt((pts(i).X - pts(i - 1).X) ^ 2 + (pts(i).Y - pts(i - 1).Y) ^ 2)
            Next
            Return d
        End Function
        Friend ReadOnly Property OffsetLeft As Double
            Get
                Return -LengthTo(originIndex)
            End Get
        End Property
        Friend ReadOnly Property OffsetRight As Double
            Get
                Return LengthTo(pts.Count - 1) - LengthTo(originIndex)
            End Get
        End Property
        ''' <summary>The plan point at an offset measured along the line from the alignment.</summary>
        Friend Function PointAtOffset(offset As Double) As Point3d
            If offset < OffsetLeft - 0.000001 OrElse offset > OffsetRight + 0.000001 Then Throw New ArgumentException("The offset is beyond the sample line.")
            Dim d = offset - OffsetLeft, acc = 0.0
            For i = 1 To pts.Count - 1
                Dim l = Math.Sqrt((pts(i).X - pts(i - 1).X) ^ 2 + (pts(i).Y - pts(i - 1).Y) ^ 2)
                If d <= acc + l + 0.000000001 OrElse i = pts.Count - 1 Then
                    Dim t = If(l = 0, 0, Math.Max(0, Math.Min(1, (d - acc) / l)))
                    Return New Point3d(pts(i - 1).X + (pts(i).X - pts(i - 1).X) * t, pts(i - 1).Y + (pts(i).Y - pts(i - 1).Y) * t, 0)
                End If
                acc += l
            Next
            Return pts(0)
        End Function

        ''' <summary>One section per surface sampled by the group.</summary>
        Public Function GetSectionIds() As ObjectIdCollection
            Dim g = DirectCast(GroupId.GetObject(OpenMode.ForRead), SampleLineGroup)
            Dim res As New ObjectIdCollection
            For Each src In g.Sampled
                If src.IsErased Then Continue For
                If Not sections.ContainsKey(src) Then
                    Dim sec As New Section(ObjectId, src) With {.Name = DirectCast(src.GetObject(OpenMode.ForRead), Entity).Name}
                    sections(src) = Database.AddObject(sec)
                    sec.OwnerId = ObjectId
                End If
                res.Add(sections(src))
            Next
            Return res
        End Function

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return pts
        End Function
    End Class

    ''' <summary>A surface cut along a sample line.</summary>
    <DxfName("AECC_SECTION")>
    Public Class Section
        Inherits Entity
        Public ReadOnly Property SampleLineId As ObjectId
        Public ReadOnly Property SourceId As ObjectId
        Friend Sub New(sl As ObjectId, src As ObjectId)
            SampleLineId = sl : SourceId = src
        End Sub
        ''' <summary>Surface elevation at an offset along the sample line; throws beyond the line or the surface.</summary>
        Friend Function ElevationAt(offset As Double) As Double
            Dim sl = DirectCast(SampleLineId.GetObject(OpenMode.ForRead), SampleLine)
            Dim p = sl.PointAtOffset(offset)
            Return DirectCast(SourceId.GetObject(OpenMode.ForRead), Surface).FindElevationAtXY(p.X, p.Y)
        End Function
        ''' <summary>The host's COM-side object; only ElevationAt is rebuilt.</summary>
        Public ReadOnly Property AcadObject As Object
            Get
                Return New SectionComObject(Me)
            End Get
        End Property
    End Class

    ''' <summary>Stand-in for the COM section object reached through AcadObject (late-bound calls).</summary>
    Public Class SectionComObject
        Private ReadOnly sec As Section
        Friend Sub New(s As Section)
            sec = s
        End Sub
        ''' <summary>As over COM, a failure comes back as a COMException.</summary>
        Public Function ElevationAt(offset As Double) As Double
            Try
                Return sec.ElevationAt(offset)
            Catch ex As Exception
                Throw New System.Runtime.InteropServices.COMException(ex.Message)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' A grid for one sample line: offsets run left to right from Location, elevations upward from it
    ''' (one drawing unit per unit). The elevation range covers the sampled sections, in whole units.
    ''' </summary>
    <DxfName("AECC_GRAPH_SECTION_VIEW")>
    Public Class SectionView
        Inherits Entity
        Public ReadOnly Property ParentEntityId As ObjectId
        Public Property Location As Point3d
        Private Sub New(sl As ObjectId)
            ParentEntityId = sl
        End Sub
        Public Shared Function Create(sectionViewName As String, sampleLineId As ObjectId, location As Point3d) As ObjectId
            Return sampleLineId.Database.ModelSpace().AppendEntity(New SectionView(sampleLineId) With {.Name = sectionViewName, .Location = location})
        End Function
        Private ReadOnly Property Line As SampleLine
            Get
                Return DirectCast(ParentEntityId.GetObject(OpenMode.ForRead), SampleLine)
            End Get
        End Property
        Public ReadOnly Property OffsetLeft As Double
            Get
                Return Line.OffsetLeft
            End Get
        End Property
        Public ReadOnly Property OffsetRight As Double
            Get
                Return Line.OffsetRight
            End Get
        End Property
        ''' <summary>Sampled elevations of every section of the line, at 50 steps along it.</summary>
        Private Function SampledElevations() As List(Of Double)
            Dim res As New List(Of Double)
            Dim l = Line
            For Each id As ObjectId In l.GetSectionIds()
                Dim s = DirectCast(id.GetObject(OpenMode.ForRead), Section)
                For k = 0 To 50
                    Try
                        res.Add(s.ElevationAt(l.OffsetLeft + (l.OffsetRight - l.OffsetLeft) * k / 50))
                    Catch ex As CivilException
                    End Try
                Next
            Next
            Return res
        End Function
        Public ReadOnly Property ElevationMin As Double
            Get
                ' This stub always works the range out from the sampled sections and gives it no
                ' setter, while the host's section view also lets ElevationMin and ElevationMax be
                ' set when its elevation range is not automatic.
                Dim e = SampledElevations()
                Return If(e.Count = 0, 0, Math.Floor(e.Min()))
            End Get
        End Property
        Public ReadOnly Property ElevationMax As Double
            Get
                Dim e = SampledElevations()
                Return If(e.Count = 0, 1, Math.Ceiling(e.Max()) + If(Math.Ceiling(e.Max()) = Math.Floor(e.Min()), 1, 0))
            End Get
        End Property
        Public Sub FindXYAtOffsetAndElevation(offset As Double, elevation As Double, ByRef x As Double, ByRef y As Double)
            x = Location.X + offset - OffsetLeft
            y = Location.Y + elevation - ElevationMin
        End Sub
        Public Sub FindOffsetAndElevationAtXY(x As Double, y As Double, ByRef offset As Double, ByRef elevation As Double)
            offset = x - Location.X + OffsetLeft
            elevation = y - Location.Y + ElevationMin
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Location, New Point3d(Location.X + OffsetRight - OffsetLeft, Location.Y + ElevationMax - ElevationMin, Location.Z)}
        End Function
    End Class
End Namespace
