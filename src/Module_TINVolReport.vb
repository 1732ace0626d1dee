' Declares a module-wide report flag and several value structures that hold the data for a TIN
' volume report: run options, one record per triangle with its three vertices, areas and cut and
' fill volumes, a pair of point numbers, and one grid cell with top and bottom elevations. The
' module declares no methods, so these structures only carry data.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices.Document
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Bond
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.DatabaseServices.LayerFilter
Imports Autodesk.AutoCAD.DatabaseServices.SpatialFilter
Imports Autodesk.AutoCAD.DatabaseServices.OsnapMode
Imports Autodesk.AutoCAD.DatabaseServices.SelectionMode
Imports Autodesk.AutoCAD.DatabaseServices.FullSubentityPath
Imports Autodesk.AutoCAD.DatabaseServices.ObjectsFromFullSubentityPaths
Imports Autodesk.AutoCAD.DatabaseServices.PostCloseAction
Imports Autodesk.AutoCAD.DatabaseServices.ErrorStatus
Imports Autodesk.AutoCAD.DatabaseServices.ImportProgressWindow
Imports Autodesk.AutoCAD.DatabaseServices.InterferenceCheckType
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.EditorInput.Editor
Imports Autodesk.AutoCAD.EditorInput.ImportProgressWindow
Imports Autodesk.AutoCAD.EditorInput.InteractiveNestedEntityMethods
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Ribbon

Imports System.Windows
Imports Autodesk.Windows.Extensions
Imports Autodesk.AutoCAD.Geometry.Point3d
Imports Autodesk.Civil.DataShortcuts
Imports Autodesk.Civil.DynamicGeometryProgram
Imports Autodesk.Civil.Geometry.LineCrossingsFilterMode
Imports System
Imports System.Windows.Forms
Imports Civil3D_IL_Tools_2019.RDVC3DILTools

Friend Module Module_TINVolReport
    ''' <summary>
    ''' A module field, so there is one copy shared by every caller in the assembly. It starts as
    ''' False.
    ''' </summary>
    Public Report_in_work As Boolean

    'AKA A bunch of really cool structs to store a crap ton of data


    Public Structure TINVolRepParameters
        ''' <summary>
        ''' Run options for one report: a name, whether triangles and points are drawn and on which
        ''' layers, and whether earlier drawings are erased first.
        ''' </summary>
        Dim cVolName As String ''name of TIN volume 
        Dim bDrawTriang As Boolean '' Are we drawing triangles
        Dim bDrawPoints As Boolean '' Were we drawing points
        Dim cTriLayer As String '' what is the triangle layer 
        Dim cPoLayer As String '' whats the layer for points?
        Dim bPrefix As Boolean
        Dim bPreErase As Boolean '' erase previous drawings
        Dim dTH As Double
        Dim dPH As Double
    End Structure

    ''' <summary>
    ''' One triangle: each vertex has X, Y and Z plus an Integer point number. The vertex fields are
    ''' named 1 to 3 with mixed letter case, so refer to them carefully.
    ''' </summary>
    Public Structure TINVolTriang
        Dim dx1 As Double
        Dim dy1 As Double
        Dim dZ1 As Double
        Dim lP1 As Integer
        Dim dx2 As Double
        Dim dy2 As Double
        Dim dZ2 As Double
        Dim lP2 As Integer
        Dim dX3 As Double
        Dim dY3 As Double
        Dim dZ3 As Double
        Dim lP3 As Integer
        ''' <summary>
        ''' Plan area, 3D area, a cut area and a full area are kept as separate fields next to the
        ''' cut and fill volumes.
        ''' </summary>
        Dim dArea As Double
        Dim d3DArea As Double
        Dim dCutArea As Double
        Dim dFullArea As Double
        Dim dCutVol As Double
        Dim dFillVol As Double
        ''' <summary>
        ''' A Short, not a Double, unlike the measurement fields above it.
        ''' </summary>
        Dim iDeterminant As Short
    End Structure

    ''' <summary>
    ''' Private, so it can only be used inside this module. It holds a pair of Integer point
    ''' numbers.
    ''' </summary>
    Private Structure TRIPoint

        Dim lP1 As Integer
        Dim lP2 As Integer
    End Structure

    ''' <summary>
    ''' One grid cell, found by row and column, with X and Y, top and bottom elevations, and a
    ''' difference field. It is private to this module.
    ''' </summary>
    Private Structure VolumeCell
        Dim lRow As Integer
        Dim lCol As Integer
        Dim dx As Double
        Dim dy As Double
        Dim dTopz As Double
        Dim dBotZ As Double
        Dim dDiff As Double
    End Structure
End Module
