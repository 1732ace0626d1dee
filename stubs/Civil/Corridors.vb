' Stand-in for the host's corridors and their parts (Autodesk.Civil.DatabaseServices): named
' corridors and subassemblies with links that carry codes; assemblies made of subassemblies laid
' out around the assembly's location, and corridors whose baselines follow an alignment and a
' profile and whose regions apply an assembly at stations. The applied assemblies, calculated links
' and points are worked out afresh from the alignment, the profile and the assembly each time they
' are asked for.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices
    <DxfName("AECC_CORRIDOR")>
    Partial Public Class Corridor
        Inherits Entity
        Public ReadOnly Property Baselines As New BaselineCollection
    End Class

    Public Class CodeCollection
        Inherits List(Of String)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class Link
        Implements IDisposable
        Public ReadOnly Property Codes As New CodeCollection
        ''' <summary>The link's points: X the offset right of, Y the height above, its subassembly's origin.</summary>
        Public ReadOnly Property Points As New List(Of Point2d)
        Public Sub New()
        End Sub
        Public Sub New(codes As String(), ParamArray points As Point2d())
            Me.Codes.AddRange(codes)
            Me.Points.AddRange(points)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class LinkCollection
        Inherits List(Of Link)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class Subassembly
        Inherits DBObject
        Public Property Name As String = ""
        Public ReadOnly Property Links As New LinkCollection
        ''' <summary>Where the subassembly sits in the assembly's layout (X offset, Y elevation).</summary>
        Public Property Origin As Point3d
    End Class

    Partial Public Class SubassemblyCollection
        ''' <summary>Brings a subassembly into the drawing at a layout location; its links are then added to it.</summary>
        Public Function ImportStockSubassembly(subassemblyName As String, macroName As String, location As Point3d) As ObjectId
            Return ActiveDatabase().AddObject(New Subassembly With {.Name = subassemblyName, .Origin = location})
        End Function
        Friend Shared Function ActiveDatabase() As Database
            Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        End Function
    End Class

    ''' <summary>An assembly: subassemblies laid out around its location (the baseline point).</summary>
    <DxfName("AECC_ASSEMBLY")>
    Public Class Assembly
        Inherits Entity
        Public Property Location As Point3d
        Friend ReadOnly SubassemblyIds As New List(Of ObjectId)
        Public Sub AddSubassembly(subassemblyId As ObjectId)
            SubassemblyIds.Add(subassemblyId)
        End Sub
    End Class

    Partial Public Class AssemblyCollection
        Public Function Add(assemblyName As String, location As Point3d) As ObjectId
            Return SubassemblyCollection.ActiveDatabase().ModelSpace().AppendEntity(New Assembly With {.Name = assemblyName, .Location = location})
        End Function
    End Class

    Partial Public Class CorridorCollection
        Public Function Add(corridorName As String) As ObjectId
            Return SubassemblyCollection.ActiveDatabase().ModelSpace().AppendEntity(New Corridor With {.Name = corridorName})
        End Function
        ''' <summary>The corridor of that name; the host throws when there is none.</summary>
        Default Public Overloads ReadOnly Property Item(corridorName As String) As ObjectId
            Get
                For Each id As ObjectId In Ids
                    If String.Equals(DirectCast(id.GetObject(OpenMode.ForRead), Corridor).Name, corridorName, StringComparison.OrdinalIgnoreCase) Then Return id
                Next
                Throw New ArgumentException("No corridor named " & corridorName)
            End Get
        End Property
    End Class

    Public Class BaselineCollection
        Inherits List(Of Baseline)
        Implements IDisposable
        Public Overloads Function Add(baselineName As String, alignmentId As ObjectId, profileId As ObjectId) As Baseline
            Dim b As New Baseline(baselineName, alignmentId, profileId)
            MyBase.Add(b)
            Return b
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A corridor baseline: stations along its alignment, elevations from its profile.</summary>
    Public Class Baseline
        Implements IDisposable
        Public ReadOnly Property Name As String
        Public ReadOnly Property AlignmentId As ObjectId
        Public ReadOnly Property ProfileId As ObjectId
        Public ReadOnly Property BaselineRegions As New BaselineRegionCollection(Me)
        Friend Sub New(n As String, a As ObjectId, p As ObjectId)
            Name = n : AlignmentId = a : ProfileId = p
        End Sub
        ''' <summary>The drawing point of (station, offset right, elevation).</summary>
        Public Function StationOffsetElevationToXYZ(soe As Point3d) As Point3d
            Dim x, y As Double
            DirectCast(AlignmentId.GetObject(OpenMode.ForRead), Alignment).PointLocation(soe.X, soe.Y, x, y)
            Return New Point3d(x, y, soe.Z)
        End Function
        ''' <summary>All stations of its regions where an assembly is applied, ascending.</summary>
        Public Function SortedStations() As Double()
            Return BaselineRegions.SelectMany(Function(r) r.SortedStations()).Distinct().OrderBy(Function(s) s).ToArray()
        End Function
        ''' <summary>The assembly applied at that station; the host throws when none is.</summary>
        Public Function GetAppliedAssemblyAtStation(station As Double) As AppliedAssembly
            For Each r In BaselineRegions
                If r.SortedStations().Contains(station) Then Return New AppliedAssembly(Me, r.AssemblyId, station)
            Next
            Throw New ArgumentException("No assembly is applied at this station.")
        End Function
        Friend Function ElevationAt(station As Double) As Double
            Return DirectCast(ProfileId.GetObject(OpenMode.ForRead), Profile).ElevationAt(station)
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class BaselineRegionCollection
        Inherits List(Of BaselineRegion)
        Implements IDisposable
        Private ReadOnly owner As Baseline
        Friend Sub New(b As Baseline)
            owner = b
        End Sub
        Public Overloads Function Add(regionName As String, assemblyId As ObjectId, startStation As Double, endStation As Double) As BaselineRegion
            Dim r As New BaselineRegion(owner, regionName, assemblyId, startStation, endStation)
            MyBase.Add(r)
            Return r
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' A station range where one assembly is applied: at its start and end, every Frequency from its
    ''' start, and at stations added to it.
    ''' </summary>
    Public Class BaselineRegion
        Implements IDisposable
        Private ReadOnly owner As Baseline
        Private ReadOnly extra As New List(Of Double)
        Public ReadOnly Property Name As String
        Public ReadOnly Property AssemblyId As ObjectId
        Public ReadOnly Property StartStation As Double
        Public ReadOnly Property EndStation As Double
        Public Property Frequency As Double = 25
        Friend Sub New(b As Baseline, n As String, a As ObjectId, s As Double, e As Double)
            owner = b : Name = n : AssemblyId = a : StartStation = s : EndStation = e
        End Sub
        Public Sub AddStation(station As Double, description As String)
            If station >= StartStation AndAlso station <= EndStation Then extra.Add(station)
        End Sub
        Public Function SortedStations() As Double()
            Dim st As New List(Of Double) From {StartStation, EndStation}
            If Frequency > 0 Then
                Dim s = StartStation + Frequency
                While s < EndStation - 0.000001
                    st.Add(s) : s += Frequency
                End While
            End If
            st.AddRange(extra)
            Return st.Distinct().OrderBy(Function(v) v).ToArray()
        End Function
        Public ReadOnly Property AppliedAssemblies As AppliedAssemblyCollection
            Get
                Dim c As New AppliedAssemblyCollection
                For Each s In SortedStations()
                    c.Add(New AppliedAssembly(owner, AssemblyId, s))
                Next
                Return c
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class AppliedAssemblyCollection
        Inherits List(Of AppliedAssembly)
        Implements IDisposable
        Public Function Stations() As Double()
            Return Me.Select(Function(a) a.Station).ToArray()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The assembly worked out at one station of a baseline.</summary>
    Public Class AppliedAssembly
        Implements IDisposable
        Private ReadOnly owner As Baseline
        Private ReadOnly assemblyId As ObjectId
        Public ReadOnly Property Station As Double
        Friend Sub New(b As Baseline, a As ObjectId, s As Double)
            owner = b : assemblyId = a : Station = s
        End Sub
        ''' <summary>
        ''' Each subassembly's links placed at the station: offset = layout X from the assembly's
        ''' location, elevation = the profile's elevation plus the layout height.
        ''' </summary>
        Public Function GetAppliedSubassemblies() As AppliedSubassemblyCollection
            Dim asm = DirectCast(assemblyId.GetObject(OpenMode.ForRead), Assembly)
            Dim z0 = owner.ElevationAt(Station)
            Dim res As New AppliedSubassemblyCollection
            For Each sid In asm.SubassemblyIds
                Dim sa = DirectCast(sid.GetObject(OpenMode.ForRead), Subassembly)
                Dim dOff = sa.Origin.X - asm.Location.X, dZ = sa.Origin.Y - asm.Location.Y
                Dim applied As New AppliedSubassembly(sid)
                For Each l In sa.Links
                    Dim cl As New CalculatedLink
                    cl.CorridorCodes.AddRange(l.Codes)
                    For Each p In l.Points
                        cl.CalculatedPoints.Add(New CalculatedPoint(New Point3d(Station, dOff + p.X, z0 + dZ + p.Y)))
                    Next
                    applied.Links.Add(cl)
                Next
                res.Add(applied)
            Next
            Return res
        End Function
        ''' <summary>The calculated links of all its subassemblies, in assembly order.</summary>
        Public ReadOnly Property Links As CalculatedLinkCollection
            Get
                Dim res As New CalculatedLinkCollection
                For Each sa In GetAppliedSubassemblies()
                    res.AddRange(sa.Links)
                Next
                Return res
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class AppliedSubassemblyCollection
        Inherits List(Of AppliedSubassembly)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class AppliedSubassembly
        Implements IDisposable
        Public ReadOnly Property SubassemblyId As ObjectId
        Public ReadOnly Property Links As New CalculatedLinkCollection
        Friend Sub New(id As ObjectId)
            SubassemblyId = id
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CalculatedLinkCollection
        Inherits List(Of CalculatedLink)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CalculatedLink
        Implements IDisposable
        Public ReadOnly Property CorridorCodes As New CodeCollection
        Public ReadOnly Property CalculatedPoints As New CalculatedPointCollection
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CalculatedPointCollection
        Inherits List(Of CalculatedPoint)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CalculatedPoint
        ''' <summary>The point as (station, offset right of the baseline, elevation).</summary>
        Public ReadOnly Property StationOffsetElevationToBaseline As Point3d
        Friend Sub New(soe As Point3d)
            StationOffsetElevationToBaseline = soe
        End Sub
    End Class
End Namespace

Namespace Autodesk.Civil.ApplicationServices
    Partial Public Class CivilDocument
        Public ReadOnly Property AssemblyCollection As Autodesk.Civil.DatabaseServices.AssemblyCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.AssemblyCollection(IdsOf(Of Autodesk.Civil.DatabaseServices.Assembly)())
            End Get
        End Property
    End Class
End Namespace
