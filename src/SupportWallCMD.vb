Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices

Namespace Global.Civil3DIL.Calculation

    ''' <summary>
    ''' OM_ProfileViewAreas: the user picks a profile view and two profiles drawn in it, the top and
    ''' the foot of a support wall; the area between them, over the stations of the view that both
    ''' profiles cover, is written to the command line. Cancel or an empty pick ends it.
    ''' </summary>
    Public Class SupportWallCMD

        Public Shared Sub ExecuteSupportWallCMD()

            Dim tr As Transaction = Nothing
            Dim bStarted As Boolean = False
            acd.GetTransaction(tr, bStarted)
            Try
                Dim obj As DBObject = PickObject(tr, vbCrLf & "Select profile view:")
                If obj Is Nothing Then Exit Sub
                Dim oView As ProfileView = TryCast(obj, ProfileView)
                If oView Is Nothing Then
                    acd.ed.WriteMessage(vbCrLf & "That is not a profile view.")
                    Exit Sub
                End If
                Dim oTop As Profile = PickProfile(tr, oView, vbCrLf & "Select top profile of the wall:")
                If oTop Is Nothing Then Exit Sub
                Dim oFoot As Profile = PickProfile(tr, oView, vbCrLf & "Select foot profile of the wall:")
                If oFoot Is Nothing Then Exit Sub

                ' Only the stations that the view shows and both profiles cover are measured.
                Dim dStart As Double = Math.Max(oView.StationStart, Math.Max(oTop.StartingStation, oFoot.StartingStation))
                Dim dEnd As Double = Math.Min(oView.StationEnd, Math.Min(oTop.EndingStation, oFoot.EndingStation))
                If dEnd <= dStart Then
                    acd.ed.WriteMessage(vbCrLf & "The profiles share no stations in this view.")
                    Exit Sub
                End If

                Dim dArea As Double = AreaBetween(oTop, oFoot, dStart, dEnd)
                acd.ed.WriteMessage(vbCrLf & "Area between " & oTop.Name & " and " & oFoot.Name &
                                    " from station " & dStart.ToString("0.00") & " to " & dEnd.ToString("0.00") & ": " & dArea.ToString("0.00"))
            Finally
                If bStarted Then tr.Commit()
            End Try

        End Sub

        ''' <summary>
        ''' Both profiles are straight between their PVIs, so between consecutive PVI stations the
        ''' difference is straight too: its area is a trapezium, or two triangles where the profiles
        ''' cross.
        ''' </summary>
        Private Shared Function AreaBetween(ByVal oTop As Profile, ByVal oFoot As Profile, ByVal dStart As Double, ByVal dEnd As Double) As Double
            Dim stations As New List(Of Double) From {dStart, dEnd}
            For Each oProf As Profile In {oTop, oFoot}
                For i As Integer = 0 To oProf.PVIs.Count - 1
                    If oProf.PVIs(i).Station > dStart And oProf.PVIs(i).Station < dEnd Then stations.Add(oProf.PVIs(i).Station)
                Next
            Next
            stations.Sort()

            Dim dArea As Double = 0
            For i As Integer = 1 To stations.Count - 1
                Dim dLen As Double = stations(i) - stations(i - 1)
                Dim d0 As Double = oTop.ElevationAt(stations(i - 1)) - oFoot.ElevationAt(stations(i - 1))
                Dim d1 As Double = oTop.ElevationAt(stations(i)) - oFoot.ElevationAt(stations(i))
                If d0 * d1 >= 0 Then
                    dArea += dLen * Math.Abs(d0 + d1) / 2
                Else
                    dArea += dLen * (d0 * d0 + d1 * d1) / (2 * (Math.Abs(d0) + Math.Abs(d1)))
                End If
            Next
            Return dArea
        End Function

        ''' <summary>The picked object, or Nothing when the pick is cancelled or empty.</summary>
        Private Shared Function PickObject(ByVal tr As Transaction, ByVal sPrompt As String) As DBObject
            Dim res As PromptEntityResult = acd.ed.GetEntity(sPrompt)
            If res.Status <> PromptStatus.OK Then Return Nothing
            Dim obj As DBObject = tr.GetObject(res.ObjectId, OpenMode.ForRead)
            Return obj
        End Function

        ''' <summary>A profile of the view's alignment, or Nothing (with a message when another object was picked).</summary>
        Private Shared Function PickProfile(ByVal tr As Transaction, ByVal oView As ProfileView, ByVal sPrompt As String) As Profile
            Dim obj As DBObject = PickObject(tr, sPrompt)
            If obj Is Nothing Then Return Nothing
            Dim oProf As Profile = TryCast(obj, Profile)
            If oProf Is Nothing OrElse oProf.AlignmentId <> oView.AlignmentId Then
                acd.ed.WriteMessage(vbCrLf & "That is not a profile drawn in this view.")
                Return Nothing
            End If
            Return oProf
        End Function

    End Class

End Namespace
