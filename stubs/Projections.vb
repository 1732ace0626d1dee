' Stand-in for the host's entity intersections with a projection plane
' (Autodesk.AutoCAD.DatabaseServices). The callers only project onto the drawing's XY plane, which is
' the plan intersection the curves already compute; an alignment takes part along its pieces.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices
    Partial Public Class Entity
        Public Sub IntersectWith(other As Entity, mode As Intersect, projectionPlane As Plane, points As Point3dCollection, thisGsMarker As IntPtr, otherGsMarker As IntPtr)
            Dim c = AlongPath.Of_(Me), o = AlongPath.Of_(other)
            If c IsNot Nothing AndAlso o IsNot Nothing Then c.IntersectWith(o, mode, points, thisGsMarker, otherGsMarker)
        End Sub
    End Class

    ''' <summary>The curve an entity runs along: a curve itself, or an alignment's chain of pieces.</summary>
    Friend Class AlongPath
        Inherits Curve
        Private ReadOnly al As Autodesk.Civil.DatabaseServices.Alignment
        Private Sub New(a As Autodesk.Civil.DatabaseServices.Alignment)
            al = a
        End Sub
        Friend Shared Function Of_(e As Entity) As Curve
            If TypeOf e Is Autodesk.Civil.DatabaseServices.Alignment Then Return New AlongPath(DirectCast(e, Autodesk.Civil.DatabaseServices.Alignment))
            Return TryCast(e, Curve)
        End Function
        Friend Overrides Function Segments() As List(Of Seg)
            Return al.Pieces.ToList()
        End Function
    End Class
End Namespace

Namespace System.Windows
    Public Enum MessageBoxResult
        None = 0
        OK = 1
    End Enum
    ''' <summary>Stand-in for the WPF message box (not available here): the message goes to standard output.</summary>
    Public Class MessageBox
        Public Shared Function Show(messageBoxText As String) As MessageBoxResult
            Console.WriteLine(messageBoxText)
            Return MessageBoxResult.OK
        End Function
    End Class
End Namespace
