' Stand-in for the CAD host's paper-space viewports (Autodesk.AutoCAD.DatabaseServices.Viewport):
' a window on paper that shows model space around its view centre at its view height, turned by
' its twist angle. The scale is computed from the paper height and the model-space view height.
' Also the editor's SelectAll, which looks through model space and the paper-space layouts.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.DatabaseServices

    <DxfName("VIEWPORT")>
    Public Class Viewport
        Inherits Entity
        ''' <summary>Centre of the viewport on paper.</summary>
        Public Property CenterPoint As Point3d
        ''' <summary>Paper size of the viewport.</summary>
        Public Property Width As Double
        Public Property Height As Double
        ''' <summary>Centre of the view in display coordinates (about the view target).</summary>
        Public Property ViewCenter As Point2d
        ''' <summary>Model-space height shown in the viewport.</summary>
        Public Property ViewHeight As Double = 1
        Public Property ViewTarget As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property TwistAngle As Double
        Public Property LensLength As Double = 50
        Public Property PerspectiveOn As Boolean
        ''' <summary>Paper units per model unit; setting it changes the view height.</summary>
        Public Property CustomScale As Double
            Get
                Return Height / ViewHeight
            End Get
            Set(value As Double)
                ViewHeight = Height / value
            End Set
        End Property
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim c = CenterPoint, w = Width / 2, h = Height / 2
            Return {New Point3d(c.X - w, c.Y - h, c.Z), New Point3d(c.X + w, c.Y + h, c.Z)}
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.EditorInput
    Partial Public Class Editor
        ''' <summary>Entities of model space and of the paper-space layouts: SelectAll looks in every space.</summary>
        Private Function LayoutEntities() As IEnumerable(Of ObjectId)
            Dim bt = DirectCast(document.Database.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Return bt.Cast(Of ObjectId)().Select(Function(id) DirectCast(id.GetObject(OpenMode.ForRead), BlockTableRecord)).
                Where(Function(b) b.IsLayout).SelectMany(Function(b) b.Entities()).Select(Function(e) e.ObjectId)
        End Function
    End Class
End Namespace
