Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices

''' <summary>Cross-section labels and objects projected onto section views.</summary>
Public Class SectionTests
    Inherits DrawingTest

    ''' <summary>
    ''' Set only by Site, so Site must run before View, MakeCorridor or anything else that reads
    ''' them; alId is the alignment that the sample lines, profile, corridor and profile view use,
    ''' and groupId is the sample line group that View adds to.
    ''' </summary>
    Private alId, profId, surfId, groupId As ObjectId

    ''' <summary>Ground z = 100 + 0.1x + 0.05y; alignment (0,0)-(100,0); profile 100 at 0 to 110 at 100.</summary>
    Private Sub Site()
        ' The nine vertices on x -10, 50, 110 and y -40, 0, 40 all lie on one plane, so the TIN
        ' gives exactly z = 100 + 0.1x + 0.05y anywhere inside it. The tests can therefore
        ' recompute expected elevations from the formula, and the grid covers every sample line
        ' used (x 25 to 75, y -20 to 20).
        surfId = TinSurface.Create(Db, "EG")
        Dim s = DirectCast(surfId.GetObject(OpenMode.ForWrite), TinSurface)
        Dim pts As New Point3dCollection
        For Each x In {-10.0, 50.0, 110.0}
            For Each y In {-40.0, 0.0, 40.0}
                ' For example (50, 40) gets 100 + 5 + 2 = 107.
                pts.Add(New Point3d(x, y, 100 + 0.1 * x + 0.05 * y))
            Next
        Next
        s.AddVertices(pts)
        ' The alignment runs east from the origin, so its station equals x and points north of it
        ' get negative offsets, as the tests use them (y = 10 is offset -10).
        Dim pl = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)))
        alId = Alignment.Create(Civil, New PolylineOptions With {.PlineId = pl}, "A1", ObjectId.Null, ObjectId.Null, ObjectId.Null, ObjectId.Null)
        ' FG rises 0.1 per unit of station, the same as the ground along the centre line: station
        ' 25 is 102.5 and station 75 is 107.5.
        profId = Prof(alId, "FG", 0, 100, 100, 110).ObjectId
        groupId = SampleLineGroup.Create("SLG", alId)
        Dim g = DirectCast(groupId.GetObject(OpenMode.ForWrite), SampleLineGroup)
        ' First throws if the group lists no source for surfId.
        g.GetSectionSources().First(Function(src) src.SourceId = surfId).IsSampled = True
    End Sub

    ''' <summary>A sample line across the alignment at x (left end north) and its section view at (vx, 500).</summary>
    Private Function View(x As Double, vx As Double) As ObjectId
        ' The line runs from offset -20 to 20 across the alignment, so each view spans 40. Names
        ' carry x, so each x can be used only once per test.
        Dim sl = SampleLine.Create("SL" & x, groupId, New Point2dCollection({New Point2d(x, 20), New Point2d(x, -20)}))
        Return SectionView.Create("SV" & x, sl, New Point3d(vx, 500, 0))
    End Function

    ''' <summary>
    ''' Opens the view for read only; the tests use it to turn an offset and elevation into the
    ''' drawing coordinates they expect.
    ''' </summary>
    Private Function Sv(id As ObjectId) As SectionView
        Return DirectCast(id.GetObject(OpenMode.ForRead), SectionView)
    End Function

    ' ---- SYVIREX_Objects2Sections ----

    Private Sub Crossings()
        ' OTHER is never checked, so its line at y = 5 must add no marker; the marker counts below
        ' rely on that.
        AcadUtilsFunctions.CreateLayer("PIPE") : AcadUtilsFunctions.CreateLayer("CABLE") : AcadUtilsFunctions.CreateLayer("OTHER")
        ' Each line runs from x 10 to 90, so it crosses the sample lines at x 30 and 60 at its own
        ' y.
        AddEntity(New Line(New Point3d(10, 10, 0), New Point3d(90, 10, 0)) With {.Layer = "PIPE"})
        AddEntity(New Line(New Point3d(10, -8, 0), New Point3d(90, -8, 0)) With {.Layer = "CABLE"})
        AddEntity(New Line(New Point3d(10, 5, 0), New Point3d(90, 5, 0)) With {.Layer = "OTHER"})
    End Sub

    ''' <summary>
    ''' Every list item whose text is in layers is checked and every other one unchecked, so the
    ''' form's starting checks do not matter. The answers are queued before the form opens, for the
    ''' view pick made after OK.
    ''' </summary>
    Private Sub RunObj2Sections(layers As String(), offsetText As String, ParamArray answers As String())
        Answer(answers)
        ShowAndDo(New frmObj2Sections, Sub(f)
                                           Dim frm = DirectCast(f, frmObj2Sections)
                                           frm.TabControl1.SelectedTab = frm.TabPage_Section
                                           For i = 0 To frm.lstLayers.Items.Count - 1
                                               frm.lstLayers.SetItemChecked(i, layers.Contains(frm.lstLayers.Items(i).ToString()))
                                           Next
                                           frm.tb_Offset_Section.Text = offsetText
                                           frm.cdmOK.PerformClick()
                                       End Sub)
    End Sub

    <Fact>
    Public Sub Objects2Sections_MarksCrossingsAtSurfaceElevationPlusOffset()
        Site() : Crossings()
        Dim v1 = View(30, 0), v2 = View(60, 100)
        ' Both views are picked in one answer, their handles separated by a space.
        RunObj2Sections({"PIPE", "CABLE"}, "0.5", Handle(v1) & " " & Handle(v2))
        Dim blocks = ModelSpace(Of BlockReference)()
        ' Two checked layers times two views; the OTHER line adds nothing.
        Assert.Equal(4, blocks.Count)
        ' Offsets along the line: PIPE at y=10 is 10 left of the alignment, CABLE at y=-8 is 8 right.
        For Each c In {New With {.V = v1, .X = 30.0}, New With {.V = v2, .X = 60.0}}
            For Each o In {New With {.Off = -10.0, .Y = 10.0, .L = "PIPE"}, New With {.Off = 8.0, .Y = -8.0, .L = "CABLE"}}
                Dim x, y As Double
                ' The expected elevation is the ground at the crossing plus the 0.5 offset: PIPE
                ' at x = 30 gives 100 + 3 + 0.5 + 0.5 = 104.0, and CABLE at x = 60 gives 100 + 6 -
                ' 0.4 + 0.5 = 106.1.
                Sv(c.V).FindXYAtOffsetAndElevation(o.Off, 100 + 0.1 * c.X + 0.05 * o.Y + 0.5, x, y)
                ' Single also rules out a second marker of the same layer within 1e-6 of the
                ' point.
                Assert.Single(blocks, Function(b) b.Layer = o.L AndAlso b.Position.DistanceTo(New Point3d(x, y, 0)) < 0.000001)
            Next
        Next
        Dim texts = ModelSpace(Of DBText)()
        ' Each marker gets one text naming its layer; sorting makes the check independent of
        ' drawing order.
        Assert.Equal({"CABLE", "CABLE", "PIPE", "PIPE"}, texts.Select(Function(t) t.TextString).OrderBy(Function(s) s).ToArray())
        ' View at x=30 spans offsets -20..20, elevations 102..104 drawn from (0,500).
        Dim sx, sy As Double
        ' Offset -10 is 10 from the left edge and elevation 104 is 2 above the bottom, so x = 10
        ' and y = 502 mean both axes are drawn at scale 1.
        Sv(v1).FindXYAtOffsetAndElevation(-10, 104, sx, sy)
        Assert.Equal(10, sx, 9) : Assert.Equal(502, sy, 9)
    End Sub

    <Fact>
    Public Sub Objects2Sections_RerunErasesOnlyThatLayersMarkers_UserElevation()
        Site() : Crossings()
        Dim v1 = View(30, 0)
        ' The first run marks both layers at ground elevation with no offset; the second run below
        ' redoes PIPE only.
        RunObj2Sections({"PIPE", "CABLE"}, "0", Handle(v1))
        Answer(Handle(v1))
        ShowAndDo(New frmObj2Sections, Sub(f)
                                           Dim frm = DirectCast(f, frmObj2Sections)
                                           frm.TabControl1.SelectedTab = frm.TabPage_Section
                                           ' Only PIPE is checked here. The CABLE check below
                                           ' expects CABLE to keep its first-run marker, so the
                                           ' list must not open with CABLE checked.
                                           frm.lstLayers.SetItemChecked(frm.lstLayers.Items.IndexOf("PIPE"), True)
                                           frm.chkUserElevationSection.Checked = True
                                           ' Checking the user elevation must leave the
                                           ' surface-elevation option cleared.
                                           Assert.False(frm.chkUseSectionSurfaceElev.Checked)
                                           frm.tb_UserElevationSection.Text = "103.25"
                                           frm.cdmOK.PerformClick()
                                       End Sub)
        Dim blocks = ModelSpace(Of BlockReference)()
        ' Two, not three: the first PIPE marker is erased before the new one is drawn, while
        ' CABLE's marker stays.
        Assert.Equal(2, blocks.Count)
        Dim x, y As Double
        Sv(v1).FindXYAtOffsetAndElevation(-10, 103.25, x, y)
        Assert.Single(blocks, Function(b) b.Layer = "PIPE" AndAlso b.Position.DistanceTo(New Point3d(x, y, 0)) < 0.000001)
        ' CABLE keeps its first-run spot: the ground at x = 30, y = -8 is 100 + 3 - 0.4 = 102.6,
        ' with offset 0.
        Sv(v1).FindXYAtOffsetAndElevation(8, 103 - 0.4, x, y)
        Assert.Single(blocks, Function(b) b.Layer = "CABLE" AndAlso b.Position.DistanceTo(New Point3d(x, y, 0)) < 0.000001)
    End Sub

    <Fact>
    Public Sub Objects2Sections_NoLayerOrNoViewDrawsNothing()
        Site() : Crossings()
        Dim v1 = View(30, 0)
        Dim frm As New frmObj2Sections
        ShowAndAnswer(frm, Sub(f)
                               frm.TabControl1.SelectedTab = frm.TabPage_Section
                               ' After cmdUnsel no layer is checked, so OK must refuse and keep
                               ' the form open.
                               frm.cmdUnsel.PerformClick()
                               frm.cdmOK.PerformClick()
                               Assert.True(frm.Visible)
                           End Sub)
        ' The message box ("Select layer(s) before") carries the form's title, and the form stays open.
        Assert.Equal({frm.Text}, MessageTitles)
        ' An empty answer picks no view, so nothing is drawn even with PIPE checked.
        RunObj2Sections({"PIPE"}, "0", "")
        Assert.Empty(ModelSpace(Of BlockReference)())
    End Sub

    <Fact>
    Public Sub Objects2Sections_ToProfileView_AtCrossingHeightOrProfilePlusOffset()
        Site()
        AcadUtilsFunctions.CreateLayer("PIPE")
        ' Each 3D line crosses the alignment (y = 0) halfway along, so the PIPE crossing is at z
        ' 96 at station 40 and at z 91 at station 70.
        AddEntity(New Line(New Point3d(40, -10, 95), New Point3d(40, 10, 97)) With {.Layer = "PIPE"})
        AddEntity(New Line(New Point3d(70, -10, 90), New Point3d(70, 10, 92)) With {.Layer = "PIPE"})
        Dim pv = ProfileView.Create(alId, New Point3d(0, 800, 0))
        ' Both runs type offset 1. The first run's expected heights (96, 91) show that the offset
        ' is not added when the profile option is off.
        Dim run = Sub(useProfile As Boolean)
                      Answer(Handle(pv))
                      ShowAndDo(New frmObj2Sections, Sub(f)
                                                         Dim frm = DirectCast(f, frmObj2Sections)
                                                         frm.lstLayers.SetItemChecked(frm.lstLayers.Items.IndexOf("PIPE"), True)
                                                         frm.chkProfileElevation.Checked = useProfile
                                                         frm.tb_Offset_Profile.Text = "1"
                                                         frm.cmd2Profile.PerformClick()
                                                     End Sub)
                  End Sub
        ' Maps a station and elevation to the profile view's drawing coordinates, for comparison
        ' with block positions.
        Dim at = Function(sta As Double, elev As Double)
                     Dim x, y As Double
                     DirectCast(pv.GetObject(OpenMode.ForRead), ProfileView).FindXYAtStationAndElevation(sta, elev, x, y)
                     Return New Point3d(x, y, 0)
                 End Function
        ' Neither option: the height where each object crosses the alignment.
        run(False)
        ' Sorted by X so the station 40 marker comes first whatever the drawing order.
        Assert.Equal({at(40, 96), at(70, 91)}, ModelSpace(Of BlockReference)().Select(Function(b) b.Position).OrderBy(Function(p) p.X).ToArray())
        ' Profile FG (100 to 110) plus 1; the earlier markers are erased.
        run(True)
        ' FG is 104 at station 40 and 107 at station 70, plus 1 gives 105 and 108. The array holds
        ' exactly two points, so the first run's markers are gone.
        Assert.Equal({at(40, 105), at(70, 108)}, ModelSpace(Of BlockReference)().Select(Function(b) b.Position).OrderBy(Function(p) p.X).ToArray())
    End Sub

    ' ---- SYVIREX_CrossSectionLabels ----

    ''' <summary>A corridor on A1/FG applying, every 25, lanes 3.5 wide at -2% coded Top and a datum 8 wide 0.5 below.</summary>
    Private Sub MakeCorridor(ParamArray extra As Link())
        ' BasicLane is imported only as a carrier; the links added below, in (offset, height from
        ' baseline), give each applied section its shape.
        Dim sa = Civil.SubassemblyCollection.ImportStockSubassembly("Lanes", "BasicLane", Point3d.Origin)
        Dim lanes = DirectCast(sa.GetObject(OpenMode.ForWrite), Subassembly)
        Dim left As New Link, right As New Link, datum As New Link
        ' Each lane is 3.5 wide and drops 0.07, a -2% grade. The right lane's code is upper-case
        ' TOP, and the test that expects two 3.50 spans and two 2% grades needs it to count as a
        ' top link too.
        left.Codes.Add("Top") : left.Points.Add(New Point2d(-3.5, -0.07)) : left.Points.Add(New Point2d(0, 0))
        right.Codes.Add("TOP") : right.Points.Add(New Point2d(0, 0)) : right.Points.Add(New Point2d(3.5, -0.07))
        ' The datum spans offsets -4 to 4 at 0.5 below the baseline, giving one 8.00 span and two
        ' elevations.
        datum.Codes.Add("Datum") : datum.Points.Add(New Point2d(-4, -0.5)) : datum.Points.Add(New Point2d(4, -0.5))
        ' Extra links from the caller follow the three fixed ones.
        lanes.Links.AddRange({left, right, datum}) : lanes.Links.AddRange(extra)
        Dim asm = Civil.AssemblyCollection.Add("Road", Point3d.Origin)
        DirectCast(asm.GetObject(OpenMode.ForWrite), Assembly).AddSubassembly(sa)
        Dim c = DirectCast(Civil.CorridorCollection.Add("C1").GetObject(OpenMode.ForWrite), Corridor)
        ' The region covers stations 0 to 100. With sections applied every 25, stations 25, 50 and
        ' 75 have sections and station 40 has none.
        c.Baselines.Add("BL", alId, profId).BaselineRegions.Add("R", asm, 0, 100)
    End Sub

    ''' <summary>A link coded Top from a to b (offset, height below the baseline).</summary>
    Private Shared Function TopLink(a As Point2d, b As Point2d) As Link
        ' Coded Top so the added piece joins the top band with the lanes.
        Dim l As New Link
        l.Codes.Add("Top") : l.Points.Add(a) : l.Points.Add(b)
        Return l
    End Function

    ''' <summary>As the command: pick the views, type the scale, draw at scale/1000.</summary>
    Private Function Labels(ParamArray answers As String()) As Integer
        ' The answers feed the selection prompt first and then the scale prompt.
        Answer(answers)
        Dim ed = acd.ed()
        Dim sel = ed.GetSelection(New PromptSelectionOptions With {.MessageForAdding = "Select Section View objects to annotation: "})
        ' An empty answer fails the selection, and -1 marks that nothing ran.
        If sel.Status <> PromptStatus.OK Then Return -1
        Dim pdr = ed.GetDouble(New PromptDoubleOptions("Annotation scale (100,200,...) :"))
        ' Scale 200 gives dScale 0.2. The tests expect text height 0.38 at 200 and 0.95 at 500,
        ' which is 1.9 × dScale.
        Dim a As New clsCrossSectionAnnotation With {.dScale = pdr.Value * 0.001, .oSelSet = sel.Value}
        Return a.DrawAnnotation()
    End Function

    Private Function TextsOf(view As ObjectId) As List(Of DBText)
        ' XData item 0 is the registered application name, so item 1 holds the handle of the view
        ' a label belongs to; texts without XData are skipped.
        Return ModelSpace(Of DBText)().Where(Function(t) t.XData IsNot Nothing AndAlso t.XData.AsArray()(1).Value.ToString() = Handle(view)).ToList()
    End Function

    <Fact>
    Public Sub CrossSectionLabels_LabelDistancesElevationsAndGradesPerView()
        Site() : MakeCorridor()
        Dim v25 = View(25, 0), v75 = View(75, 100)
        ' Two views selected, two counted.
        Assert.Equal(2, Labels(Handle(v25) & " " & Handle(v75), "200"))
        ' Z is FG at the view's station: 100 + 0.1 × 25 = 102.5 and 100 + 0.1 × 75 = 107.5.
        For Each c In {New With {.V = v25, .Z = 102.5}, New With {.V = v75, .Z = 107.5}}
            Dim s = TextsOf(c.V).Select(Function(t) t.TextString).ToList()
            ' Top band: two 3.50 spans, the three top points' elevations, two -2% grades; datum: one 8.00 span, two elevations.
            Assert.Equal(2, s.Where(Function(x) x = "3.50").Count())
            Assert.Equal(1, s.Where(Function(x) x = "8.00").Count())
            ' The baseline point appears once, the two lane edges at Z - 0.07 (102.43 at station
            ' 25), and the datum ends at Z - 0.5.
            Assert.Equal(1, s.Where(Function(x) x = c.Z.ToString("0.00")).Count())
            Assert.Equal(2, s.Where(Function(x) x = (c.Z - 0.07).ToString("0.00")).Count())
            Assert.Equal(2, s.Where(Function(x) x = (c.Z - 0.5).ToString("0.00")).Count())
            ' Grades are written without sign, as 2.00% for the falling lanes.
            Assert.Equal(2, s.Where(Function(x) x = (2.0).ToString("0.00") & "%").Count())
            ' Scale 200 gives height 0.38 for every label of the view.
            Assert.All(TextsOf(c.V), Sub(t) Assert.Equal(0.38, t.Height, 9))
        Next
        ' Two blocks per view, one for each of the 2% grades.
        Assert.Equal(4, ModelSpace(Of BlockReference)().Count)
        ' Top and datum labels go to separate layers.
        Assert.Contains(ModelSpace(Of DBText)(), Function(t) t.Layer = "SECANNOT-TOP")
        Assert.Contains(ModelSpace(Of DBText)(), Function(t) t.Layer = "SECANNOT-DATUM")
    End Sub

    <Fact>
    Public Sub CrossSectionLabels_GradesOver10PercentAsRatiosWithoutArrow()
        Site()
        ' Daylight 1 down over 2 on the left (50%) and 1 down over 0.5 on the right (200%).
        MakeCorridor(TopLink(New Point2d(-5.5, -1.07), New Point2d(-3.5, -0.07)), TopLink(New Point2d(3.5, -0.07), New Point2d(4, -1.07)))
        Dim v = View(50, 0)
        Assert.Equal(1, Labels(Handle(v), "100"))
        Dim s = TextsOf(v).Select(Function(t) t.TextString).ToList()
        Assert.Contains("1:2", s) : Assert.Contains("2:1", s)
        Assert.Equal(2, s.Where(Function(x) x = (2.0).ToString("0.00") & "%").Count())
        ' Only the two lane grades get blocks; the ratio slopes get none.
        Assert.Equal(2, ModelSpace(Of BlockReference)().Count)
    End Sub

    <Fact>
    Public Sub CrossSectionLabels_ElevationsStandAtTheirPoints_WideRightSideInAViewLeftOfTheOrigin()
        Site()
        ' Right of the lanes: a platform 100 wide at -1%, then a 1:2 daylight.
        MakeCorridor(TopLink(New Point2d(3.5, -0.07), New Point2d(103.5, -1.07)), TopLink(New Point2d(103.5, -1.07), New Point2d(105.5, -2.07)))
        Dim v = View(50, -300)
        Assert.Equal(1, Labels(Handle(v), "200"))
        Dim x0, y0 As Double
        ' x0 is the drawing X of offset 0, so subtracting it turns label positions into offsets
        ' wherever the view sits.
        Sv(v).FindXYAtOffsetAndElevation(0, 0, x0, y0)
        ' The upright elevation labels of a band, as offsets from the baseline in the view.
        Dim offsets = Function(layer As String) ModelSpace(Of DBText)().Where(Function(t) t.Layer = layer AndAlso Math.Abs(t.Rotation - Math.PI / 2) < 0.000000001).Select(Function(t) Math.Round(t.AlignmentPoint.X - x0, 3)).OrderBy(Function(o) o).ToArray()
        ' Points 2 to 3.5 apart and more: every top elevation stands at its own point.
        Assert.Equal({-3.5, 0.0, 3.5, 103.5, 105.5}, offsets("SECANNOT-TOP"))
        ' The datum runs from -4 to 4: its two elevations stay over it.
        Assert.Equal(2, offsets("SECANNOT-DATUM").Length)
        ' Both datum elevations must lie between its ends at -4 and 4.
        Assert.All(offsets("SECANNOT-DATUM"), Sub(o) Assert.InRange(o, -4.0, 4.0))
    End Sub

    <Fact>
    Public Sub CrossSectionLabels_RerunReplacesAndOffStationOrOtherObjectsAreSkipped()
        Site() : MakeCorridor()
        Dim v25 = View(25, 0), v40 = View(40, 100)
        Dim other = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(1, 1, 0)))
        ' The plain line is not a section view and is not counted, so the result is one.
        Assert.Equal(1, Labels(Handle(v25) & " " & Handle(other), "200"))
        ' The entity count after the first run, to compare with the count after the rerun.
        Dim n = ModelSpace(Of Autodesk.AutoCAD.DatabaseServices.Entity)().Count
        ' Station 40 has no applied assembly (corridor every 25): counted, nothing drawn.
        Assert.Equal(2, Labels(Handle(v25) & " " & Handle(v40), "500"))
        ' The count is the same: v25's labels are replaced one for one at the new scale, and v40
        ' adds none.
        Assert.Equal(n, ModelSpace(Of Autodesk.AutoCAD.DatabaseServices.Entity)().Count)
        Assert.Empty(TextsOf(v40))
        ' Scale 500 gives 0.95 = 1.9 × 0.5, which shows the rerun labels replaced the 0.38 ones.
        Assert.All(TextsOf(v25), Sub(t) Assert.Equal(0.95, t.Height, 9))
        ' An empty answer fails the selection, giving -1.
        Assert.Equal(-1, Labels(""))
        ' A new object with no selection set is expected to draw nothing and return 0.
        Assert.Equal(0, New clsCrossSectionAnnotation().DrawAnnotation())
    End Sub
End Class
