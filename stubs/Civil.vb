' Stand-in for the civil-engineering layer of the CAD host (Autodesk.Civil.*): the civil document
' of the active drawing, its settings and styles, and the base of its objects. Collections list
' the objects that the drawing holds; kinds of object live in files of their own.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil
    Public Class CivilException
        Inherits System.Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class SurfaceException
        Inherits CivilException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PointNotOnEntityException
        Inherits CivilException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Enum SurfaceBoundaryType
        Outer = 0
        Show = 1
        Hide = 2
        DataClip = 3
    End Enum
    Public Enum AreaUnitType
        SquareFoot = 1
        SquareMeter = 2
        Hectare = 3
        Acre = 4
    End Enum
    Public Enum LinearUnitType
        Foot = 1
        Meter = 2
        Millimeter = 3
        Centimeter = 4
    End Enum
    Public Enum VolumeUnitType
        CubicFoot = 1
        CubicMeter = 2
        CubicYard = 3
    End Enum
    Public Enum AngleFormatType
        Degrees = 1
        DegreesMinutesSeconds = 2
        DegreesMinutesSecondsDashes = 3
    End Enum
End Namespace

Namespace Autodesk.Civil.Settings
    Public Enum DrawingUnitType
        Feet = 1
        Meters = 2
        Metric = 2
    End Enum

    ''' <summary>One setting value.</summary>
    Public Class SettingsValue(Of T)
        Public Property Value As T
        Public Sub New(v As T)
            Value = v
        End Sub
    End Class

    Public Class AmbientUnitSettings
        Public ReadOnly Property Unit As New SettingsValue(Of Object)(Nothing)
        ''' <summary>
        ''' Precision starts at a fixed 3 here, and unit and format start at Nothing. The host reads
        ''' these ambient settings from the drawing.
        ''' </summary>
        Public ReadOnly Property Precision As New SettingsValue(Of Integer)(3)
        Public ReadOnly Property Format As New SettingsValue(Of Object)(Nothing)
    End Class

    Public Class SettingsAmbient
        Public ReadOnly Property Area As New AmbientUnitSettings
        Public ReadOnly Property Coordinate As New AmbientUnitSettings
        Public ReadOnly Property Dimension As New AmbientUnitSettings
        Public ReadOnly Property Distance As New AmbientUnitSettings
        Public ReadOnly Property Elevation As New AmbientUnitSettings
        Public ReadOnly Property LatLong As New AmbientUnitSettings
        Public ReadOnly Property Station As New AmbientUnitSettings
        Public ReadOnly Property GridCoordinate As New AmbientUnitSettings
        Public ReadOnly Property Volume As New AmbientUnitSettings
    End Class

    Public Class SettingsUnitZone
        ''' <summary>
        ''' Drawing units start as Feet and the scale starts as 1 here, whatever the drawing holds.
        ''' The host takes both from the drawing's unit zone settings.
        ''' </summary>
        Public Property DrawingUnits As DrawingUnitType = DrawingUnitType.Feet
        Public Property DrawingScale As Double = 1
    End Class

    Public Class SettingsDrawing
        Public ReadOnly Property UnitZoneSettings As New SettingsUnitZone
        Public ReadOnly Property AmbientSettings As New SettingsAmbient
    End Class

    Public Class StyleSetting
        Public ReadOnly Property Value As String
        Public Sub New(v As String)
            Value = v
        End Sub
    End Class

    Public Class SurfaceStyleSettings
        ''' <summary>
        ''' The default style names are fixed to Standard here. In the host they come from the
        ''' drawing's settings and can differ.
        ''' </summary>
        Public ReadOnly Property Surface As New StyleSetting("Standard")
    End Class
    Public Class SettingsSurface
        Public ReadOnly Property Styles As New SurfaceStyleSettings
    End Class
    Public Class AlignmentStyleSettings
        Public ReadOnly Property Alignment As New StyleSetting("Standard")
        Public ReadOnly Property AlignmentLabelSet As New StyleSetting("Standard")
    End Class
    Partial Public Class SettingsAlignment
        Public ReadOnly Property Styles As New AlignmentStyleSettings
    End Class

    Public Class SettingsRoot
        Public ReadOnly Property DrawingSettings As New SettingsDrawing
        Private ReadOnly kinds As New Dictionary(Of Type, Object)
        Public Function GetSettings(Of T As New)() As T
            If Not kinds.ContainsKey(GetType(T)) Then kinds(GetType(T)) = New T()
            Return DirectCast(kinds(GetType(T)), T)
        End Function
    End Class
End Namespace

Namespace Autodesk.Civil.DatabaseServices
    ''' <summary>Base of every civil object drawn in the drawing.</summary>
    Public Class Entity
        Inherits Autodesk.AutoCAD.DatabaseServices.Entity
        Public Overridable Property Name As String = ""
        Public Property Description As String = ""
        Public Property StyleId As ObjectId
        ''' <summary>
        ''' StyleName and StyleId are two separate properties here, so setting one leaves the other
        ''' unchanged. In the host they name the same style, and setting either one changes both.
        ''' </summary>
        Public Property StyleName As String = "Standard"
    End Class

    ''' <summary>Ids of the objects of one kind that the drawing holds, listed afresh each time.</summary>
    Public Class ObjectIdList
        Implements IEnumerable, IDisposable
        Protected ReadOnly Ids As List(Of ObjectId)
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            Me.Ids = ids.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Ids.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return Ids(index)
            End Get
        End Property
        Public Function Contains(id As ObjectId) As Boolean
            Return Ids.Contains(id)
        End Function
        ''' <summary>The first id whose object's name (any case) is name, or ObjectId.Null.</summary>
        Friend Function Named(name As String, getName As Func(Of DBObject, String)) As ObjectId
            Return Ids.FirstOrDefault(Function(id) String.Equals(getName(id.GetObject(OpenMode.ForRead)), name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids.GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class CorridorCollection
        Inherits ObjectIdList
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            MyBase.New(ids)
        End Sub
    End Class
    Partial Public Class SubassemblyCollection
        Inherits ObjectIdList
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            MyBase.New(ids)
        End Sub
    End Class
    Partial Public Class AssemblyCollection
        Inherits ObjectIdList
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            MyBase.New(ids)
        End Sub
    End Class
End Namespace

Namespace Autodesk.Civil.DatabaseServices.Styles
    ''' <summary>A named style held by the drawing.</summary>
    Public Class StyleBase
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Public Class DisplayStyle
        Public Property Visible As Boolean = True
        Public Property Color As Autodesk.AutoCAD.Colors.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByLayer, 256)
        Public Property Layer As String = "0"
    End Class

    Public Enum ShapeDisplayStyleType
        Boundary = 0
        Area = 1
    End Enum

    Public Class MarkerStyle
        Inherits StyleBase
        Private ReadOnly model As New DisplayStyle, plan As New DisplayStyle, profile As New DisplayStyle, section As New DisplayStyle
        Public Function GetMarkerDisplayStyleModel() As DisplayStyle
            Return model
        End Function
        Public Function GetMarkerDisplayStylePlan() As DisplayStyle
            Return plan
        End Function
        Public Function GetMarkerDisplayStyleProfile() As DisplayStyle
            Return profile
        End Function
        Public Function GetMarkerDisplayStyleSection() As DisplayStyle
            Return section
        End Function
    End Class

    ''' <summary>Display per view direction and component.</summary>
    Public Class ShapeStyle
        Inherits StyleBase
        Private ReadOnly styles As New Dictionary(Of String, DisplayStyle)
        Private Function Get_(view As String, t As ShapeDisplayStyleType) As DisplayStyle
            Dim k = view & t.ToString()
            If Not styles.ContainsKey(k) Then styles(k) = New DisplayStyle()
            Return styles(k)
        End Function
        Public Function GetDisplayStylePlan(t As ShapeDisplayStyleType) As DisplayStyle
            Return Get_("Plan", t)
        End Function
        Public Function GetDisplayStyleModel(t As ShapeDisplayStyleType) As DisplayStyle
            Return Get_("Model", t)
        End Function
        Public Function GetDisplayStyleProfile(t As ShapeDisplayStyleType) As DisplayStyle
            Return Get_("Profile", t)
        End Function
        Public Function GetDisplayStyleSection(t As ShapeDisplayStyleType) As DisplayStyle
            Return Get_("Section", t)
        End Function
    End Class

    Public Class LinkStyle
        Inherits StyleBase
        Private ReadOnly model As New DisplayStyle, plan As New DisplayStyle, section As New DisplayStyle
        Public Function GetDisplayStyleModel() As DisplayStyle
            Return model
        End Function
        Public Function GetDisplayStylePlan() As DisplayStyle
            Return plan
        End Function
        Public Function GetDisplayStyleSection() As DisplayStyle
            Return section
        End Function
    End Class

    ''' <summary>The styles of one kind, found by name; a missing name throws as the host does.</summary>
    Public Class StyleCollection
        Inherits ObjectIdList
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            MyBase.New(ids)
        End Sub
        Default Public Overloads ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id = Named(name, Function(o) DirectCast(o, StyleBase).Name)
                If id.IsNull Then Throw New ArgumentException("No style named " & name)
                Return id
            End Get
        End Property
    End Class

    Public Class StylesRoot
        Private ReadOnly db As Database
        Friend Sub New(d As Database)
            db = d
        End Sub
        ''' <summary>Adds a named style of a kind to the drawing (the host's templates bring these).</summary>
        Friend Function Styles(Of T As StyleBase)() As StyleCollection
            Return New StyleCollection(db.AllObjects().OfType(Of T)().Select(Function(s) s.ObjectId))
        End Function
        Public ReadOnly Property MarkerStyles As StyleCollection
            Get
                Return Styles(Of MarkerStyle)()
            End Get
        End Property
        Public ReadOnly Property ShapeStyles As StyleCollection
            Get
                Return Styles(Of ShapeStyle)()
            End Get
        End Property
        Public ReadOnly Property LinkStyles As StyleCollection
            Get
                Return Styles(Of LinkStyle)()
            End Get
        End Property
        Public ReadOnly Property SurfaceStyles As StyleCollection
            Get
                Return Styles(Of SurfaceStyle)()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries only a name in this stub. The host's surface style also holds display settings for
    ''' components such as contours, triangles and points.
    ''' </summary>
    Public Class SurfaceStyle
        Inherits StyleBase
    End Class
End Namespace

Namespace Autodesk.Civil.ApplicationServices
    Public Class CivilApplication
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Return CivilDocument.GetCivilDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database)
            End Get
        End Property
    End Class

    ''' <summary>The civil side of one drawing; its lists are read from the drawing's objects.</summary>
    Partial Public Class CivilDocument
        Implements IDisposable
        Private ReadOnly db As Database
        Public ReadOnly Property Settings As New Autodesk.Civil.Settings.SettingsRoot
        Public ReadOnly Property Styles As Autodesk.Civil.DatabaseServices.Styles.StylesRoot
        Private Sub New(d As Database)
            db = d
            Styles = New Autodesk.Civil.DatabaseServices.Styles.StylesRoot(d)
            ' A new drawing carries one standard style of each kind, as the host's template does.
            d.AddObject(New Autodesk.Civil.DatabaseServices.Styles.SurfaceStyle With {.Name = "Standard"})
            d.AddObject(New Autodesk.Civil.DatabaseServices.Styles.MarkerStyle With {.Name = "Standard"})
            d.AddObject(New Autodesk.Civil.DatabaseServices.Styles.ShapeStyle With {.Name = "Standard"})
            d.AddObject(New Autodesk.Civil.DatabaseServices.Styles.LinkStyle With {.Name = "Standard"})
        End Sub
        Public Shared Function GetCivilDocument(d As Database) As CivilDocument
            If Not d.Extensions.ContainsKey("Civil") Then d.Extensions("Civil") = New CivilDocument(d)
            Return DirectCast(d.Extensions("Civil"), CivilDocument)
        End Function
        Friend ReadOnly Property Database As Database
            Get
                Return db
            End Get
        End Property
        Friend Function IdsOf(Of T As DBObject)() As IEnumerable(Of ObjectId)
            Return db.AllObjects().OfType(Of T)().Select(Function(o) o.ObjectId).ToList()
        End Function
        Public Function GetSurfaceIds() As ObjectIdCollection
            Return New ObjectIdCollection(IdsOf(Of Autodesk.Civil.DatabaseServices.Surface)().ToArray())
        End Function
        Public Function GetAlignmentIds() As ObjectIdCollection
            Return New ObjectIdCollection(IdsOf(Of Autodesk.Civil.DatabaseServices.Alignment)().ToArray())
        End Function
        Public ReadOnly Property CorridorCollection As Autodesk.Civil.DatabaseServices.CorridorCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.CorridorCollection(IdsOf(Of Autodesk.Civil.DatabaseServices.Corridor)())
            End Get
        End Property
        Public ReadOnly Property SubassemblyCollection As Autodesk.Civil.DatabaseServices.SubassemblyCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.SubassemblyCollection(IdsOf(Of Autodesk.Civil.DatabaseServices.Subassembly)())
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
