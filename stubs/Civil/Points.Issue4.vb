' Stand-in for the host's point groups (Autodesk.Civil.DatabaseServices.PointGroup): how many
' points a group holds, counted from the drawing's points.
Namespace Autodesk.Civil.DatabaseServices
    Partial Public Class PointGroup
        Public ReadOnly Property PointsCount As Integer
            Get
                Return GetPointNumbers().Length
            End Get
        End Property
    End Class
End Namespace
