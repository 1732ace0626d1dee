Imports Autodesk.AutoCAD.Geometry

Public Class Utility
    ''' <summary>
    ''' Returns the point dDist from dpo at dAngle radians from the positive X axis, keeping dpo's
    ''' Z; dpo needs at least three entries.
    ''' </summary>
    Public Shared Function Polar_Point(ByRef dpo() As Double, ByVal dAngle As Double, ByVal dDist As Double) As Object
        Dim pOrg As Point3d = New Point3d(dpo(0), dpo(1), dpo(2))

        ' For example, origin (1,2,5), angle pi/2 and distance 3 give about (1,5,5); cos(pi/2) is
        ' not exactly zero in Double.
        Dim POnRad As Point3d = New Point3d(pOrg.X + dDist * Math.Cos(dAngle), pOrg.Y + dDist * Math.Sin(dAngle), pOrg.Z)
        Return POnRad.ToArray

    End Function

    ''' <summary>
    ''' The Point3d overload follows the same rule and returns a Point3d instead of an array.
    ''' </summary>
    Public Shared Function Polar_Point(ByRef dpo As Point3d, ByVal dAngle As Double, ByVal dDist As Double) As Point3d

        Dim pOrg As Point3d = New Point3d(dpo.X, dpo.Y, dpo.Z)
        Dim POnRad As Point3d = New Point3d(pOrg.X + dDist * Math.Cos(dAngle), pOrg.Y + dDist * Math.Sin(dAngle), pOrg.Z)
        Return POnRad

    End Function

    ''' <summary>
    ''' given a point origin dpo and a second point on the radian dpo2 will return the angle in radians between positive x axis and dpo2
    ''' </summary>
    ''' <param name="dpo1"></param>
    ''' <param name="dpo2"></param>
    ''' <returns>radians</returns>
    Public Shared Function AngleFromXAxis(ByRef dpo1() As Double, ByRef dpo2() As Double) As Double
        Dim dXDiff As Double = dpo2(0) - dpo1(0)
        Dim dYDiff As Double = dpo2(1) - dpo1(1)
        Dim dAngle As Double = Math.Atan2(dYDiff, dXDiff)
        ' Atan(1)*8 is 2*pi, which lifts Atan2's (-pi, pi] result into [0, 2*pi); a difference of
        ' (0,-1) gives -pi/2, which becomes 3*pi/2.
        If dAngle < 0 Then dAngle = dAngle + (Math.Atan(1) * 8)
        Return dAngle
    End Function

    ''' <summary>
    ''' given a point origin dpo and a second point on the radian dpo2 will return the angle in radians between positive x axis and dpo2
    ''' </summary>
    ''' <param name="dpo1"></param>
    ''' <param name="dpo2"></param>
    ''' <returns>radians</returns>
    Public Shared Function AngleFromXAxis(ByRef dpo1 As Point3d, ByRef dpo2 As Point3d) As Double
        Dim dXDiff As Double = dpo2.X - dpo1.X
        Dim dYDiff As Double = dpo2.Y - dpo1.Y
        Dim dAngle As Double = Math.Atan2(dYDiff, dXDiff)
        If dAngle < 0 Then dAngle = dAngle + (Math.Atan(1) * 8)
        Return dAngle
    End Function

    ''' <summary>
    ''' given a point origin dpo and a second point on the radian dpo2 will return the angle in radians between positive x axis and dpo2
    ''' </summary>
    ''' <param name="dpo1"></param>
    ''' <param name="dpo2"></param>
    ''' <returns>radians</returns>
    Public Shared Function AngleFromXAxis(ByRef dpo1 As Point2d, ByRef dpo2 As Point2d) As Double
        Dim dXDiff As Double = dpo2.X - dpo1.X
        Dim dYDiff As Double = dpo2.Y - dpo1.Y
        Dim dAngle As Double = Math.Atan2(dYDiff, dXDiff)
        If dAngle < 0 Then dAngle = dAngle + (Math.Atan(1) * 8)
        Return dAngle
    End Function


End Class
