' Sorts items by their LSOffs string first and then by ID. Comparing with an object of any other
' type throws an exception.
Imports System

Public Class SortByLSOffs
    Implements IComparable
    Public LSOffs As String
    Public ID As Integer

    Public Sub New()

    End Sub

    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        If Not (TypeOf obj Is SortByLSOffs) Then
            Throw New Exception("Object is not SortByLSOffs")
        End If
        Dim otherObj As SortByLSOffs = CType(obj, SortByLSOffs)
        Dim result = Me.LSOffs.CompareTo(otherObj.LSOffs)
        ' When the strings are equal, ID breaks the tie. For example, with LSOffs "A" in both, ID
        ' 2 sorts before ID 5.
        If (result = 0) Then
            result = Me.ID.CompareTo(otherObj.ID)
        End If
        Return result
    End Function


End Class
