' Stand-in for the host's block definitions (Autodesk.AutoCAD.DatabaseServices): the insertion
' units and the annotative flag a block definition carries.
Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Millimeters = 4
        Centimeters = 5
        Meters = 6
    End Enum

    Public Enum AnnotativeStates
        [False] = 0
        [True] = 1
        NotApplicable = 2
    End Enum

    Partial Public Class BlockTableRecord
        Public Property Units As UnitsValue = UnitsValue.Undefined
        Public Property Annotative As AnnotativeStates = AnnotativeStates.False
    End Class
End Namespace
