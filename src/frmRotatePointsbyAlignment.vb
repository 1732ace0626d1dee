Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DataShortcuts

''' <summary>
''' Dialog that rotates the markers and labels of every point in a chosen point group to follow a
''' chosen alignment's direction at each point.
''' </summary>
Public Class frmRotatePointsbyAlignment


    ''' <summary>
    ''' Both combo boxes are cleared before the helpers fill them, so the lists only ever hold what
    ''' the helpers add.
    ''' </summary>
    Private Sub frmRotatePointsbyAlignment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon
        comboPointGroups.Items.Clear()
        ComboAlign.Items.Clear()
        Civil3DApp.fListPointGroupsCombo(comboPointGroups)
        Civil3DApp.fAlignmentComboList(ComboAlign)
    End Sub


    ''' <summary>
    ''' Leaving without a point group is the only early exit; every other path ends at Me.Close,
    ''' whether or not any point was rotated.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If comboPointGroups.Text = "" Then
            MsgBox("Select POint Group first", , Me.Text)
            Exit Sub
        End If
        Dim sToPointGroup As String = comboPointGroups.Text


        Dim dS As Double = 0
        Dim [dO] As Double = 0

        Dim sX As Double = 0
        Dim sY As Double = 0
        Dim sAng As Double = 0

        Try
            Dim tm As Transaction = Nothing
            Dim ltransact As Boolean = False
            acd.GetTransaction(tm, ltransact)
            Using If(ltransact, tm, Nothing)
                Dim oDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim oPointGroupId As ObjectId = ObjectId.Null
                oPointGroupId = oDoc.PointGroups(sToPointGroup)
                ' A point group found under the combo text is opened read-only; its point numbers
                ' are read, but the group itself is not changed.
                If oPointGroupId <> ObjectId.Null Then
                    Dim opg As PointGroup = TryCast(oPointGroupId.GetObject(OpenMode.ForRead), PointGroup)
                    If opg IsNot Nothing Then
                        ' If no alignment matches the combo text, no point changes, but the form
                        ' still closes.
                        Dim sAlign As Alignment = Civil3DApp.fReadAlignment(ComboAlign.Text, OpenMode.ForRead)
                        If sAlign IsNot Nothing Then
                            Dim PointNumbers() As UInteger = opg.GetPointNumbers()
                            If PointNumbers.Count > 0 Then
                                ' The Count > 0 check keeps Count - 1 from overflowing the
                                ' UInteger loop bound.
                                For kk As UInteger = 0 To PointNumbers.Count - 1
                                    ' A point outside the alignment's station range throws
                                    ' PointNotOnEntityException. It is caught per point, so that
                                    ' point keeps its rotation and the rest are still rotated.
                                    Try
                                        Dim objCogoId As ObjectId = oDoc.CogoPoints.GetPointByPointNumber(PointNumbers(kk))
                                        ' Opening through tm for write ties the rotation edits to
                                        ' tm, so they persist only if tm is committed.
                                        Dim objCogo As CogoPoint = tm.GetObject(objCogoId, OpenMode.ForWrite)
                                        ' dS and [dO] are passed by reference and overwritten for
                                        ' each point, so nothing from the previous point carries
                                        ' over.
                                        sAlign.StationOffset(objCogo.Easting, objCogo.Northing, dS, [dO])
                                        ' Evaluating the point's own station and offset returns
                                        ' the alignment direction there in sAng, as a bearing.
                                        sAlign.PointLocation(dS, [dO], 0.01, sX, sY, sAng)
                                        ' The converted angle is compared with multiples of pi
                                        ' below, so it is handled in radians.
                                        sAng = AngleFromBearing(sAng)
                                        ' Directions above pi/2 are turned by pi, e.g. 120°
                                        ' becomes -60°.
                                        If sAng > 3 * Math.PI / 2 Then
                                        ElseIf sAng > Math.PI / 2 Then
                                            sAng -= Math.PI
                                        End If
                                        ' Marker and label always get the same angle.
                                        objCogo.MarkerRotation = sAng
                                        objCogo.LabelRotation = sAng

                                    Catch ex As Autodesk.Civil.PointNotOnEntityException
                                    End Try
                                Next

                            End If
                        End If
                    End If
                End If

                ' When ltransact is False, tm is neither committed nor disposed here.
                If ltransact Then tm.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        ' An AutoCAD runtime exception skips the commit, and disposing an uncommitted transaction
        ' discards its edits; the form still closes.
        Me.Close() 'Fin
    End Sub
End Class
