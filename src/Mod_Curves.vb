' Turns AutoCAD curves into ordered lists of 3D points, so that each curve can be handled as a
' chain of straight segments. The ObjectId overload opens the entity and passes it to the overload
' for its type. Lines and 3D polylines give their vertices. Arcs, circles and bulged polyline
' segments are sampled along their length, with a step worked out from dMid, the allowed gap
' between an arc and its chord. Apart from the Line overload, each one reuses the database's top
' transaction if there is one, and otherwise starts, commits and disposes its own. Line, polyline
' and arc results are merged through addPoints2Collection, which drops near-duplicate consecutive
' points.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Module Mod_Curves
    ''' <summary>
    ''' Appends the points of addCol in order, comparing each one with the point currently last in
    ''' pocol rather than with its neighbour in addCol; a point is kept only when Dst3D of the two
    ''' is at least 0.01. Because the check is against pocol, a segment whose first point repeats
    ''' the previous segment's end adds that shared vertex only once, which is why callers build
    ''' each segment separately and merge it here.
    ''' </summary>
    Private Sub addPoints2Collection(ByRef pocol As Point3dCollection, ByRef addCol As Point3dCollection)
        If addCol.Count = 0 Then
            Exit Sub
        End If
        Dim pt_last As Point3d
        For Each pt As Object In addCol
            Dim pt_add = DirectCast(pt, Point3d)
            If pocol.Count > 0 Then
                pt_last = pocol(pocol.Count - 1)
            Else
                ' While pocol is empty the new point is compared with the fixed point
                ' (-999,-999,-999), so the first point is kept unless it lies within 0.01 of that
                ' position.
                pt_last = New Point3d(-999, -999, -999)
            End If
            If Dst3D(pt_last, pt_add) >= 0.01 Then
                pocol.Add(pt_add)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Single-point form of the same rule: pt is appended only if Dst3D between it and the last
    ''' stored point is at least 0.01.
    ''' </summary>
    Public Sub addPoints2Collection(ByRef pocol As Point3dCollection, ByRef pt As Point3d)

        Dim pt_last As Point3d
        If pocol.Count > 0 Then
            pt_last = pocol(pocol.Count - 1)
        Else
            pt_last = New Point3d(-999, -999, -999)
        End If
        If Dst3D(pt_last, pt) >= 0.01 Then
            pocol.Add(pt)
        End If
    End Sub
    ''' <summary>
    ''' Opens oId for reading and dispatches on the entity's runtime type; any other type leaves the
    ''' result empty, and exceptions are swallowed. Inside this function, the name followed by
    ''' arguments calls another overload, while the bare name is the return value.
    ''' </summary>
    Public Function Curve2LineSegments(ByRef oId As ObjectId, Optional dMid As Double = 0.01, Optional dMaxSeg As Double = 5) As Point3dCollection
        Curve2LineSegments = New Point3dCollection
        Try
            Dim blTop As Boolean = False
            Dim trans As Transaction
            ' Borrow the caller's open transaction when there is one; otherwise start one here and
            ' record ownership in blTop, so that only the owner commits.
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                blTop = False
            Else
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                blTop = True
            End If
            ' Using Nothing disposes nothing, so a borrowed top transaction stays open for its
            ' owner, while an owned one is disposed on exit.
            Using If(blTop, trans, Nothing)
                Dim ent As Entity = trans.GetObject(oId, OpenMode.ForRead)
                If TypeOf ent Is Circle Then
                    Curve2LineSegments = Curve2LineSegments(DirectCast(ent, Circle), dMid)
                ElseIf TypeOf ent Is Arc Then
                    Curve2LineSegments = Curve2LineSegments(DirectCast(ent, Arc), dMid)
                ElseIf TypeOf ent Is Line Then
                    Curve2LineSegments = Curve2LineSegments(DirectCast(ent, Line), dMid)
                ElseIf TypeOf ent Is Polyline3d Then
                    Curve2LineSegments = Curve2LineSegments(DirectCast(ent, Polyline3d), dMid)
                ElseIf TypeOf ent Is Polyline Then
                    Curve2LineSegments = Curve2LineSegments(DirectCast(ent, Polyline), dMid)
                ElseIf TypeOf ent Is Polyline2d Then
                    Curve2LineSegments = Curve2LineSegments(DirectCast(ent, Polyline2d), dMid)
                End If
                If blTop = True Then
                    trans.Commit()
                End If
            End Using

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Only the start and end points are returned, so a line shorter than 0.01 yields a single
    ''' point.
    ''' </summary>
    Public Function Curve2LineSegments(ByRef Ent As Line, Optional dMid As Double = 0.01) As Point3dCollection
        Curve2LineSegments = New Point3dCollection
        Try
            addPoints2Collection(Curve2LineSegments, Ent.StartPoint)
            addPoints2Collection(Curve2LineSegments, Ent.EndPoint)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Collects every vertex position in order and repeats the first vertex at the end when the
    ''' polyline is closed; no arcs are sampled. Vertices are opened through their ObjectIds, which
    ''' needs the transaction set up below.
    ''' </summary>
    Public Function Curve2LineSegments(ByRef Ent As Polyline3d, Optional dMid As Double = 0.01) As Point3dCollection
        Curve2LineSegments = New Point3dCollection
        Try
            Dim blTop As Boolean = False
            Dim trans As Transaction
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                blTop = False
            Else
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                blTop = True
            End If

            Using If(blTop, trans, Nothing)
                Dim id_v As ObjectId
                Dim vert As PolylineVertex3d = Nothing
                Dim pos As Point3d
                Dim full As New Point3dCollection
                For Each id_v In Ent
                    vert = DirectCast(id_v.GetObject(OpenMode.ForRead), PolylineVertex3d)
                    If vert IsNot Nothing Then
                        pos = vert.Position
                        full.Add(pos)
                    End If
                Next
                If Ent.Closed Then
                    vert = DirectCast(Ent(0).GetObject(OpenMode.ForRead), PolylineVertex3d)
                    If vert IsNot Nothing Then
                        pos = vert.Position
                        full.Add(pos)
                    End If
                End If
                addPoints2Collection(Curve2LineSegments, full)
                If blTop = True Then
                    trans.Commit()
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Walks the polyline one segment at a time by distance along the curve. Straight segments give
    ''' their two vertices, and bulged segments are sampled at equal arc-length steps. Each segment
    ''' goes into its own list, which is then merged so that shared vertices appear once.
    ''' </summary>
    Public Function Curve2LineSegments(ByRef Ent As Polyline, Optional dMid As Double = 0.01) As Point3dCollection

        Curve2LineSegments = New Point3dCollection
        Try
            Dim blTop As Boolean = False
            Dim trans As Transaction
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                blTop = False
            Else
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                blTop = True
            End If
            Using If(blTop, trans, Nothing)
                ' Segment i runs from vertex i-1 to vertex i, so n vertices give n-1 open
                ' segments; the closing segment is handled after the loop.
                Dim iMaxseg As Integer = Ent.NumberOfVertices - 1
                For i As Integer = 1 To iMaxseg
                    Dim pt As Point3d = Ent.GetPoint3dAt(i - 1)
                    Dim pt2 As Point3d = Ent.GetPoint3dAt(i)
                    Dim pt_start As Double = Ent.GetDistAtPoint(pt)
                    Dim pt_end As Double = Ent.GetDistAtPoint(pt2)
                    ' On the last vertex the distance can come back smaller than the start
                    ' distance, for example when that vertex coincides with vertex 0 at distance
                    ' 0; the full curve length is used instead so the segment keeps a positive
                    ' length.
                    If pt_end < pt_start AndAlso i = Ent.NumberOfVertices - 1 Then
                        pt_end = Ent.GetDistanceAtParameter(Ent.EndParam)
                    End If
                    Dim dLen As Double = (pt_end - pt_start)
                    If dLen > 0 Then
                        Dim full As New Point3dCollection
                        Dim dBulge As Double = Ent.GetBulgeAt(i - 1)
                        If dBulge <> 0 Then
                            ' The bulge is the tangent of a quarter of the included angle, so
                            ' 4*Atan(bulge) is that angle, and length divided by angle is the
                            ' radius. Example: a bulge of 1 is a half circle, so a length of
                            ' 15.708 gives 15.708/3.1416 = 5.
                            Dim dRad As Double = Math.Abs(dLen / (Math.Atan(dBulge) * 4))
                            ' dSeg is the arc length whose chord stays within dMid of the arc: the
                            ' half-angle Acos((R-dMid)/R) times 2R. Example: R = 10 and dMid =
                            ' 0.01 give Acos(0.999) ≈ 0.0447, so dSeg ≈ 0.894. The ratio must stay
                            ' within -1..1, so dMid must not exceed twice the radius.
                            Dim dSeg As Double = Math.Acos((dRad - dMid) / dRad) * 2 * dRad
                            Dim pt_add As Double
                            Dim pt_last As Double = pt_start
                            ' Sampling starts at the segment's first vertex and stops once the
                            ' distance passes pt_end, so the end vertex is reached only when dLen
                            ' is an exact multiple of dSeg.
                            For pt_add = pt_start To pt_end Step dSeg
                                full.Add(Ent.GetPointAtDist(pt_add))
                                pt_last = pt_add
                            Next
                            ' If sampling stopped more than 0.01 short of the end, the end vertex
                            ' is appended. For a quarter arc of length 15.708 with a step of
                            ' 0.894, the last sample is 17 × 0.894 ≈ 15.21, so the vertex is
                            ' added.
                            If pt_last < pt_end - 0.01 Then
                                full.Add(pt2)
                            End If
                        Else
                            full.Add(pt)
                            full.Add(pt2)
                        End If
                        addPoints2Collection(Curve2LineSegments, full)
                    End If
                Next
                ' Closing segment from the last vertex back to vertex 0, measured up to the total
                ' length because vertex 0 sits at distance 0; it uses the bulge stored at the last
                ' vertex.
                If Ent.Closed Then
                    Dim pt As Point3d = Ent.GetPoint3dAt(iMaxseg)
                    Dim pt2 As Point3d = Ent.GetPoint3dAt(0)
                    Dim pt_start As Double = Ent.GetDistAtPoint(pt)
                    Dim pt_end As Double = Ent.GetDistanceAtParameter(Ent.EndParam)
                    Dim dLen As Double = (pt_end - pt_start)
                    If dLen > 0 Then
                        Dim full As New Point3dCollection
                        Dim dBulge As Double = Ent.GetBulgeAt(iMaxseg)
                        If dBulge <> 0 Then
                            Dim dRad As Double = Math.Abs(dLen / (Math.Atan(dBulge) * 4))
                            Dim dSeg As Double = Math.Acos((dRad - dMid) / dRad) * 2 * dRad
                            Dim pt_add As Double
                            Dim pt_last As Double = pt_start
                            For pt_add = pt_start To pt_end Step dSeg
                                full.Add(Ent.GetPointAtDist(pt_add))
                                pt_last = pt_add
                            Next
                            If pt_last < pt_end - 0.01 Then
                                full.Add(pt2)
                            End If
                        Else
                            full.Add(pt)
                            full.Add(pt2)
                        End If
                        addPoints2Collection(Curve2LineSegments, full)
                    End If
                End If
                If blTop = True Then
                    trans.Commit()
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Copies the 2D polyline into a new in-memory lightweight Polyline and reuses the Polyline
    ''' overload, so both types share the same bulge and closing logic.
    ''' </summary>
    Public Function Curve2LineSegments(ByRef Ent_old As Polyline2d, Optional dMid As Double = 0.01) As Point3dCollection
        Curve2LineSegments = New Point3dCollection
        Try
            Dim blTop As Boolean = False
            Dim trans As Transaction
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                blTop = False
            Else
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                blTop = True
            End If
            Using If(blTop, trans, Nothing)
                Dim Ent As New Polyline
                Ent.ConvertFrom(Ent_old, False)
                Curve2LineSegments = Curve2LineSegments(Ent, dMid)
                If blTop = True Then
                    trans.Commit()
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Samples from distance 0 to Length using the step from the true radius, and appends the end
    ''' point when the last sample falls more than 0.01 short of it.
    ''' </summary>
    Public Function Curve2LineSegments(ByRef Ent As Arc, Optional dMid As Double = 0.01) As Point3dCollection
        Curve2LineSegments = New Point3dCollection
        Try
            Dim blTop As Boolean = False
            Dim trans As Transaction
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                blTop = False
            Else
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                blTop = True
            End If
            Using If(blTop, trans, Nothing)
                Dim spt As Point3d = Ent.StartPoint
                Dim ept As Point3d = Ent.EndPoint
                Dim dStart As Double = 0
                Dim dEnd As Double = Ent.Length
                Dim dLen As Double = Ent.Length
                Dim Rad As Double = Ent.Radius
                Dim dSeg As Double = Acos((Rad - dMid) / Rad) * 2 * Rad
                Dim pt_add As Double
                Dim pt_last As Double = dStart
                Dim full As New Point3dCollection
                For pt_add = dStart To dEnd Step dSeg
                    full.Add(Ent.GetPointAtDist(pt_add))
                    pt_last = pt_add
                Next
                If pt_last < dEnd - 0.01 Then
                    full.Add(ept)
                End If
                addPoints2Collection(Curve2LineSegments, full)
                If blTop = True Then
                    trans.Commit()
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Derives the step from the radius and delegates to GetCurveLines, so this result skips the
    ''' 0.01 duplicate filter.
    ''' </summary>
    Public Function Curve2LineSegments(ByRef Ent As Circle, Optional dMid As Double = 0.01) As Point3dCollection
        Curve2LineSegments = New Point3dCollection
        Try
            Dim blTop As Boolean = False
            Dim trans As Transaction
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                blTop = False
            Else
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                blTop = True
            End If
            Using If(blTop, trans, Nothing)
                Dim Rad As Double = Ent.Radius
                Dim dSeg As Double = Acos((Rad - dMid) / Rad) * 2 * Rad
                GetCurveLines(Ent, dSeg)
                Dim pts As Point3dCollection = GetCurveLines(Ent, dSeg)
                Curve2LineSegments = pts
                If blTop = True Then
                    trans.Commit()
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Samples any curve at fixed distance steps: the start point first, then dSeg, 2·dSeg and so
    ''' on up to the total length, then the end point unless the last sample reached it. For a
    ''' circle of R = 10 (length 62.832) with a step of 0.894, 70 samples end at ≈62.62, and then
    ''' the end point, equal to the start, closes the ring.
    ''' </summary>
    Public Function GetCurveLines(ByRef Ent As Curve, ByVal dSeg As Double) As Point3dCollection
        GetCurveLines = New Point3dCollection
        ' Starting at 0 means that when dSeg exceeds the length and the loop never runs, the end
        ' point is still added after the start point.
        Dim pt_last As Double = 0.0
        Try
            Dim blTop As Boolean = False
            Dim trans As Transaction
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                blTop = False
            Else
                trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                blTop = True
            End If
            Using If(blTop, trans, Nothing)
                Dim dEnd As Double = Ent.GetDistanceAtParameter(Ent.EndParam)
                Dim pt_cur As Point3d = New Point3d
                GetCurveLines.Add(Ent.StartPoint)
                For pt_add As Double = dSeg To dEnd Step dSeg
                    pt_cur = Ent.GetPointAtDist(pt_add)
                    GetCurveLines.Add(pt_cur)
                    pt_last = pt_add
                Next
                If pt_last < dEnd Then
                    GetCurveLines.Add(Ent.GetPointAtParameter(Ent.EndParam))
                End If
                If blTop = True Then
                    trans.Commit()
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function

End Module
