' Stand-in for the CAD host's drawing kinds used by the viewport grid (Autodesk.AutoCAD.DatabaseServices
' and Geometry): the intersection modes, filled three-corner solids, zero-length vectors and matrices given as 16 numbers.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>Which operands of IntersectWith run on past their ends.</summary>
    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    ''' <summary>A filled area bounded by three (or four) corners.</summary>
    <DxfName("SOLID")>
    Public Class Solid
        Inherits Entity
        Private ReadOnly corners As New List(Of Point3d)
        Public Sub New(p1 As Point3d, p2 As Point3d, p3 As Point3d)
            corners.AddRange({p1, p2, p3})
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return corners.ToList()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            For i = 0 To corners.Count - 1
                corners(i) = corners(i).TransformBy(m)
            Next
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Geometry

    Partial Public Structure Vector3d
        Public ReadOnly Property IsZeroLength As Boolean
            Get
                Return Length <= Tolerance.Global.EqualVector
            End Get
        End Property
    End Structure

    Partial Public Structure Matrix3d
        ''' <summary>The 16 entries row by row.</summary>
        Public Sub New(data As Double())
            Dim v(3, 3) As Double
            For i = 0 To 15
                v(i \ 4, i Mod 4) = data(i)
            Next
            m = v
        End Sub
    End Structure

End Namespace
