' Stand-in for the host's block definition units/annotative flags and table cell borders
' (Autodesk.AutoCAD.DatabaseServices), as the volume reports set them.
Namespace Autodesk.AutoCAD.DatabaseServices
    ''' <summary>
    ''' Only six of the host's unit values are defined here; others the host has, such as Miles and
    ''' Kilometers, are missing, so code naming them cannot build against this stub.
    ''' </summary>
    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Millimeters = 4
        Centimeters = 5
        Meters = 6
    End Enum
    Public Enum AnnotativeStates
        NotApplicable = 0
        [False] = 1
        [True] = 2
    End Enum

    Partial Public Class BlockTableRecord
        Public Property Units As UnitsValue
        Public Property Annotative As AnnotativeStates = AnnotativeStates.False
    End Class

    Public Class CellBorder
        Public Property Margin As Double
    End Class
    Public Class CellBorders
        Public ReadOnly Property Top As New CellBorder
        Public ReadOnly Property Bottom As New CellBorder
        Public ReadOnly Property Left As New CellBorder
        Public ReadOnly Property Right As New CellBorder
        Public ReadOnly Property Horizontal As New CellBorder
        Public ReadOnly Property Vertical As New CellBorder
    End Class

    Partial Public Class Cell
        Public ReadOnly Property Borders As New CellBorders
    End Class

    ''' <summary>The table's cells, by row and column.</summary>
    Public Class TableCells
        Private ReadOnly table As Table
        Friend Sub New(t As Table)
            table = t
        End Sub
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return table.Cells(row, column)
            End Get
        End Property
    End Class
    Partial Public Class Table
        Public ReadOnly Property Cells As TableCells
            Get
                Return New TableCells(Me)
            End Get
        End Property
    End Class

    ''' <summary>Extended data read in order, as LINQ does.</summary>
    Partial Public Class ResultBuffer
        Implements IEnumerable(Of TypedValue)
        Private Function TypedValues() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class
End Namespace
