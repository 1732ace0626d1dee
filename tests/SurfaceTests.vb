Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices

''' <summary>Surface boundaries, elevation labels at surface points, points against a surface.</summary>
Public Class SurfaceTests
    Inherits DrawingTest

    ''' <summary>A TIN surface on a 5 m grid over 0..20 in X and Y, with z = 100 + x / 10.</summary>
    Private Function Ground(name As String) As TinSurface
        ' i runs over a 5 × 5 grid with x = (i Mod 5) × 5, y = (i \ 5) × 5 and z = 100 + x / 10,
        ' so i = 7 is (10, 5, 101). All points lie on one plane, so the TIN gives 100 + x / 10
        ' exactly anywhere inside 0..20.
        Dim pts As New Point3dCollection
        For i = 0 To 24
            pts.Add(New Point3d((i Mod 5) * 5, (i \ 5) * 5, 100 + (i Mod 5) * 0.5))
        Next
        Return TinFrom(name, pts)
    End Function
    Private Function TinFrom(name As String, pts As Point3dCollection) As TinSurface
        ' The surface is returned as opened here, for write, so tests can read its boundaries and
        ' elevations after the forms act.
        Dim s = DirectCast(TinSurface.Create(Db, name).GetObject(OpenMode.ForWrite), TinSurface)
        s.AddVertices(pts)
        Return s
    End Function
    Private Function Square(x0 As Double, y0 As Double, x1 As Double, y1 As Double, Optional layer As String = "0") As ObjectId
        ' Closed, with four vertices and no bulges, so it is an axis-aligned rectangle from (x0,
        ' y0) to (x1, y1).
        Dim p As New Polyline With {.Closed = True, .Layer = layer}
        For Each v In {New Point2d(x0, y0), New Point2d(x1, y0), New Point2d(x1, y1), New Point2d(x0, y1)}
            p.AddVertexAt(p.NumberOfVertices, v, 0, 0, 0)
        Next
        Return AddEntity(p)
    End Function
    ''' <summary>Whether the surface answers an elevation at (x, y).</summary>
    Private Shared Function Covers(s As Surface, x As Double, y As Double) As Boolean
        ' FindElevationAtXY throws PointNotOnEntityException where the surface gives no elevation,
        ' both outside it and inside a hide boundary; any other exception passes through.
        Try
            s.FindElevationAtXY(x, y)
            Return True
        Catch ex As PointNotOnEntityException
            Return False
        End Try
    End Function
    Private Shared Function Closes(f As Form, button As Button) As Boolean
        ' True only if clicking raised FormClosing before PerformClick returned; the handler stays
        ' attached to the form.
        Dim closed = False
        AddHandler f.FormClosing, Sub() closed = True
        button.PerformClick()
        Return closed
    End Function

    <Fact>
    Public Sub SurfaceBou_HidesTheAreaOfThePickedPolyline()
        Dim s = Ground("EG")
        ' The picked polyline is a 10 × 10 square in the middle of the grid.
        Answer(Handle(Square(5, 5, 15, 15)))
        ShowAndDo(New frmSurfaceBou, Sub(f)
                                         Dim frm = DirectCast(f, frmSurfaceBou)
                                         ' The form is expected to open with the drawing's only
                                         ' surface preselected.
                                         Assert.Equal("EG", frm.comboGround.Text)
                                         Assert.True(Closes(f, frm.Command1))
                                     End Sub)
        Assert.Equal(SurfaceBoundaryType.Hide, s.BoundariesDefinition(0).BoundaryType)
        Assert.False(Covers(s, 10, 10))
        ' Outside the hole the elevations are unchanged: 100 + 2 / 10 = 100.2 and 100 + 18 / 10 =
        ' 101.8.
        Assert.Equal(100.2, s.FindElevationAtXY(2, 2), 6)
        Assert.Equal(101.8, s.FindElevationAtXY(18, 10), 6)
    End Sub

    <Fact>
    Public Sub SurfaceBou_ByLayerTakesItsPolylines_RemovesEarlierBoundaries_ShowReopens()
        Dim s = Ground("EG")
        ' A hide boundary is already on the surface; chkRemove below must clear it, which the
        ' Covers(15, 5) check confirms.
        Dim old As New Point3dCollection({New Point3d(12, 2, 0), New Point3d(18, 2, 0), New Point3d(18, 8, 0), New Point3d(12, 8, 0)})
        s.BoundariesDefinition.AddBoundaries(old, 0.01, SurfaceBoundaryType.Hide, True)
        s.Rebuild()
        AcadUtilsFunctions.CreateLayer("HOLES")
        ' Two squares and a line are on HOLES and one square is on OTHER. The count of 2 shows the
        ' line makes no boundary, and (5, 15) staying covered shows OTHER is ignored.
        Square(2, 2, 8, 8, "HOLES") : Square(12, 12, 18, 18, "HOLES") : Square(2, 12, 8, 18, "OTHER")
        AddEntity(New Line(New Point3d(0, 10, 0), New Point3d(20, 10, 0)) With {.Layer = "HOLES"})
        ShowAndDo(New frmSurfaceBou, Sub(f)
                                         Dim frm = DirectCast(f, frmSurfaceBou)
                                         frm.optLayer.Checked = True : frm.ComboBouLayer.Text = "HOLES" : frm.chkRemove.Checked = True
                                         frm.Command1.PerformClick()
                                     End Sub)
        Assert.Equal(2, s.BoundariesDefinition.Count)
        Assert.False(Covers(s, 5, 5)) : Assert.False(Covers(s, 15, 15))
        Assert.True(Covers(s, 5, 15)) : Assert.True(Covers(s, 15, 5))
        ' A show boundary over part of a hidden area shows it again.
        Answer(Handle(Square(3, 3, 7, 7)))
        ShowAndDo(New frmSurfaceBou, Sub(f)
                                         DirectCast(f, frmSurfaceBou).optShow.Checked = True
                                         DirectCast(f, frmSurfaceBou).Command1.PerformClick()
                                     End Sub)
        ' (5, 5) lies inside the show square, while (2.5, 7.5) is in the 2..8 hole but outside
        ' 3..7, so it stays hidden.
        Assert.True(Covers(s, 5, 5)) : Assert.False(Covers(s, 2.5, 7.5))
    End Sub

    <Fact>
    Public Sub SurfaceBou_MissingNamesOrNoBoundaryObjects_AddNothing()
        Dim s = Ground("EG")
        AcadUtilsFunctions.CreateLayer("EMPTY")
        Dim messages As New List(Of String)
        ShowAndDo(New frmSurfaceBou, Sub(f)
                                         Dim frm = DirectCast(f, frmSurfaceBou)
                                         ' Three refusals, in order: no surface name, layer mode
                                         ' with no layer chosen, and a layer that holds nothing.
                                         ' The first two keep the form open.
                                         frm.comboGround.Text = ""
                                         messages.AddRange(WithDialogs(Sub() Assert.False(Closes(f, frm.Command1))))
                                         frm.comboGround.Text = "EG" : frm.optLayer.Checked = True : frm.ComboBouLayer.SelectedIndex = -1
                                         messages.AddRange(WithDialogs(Sub() Assert.False(Closes(f, frm.Command1))))
                                         frm.ComboBouLayer.Text = "EMPTY"
                                         messages.AddRange(WithDialogs(Sub() frm.Command1.PerformClick()))
                                     End Sub)
        Assert.Equal({"Source Surface Name not specified !", "Boundary Objects Layer Name not specified !", "Not found any object(s) on Boundary layer"}, messages)
        ' In pick mode an empty answer selects nothing, and the surface ends with no boundary at
        ' all.
        Answer("")
        ShowAndDo(New frmSurfaceBou, Sub(f) DirectCast(f, frmSurfaceBou).Command1.PerformClick())
        Assert.Equal(0, s.BoundariesDefinition.Count)
    End Sub

    <Fact>
    Public Sub SurfaceBou_UnknownSurfaceNameIsReported()
        Dim s = Ground("EG")
        Answer(Handle(Square(5, 5, 15, 15)))
        ' EG2 is not in the drawing, so there is one message and no boundary.
        Dim msgs = ShowAndAnswer(New frmSurfaceBou, Sub(f)
                                                       f.comboGround.Text = "EG2"
                                                       f.Command1.PerformClick()
                                                   End Sub)
        Assert.Equal({"Surface EG2 not found"}, msgs)
        Assert.Equal(0, s.BoundariesDefinition.Count)
    End Sub

    Private Function Labels(layer As String) As List(Of BlockReference)
        ' Labels are the block references on one layer, here the design surface name joined to the
        ' typed layer.
        Return ModelSpace(Of BlockReference)().Where(Function(b) b.Layer = layer).ToList()
    End Function
    Private Shared Function Attributes(b As BlockReference) As Dictionary(Of String, String)
        ' Maps attribute tag to text; duplicate tags would make ToDictionary throw.
        Return b.AttributeCollection.Cast(Of ObjectId)().Select(Function(id) DirectCast(id.GetObject(OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag, Function(a) a.TextString)
    End Function

    <Fact>
    Public Sub SurfacePointsAnnotation_LabelsDesignExistingElevationsAndDifference()
        Ground("EG")
        ' Design vertices against EG: (5, 5) at 101.25 is over 100.5, (15, 5) at 103 is over
        ' 101.5, and (10, 15) at 99.4 is under 101. (30, 30) lies beyond the 0..20 grid.
        TinFrom("FG", New Point3dCollection({New Point3d(5, 5, 101.25), New Point3d(15, 5, 103), New Point3d(10, 15, 99.4), New Point3d(30, 30, 99)}))
        ShowAndDo(New frmSurfacePointsAnnot1, Sub(f)
                                                  Dim frm = DirectCast(f, frmSurfacePointsAnnot1)
                                                  frm.comboDesign.Text = "FG" : frm.comboEG.Text = "EG"
                                                  frm.txtLayer.Text = "Labels" : frm.chkDes.Checked = True
                                                  Assert.True(Closes(f, frm.Command1))
                                              End Sub)
        ' One label per design vertex above the existing surface; (30, 30) is outside it.
        Dim found = Labels("FG-Labels").ToDictionary(Function(b) New Point2d(b.Position.X, b.Position.Y), Function(b) Attributes(b))
        Assert.Equal(3, found.Count)
        Dim expect = Sub(x As Double, y As Double, design As Double, exist As Double)
                         Dim a = found(New Point2d(x, y))
                         ' The design elevation is in brackets, and the difference is design minus
                         ' existing, for example 99.4 - 101 = -1.60.
                         Assert.Equal("(" & design.ToString("0.00") & ")", a("DESIGNELEV"))
                         Assert.Equal(exist.ToString("0.00"), a("EXISTELEV"))
                         Assert.Equal((design - exist).ToString("0.00"), a("DIFFERENCE"))
                     End Sub
        expect(5, 5, 101.25, 100.5)
        expect(15, 5, 103, 101.5)
        expect(10, 15, 99.4, 101)
        ' Point numbers run 0, 1, 2, one for each labelled vertex.
        Assert.Equal({"0", "1", "2"}, found.Values.Select(Function(a) a("POINTNUMB")).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SurfacePointsAnnotation_RotationFromAngleOrAlignment_RerunReplacesLabels_EmptyNameRefused()
        Ground("EG")
        TinFrom("FG", New Point3dCollection({New Point3d(5, 5, 101), New Point3d(15, 5, 102), New Point3d(10, 15, 103)}))
        ' The alignment runs north from the origin, direction π/2.
        Dim axis = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(0, 40, 0)))
        Alignment.Create(Civil, New PolylineOptions With {.PlineId = axis}, "North", ObjectId.Null, ObjectId.Null, ObjectId.Null, ObjectId.Null)
        Dim run = Sub(act As Action(Of frmSurfacePointsAnnot1))
                      ShowAndDo(New frmSurfacePointsAnnot1, Sub(f)
                                                                Dim frm = DirectCast(f, frmSurfacePointsAnnot1)
                                                                frm.comboDesign.Text = "FG" : frm.comboEG.Text = "EG" : frm.txtLayer.Text = "L"
                                                                act(frm)
                                                            End Sub)
                  End Sub
        Dim messages As List(Of String) = Nothing
        run(Sub(frm)
                frm.comboDesign.Text = ""
                ' An empty design name is refused and the form stays open.
                messages = WithDialogs(Sub() Assert.False(Closes(frm, frm.Command1)))
            End Sub)
        Assert.Equal({"Design Surface Name not specified !"}, messages)
        Assert.Empty(ModelSpace(Of BlockReference)())
        ' 30 is the answer to the angle pick; it is shown as 30.00 and used as π/6 radians.
        Answer("30")
        run(Sub(frm)
                frm.cmdPickAngle.PerformClick()
                Assert.Equal((30.0).ToString("0.00"), frm.txtAng.Text)
                frm.Command1.PerformClick()
            End Sub)
        Assert.All(Labels("FG-L"), Sub(b) Assert.Equal(Math.PI / 6, b.Rotation, 9))
        ' Along a northward alignment the labels turn to its direction; the old labels are erased.
        run(Sub(frm)
                frm.cb_UseAlingment.Checked = True : frm.combo_Alingment.Text = "North"
                frm.Command1.PerformClick()
            End Sub)
        Dim turned = Labels("FG-L")
        ' Three, not six: the run with the alignment erased the π/6 labels first.
        Assert.Equal(3, turned.Count)
        ' Mod 2π makes equivalent angles compare equal.
        Assert.All(turned, Sub(b) Assert.Equal(Math.PI / 2, b.Rotation Mod (2 * Math.PI), 9))
    End Sub

    <Fact>
    Public Sub SurfacePointsAnnotation_OpensWithoutSurfaces_NamesThatOpenNoSurfaceAreReported()
        Dim messages As New List(Of String)
        Dim run = Sub(design As String, exist As String)
                      ShowAndDo(New frmSurfacePointsAnnot1, Sub(f)
                                                                Dim frm = DirectCast(f, frmSurfacePointsAnnot1)
                                                                frm.comboDesign.Text = design : frm.comboEG.Text = exist
                                                                messages.AddRange(WithDialogs(Sub() frm.Command1.PerformClick()))
                                                            End Sub)
                  End Sub
        ' No surface exists yet, so this one run reports both names, design first.
        run("FG", "EG")
        TinFrom("FG", New Point3dCollection({New Point3d(5, 5, 101), New Point3d(15, 5, 102), New Point3d(10, 15, 103)}))
        ' FG now exists, so only OLD is reported.
        run("FG", "OLD")
        Assert.Equal({"Can't read data from FG surface", "Can't read data from EG surface", "Can't read data from OLD surface"}, messages)
        Assert.Empty(ModelSpace(Of BlockReference)())
    End Sub

    <Fact>
    Public Sub SurfacePointsAnnotation_VertexBeyondTheAlignmentIsLabelledUnturned()
        Ground("EG")
        TinFrom("FG", New Point3dCollection({New Point3d(5, 5, 101), New Point3d(15, 5, 102), New Point3d(10, 15, 103)}))
        ' This alignment ends at (0, 10), so only vertices with y between 0 and 10 fall along it.
        Dim axis = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(0, 10, 0)))
        Alignment.Create(Civil, New PolylineOptions With {.PlineId = axis}, "North", ObjectId.Null, ObjectId.Null, ObjectId.Null, ObjectId.Null)
        ShowAndDo(New frmSurfacePointsAnnot1, Sub(f)
                                                  Dim frm = DirectCast(f, frmSurfacePointsAnnot1)
                                                  frm.comboDesign.Text = "FG" : frm.comboEG.Text = "EG" : frm.txtLayer.Text = "L"
                                                  frm.cb_UseAlingment.Checked = True : frm.combo_Alingment.Text = "North"
                                                  frm.Command1.PerformClick()
                                              End Sub)
        ' (10, 15) lies beyond the alignment's end at (0, 10).
        Dim turns = Labels("FG-L").OrderBy(Function(b) b.Position.Y).Select(Function(b) Math.Round(b.Rotation Mod (2 * Math.PI), 9))
        ' Ordered by y: (5, 5) and (15, 5) turn to π/2, and (10, 15) keeps 0.
        Assert.Equal({Math.Round(Math.PI / 2, 9), Math.Round(Math.PI / 2, 9), 0.0}, turns)
    End Sub

    ''' <summary>Points 1 above, 2 below and 3 outside the ground; a group holding them all.</summary>
    Private Sub ComparePoints()
        Ground("EG")
        ' Point 1 is 0.5 above EG's 100.5, point 2 is 0.8 below EG's 101, and point 3 at (50, 50)
        ' is off the grid.
        Civil.CogoPoints.Add(New Point3d(5, 5, 101), True)
        Civil.CogoPoints.Add(New Point3d(10, 10, 100.2), True)
        Civil.CogoPoints.Add(New Point3d(50, 50, 90), True)
        ' IncludeAll puts every point in the group.
        DirectCast(Civil.PointGroups.Add("ALL").GetObject(OpenMode.ForWrite), PointGroup).IncludeAll = True
    End Sub

    <Fact>
    Public Sub PointsVsSurface_ListsPointAndSurfaceElevations_SavesCsv()
        ComparePoints()
        Dim csv = Path.Combine(Path.GetTempPath(), "c3dil-tests", "compare5.csv")
        ' The directory is made first because File.Delete throws when it is missing, though not
        ' when only the file is; deleting makes sure the file read below comes from this run.
        Directory.CreateDirectory(Path.GetDirectoryName(csv))
        File.Delete(csv)
        ShowAndDo(New frmPointAndSurfaceElevation, Sub(f)
                                                       Dim frm = DirectCast(f, frmPointAndSurfaceElevation)
                                                       ' One row per point.
                                                       Assert.Equal(3, frm.DataGridView1.Rows.Count)
                                                       ' Row 1 is point 2: 100.2 - 101 = -0.8.
                                                       Assert.Equal(-0.8, CDbl(frm.DataGridView1.Rows(1).Cells("Difference").Value), 9)
                                                       WithDialogs(Sub() frm.cmdOK.PerformClick(), csv)
                                                   End Sub)
        Dim d = Function(v As Double, fmt As String) v.ToString(fmt)
        ' The header and every row end with a comma. Coordinates and elevations use 0.00 but
        ' differences use plain ToString, and point 3 has empty surface and difference fields.
        Assert.Equal({"Number,X,Y,Point Elev.,Surface Elev.,Difference,",
                      String.Join(",", "1", d(5, "0.00"), d(5, "0.00"), d(101, "0.00"), d(100.5, "0.00"), (0.5).ToString(), ""),
                      String.Join(",", "2", d(10, "0.00"), d(10, "0.00"), d(100.2, "0.00"), d(101, "0.00"), (-0.8).ToString(), ""),
                      String.Join(",", "3", d(50, "0.00"), d(50, "0.00"), d(90, "0.00"), "", "", "")}, File.ReadAllLines(csv))
    End Sub

    <Fact>
    Public Sub PointsVsSurface_TableTitleNamesTheGroupAndSurfaceUsed()
        ComparePoints()
        ' The table insertion point, typed as x,y.
        Answer("100,200")
        ShowAndDo(New frmPointAndSurfaceElevation, Sub(f) DirectCast(f, frmPointAndSurfaceElevation).Button2.PerformClick())
        ' No alignment in the drawing, so only group ALL and surface EG are named.
        Assert.Equal("Point report" & vbCrLf & "Point Group: ALL" & vbCrLf & "Surface: EG", ModelSpace(Of Table)().Single().Cells(0, 0).TextString)
    End Sub

    <Fact>
    Public Sub PointsVsSurface_WithAlignmentDrawsTableWithStationOffset_NoGroupListsNothing()
        ComparePoints()
        ' The East alignment runs from (0, 0) to (40, 0); point 1 is at station 5, offset -5, and
        ' point 3 at x 50 lies beyond its end.
        Dim axis = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(40, 0, 0)))
        Alignment.Create(Civil, New PolylineOptions With {.PlineId = axis}, "East", ObjectId.Null, ObjectId.Null, ObjectId.Null, ObjectId.Null)
        Answer("100,200")
        ShowAndDo(New frmPointAndSurfaceElevation, Sub(f) DirectCast(f, frmPointAndSurfaceElevation).Button2.PerformClick())
        Dim t = ModelSpace(Of Table)().Single()
        ' The table sits at the answered point.
        Assert.Equal(New Point3d(100, 200, 0), t.Position)
        Assert.Equal("Point report" & vbCrLf & "Point Group: ALL" & vbCrLf & "Surface: EG" & vbCrLf & "Alignment: East", t.Cells(0, 0).TextString)
        ' Station and Offset columns appear only with an alignment, placed between Y and the
        ' elevations.
        Assert.Equal({"Number", "X", "Y", "Station", "Offset", "Point Elev.", "Surface Elev.", "Difference"}, Enumerable.Range(0, t.Columns).Select(Function(c) t.Cells(1, c).TextString))
        ' Point 1 (5, 5) lies 5 m along the alignment, 5 m to its left; point 3 is beyond its end.
        Assert.Equal({"5", (-5.0).ToString("0.00")}, {t.Cells(2, 3).TextString, t.Cells(2, 4).TextString})
        ' Rows 0 and 1 are the title and header, so row 2 is point 1 and row 4 is point 3. The
        ' station is written as 5, while the offset uses 0.00.
        Assert.Equal({"", ""}, {t.Cells(4, 3).TextString, t.Cells(4, 4).TextString})
        ' Without a point group nothing is listed and there is nothing to save.
        DirectCast(Civil.PointGroups("ALL").GetObject(OpenMode.ForWrite), PointGroup).Erase()
        ShowAndDo(New frmPointAndSurfaceElevation, Sub(f)
                                                       Dim frm = DirectCast(f, frmPointAndSurfaceElevation)
                                                       ' With the group gone the grid is empty and OK does
                                                       ' not close the form.
                                                       Assert.Equal(0, frm.DataGridView1.Rows.Count)
                                                       Assert.False(Closes(f, frm.cmdOK))
                                                   End Sub)
    End Sub
End Class
