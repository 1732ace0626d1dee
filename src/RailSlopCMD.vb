Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices

Namespace Global.Civil3DIL.RailSlop

    ''' <summary>
    ''' OM_RailSlopUpdates: the user picks a profile; for each tangent between consecutive PVIs the
    ''' grade (rise over run) is worked out afresh and written with its station range to the command
    ''' line. Cancel or an empty pick ends it.
    ''' </summary>
    Public Class CMD

        Public Shared Sub ExecuteRailSlopUpdateCMD()

            Dim res As PromptEntityResult = acd.ed.GetEntity(vbCrLf & "Select profile:")
            If res.Status <> PromptStatus.OK Then Exit Sub

            Dim tr As Transaction = Nothing
            Dim bStarted As Boolean = False
            acd.GetTransaction(tr, bStarted)
            Try
                Dim oProf As Profile = TryCast(tr.GetObject(res.ObjectId, OpenMode.ForRead), Profile)
                If oProf Is Nothing Then
                    acd.ed.WriteMessage(vbCrLf & "That is not a profile.")
                    Exit Sub
                End If
                acd.ed.WriteMessage(vbCrLf & "Profile " & oProf.Name & ": " & Math.Max(oProf.PVIs.Count - 1, 0) & " tangents")
                For i As Integer = 1 To oProf.PVIs.Count - 1
                    Dim p0 As ProfilePVI = oProf.PVIs(i - 1)
                    Dim p1 As ProfilePVI = oProf.PVIs(i)
                    ' Two PVIs at one station have no run, so that tangent has no grade.
                    If p1.Station - p0.Station <= 0 Then Continue For
                    Dim dGrade As Double = (p1.Elevation - p0.Elevation) / (p1.Station - p0.Station)
                    acd.ed.WriteMessage(vbCrLf & "Station " & p0.Station.ToString("0.00") & " to " & p1.Station.ToString("0.00") &
                                        ": grade " & dGrade.ToString("0.0000") & " (" & (dGrade * 100).ToString("0.00") & "%)")
                Next
            Finally
                If bStarted Then tr.Commit()
            End Try

        End Sub

    End Class

End Namespace
