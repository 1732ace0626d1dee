' Stand-in for the host's corridors and their parts (Autodesk.Civil.DatabaseServices): named
' corridors and subassemblies with links that carry codes.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices
    <DxfName("AECC_CORRIDOR")>
    Partial Public Class Corridor
        Inherits Entity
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
    End Class
End Namespace
