' Stand-in for the host's alignment members used by the points-along-alignment tools:
' station/offset and point location with a tolerance and a bearing, alignments made from
' polylines by style names, and the alignment style settings.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices
    Partial Public Class Alignment
        ''' <summary>Station and offset of (x, y); the tolerance is not needed by the exact projection.</summary>
        Public Sub StationOffset(x As Double, y As Double, tolerance As Double, ByRef station As Double, ByRef offset As Double)
            StationOffset(x, y, station, offset)
        End Sub
        ''' <summary>The point at a station and offset, with the bearing of the alignment there
        ''' (radians clockwise from north, 0 to 2π).</summary>
        Public Sub PointLocation(station As Double, offset As Double, tolerance As Double, ByRef x As Double, ByRef y As Double, ByRef bearing As Double)
            PointLocation(station, offset, x, y)
            Dim d = station - StartingStation, acc = 0.0
            For i = 0 To Pieces.Count - 1
                Dim l = Pieces(i).Length
                If d <= acc + l + 0.000000001 OrElse i = Pieces.Count - 1 Then
                    Dim dir = Pieces(i).DirectionAt(If(l = 0, 0, Math.Max(0, Math.Min(1, (d - acc) / l))))
                    bearing = Math.Atan2(dir.X, dir.Y)
                    If bearing < 0 Then bearing += 2 * Math.PI
                    Return
                End If
                acc += l
            Next
        End Sub
        ''' <summary>Builds an alignment from a polyline with style and label set given by name; the
        ''' polyline is erased when the options say so.</summary>
        Public Shared Function Create(civilDocument As ApplicationServices.CivilDocument, options As PolylineOptions, name As String, siteName As String, layerName As String, styleName As String, labelSetName As String) As ObjectId
            Dim id = Create(civilDocument, options, name, siteName, layerName, ObjectId.Null, ObjectId.Null)
            DirectCast(id.GetObject(OpenMode.ForWrite), Alignment).StyleName = styleName
            If options.EraseExistingEntities Then options.PlineId.GetObject(OpenMode.ForWrite).Erase()
            Return id
        End Function
    End Class
End Namespace

Namespace Autodesk.Civil.Settings
    Partial Public Class SettingsAlignment
        Public ReadOnly Property StyleSettings As SettingsStyle
            Get
                Return New SettingsStyle(Styles)
            End Get
        End Property
        Public Class SettingsStyle
            Public ReadOnly Property AlignmentStyle As StyleSetting
            Public ReadOnly Property AlignmentLabelSet As StyleSetting
            Friend Sub New(s As AlignmentStyleSettings)
                AlignmentStyle = s.Alignment : AlignmentLabelSet = s.AlignmentLabelSet
            End Sub
        End Class
    End Class
End Namespace
