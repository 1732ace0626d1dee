' Stand-in for the host's TIN surface parts read by the REG/DIS writers (Autodesk.Civil.*): a
' triangle's edges (shared by neighbouring triangles) and the breaklines a surface keeps.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices
    ''' <summary>The straight side between two vertices; neighbouring triangles hold the same edge.</summary>
    Public Class TinSurfaceEdge
        Private Shared lastIndex As Integer
        Public ReadOnly Property Vertex1 As TinSurfaceVertex
        Public ReadOnly Property Vertex2 As TinSurfaceVertex
        ''' <summary>The host's own number of the edge (not public there either).</summary>
        Friend ReadOnly Property Index As Integer
        Private Sub New(a As TinSurfaceVertex, b As TinSurfaceVertex)
            Vertex1 = a : Vertex2 = b
            Index = Threading.Interlocked.Increment(lastIndex)
        End Sub
        ''' <summary>The edge between a and b, made once and kept by the vertex a.</summary>
        Friend Shared Function Between(a As TinSurfaceVertex, b As TinSurfaceVertex) As TinSurfaceEdge
            If b.Edges.ContainsKey(a) Then Return b.Edges(a)
            If Not a.Edges.ContainsKey(b) Then a.Edges(b) = New TinSurfaceEdge(a, b)
            Return a.Edges(b)
        End Function
    End Class

    Partial Public Class TinSurfaceVertex
        Friend ReadOnly Edges As New Dictionary(Of TinSurfaceVertex, TinSurfaceEdge)
    End Class

    Partial Public Class TinSurfaceTriangle
        Public ReadOnly Property Edge1 As TinSurfaceEdge
            Get
                Return TinSurfaceEdge.Between(Vertex1, Vertex2)
            End Get
        End Property
        Public ReadOnly Property Edge2 As TinSurfaceEdge
            Get
                Return TinSurfaceEdge.Between(Vertex2, Vertex3)
            End Get
        End Property
        Public ReadOnly Property Edge3 As TinSurfaceEdge
            Get
                Return TinSurfaceEdge.Between(Vertex3, Vertex1)
            End Get
        End Property
    End Class

    Public Class SurfaceBreakline
        Public ReadOnly Property Vertices As Point3dCollection
        Friend Sub New(points As IEnumerable(Of Point3d))
            Vertices = New Point3dCollection(points.ToArray())
        End Sub
    End Class

    ''' <summary>One "add breaklines" step of the surface's definition and the breaklines it added.</summary>
    Public Class SurfaceOperationAddBreakline
        Private ReadOnly lines As List(Of SurfaceBreakline)
        Friend Sub New(l As List(Of SurfaceBreakline))
            lines = l
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return lines.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SurfaceBreakline
            Get
                Return lines(index)
            End Get
        End Property
    End Class

    ''' <summary>The stand-in keeps breaklines, not the steps that added them: each breakline is one step here.</summary>
    Partial Public Class SurfaceBreaklinesDefinition
        Public ReadOnly Property Count As Integer
            Get
                Return surface.Breaklines.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SurfaceOperationAddBreakline
            Get
                Return New SurfaceOperationAddBreakline(New List(Of SurfaceBreakline) From {New SurfaceBreakline(surface.Breaklines(index))})
            End Get
        End Property
    End Class
End Namespace
