' Stand-in for the host's cogo points and point groups (Autodesk.Civil.DatabaseServices): numbered
' points with coordinates and descriptions, and named groups that list the points they include.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices
    <DxfName("AECC_COGO_POINT")>
    Partial Public Class CogoPoint
        Inherits Entity
        Public Property PointNumber As UInteger
        Public Property Easting As Double
        Public Property Northing As Double
        Public Property Elevation As Double
        Public Property RawDescription As String = ""
        Public Property FullDescription As String = ""
        Public Property PointName As String = ""
        Public Property MarkerRotation As Double
        Public Property LabelRotation As Double
        Public Property Location As Point3d
            Get
                Return New Point3d(Easting, Northing, Elevation)
            End Get
            Set(value As Point3d)
                Easting = value.X : Northing = value.Y : Elevation = value.Z
            End Set
        End Property
        ''' <summary>The marker and its label take about one unit around the point.</summary>
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {New Point3d(Easting - 0.5, Northing - 0.5, Elevation), New Point3d(Easting + 0.5, Northing + 0.5, Elevation)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Location = Location.TransformBy(m)
        End Sub
    End Class

    Public Class CogoPointCollection
        Implements IEnumerable
        Private ReadOnly db As Database
        Friend Sub New(d As Database)
            db = d
        End Sub
        Private Function Points() As List(Of CogoPoint)
            Return db.AllObjects().OfType(Of CogoPoint)().ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Points().Count
            End Get
        End Property
        ''' <summary>Adds a point to model space with the next free number.</summary>
        Public Function Add(location As Point3d, useNextPointNumber As Boolean) As ObjectId
            Return Add(location, "", useNextPointNumber)
        End Function
        Public Function Add(location As Point3d, description As String, useNextPointNumber As Boolean) As ObjectId
            Dim pts = Points()
            ' useNextPointNumber is ignored in this stub. The number is always one above the
            ' highest point number in the drawing, or 1 when there are no points. The host takes
            ' the number from the drawing's point numbering settings.
            Dim p As New CogoPoint With {.Location = location, .RawDescription = description, .FullDescription = description,
                .PointNumber = If(pts.Count = 0, 1UI, pts.Max(Function(x) x.PointNumber) + 1UI)}
            Return db.ModelSpace().AppendEntity(p)
        End Function
        Public Function GetPointByPointNumber(number As UInteger) As ObjectId
            Dim p = Points().FirstOrDefault(Function(x) x.PointNumber = number)
            If p Is Nothing Then Throw New ArgumentException("No point numbered " & number)
            Return p.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Points().Select(Function(x) x.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A named group of points: numbers listed or taken by raw description (wildcards), or all points.</summary>
    Public Class PointGroup
        Inherits DBObject
        Public Property Name As String = ""
        Public Property IncludeAll As Boolean
        Public ReadOnly Property IncludeNumbers As New List(Of UInteger)
        Public Property IncludeRawDescriptions As String = ""
        Public Function GetPointNumbers() As UInteger()
            Dim nums As New List(Of UInteger)
            For Each p In Database.AllObjects().OfType(Of CogoPoint)()
                If IncludeAll OrElse IncludeNumbers.Contains(p.PointNumber) OrElse
                   (IncludeRawDescriptions <> "" AndAlso Autodesk.AutoCAD.Runtime.Wildcard.Matches(IncludeRawDescriptions, p.RawDescription)) Then
                    nums.Add(p.PointNumber)
                End If
            Next
            nums.Sort()
            Return nums.ToArray()
        End Function
        Public ReadOnly Property PointsCount As Integer
            Get
                Return GetPointNumbers().Length
            End Get
        End Property
    End Class

    Public Class PointGroupCollection
        Inherits ObjectIdList
        Private ReadOnly db As Database
        Friend Sub New(d As Database)
            MyBase.New(d.AllObjects().OfType(Of PointGroup)().Select(Function(g) g.ObjectId))
            db = d
        End Sub
        Default Public Overloads ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id = Named(name, Function(o) DirectCast(o, PointGroup).Name)
                If id.IsNull Then Throw New ArgumentException("No point group named " & name)
                Return id
            End Get
        End Property
        Public Function Contains(name As String) As Boolean
            Return Not Named(name, Function(o) DirectCast(o, PointGroup).Name).IsNull
        End Function
        Public Function Add(name As String) As ObjectId
            If Contains(name) Then Throw New ArgumentException("Point group exists: " & name)
            Return db.AddObject(New PointGroup With {.Name = name})
        End Function
    End Class
End Namespace

Namespace Autodesk.Civil.ApplicationServices
    Partial Public Class CivilDocument
        Public ReadOnly Property CogoPoints As Autodesk.Civil.DatabaseServices.CogoPointCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.CogoPointCollection(Database)
            End Get
        End Property
        Public ReadOnly Property PointGroups As Autodesk.Civil.DatabaseServices.PointGroupCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.PointGroupCollection(Database)
            End Get
        End Property
    End Class
End Namespace
