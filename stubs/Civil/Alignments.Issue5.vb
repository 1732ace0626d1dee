' Stand-in for the host's alignments (Autodesk.Civil.DatabaseServices): the station/offset calls
' that also take a tolerance, and the point of a station/offset together with the bearing there.
Namespace Autodesk.Civil.DatabaseServices

    Partial Public Class Alignment
        ''' <summary>As StationOffset(x, y, station, offset); the tolerance does not change the answer.</summary>
        Public Sub StationOffset(x As Double, y As Double, tolerance As Double, ByRef station As Double, ByRef offset As Double)
            StationOffset(x, y, station, offset)
        End Sub

        ''' <summary>
        ''' The point at a station and offset, and the bearing of the direction of travel there:
        ''' radians clockwise from north (0 to 2π).
        ''' </summary>
        Public Sub PointLocation(station As Double, offset As Double, tolerance As Double, ByRef easting As Double, ByRef northing As Double, ByRef bearing As Double)
            PointLocation(station, offset, easting, northing)
            Dim x0, y0, x1, y1 As Double
            PointLocation(station, 0, x0, y0)
            PointLocation(station, 1, x1, y1)
            ' (x1 - x0, y1 - y0) points to the right of travel; travel is that turned a quarter left.
            Dim dirX = -(y1 - y0), dirY = x1 - x0
            bearing = Math.Atan2(dirX, dirY)
            If bearing < 0 Then bearing += 2 * Math.PI
        End Sub
    End Class
End Namespace
