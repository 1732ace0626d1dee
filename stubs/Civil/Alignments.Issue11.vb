' Stand-in for the host's alignment (Autodesk.Civil.DatabaseServices): the point at a station and
' offset together with the alignment's bearing there.
Namespace Autodesk.Civil.DatabaseServices
    Partial Public Class Alignment
        ''' <summary>
        ''' The point at a station, offset to the right, and the bearing of the alignment there:
        ''' radians clockwise from north (the Y axis), from 0 to 2π.
        ''' </summary>
        Public Sub PointLocation(station As Double, offset As Double, tolerance As Double, ByRef easting As Double, ByRef northing As Double, ByRef bearing As Double)
            PointLocation(station, offset, easting, northing)
            Dim x0, y0, x1, y1 As Double
            ' The right-hand normal (dy, -dx) at offset 0 and 1 gives the direction of travel (dx, dy).
            PointLocation(station, 0, x0, y0)
            PointLocation(station, 1, x1, y1)
            bearing = Math.Atan2(-(y1 - y0), x1 - x0)
            If bearing < 0 Then bearing += 2 * Math.PI
        End Sub
    End Class
End Namespace
