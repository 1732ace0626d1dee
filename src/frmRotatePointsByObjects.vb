' Rotates the marker and label of every COGO point in a chosen point group to follow the direction
' of nearby curves. On OK, the group's point numbers are resolved to points, and each point is
' opened for write in the transaction returned by acd.GetTransaction. The view is zoomed to the
' point and the objects crossing its extents are selected. AngSeach then sets the rotations from
' those objects. The transaction is committed only when ltransact is True, and the form closes
' afterwards even if an AutoCAD exception ends the work early.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DataShortcuts

Public Class frmRotatePointsByObjects
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The combo is filled by Civil3DApp.fListPointGroupsCombo, and its Text is later used directly
    ''' as the key into the document's PointGroups.
    ''' </summary>
    Private Sub frmRotatePointsByObjects_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon
        comboPointGroups.Items.Clear()
        Civil3DApp.fListPointGroupsCombo(comboPointGroups)
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Without a chosen group there is no key to look up, so nothing is opened and the form
        ' stays open.
        If comboPointGroups.Text = "" Then
            MsgBox("Select POint Group first", , Me.Text)
            Exit Sub
        End If
        Dim sToPointGroup As String = comboPointGroups.Text
        Try
            Dim tm As Transaction = Nothing
            Dim ltransact As Boolean = False
            acd.GetTransaction(tm, ltransact)
            ' The Using disposes tm only when ltransact is True; otherwise the transaction is left
            ' undisposed here.
            Using If(ltransact, tm, Nothing)
                Dim oDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim oPointGroupId As ObjectId = ObjectId.Null
                oPointGroupId = oDoc.PointGroups(sToPointGroup)
                If oPointGroupId <> ObjectId.Null Then
                    Dim opg As PointGroup = TryCast(oPointGroupId.GetObject(OpenMode.ForRead), PointGroup)
                    If opg IsNot Nothing Then
                        Dim PointNumbers() As UInt32 = opg.GetPointNumbers()
                        If PointNumbers.Count > 0 Then
                            For kk As UInteger = 0 To PointNumbers.Count - 1
                                Dim CogoPointId As ObjectId = oDoc.CogoPoints.GetPointByPointNumber(PointNumbers(kk))
                                Dim CogoPoint As CogoPoint = tm.GetObject(CogoPointId, OpenMode.ForWrite)
                                ' The extents are flattened to Z = 0 so that the zoom and the
                                ' crossing window both work in plan.
                                Dim extMin As Point3d = CogoPoint.GeometricExtents.MinPoint
                                Dim extMax As Point3d = CogoPoint.GeometricExtents.MaxPoint
                                extMin = New Point3d(extMin.X, extMin.Y, 0.0)
                                extMax = New Point3d(extMax.X, extMax.Y, 0.0)

                                ' The view is centred on the point and sized to the extents'
                                ' diagonal, so the selection window is on screen when it runs.
                                acd.ZoomC(New Point3d(CogoPoint.Easting, CogoPoint.Northing, 0.0), (extMax - extMin).Length)
                                Dim tvs As PromptSelectionResult = acd.ed.SelectCrossingWindow(extMin, extMax)
                                If tvs.Status = PromptStatus.OK Then
                                    Dim adIds() As ObjectId = tvs.Value.GetObjectIds
                                    ' Every crossing object is passed, and each usable curve
                                    ' overwrites the rotation in turn, so the last one in the
                                    ' selection wins.
                                    AngSeach(tm, CogoPoint, adIds)
                                End If

                            Next

                        End If
                    End If
                End If
                If ltransact Then tm.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True if at least one curve set the rotation; objects that are not curves are
    ''' skipped.
    ''' </summary>
    Private Function AngSeach(ByVal tm As Transaction, ByRef oPoint As CogoPoint, ByVal idarray() As ObjectId) As Boolean
        AngSeach = False
        Dim edb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim oid As ObjectId
        Dim opt As Point3d = oPoint.Location
        Try
            For Each oid In idarray
                Err.Clear()
                Dim oCurve As Curve = TryCast(tm.GetObject(oid, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
                If oCurve Is Nothing Then Continue For
                ' The closest point is found along Z, so elevation differences are ignored. The
                ' curve distance is then turned back into p1 to take a step from it.
                Dim opx As Point3d = oCurve.GetClosestPointTo(opt, Vector3d.ZAxis, False)
                Dim dst As Double = oCurve.GetDistAtPoint(opx)
                Dim p1 As Point3d = oCurve.GetPointAtDist(dst)
                Dim p2 As Point3d = p1
                Dim Ang As Double
                Try
                    ' A step of 0.001 past the end raises an AutoCAD exception, so the code steps
                    ' back instead. That reverses the direction by pi, but the folding below maps
                    ' both directions to the same angle. If both steps fail, p2 stays equal to p1
                    ' and the curve is skipped.
                    p2 = oCurve.GetPointAtDist(dst + 0.001)
                Catch ex As System.ArgumentException
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Try
                        p2 = oCurve.GetPointAtDist(dst - 0.001)
                    Catch ex2 As System.ArgumentException
                    Catch ex2 As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                End Try
                If p1 = p2 Then Continue For
                Ang = Math.Atan2(p2.Y - p1.Y, p2.X - p1.X)
                ' Atan2 returns -pi to pi, so it is first moved to 0 to 2pi. Angles between pi/2 and
                ' 3pi/2 are turned by pi so text is not upside down, e.g. 135° to -45°, 225° to 45°.
                If Ang < 0 Then Ang += 2 * Math.PI
                ' The empty branch keeps angles above 270° unchanged, e.g. 300° stays 300°, which
                ' reads the same as -60°.
                If Ang > 3 * Math.PI / 2 Then
                ElseIf Ang > Math.PI / 2 Then
                    Ang -= Math.PI
                End If
                ' Both rotations are set in radians from the same angle, so the marker and the
                ' label stay aligned.
                oPoint.MarkerRotation = Ang
                oPoint.LabelRotation = Ang
                AngSeach = True
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function
End Class
