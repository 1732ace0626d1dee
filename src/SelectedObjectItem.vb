''' <summary>
''' Holds one selection entry. Its strings start empty, its count starts at -1, its elevation range
''' runs from -100000 to 100000, and it starts marked as in use.
''' </summary>
Public Class SelectedObjectItem

    Public oType As String = ""
    Public oOutputType As String = "REG (point)"
    Public oName As String = ""
    Public oLayer As String = ""
    Public iCount As Integer = -1
    Public dMinElev As Double = -100000
    Public dMaxElev As Double = 100000
    Public InUse As Boolean = True

End Class
