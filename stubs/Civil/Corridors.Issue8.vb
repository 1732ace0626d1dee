' Stand-in for the host's corridor model (Autodesk.Civil.DatabaseServices): a corridor has
' baselines along an alignment and its profile; a baseline region applies an assembly at its start,
' its end and every tangent increment between; the applied assembly's links are its subassemblies'
' links placed at the baseline's profile elevation at that station.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Partial Public Class CorridorCollection
        ''' <summary>Adds an empty corridor to the active drawing.</summary>
        Public Function Add(corridorName As String) As ObjectId
            Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Return db.ModelSpace().AppendEntity(New Corridor With {.Name = corridorName})
        End Function
    End Class

    Partial Public Class Corridor
        Public ReadOnly Property Baselines As New BaselineCollection
    End Class

    Public Class BaselineCollection
        Inherits List(Of Baseline)
        Implements IDisposable
        Public Overloads Function Add(baselineName As String, alignmentId As ObjectId, profileId As ObjectId) As Baseline
            Dim b As New Baseline With {.Name = baselineName, .AlignmentId = alignmentId, .ProfileId = profileId}
            MyBase.Add(b)
            Return b
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Baseline
        Public Property Name As String = ""
        Public Property AlignmentId As ObjectId
        Public Property ProfileId As ObjectId
        Public ReadOnly Property BaselineRegions As New BaselineRegionCollection
        ''' <summary>All stations where an assembly is applied, ascending.</summary>
        Public Function SortedStations() As Double()
            Return BaselineRegions.SelectMany(Function(r) r.SortedStations()).Distinct().OrderBy(Function(s) s).ToArray()
        End Function
        Public Function GetAppliedAssemblyAtStation(station As Double) As AppliedAssembly
            For Each r In BaselineRegions
                If r.SortedStations().Contains(station) Then Return New AppliedAssembly(Me, r.AssemblyId, station)
            Next
            Throw New ArgumentException("No assembly is applied at this station.")
        End Function
        ''' <summary>World point of (station, offset, elevation) along the baseline's alignment.</summary>
        Public Function StationOffsetElevationToXYZ(soe As Point3d) As Point3d
            Dim al = DirectCast(AlignmentId.GetObject(OpenMode.ForRead), Alignment)
            Dim x, y As Double
            al.PointLocation(soe.X, soe.Y, x, y)
            Return New Point3d(x, y, soe.Z)
        End Function
    End Class

    Public Class BaselineRegionCollection
        Inherits List(Of BaselineRegion)
        Implements IDisposable
        Public Overloads Function Add(regionName As String, assemblyId As ObjectId, startStation As Double, endStation As Double) As BaselineRegion
            Dim r As New BaselineRegion With {.Name = regionName, .AssemblyId = assemblyId, .StartStation = startStation, .EndStation = endStation}
            MyBase.Add(r)
            Return r
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class AppliedAssemblySetting
        Public Property CorridorTangentIncrement As Double = 25
    End Class

    Public Class BaselineRegion
        Public Property Name As String = ""
        Public Property AssemblyId As ObjectId
        Public Property StartStation As Double
        Public Property EndStation As Double
        Public ReadOnly Property AppliedAssemblySetting As New AppliedAssemblySetting
        ''' <summary>Start, start + k × increment, and end.</summary>
        Public Function SortedStations() As Double()
            Dim res As New List(Of Double) From {StartStation}
            Dim inc = AppliedAssemblySetting.CorridorTangentIncrement
            Dim k = 1
            While inc > 0 AndAlso StartStation + k * inc < EndStation - 0.000001
                res.Add(StartStation + k * inc)
                k += 1
            End While
            If EndStation > StartStation Then res.Add(EndStation)
            Return res.ToArray()
        End Function
    End Class

    ''' <summary>A point of an applied link: X station, Y offset, Z elevation.</summary>
    Public Class CalculatedPoint
        Public ReadOnly Property StationOffsetElevationToBaseline As Point3d
        Friend Sub New(p As Point3d)
            StationOffsetElevationToBaseline = p
        End Sub
    End Class

    Public Class CalculatedPointCollection
        Inherits List(Of CalculatedPoint)
    End Class

    Public Class CalculatedLink
        Public ReadOnly Property CorridorCodes As New List(Of String)
        Public ReadOnly Property CalculatedPoints As New CalculatedPointCollection
    End Class

    Public Class CalculatedLinkCollection
        Inherits List(Of CalculatedLink)
    End Class

    ''' <summary>The assembly applied at one station of a baseline.</summary>
    Public Class AppliedAssembly
        Public ReadOnly Property Links As New CalculatedLinkCollection
        Friend Sub New(b As Baseline, assemblyId As ObjectId, station As Double)
            Dim prof = DirectCast(b.ProfileId.GetObject(OpenMode.ForRead), Profile)
            Dim z = prof.ElevationAt(station)
            Dim asm = DirectCast(assemblyId.GetObject(OpenMode.ForRead), Assembly)
            For Each sid In asm.SubassemblyIds
                For Each l In DirectCast(sid.GetObject(OpenMode.ForRead), Subassembly).Links
                    Dim cl As New CalculatedLink
                    cl.CorridorCodes.AddRange(l.Codes)
                    For Each p As Point2d In l.Points
                        cl.CalculatedPoints.Add(New CalculatedPoint(New Point3d(station, p.X, z + p.Y)))
                    Next
                    Links.Add(cl)
                Next
            Next
        End Sub
    End Class

    ''' <summary>Subassemblies hung on one attachment point.</summary>
    <DxfName("AECC_ASSEMBLY")>
    Public Class Assembly
        Inherits Entity
        Public ReadOnly Property SubassemblyIds As New List(Of ObjectId)
        Public Sub AddSubassembly(subassemblyId As ObjectId)
            SubassemblyIds.Add(subassemblyId)
        End Sub
    End Class

    Partial Public Class AssemblyCollection
        Public Function Add(assemblyName As String, location As Point3d) As ObjectId
            Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Return db.ModelSpace().AppendEntity(New Assembly With {.Name = assemblyName})
        End Function
    End Class

    Partial Public Class SubassemblyCollection
        ''' <summary>A subassembly with no links yet (the stock catalogue is not rebuilt; links are laid out by the caller).</summary>
        Public Function ImportStockSubassembly(subassemblyName As String, stockSubassemblyName As String, location As Point3d) As ObjectId
            Dim db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Return db.AddObject(New Subassembly With {.Name = subassemblyName})
        End Function
    End Class

    ''' <summary>Link points: offset and elevation from the assembly's attachment point.</summary>
    Partial Public Class Link
        Public ReadOnly Property Points As New Point2dCollection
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
