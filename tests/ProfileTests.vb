Imports Autodesk.Civil.DatabaseServices

''' <summary>Centre-line elevations, fast profiles, polyline to profile and junctions.</summary>
Public Class ProfileTests
    Inherits DrawingTest

    Private Shared Function Profiles(alignmentId As ObjectId) As List(Of Profile)
        Dim al = DirectCast(alignmentId.GetObject(OpenMode.ForRead), Alignment)
        ' Every profile attached to the alignment, opened for read.
        Return al.GetProfileIds().Cast(Of ObjectId)().Select(Function(i) DirectCast(i.GetObject(OpenMode.ForRead), Profile)).ToList()
    End Function

    Private Function Texts(layer As String) As List(Of DBText)
        ' Text labels are told apart by their layer.
        Return ModelSpace(Of DBText)().Where(Function(x) x.Layer = layer).ToList()
    End Function

    <Fact>
    Public Sub CLElev_LabelsProfileElevationsAtRoundStations_BesideEachCheckedAlignment()
        Dim a1 = Road("A1", 0, 0, 100, 0)
        Prof(a1, "P1", 0, 10, 100, 30)
        Dim a2 = Road("A2", 0, 0, 0, 60)
        Prof(a2, "Q1", 0, 5, 60, 11)
        ShowAndDo(New frmCLElsv(), Sub(f)
                                       Dim frm = DirectCast(f, frmCLElsv)
                                       ' One root node per alignment, named by alignment.
                                       Assert.Equal({"A1", "A2"}, frm.AxisTree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                                       For Each n As TreeNode In frm.AxisTree.Nodes
                                           n.Checked = True
                                       Next
                                       ' Ticking an alignment's node also ticks its profile node
                                       ' below it.
                                       Assert.True(frm.AxisTree.Nodes(1).Nodes(0).Checked)
                                       ' With size 2, the labels sit 2 off the centre line (see
                                       ' the y = -2 search below) and are 2 high.
                                       frm.txt_TextSize.Text = "2"
                                       frm.ComboLayer.Text = "CL-EL"
                                       frm.cmdOK.PerformClick()
                                   End Sub)
        Dim labels = Texts("CL-EL")
        ' A1 is 100 long, so 0 to 100 in steps of 20 gives 6 labels. A2 is 60 long, so 0 to 60
        ' gives 4.
        Assert.Equal(6 + 4, labels.Count)
        ' A1 runs east: labels 2 to its right (south) at every 20 of station; A2 runs north: 2 to the east.
        For s = 0 To 100 Step 20
            Dim st = s
            Dim l = labels.Single(Function(x) Math.Abs(x.Position.X - st) < 0.000001 AndAlso Math.Abs(x.Position.Y + 2) < 0.000001)
            ' For example, s = 40 gives 10 + 8 = 18, written "18.00".
            Assert.Equal((10 + 0.2 * s).ToString("0.00"), l.TextString)
            ' Each label is placed at its elevation as Z.
            Assert.Equal(10 + 0.2 * s, l.Position.Z, 9)
            Assert.Equal(2.0, l.Height, 9)
        Next
        Dim north = labels.Where(Function(x) Math.Abs(x.Position.X - 2) < 0.000001).OrderBy(Function(x) x.Position.Y).ToList()
        ' Q1 from 5 to 11 over 60 gives 5, 7, 9, 11 at stations 0, 20, 40, 60.
        Assert.Equal({"5.00", "7.00", "9.00", "11.00"}, north.Select(Function(x) x.TextString))
        ' The chosen layer is created if it is missing.
        Assert.True(layerExists("CL-EL"))
    End Sub

    Private Function layerExists(name As String) As Boolean
        Return DirectCast(Db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable).Has(name)
    End Function

    ''' <summary>CLElev with the first profile of the given alignments ticked, default text options.</summary>
    Private Function RunCLElev(check As Integer(), erase_ As Boolean) As List(Of String)
        Return ShowAndAnswer(New frmCLElsv(), Sub(f)
                                                           Dim frm = DirectCast(f, frmCLElsv)
                                                           For Each i In check
                                                               ' Node(0) under each alignment is its first profile.
                                                               frm.AxisTree.Nodes(i).Nodes(0).Checked = True
                                                           Next
                                                           frm.chkErace.Checked = erase_
                                                           ' The messages the form shows are returned, so
                                                           ' callers can check warnings.
                                                           frm.cmdOK.PerformClick()
                                                       End Sub)
    End Function

    <Fact>
    Public Sub CLElev_TextRunsAlongTheRoad_TurnedToReadUpright()
        Prof(Road("EAST", 0, 0, 100, 0), "P", 0, 1, 100, 1)
        Prof(Road("NORTH", 0, 0, 0, 60), "P", 0, 1, 60, 1)
        Prof(Road("WEST", 100, 50, 0, 50), "P", 0, 1, 100, 1)
        RunCLElev({0, 1, 2}, False)
        ' Finds the one label at (x, y) and gives its rotation in whole degrees, wrapped below
        ' 360.
        Dim angle = Function(x As Double, y As Double) Texts("SEC-ELEV").Where(Function(t) Math.Abs(t.Position.X - x) < 0.000001 AndAlso Math.Abs(t.Position.Y - y) < 0.000001).Select(Function(t) Math.Round(t.Rotation * 180 / Math.PI) Mod 360).Single()
        ' EAST at station 40, 2 to its right (south), reads at 0°.
        Assert.Equal(0.0, angle(40, -2))
        ' NORTH at station 40, 2 to its right (east), reads at 90°.
        Assert.Equal(90.0, angle(2, 40))
        ' Westward text would read upside down (180): it is turned round; the label sits north of the road, to its right.
        Assert.Equal(0.0, angle(40, 52))
    End Sub

    <Fact>
    Public Sub CLElev_NothingTicked_SaysSo_EraseOptionReplacesOnlyThatAlignmentsLabels()
        Dim a1 = Road("A1", 0, 0, 100, 0)
        Prof(a1, "P1", 0, 10, 100, 30)
        Dim a2 = Road("A2", 0, 0, 0, 60)
        Prof(a2, "Q1", 0, 5, 60, 11)
        ' With no profile ticked, the form only warns and draws nothing.
        Assert.Equal({"Axis and profile not selected"}, RunCLElev({}, False))
        Assert.Empty(Texts("SEC-ELEV"))
        RunCLElev({0, 1}, False)
        ' Six labels for A1 and four for A2.
        Assert.Equal(10, Texts("SEC-ELEV").Count)
        ' The erase option clears the earlier A1 labels (by the alignment name in their extended data), not A2's.
        RunCLElev({0}, True)
        ' A1's six old labels go and six new ones come, so the total stays at 10.
        Assert.Equal(10, Texts("SEC-ELEV").Count)
        RunCLElev({0}, False)
        ' Without erase, another six are added on top.
        Assert.Equal(16, Texts("SEC-ELEV").Count)
    End Sub

    <Fact>
    Public Sub CLElev_StartOffTheInterval_LabelsFromTheFirstRoundStationOnTheRoad()
        Dim a = Road("LATE", 0, 0, 100, 0)
        ' The road now runs from station 1030 to 1130.
        DirectCast(a.GetObject(OpenMode.ForWrite), Alignment).StartingStation = 1030
        Prof(a, "P", 1030, 20, 1130, 30)
        RunCLElev({0}, False)
        ' 1020 lies before the start and is skipped; 1040 ... 1120 sit 10 ... 90 along, z = 20 + 0.1 (station - 1030).
        Dim labels = Texts("SEC-ELEV").OrderBy(Function(t) t.Position.X).ToList()
        ' Station 1140 lies past 1130 as well, so five labels remain at stations 1040 to 1120.
        Assert.Equal({10.0, 30.0, 50.0, 70.0, 90.0}, labels.Select(Function(t) Math.Round(t.Position.X, 6)))
        Assert.Equal({"21.00", "23.00", "25.00", "27.00", "29.00"}, labels.Select(Function(t) t.TextString))
    End Sub

    <Fact>
    Public Sub CLElev_TwoProfilesTickedWithErase_EveryProfileKeepsItsLabels()
        Dim a1 = Road("A1", 0, 0, 100, 0)
        Prof(a1, "P1", 0, 10, 100, 30)
        Prof(a1, "P2", 0, 50, 100, 50)
        ' Run twice with erase ticked as the form opens: the second run replaces the first's labels.
        For run = 1 To 2
            ShowAndDo(New frmCLElsv(), Sub(f)
                                           ' The erase box starts ticked.
                                           Assert.True(f.chkErace.Checked)
                                           ' Ticking the alignment node ticks both of its
                                           ' profiles.
                                           f.AxisTree.Nodes(0).Checked = True
                                           f.cmdOK.PerformClick()
                                       End Sub)
        Next
        ' Stations 0, 20, ..., 100: P1 = 10 + 0.2 s gives 10, 14, ..., 30; P2 is 50 at all six.
        Assert.Equal("10.00 14.00 18.00 22.00 26.00 30.00" & String.Concat(Enumerable.Repeat(" 50.00", 6)),
                     String.Join(" ", Texts("SEC-ELEV").Select(Function(x) x.TextString).OrderBy(Function(x) x)))
    End Sub

    ''' <summary>A TIN surface on the plane z = 100 + 0.1x + 0.05y over a 20-unit grid.</summary>
    Private Function Ground(name As String) As ObjectId
        Dim id = TinSurface.Create(Db, name)
        Dim pts As New Point3dCollection
        ' x runs from -20 to 120 and y from -20 to 80 (8 by 6 vertices), covering both roads with
        ' a margin. On a plane, every interpolated height is exact.
        For x = -20 To 120 Step 20
            For y = -20 To 80 Step 20
                pts.Add(New Point3d(x, y, 100 + 0.1 * x + 0.05 * y))
            Next
        Next
        DirectCast(id.GetObject(OpenMode.ForWrite), TinSurface).AddVertices(pts)
        Return id
    End Function

    Private Function Views() As List(Of ProfileView)
        Return ModelSpace(Of ProfileView)()
    End Function

    <Fact>
    Public Sub FastProfiles_SurfaceProfileAndStackedViewForEachCheckedAlignment()
        Dim a1 = Road("A1", 0, 0, 100, 0)
        ' A2 runs from (0,0) to (30,40), 50 long, then north to (30,60), 20 more, for 70 in all.
        Dim a2 = Road("A2", 0, 0, 30, 40, 30, 60)
        Ground("EG")
        ' Answers the prompt for where the first view goes.
        Answer("1000,2000")
        ShowAndDo(New frmFastProfiles(), Sub(f)
                                             Dim frm = DirectCast(f, frmFastProfiles)
                                             ' All alignments start checked, and the only surface
                                             ' is preselected.
                                             Assert.Equal({"A1", "A2"}, frm.lstBox1.CheckedItems.Cast(Of String)())
                                             Assert.Equal("EG", frm.ComboSurf.Text)
                                             frm.cmdOk.PerformClick()
                                         End Sub)
        Dim p1 = Profiles(a1).Single(), p2 = Profiles(a2).Single()
        ' The profile is named after the surface with a number appended.
        Assert.Equal("EG1", p1.Name)
        Assert.Equal(0, p1.StartingStation, 6) : Assert.Equal(100, p1.EndingStation, 6)
        For Each s In {0.0, 13.0, 55.5, 100.0}
            Assert.Equal(100 + 0.1 * s, p1.ElevationAt(s), 6)
        Next
        ' A2 turns north at station 50 (30, 40): the grade changes there.
        Assert.Equal(100 + 0.1 * 15 + 0.05 * 20, p2.ElevationAt(25), 6)
        ' Station 60 is 10 north of the bend, at (30,50): 100 + 3 + 2.5 = 105.5.
        Assert.Equal(100 + 0.1 * 30 + 0.05 * 50, p2.ElevationAt(60), 6)
        Dim v = Views().OrderBy(Function(x) x.Location.Y).ToList()
        Assert.Equal(2, v.Count)
        Assert.Equal(a1, v(0).AlignmentId)
        Assert.Equal(New Point3d(1000, 2000, 0), v(0).Location)
        ' The first view spans elevations 100 to 110 (ten times exaggerated: 100 high); the next sits 5% above it.
        Assert.Equal(New Point3d(1000, 2105, 0), v(1).Location)
        Assert.Equal(a2, v(1).AlignmentId)
    End Sub

    <Fact>
    Public Sub FastProfiles_NothingCheckedOrNoSurface_SaysSoAndMakesNothing()
        Road("A1", 0, 0, 100, 0)
        Dim msgs = ShowAndAnswer(New frmFastProfiles(), Sub(f)
                                                                     Dim frm = DirectCast(f, frmFastProfiles)
                                                                     ' All are checked but no surface exists yet, which
                                                                     ' gives the first warning.
                                                                     frm.cmdOk.PerformClick()
                                                                     ' After Button2 the next OK finds nothing checked,
                                                                     ' even though a surface now exists.
                                                                     frm.Button2.PerformClick()
                                                                     Ground("EG")
                                                                     frm.cmdOk.PerformClick()
                                                                 End Sub)
        Assert.Equal({"Select Surface first", "Nothing selected"}, msgs)
        Assert.Empty(Views())
        ' No profile and no view is left behind by either warning.
        Assert.Empty(Profiles(ModelSpace(Of Alignment)().Single().ObjectId))
    End Sub
    Private Function Poly3d(ParamArray xyz As Double()) As ObjectId
        Dim pts As New Point3dCollection
        ' Takes the values three at a time as X, Y, Z, so the count must be a multiple of 3.
        For i = 0 To xyz.Length - 1 Step 3
            pts.Add(New Point3d(xyz(i), xyz(i + 1), xyz(i + 2)))
        Next
        Return AddEntity(New Polyline3d(Poly3dType.SimplePoly, pts, False))
    End Function

    Private Shared Function PVIs(p As Profile) As List(Of Double())
        ' Each PVI becomes {station, elevation}.
        Return p.PVIs.Cast(Of ProfilePVI)().Select(Function(v) {v.Station, v.Elevation}).ToList()
    End Function

    <Fact>
    Public Sub PLine2Plof_Each3dPolylineBecomesAProfileOfItsStationsAndHeights()
        ' A second alignment, so choosing A1 in the combo matters.
        Road("B0", 0, 50, 10, 50)
        Dim a1 = Road("A1", 0, 0, 100, 0)
        ' X equals A1's station, so the vertices give stations 0, 40 and 100 with heights 10, 14
        ' and 8.
        Dim pl1 = Poly3d(0, 5, 10, 40, -3, 14, 100, 2, 8)
        ' Drawn backwards, with a last vertex beyond the alignment's end.
        Dim pl2 = Poly3d(90, 1, 20, 30, 1, 17, 10, -1, 15, 130, 0, 99)
        ' A 2D polyline, which is counted as selected but makes no profile.
        Dim flat = AddEntity(New Polyline2d(Poly2dType.SimplePoly, New Point3dCollection From {New Point3d(0, 0, 0), New Point3d(50, 0, 0)}, 0, False, 0, 0, Nothing))
        ' The handles answer the selection prompt in one line.
        Answer(Handle(pl1) & " " & Handle(pl2) & " " & Handle(flat))
        ShowAndAnswer(New frmPLine2Plof(), Sub(f)
                                           Dim frm = DirectCast(f, frmPLine2Plof)
                                           frm.comboAxis.SelectedItem = "A1"
                                           frm.cmdSelect.PerformClick()
                                           Assert.Equal("Selected :3 polylines", frm.lblSelected.Text)
                                           frm.cmdOK.PerformClick()
                                       End Sub)
        Dim ps = Profiles(a1)
        ' Each profile is named after its polyline's handle.
        Assert.Equal({Handle(pl1), Handle(pl2)}, ps.Select(Function(p) p.Name))
        Assert.Equal({({0.0, 10.0}), ({40.0, 14.0}), ({100.0, 8.0})}, PVIs(ps(0)))
        ' The PVIs come out in ascending station order, and the vertex at x = 130, past A1's end
        ' at 100, is left out.
        Assert.Equal({({10.0, 15.0}), ({30.0, 17.0}), ({90.0, 20.0})}, PVIs(ps(1)))
        ' Halfway from station 0 (10) to 40 (14): 10 + 4·20/40 = 12.
        Assert.Equal(12.0, ps(0).ElevationAt(20), 9)
    End Sub

    <Fact>
    Public Sub PLine2Plof_NoSelection_SaysSoAndMakesNoProfile()
        Dim a1 = Road("A1", 0, 0, 100, 0)
        Dim msgs = ShowAndAnswer(New frmPLine2Plof(), Sub(f)
                                                                   Dim frm = DirectCast(f, frmPLine2Plof)
                                                                   frm.cmdOK.PerformClick()
                                                               End Sub)
        ' OK without a selection only warns.
        Assert.Equal({"Select 3d Polylines first"}, msgs)
        Assert.Empty(Profiles(a1))
    End Sub
    <Fact>
    Public Sub PLine2Plof_CancelledSelection_ShowsTheFormAgain_NextSelectionWorks()
        Road("A1", 0, 0, 100, 0)
        Dim pl = Poly3d(0, 5, 10, 100, 2, 8)
        ' The first pick is cancelled (empty answer), the second picks the polyline.
        Answer("", Handle(pl))
        ShowAndDo(New frmPLine2Plof(), Sub(f)
                                           f.cmdSelect.PerformClick()
                                           Assert.True(f.Visible)
                                           Assert.Equal("Selected :0 polylines", f.lblSelected.Text)
                                           f.cmdSelect.PerformClick()
                                           Assert.Equal("Selected :1 polylines", f.lblSelected.Text)
                                       End Sub)
    End Sub

    Private Function Marks(Of T As Autodesk.AutoCAD.DatabaseServices.Entity)() As List(Of T)
        ' All junction marks are found by their layer.
        Return ModelSpace(Of T)().Where(Function(e) e.Layer = "C-ROAD-JUNCTION").ToList()
    End Function

    Private Shared Function FlagName(b As BlockReference) As String
        ' The flag's attribute with this tag holds the name of the other road.
        Return b.AttributeCollection.Cast(Of ObjectId)().Select(Function(i) DirectCast(i.GetObject(OpenMode.ForRead), AttributeReference)).Single(Function(a) a.Tag = "FlagReferenceName").TextString
    End Function

    ''' <summary>A1 runs east, A2 north through A1's station 40 (A2's station 50); each has a view.</summary>
    Private Sub CrossingRoads()
        Dim a1 = Road("A1", 0, 0, 100, 0)
        Prof(a1, "P1", 0, 10, 100, 30)
        ' Runs north 100 long and crosses A1 at (40,0): A1's station 40 and A2's station 50.
        Dim a2 = Road("A2", 40, -50, 40, 50)
        ' Q1 from 5 to 15 is 10 at station 50, and Q2 is flat at 7.
        Prof(a2, "Q1", 0, 5, 100, 15)
        Prof(a2, "Q2", 0, 7, 100, 7)
        ' Each alignment gets one view, far from the roads, so marks are easy to tell apart.
        ProfileView.Create(a1, New Point3d(0, 1000, 0))
        ProfileView.Create(a2, New Point3d(500, 1000, 0))
    End Sub

    <Fact>
    Public Sub Junctions_MarkCrossingRoadsElevationsAndAFlagInEachOthersViews()
        CrossingRoads()
        Call New clsAlignmentJunctions().DrawJunctions()
        ' A1's view (elevations from 10, ten to one): Q1 = 10 and Q2 = 7 at A2's station 50, drawn at A1's 40.
        Dim txt = Marks(Of DBText)().ToDictionary(Function(x) x.TextString, Function(x) x.Position)
        ' In A1's view, the elevation text sits 5 right of station 40 and 1 above its elevation
        ' line. 10 maps to y 1000, and 7 maps to 1000 - 3·10 = 970.
        Assert.Equal(New Point3d(45, 1001, 0), txt("10.00"))
        ' The profile's name goes 5 left of the crossing, on the same line as its elevation.
        Assert.Equal(New Point3d(35, 1001, 0), txt("Q1"))
        Assert.Equal(New Point3d(45, 971, 0), txt("7.00"))
        Assert.Equal(New Point3d(35, 971, 0), txt("Q2"))
        ' A2's view (elevations from 5): P1 = 18 at A1's station 40, drawn at A2's 50.
        Assert.Equal(New Point3d(555, 1131, 0), txt("18.00"))
        Assert.Equal(New Point3d(545, 1131, 0), txt("P1"))
        ' Three crossing profiles, each with an elevation and a name.
        Assert.Equal(6, txt.Count)
        ' Flags on a line from the lowest to the highest of both roads' elevations (7 to 18), named after the other road.
        Dim flags = Marks(Of BlockReference)().OrderBy(Function(b) b.Position.X).ToList()
        ' Flags sit at the top of their lines: elevation 18 maps to 1080 in A1's view and 1130 in
        ' A2's.
        Assert.Equal({New Point3d(40, 1080, 0), New Point3d(550, 1130, 0)}, flags.Select(Function(b) b.Position))
        Assert.Equal({"A2", "A1"}, flags.Select(AddressOf FlagName))
        Dim lines = Marks(Of Line)()
        ' In A1's view, elevation 7 maps to 970 and 18 maps to 1080.
        Assert.Contains(lines, Function(l) l.StartPoint = New Point3d(40, 970, 0) AndAlso l.EndPoint = New Point3d(40, 1080, 0))
        ' In A2's view, elevation 7 maps to 1000 + 2·10 = 1020.
        Assert.Contains(lines, Function(l) l.StartPoint = New Point3d(550, 1020, 0) AndAlso l.EndPoint = New Point3d(550, 1130, 0))
        ' Eleven lines in all on the junction layer, two of them the flag lines checked above.
        Assert.Equal(3 * 3 + 2, lines.Count)
    End Sub

    <Fact>
    Public Sub Junctions_RerunReplacesMarks_ViewsNotCoveringTheCrossingGetNone()
        CrossingRoads()
        Dim a1 = ModelSpace(Of Alignment)().First().ObjectId
        ' A third A1 view, at y 3000, whose range starts at station 60, past the crossing at 40.
        Dim late = DirectCast(ProfileView.Create(a1, New Point3d(0, 3000, 0)).GetObject(OpenMode.ForWrite), ProfileView)
        late.StationStart = 60
        Dim junctions As New clsAlignmentJunctions
        junctions.DrawJunctions()
        junctions.DrawJunctions()
        ' Running twice leaves the same two flags, so the second run replaced the first run's
        ' marks.
        Assert.Equal(2, Marks(Of BlockReference)().Count)
        Assert.Equal(6, Marks(Of DBText)().Count)
        ' Every line lies below y 2000, so the late view got none.
        Assert.All(Marks(Of Line)(), Sub(l) Assert.True(l.StartPoint.Y < 2000))
        ' The flag block is defined once.
        Assert.True(DirectCast(Db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable).Has("RDVFLAG"))
    End Sub
    <Fact>
    Public Sub Junctions_RoadCrossingTwice_EachFlagLineSpansOnlyItsCrossing()
        Dim ra = Road("R-A", 0, 0, 200, 0)
        Prof(ra, "PA", 0, 20, 200, 20)
        ' Z zigzags from (40,-50) up to (70,50) and back down to (100,-50), crossing R-A twice.
        Dim z = Road("Z", 40, -50, 70, 50, 100, -50)
        ' Z's legs are 104.4 long: it crosses R-A at its stations 52.2 (55,0) and 156.6 (85,0), where Z is 10 and 30.
        Prof(z, "PZ", 0, 10, 60, 10, 150, 30, 200, 30)
        ProfileView.Create(ra, New Point3d(0, 1000, 0))
        ProfileView.Create(z, New Point3d(500, 1000, 0))
        Call New clsAlignmentJunctions().DrawJunctions()
        ' R-A's view (from 20, ten to one): at 55 from 10 to R-A's 20 (y 900-1000); at 85 from 20 to 30 (y 1000-1100).
        Dim lines = Marks(Of Line)()
        ' IsEqualTo allows a tolerance, since the crossing stations come from the irrational leg
        ' length √(30² + 100²).
        Assert.Contains(lines, Function(l) l.StartPoint.IsEqualTo(New Point3d(55, 900, 0)) AndAlso l.EndPoint.IsEqualTo(New Point3d(55, 1000, 0)))
        Assert.Contains(lines, Function(l) l.StartPoint.IsEqualTo(New Point3d(85, 1000, 0)) AndAlso l.EndPoint.IsEqualTo(New Point3d(85, 1100, 0)))
    End Sub
End Class
