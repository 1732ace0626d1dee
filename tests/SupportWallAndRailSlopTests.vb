Imports Autodesk.Civil.DatabaseServices

''' <summary>The support wall area (OM_ProfileViewAreas) and rail grades (OM_RailSlopUpdates).</summary>
Public Class SupportWallAndRailSlopTests
    Inherits DrawingTest

    ''' <summary>
    ''' Set in the constructor, so each test gets its own pair; A2's profiles serve as profiles that
    ''' are not drawn in A1's view.
    ''' </summary>
    Private ReadOnly a1, a2 As ObjectId

    Public Sub New()
        a1 = Road("A1", 0, 0, 100, 0)
        a2 = Road("A2", 0, 0, 60, 0)
    End Sub

    ''' <summary>
    ''' Returns the handle string, the form the answers use; every view is placed at (0, 500).
    ''' </summary>
    Private Function View(alignmentId As ObjectId) As String
        Return Handle(ProfileView.Create(alignmentId, New Point3d(0, 500, 0)))
    End Function

    <Fact>
    Public Sub SupportWall_WritesAreaBetweenTopAndFootOverTheStationsBothCover()
        ' Top 21 -> 25 -> 21 over stations 10..90, foot 10 then rising to 16: 520 + 145 + 285.
        Dim top = Handle(Prof(a1, "TOP", 0, 20, 50, 25, 100, 20).ObjectId)
        Dim foot = Handle(Prof(a1, "FOOT", 10, 10, 60, 10, 90, 16).ObjectId)
        ' Picks in order: the view, the top profile, the foot profile.
        Answer(View(a1), top, foot)
        Civil3DIL.Calculation.SupportWallCMD.ExecuteSupportWallCMD()
        ' The top is 21 at 10, 25 at 50, 24 at 60 and 21 at 90. The gaps 11 and 15 over 40, 15 and
        ' 14 over 10, and 14 and 5 over 30 average out to the three parts.
        Assert.Contains("Area between TOP and FOOT from station 10.00 to 90.00: " & (950.0).ToString("0.00"), Output.ToString())
    End Sub

    <Fact>
    Public Sub SupportWall_CrossingProfilesCountBothTriangles_WrongPicksOrCancelEndIt()
        Dim view1 = View(a1)
        Dim flat = Handle(Prof(a1, "FLAT", 0, 10, 100, 10).ObjectId)
        Dim rising = Handle(Prof(a1, "RISE", 0, 5, 100, 15).ObjectId)
        Dim other = Handle(Prof(a2, "OTHER", 0, 0, 60, 3).ObjectId)
        Answer(view1, flat, rising)
        Civil3DIL.Calculation.SupportWallCMD.ExecuteSupportWallCMD()
        ' FLAT and RISE cross at station 50. Each triangle is 50 × 5 / 2 = 125, and both add up to
        ' 250 instead of cancelling.
        Assert.Contains("from station 0.00 to 100.00: " & (250.0).ToString("0.00"), Output.ToString())
        ' Three runs: a profile of A2 ends the first, FLAT picked as a view ends the second, and
        ' an empty answer cancels the third.
        Answer(view1, flat, other, flat, view1, "")
        Civil3DIL.Calculation.SupportWallCMD.ExecuteSupportWallCMD()
        Civil3DIL.Calculation.SupportWallCMD.ExecuteSupportWallCMD()
        Civil3DIL.Calculation.SupportWallCMD.ExecuteSupportWallCMD()
        Dim text = Output.ToString()
        Assert.Contains("That is not a profile drawn in this view.", text)
        Assert.Contains("That is not a profile view.", text)
        ' Exactly one area line appears in all the output, the one from the first run.
        Assert.Single(text.Split({"Area between"}, StringSplitOptions.None).Skip(1))
    End Sub

    <Fact>
    Public Sub RailSlop_WritesEachTangentsStationsAndGrade_AnewEachRun()
        ' Grades: 1 over 50 = 0.02, -3 over 100 = -0.03, and 0 over 50.
        Dim p = Handle(Prof(a1, "RAIL", 0, 100, 50, 101, 150, 98, 200, 98).ObjectId)
        ' The same profile is answered once per run.
        Answer(p, p)
        Civil3DIL.RailSlop.CMD.ExecuteRailSlopUpdateCMD()
        Dim text = Output.ToString()
        Assert.Contains("Profile RAIL: 3 tangents", text)
        Assert.Contains("Station 0.00 to 50.00: grade " & (0.02).ToString("0.0000") & " (" & (2.0).ToString("0.00") & "%)", text)
        Assert.Contains("Station 50.00 to 150.00: grade " & (-0.03).ToString("0.0000") & " (" & (-3.0).ToString("0.00") & "%)", text)
        Assert.Contains("Station 150.00 to 200.00: grade " & (0.0).ToString("0.0000"), text)
        ' A PVI added in between splits the first tangent on the next run.
        DirectCast(Db.GetObjectId(False, New Handle(Convert.ToInt64(p, 16)), 0).GetObject(OpenMode.ForWrite), Profile).PVIs.AddPVI(25, 101)
        Civil3DIL.RailSlop.CMD.ExecuteRailSlopUpdateCMD()
        text = Output.ToString()
        Assert.Contains("Profile RAIL: 4 tangents", text)
        ' The new PVI at 25 splits 0 to 50: 1 over 25 = 0.04, then flat to 50.
        Assert.Contains("Station 0.00 to 25.00: grade " & (0.04).ToString("0.0000"), text)
        Assert.Contains("Station 25.00 to 50.00: grade " & (0.0).ToString("0.0000"), text)
    End Sub

    <Fact>
    Public Sub RailSlop_NotAProfileOrCancel_WritesNoGrades()
        ' A profile view is answered where a profile is asked, then an empty answer is given for
        ' the second run.
        Answer(View(a1), "")
        Civil3DIL.RailSlop.CMD.ExecuteRailSlopUpdateCMD()
        Civil3DIL.RailSlop.CMD.ExecuteRailSlopUpdateCMD()
        Assert.Contains("That is not a profile.", Output.ToString())
        Assert.DoesNotContain("grade", Output.ToString())
    End Sub
End Class
