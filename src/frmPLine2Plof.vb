' Lets the user choose an alignment in a combo box and pick 3D polylines in the drawing, then
' builds one layout profile per polyline along that alignment. Picking hides the form, stores the
' chosen object ids in oSelSet and shows the form again with a count. OK checks both inputs, opens
' one transaction and hands each Polyline3d to Pline2Prof. Pline2Prof turns the polyline's points
' into station/elevation pairs and joins them with fixed tangents. The transaction is committed
' only while bCommit is still True after acd.GetTransaction, and the form then closes.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Friend Class frmPLine2Plof
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Stays Nothing until a selection has been made, so cmdOK_Click tests for both Nothing and an
	''' empty array.
	''' </summary>
	Dim oSelSet() As ObjectId = Nothing
    Private bLoaded As Boolean

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Alignment_Name As String = comboAxis.Text
        If Alignment_Name = "" Then
            MsgBox("Select Alignment first", MsgBoxStyle.OkOnly, "3D Polylines to Profile")
            Exit Sub
        End If
        If oSelSet Is Nothing Then
            MsgBox("Select 3d Polylines first", MsgBoxStyle.OkOnly, "3D Polylines to Profile")
            Exit Sub
        End If
        If oSelSet.Length <= 0 Then
            MsgBox("Select 3d Polylines first", MsgBoxStyle.OkOnly, "3D Polylines to Profile")
            Exit Sub
        End If

        Try
            Dim tm As Transaction = Nothing
            Dim bCommit As Boolean = True
            acd.GetTransaction(tm, bCommit)
            ' The Using gets Nothing when bCommit is False, so the transaction is then neither
            ' disposed nor committed here.
            Using If(bCommit, tm, Nothing)
                Dim bt As BlockTable = tm.GetObject(Acad.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                Using btr As BlockTableRecord = tm.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    For Each id In oSelSet
                        ' Selected objects that are not Polyline3d come back as Nothing from
                        ' TryCast and are skipped without a message.
                        Dim opline As Polyline3d = TryCast(tm.GetObject(id, OpenMode.ForRead), Polyline3d)
                        If opline IsNot Nothing Then
                            Pline2Prof(tm, btr, opline, Alignment_Name)
                        End If
                    Next
                End Using
                If bCommit = True Then tm.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "3D Polylines to Profile")
        End Try
        Me.Close()
    End Sub

    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
        Me.Hide()
        Try
            fSelect3DPlines()
            ' If the selection fails, the previous oSelSet is kept, so the count shows the earlier
            ' selection.
            lblSelected.Text = "Selected :" & If(oSelSet Is Nothing, 0, oSelSet.Length) & " polylines"
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Me.Show()
    End Sub

    Private Sub frmPLine2Plof_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Me.Icon = My.Resources.LorriTo_Icon
        Call fAlignmentComboList(comboAxis)
        bLoaded = True
    End Sub

    Private Function fSelect3DPlines()
        ' Any error, including a cancelled pick, skips the assignment and leaves oSelSet as it
        ' was.
        On Error Resume Next
        oSelSet = CreateSelectionSet(vbCrLf + "Select 3D Polyline(s):", "POLYLINE", "*")
    End Function
    Private Sub Pline2Prof(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef opline As Polyline3d, ByRef sAlignName As String)
        Try
            Dim oAlign As Alignment = Nothing
            ' The alignment is opened again for every polyline, so a failure here is reported once
            ' per polyline.
            oAlign = fReadAlignment(sAlignName, OpenMode.ForWrite)
            If oAlign Is Nothing Then
                MsgBox("Can't read " & sAlignName & " alignment", MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
            Dim oPoints As Point3dCollection = Curve2LineSegments(opline, 0.01)
            If oPoints Is Nothing Then
                MsgBox("Can't read polyline points", MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If

            Dim pSettings As SettingsProfile = CivilApplication.ActiveDocument.Settings.GetSettings(Of SettingsProfile)()
            Dim profStyleName As String = pSettings.StyleSettings.ProfileStyle.Value
            Dim prflLblStyleName As String = pSettings.StyleSettings.ProfileLabelSet.Value

            ' The polyline's handle is used as the profile name, so each polyline gets its own
            ' profile name. The profile goes on the current layer with the default style and label
            ' set ids from the profile settings.
            Dim oProfId As ObjectId = Profile.CreateByLayout(opline.Handle.ToString, oAlign.ObjectId,
                                                              GetCurrentLayerID, pSettings.StyleSettings.ProfileStyleId.Value, pSettings.StyleSettings.ProfileLabelSetId.Value)
            Dim oProf As Profile = tm.GetObject(oProfId, OpenMode.ForWrite)
            Dim outStartStation As Double = 0.0, outStartOffset As Double = 0.0
            ' Keyed by station, so the points come out in ascending station order whatever their
            ' order along the polyline.
            Dim dSortedPoints As New SortedList(Of Double, Double)
            For Each oP As Point3d In oPoints
                Try
                    ' A point that cannot be projected onto the alignment throws and is dropped. A
                    ' second point at an already stored station makes SortedList.Add throw
                    ' ArgumentException, so only the first elevation at that station is kept.
                    oAlign.StationOffset(oP.X, oP.Y, outStartStation, outStartOffset)
                    dSortedPoints.Add(outStartStation, oP.Z)
                Catch ex As Autodesk.Civil.CivilException
                Catch ex As ArgumentException
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next

            'Creating the tangents based on the sorted collection
            If dSortedPoints.Count > 1 Then
                Dim oPoints_All As New Point3dCollection
                Dim iIndex As Integer = 0
                Dim xPrev As ProfileTangent = Nothing
                For cnt As Integer = 1 To dSortedPoints.Count - 1
                    Dim ptEntryPoint As Point2d = New Point2d(dSortedPoints.Keys(cnt - 1), dSortedPoints.Values(cnt - 1))
                    Dim ptExitPoint As Point2d = New Point2d(dSortedPoints.Keys(cnt), dSortedPoints.Values(cnt))
                    ' Pairs less than 0.01 apart in station are skipped. For stations 0, 5, 5.005
                    ' and 12, the tangents are 0–5 and 5.005–12.
                    If ptExitPoint.X - ptEntryPoint.X > 0.01 Then
                        ' Only the first kept pair makes a free tangent. Each later one is
                        ' attached to the previous tangent through xPrev.
                        If (iIndex = 0) Then
                            xPrev = oProf.Entities.AddFixedTangent(ptEntryPoint, ptExitPoint)
                        Else
                            If cnt > 0 Then
                                xPrev = oProf.Entities.AddFixedTangentWithPreviousEntity(xPrev.EntityId, ptEntryPoint, ptExitPoint)
                            End If
                        End If
                        iIndex += 1
                    End If
                Next
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the coordinates array by late binding and returns its upper bound, or -999 if reading
    ''' it fails. For example, an array of 9 doubles returns 8.
    ''' </summary>
    Private Function PloylineCount(ByRef opline As Object) As Integer
        On Error Resume Next
        'Return the upper bound of the coordinates array or -999 if error
        Dim cnt As Integer = -999
        Dim obArray() As Double
        obArray = opline.coordinates
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            cnt = UBound(obArray, 1)
            If Err.Number <> 0 Then Err.Clear()
        End If
        Return cnt
    End Function
End Class
