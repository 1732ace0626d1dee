Imports Autodesk.Civil.DatabaseServices

''' <summary>Volume reports on a grid (TIN and grid volume surfaces) and per triangle.</summary>
Public Class VolumeReportTests
    Inherits DrawingTest

    ''' <summary>A TIN over the square (0,0)-(20,20) whose elevation is z0 + slope * (x - 10).</summary>
    Private Function Plane(name As String, z0 As Double, Optional slope As Double = 0) As ObjectId
        ' Elevation depends on x only, so each surface is a plane over the 20 x 20 square; with z0
        ' = 10 and slope 0.2 the corners at x = 0 sit at 8 and those at x = 20 at 12.
        Return Tin(name, Function(x) z0 + slope * (x - 10), New Point2d(0, 0), New Point2d(20, 0), New Point2d(20, 20), New Point2d(0, 20))
    End Function

    ''' <summary>Base at 10 and comparison at 12.5 over 20 x 20: a prism of 1000 in fill.</summary>
    Private Function Prism(name As String) As ObjectId
        ' The difference of 2.5 over an area of 400 gives the 1000 of fill that the report tests
        ' expect as their total.
        Return TinVolumeSurface.Create(name, Plane(name & "-EG", 10), Plane(name & "-FG", 12.5))
    End Function

    Private Function Blocks(name As String) As List(Of BlockReference)
        ' Only model-space references whose block name matches are returned.
        Return ModelSpace(Of BlockReference)().Where(Function(b) b.Name = name).ToList()
    End Function

    ''' <summary>Sum of the numbers after "prefix" in the attributes with the tag.</summary>
    Private Shared Function SumAttributes(refs As List(Of BlockReference), tag As String, prefix As String) As Double
        ' Each matching attribute must hold the prefix followed by a number, else Substring or
        ' Double.Parse throws; for example "F=250.00" with prefix "F=" adds 250, and an empty
        ' prefix parses the whole text.
        Dim sum = 0.0
        For Each b In refs
            For Each id As ObjectId In b.AttributeCollection
                Dim a = DirectCast(id.GetObject(OpenMode.ForRead), AttributeReference)
                If a.Tag = tag Then sum += Double.Parse(a.TextString.Substring(prefix.Length))
            Next
        Next
        Return sum
    End Function

    Private Function Texts() As List(Of String)
        ' AttributeReference derives from DBText, so the filter keeps only the plain texts the
        ' reports write.
        Return ModelSpace(Of DBText)().Where(Function(t) TypeOf t IsNot AttributeReference).Select(Function(t) t.TextString).ToList()
    End Function

    <Fact>
    Public Sub TinGridReport_AnnotatesCellsWhoseVolumesSumToThePrism()
        Prism("VOL")
        ' Both runs leave the same counts, which shows the second run replaced the first run's
        ' blocks and tables instead of adding to them.
        For run = 1 To 2   ' the second run erases the first run's annotation
            ShowAndDo(New frmVolumeSurface_TIN_GRID_Report(), Sub(f)
                                                                  Dim r = DirectCast(f, frmVolumeSurface_TIN_GRID_Report)
                                                                  Assert.Equal("VOL", r.comboTinVol.Text)
                                                                  Assert.Contains("Fill Volume = " & (1000.0).ToString("0.00"), r.StatList.Items.Cast(Of String))
                                                                  r.txtXbase.Text = "0" : r.txtYbase.Text = "0" : r.TextStepX.Text = "10" : r.TextStepY.Text = "5"
                                                                  r.txtLayer.Text = "GV"
                                                                  r.cmdOK.PerformClick()
                                                              End Sub)
        Next
        Dim cells = Blocks("RDVCELLVOLUME")
        ' Steps of 10 in x and 5 in y from (0,0) over 20 x 20 give 2 x 4 = 8 cells.
        Assert.Equal(8, cells.Count)
        Assert.Equal(1000, SumAttributes(cells, "FILLVOLUME", "F="), 6)
        Assert.Equal(0, SumAttributes(cells, "CUTVOLUME", "C="), 6)
        Dim nodes = Blocks("RDVGRIDPOINT")
        ' The nodes are 3 x 5 = 15 grid points, each with a difference of 2.5, so their
        ' differences sum to 37.5.
        Assert.Equal(15, nodes.Count)
        Assert.Equal(2.5 * 15, SumAttributes(nodes, "DIFFERENCE", ""), 6)
        Assert.All(nodes, Sub(n) Assert.Equal("VOL-GV", n.Layer))   ' the surface name prefixes the layer
        Dim tables = ModelSpace(Of Table)()
        Assert.Equal(2, tables.Count)
        ' The six-column table's last row holds the cumulative fill in column 5, which must reach
        ' the prism's 1000.
        Dim grid = tables.Single(Function(t) t.Columns = 6)
        Assert.Equal((1000.0).ToString("0.00"), grid.Cells(grid.Rows - 1, 5).TextString)
        ' The seven-column table lists one row per node plus two further rows: 15 + 2.
        Assert.Equal(15 + 2, tables.Single(Function(t) t.Columns = 7).Rows)
    End Sub

    <Fact>
    Public Sub TinGridReport_TurnsTheGridByThePickedAngleAndErasesOnlyItsOwnSurface()
        Prism("A") : Prism("B")
        ' A is run twice, so its second run must erase only A's first annotation and leave B's
        ' untouched.
        For Each name In {"A", "B", "A"}
            ' The queued answer feeds the angle pick, which the form shows as 90.00 in txtAng.
            Answer("90")
            ShowAndDo(New frmVolumeSurface_TIN_GRID_Report(), Sub(f)
                                                                  Dim r = DirectCast(f, frmVolumeSurface_TIN_GRID_Report)
                                                                  r.comboTinVol.SelectedItem = name
                                                                  r.cmdPickAngle.PerformClick()
                                                                  Assert.Equal((90.0).ToString("0.00"), r.txtAng.Text)
                                                                  r.txtXbase.Text = "0" : r.txtYbase.Text = "0" : r.TextStepX.Text = "10" : r.TextStepY.Text = "5"
                                                                  r.cmdOK.PerformClick()
                                                              End Sub)
        Next
        Dim cells = Blocks("RDVCELLVOLUME")
        ' A's surviving 8 cells plus B's 8 cells make 16, and their fill sums to 2 x 1000.
        Assert.Equal(16, cells.Count)
        Assert.Equal(2000, SumAttributes(cells, "FILLVOLUME", "F="), 6)
        Assert.All(cells, Sub(c) Assert.Equal(Math.PI / 2, c.Rotation, 9))
        ' No layer is typed, so B's cells land on the default layer name prefixed by the surface
        ' name.
        Assert.Equal(8, cells.Where(Function(c) c.Layer = "B-GridVolumeAnnotation").Count)
    End Sub

    <Fact>
    Public Sub GridReport_AnnotatesTheGridVolumeSurfaceOnItsOwnGrid()
        ' A 5 x 5 grid over 20 x 20 at angle 0 gives 4 x 4 = 16 cells and 5 x 5 = 25 nodes.
        GridVolumeSurface.Create("GVOL", Plane("EG", 10), Plane("FG", 12.5), 5, 5, 0)
        ShowAndDo(New frmVolumeSurface_GRID_Report(), Sub(f)
                                                          Dim r = DirectCast(f, frmVolumeSurface_GRID_Report)
                                                          Assert.Equal("GVOL", r.comboGrid.Text)
                                                          Assert.Contains("Fill volume = " & (1000.0).ToString("0.00"), r.lststat.Items.Cast(Of String))
                                                          r.txtLayer.Text = "GA"
                                                          r.Command1.PerformClick()
                                                      End Sub)
        Dim cells = Blocks("RDVCELLVOLUME")
        Assert.Equal(16, cells.Count)
        Assert.Equal(1000, SumAttributes(cells, "FILLVOLUME", "F="), 6)
        Assert.Equal(25, Blocks("RDVGRIDPOINT").Count)
        ' Row letters A-E and column numbers 0-4 at both ends of each grid line.
        Assert.Equal(20, Blocks("RDVGRIDANNOT").Count)
        ' Ten polylines are counted, as many as the five grid lines in each direction.
        Assert.Equal(10, ModelSpace(Of Polyline2d)().Count)
    End Sub

    <Fact>
    Public Sub GridReport_TurnedGrid_FillsEveryWholeCell()
        ' Nodes (5i cos 30 - 5j sin 30, 5i sin 30 + 5j cos 30) inside the 20 x 20 square give seven whole cells,
        ' (i, j) = (1, 0), (2, -1), (2, 0), (2, 1), (3, -1), (3, 0), (3, 1): each 2.5 x 25 = 62.5 of fill.
        GridVolumeSurface.Create("GVOL", Plane("EG", 10), Plane("FG", 12.5), 5, 5, Math.PI / 6)
        ShowAndDo(New frmVolumeSurface_GRID_Report(), Sub(f) DirectCast(f, frmVolumeSurface_GRID_Report).Command1.PerformClick())
        Dim fills = Blocks("RDVCELLVOLUME").Select(Function(b) SumAttributes({b}.ToList(), "FILLVOLUME", "F=")).Where(Function(v) v <> 0)
        ' Seven whole cells of 62.5 each add up to 437.5 of fill; the cells that are only partly
        ' on the surface report zero and are filtered out.
        Assert.Equal(Enumerable.Repeat(62.5, 7), fills)
    End Sub

    <Fact>
    Public Sub TriangleReport_ReportsEachTriangleAndTheTotals()
        Prism("VOL")
        For run = 1 To 2
            ShowAndDo(New frmVolumeSurface_TRIANGLE_Report(), Sub(f)
                                                                  Dim r = DirectCast(f, frmVolumeSurface_TRIANGLE_Report)
                                                                  Assert.Equal("VOL", r.comboTinVol.Text)
                                                                  r.chkPrefix.Checked = True
                                                                  r.cmdOK.PerformClick()
                                                              End Sub)
        Next
        ' The four corners triangulate into two triangles; a single set after two runs shows the
        ' earlier output was replaced.
        Assert.Equal(2, ModelSpace(Of Polyline2d)().Count)
        ' One point per TIN vertex, on the layer prefixed by the surface name because chkPrefix is
        ' ticked.
        Assert.Equal(4, ModelSpace(Of DBPoint)().Count)
        Assert.All(ModelSpace(Of DBPoint)(), Sub(p) Assert.Equal("VOL-TINVolumePoints", p.Layer))
        Dim t = Texts()
        Assert.Contains("TOTAL FILL = " & (1000.0).ToString("0.00"), t)
        Assert.Contains("TOTAL CUT = " & (0.0).ToString("0.00"), t)
        ' Each triangle label reads "F=" and a number, and the per-triangle fills must sum to the
        ' 1000 total.
        Assert.Equal(1000, t.Where(Function(s) s.StartsWith("F=")).Sum(Function(s) Double.Parse(s.Substring(2))), 6)
    End Sub

    <Fact>
    Public Sub CrossingPlanes_SplitIntoEqualCutAndFill()
        ' The comparison tilts through the base along x = 10: 200 of cut and 200 of fill.
        Dim id = TinVolumeSurface.Create("X", Plane("EG", 10), Plane("FG", 10, 0.2))
        ' The comparison runs from 8 at x = 0 to 12 at x = 20, so each half of 10 x 20 has an
        ' average depth of 1, which gives 200 of cut and 200 of fill.
        Dim props = DirectCast(id.GetObject(OpenMode.ForRead), TinVolumeSurface).GetVolumeProperties()
        Assert.Equal(200, props.UnadjustedCutVolume, 6)
        Assert.Equal(200, props.UnadjustedFillVolume, 6)
        ShowAndDo(New frmVolumeSurface_TRIANGLE_Report(), Sub(f) DirectCast(f, frmVolumeSurface_TRIANGLE_Report).cmdOK.PerformClick())
        Dim t = Texts()
        Assert.Contains("TOTAL CUT = " & (200.0).ToString("0.00"), t)
        Assert.Contains("TOTAL FILL = " & (200.0).ToString("0.00"), t)
        ' Equal cut and fill leave a net of zero.
        Assert.Contains("NET = " & (0.0).ToString("0.00"), t)
        ' On a grid of 4 the cells astride x = 10 are split by the grid report too.
        GridVolumeSurface.Create("GX", Plane("EG2", 10), Plane("FG2", 10, 0.2), 4, 4, 0)
        ShowAndDo(New frmVolumeSurface_GRID_Report(), Sub(f) DirectCast(f, frmVolumeSurface_GRID_Report).Command1.PerformClick())
        Dim cells = Blocks("RDVCELLVOLUME")
        ' A 4 x 4 grid over 20 x 20 gives 5 x 5 = 25 cells; the column from 8 to 12 straddles x =
        ' 10 and carries both cut and fill.
        Assert.Equal(25, cells.Count)
        Assert.Equal(200, SumAttributes(cells, "CUTVOLUME", "C="), 6)
        Assert.Equal(200, SumAttributes(cells, "FILLVOLUME", "F="), 6)
    End Sub

    ''' <summary>A TIN through the corners, each at elevation z(x).</summary>
    Private Function Tin(name As String, z As Func(Of Double, Double), ParamArray corners As Point2d()) As ObjectId
        ' Each corner's elevation comes from its x alone, so the vertices define one plane when z
        ' is linear.
        Dim id = TinSurface.Create(Db, name)
        Dim pts As New Point3dCollection()
        For Each c In corners
            pts.Add(New Point3d(c.X, c.Y, z(c.X)))
        Next
        DirectCast(id.GetObject(OpenMode.ForWrite), TinSurface).AddVertices(pts)
        Return id
    End Function

    ''' <summary>The last row's running cut and fill of the newest grid cells table; no cell reads -999.</summary>
    Private Function GridTotals() As String()
        ' Last picks the most recently added six-column table, so earlier reports in the same test
        ' are not read.
        Dim t = ModelSpace(Of Table)().Last(Function(x) x.Columns = 6)
        ' Scanning starts at row 3 and checks column 2 of every row below it against the -999
        ' value.
        For r = 3 To t.Rows - 1
            Assert.NotEqual((-999.0).ToString("0.00"), t.Cells(r, 2).TextString)
        Next
        ' Column 4 holds the running cut total and column 5 the running fill total.
        Return {t.Cells(t.Rows - 1, 4).TextString, t.Cells(t.Rows - 1, 5).TextString}
    End Function

    <Fact>
    Public Sub GridTables_CellsPartlyOffTheSurfaceCountZero()
        ' Difference -2 + 0.2 (x - 100) over [100,130] x [200,220]; cells of 10 from (95,195):
        ' only (105-115, 205-215) cut 25 / fill 25 and (115-125, 205-215) fill 2 * 100 are whole.
        Dim rect = {New Point2d(100, 200), New Point2d(130, 200), New Point2d(130, 220), New Point2d(100, 220)}
        TinVolumeSurface.Create("V", Tin("EG", Function(x) 50, rect), Tin("FG", Function(x) 48 + 0.2 * (x - 100), rect))
        ShowAndDo(New frmVolumeSurface_TIN_GRID_Report(), Sub(r)
                                                              r.txtXbase.Text = "95" : r.txtYbase.Text = "195" : r.TextStepX.Text = "10" : r.TextStepY.Text = "10"
                                                              r.cmdOK.PerformClick()
                                                          End Sub)
        ' Cut is 25 from the split cell, and fill is 25 + 200 = 225, the 200 being 100 of area at
        ' an average depth of 2.
        Assert.Equal({(25.0).ToString("0.00"), (225.0).ToString("0.00")}, GridTotals())
        ' Base over y >= x - 5 on a grid of 10: nodes (10,0) and (20,10) are off, so of the three
        ' cells with a centre only (0-10, 10-20) is whole: fill 2.5 * 100.
        GridVolumeSurface.Create("G", Tin("EG2", Function(x) 10, New Point2d(0, -5), New Point2d(0, 20), New Point2d(25, 20)), Plane("FG2", 12.5), 10, 10, 0)
        ShowAndDo(New frmVolumeSurface_GRID_Report(), Sub(r) r.Command1.PerformClick())
        ' The single whole cell contributes 2.5 x 100 = 250 of fill and no cut.
        Assert.Equal({(0.0).ToString("0.00"), (250.0).ToString("0.00")}, GridTotals())
    End Sub

    <Fact>
    Public Sub GridReport_KeepsTheEarlierAnnotationWhenEraseIsUnticked()
        GridVolumeSurface.Create("GVOL", Plane("EG", 10), Plane("FG", 12.5), 10, 10, 0)
        For run = 1 To 2
            ShowAndDo(New frmVolumeSurface_GRID_Report(), Sub(r)
                                                              ' With erasing unticked, the second run adds its
                                                              ' blocks alongside the first run's.
                                                              r.chkErasePre.Checked = False
                                                              r.Command1.PerformClick()
                                                          End Sub)
        Next
        ' 20 x 20 on a grid of 10: 2 x 2 cells a run, both runs kept.
        Assert.Equal(8, Blocks("RDVCELLVOLUME").Count)
    End Sub

    <Fact>
    Public Sub NoVolumeSurface_EachReportWarnsAndDrawsNothing()
        Plane("EG", 10)
        ' Only a TIN exists here, so each form finds no volume surface to report.
        For Each form As Form In {New frmVolumeSurface_TIN_GRID_Report(), New frmVolumeSurface_GRID_Report(), New frmVolumeSurface_TRIANGLE_Report()}
            ShowAndDo(form, Sub(f)
                                ' Late binding through Object reaches the OK button by name,
                                ' because the grid form names it Command1 and the other two name
                                ' it cmdOK.
                                Dim ok As Button = If(TypeOf f Is frmVolumeSurface_GRID_Report, CType(f, Object).Command1, CType(f, Object).cmdOK)
                                WithDialogs(Sub() ok.PerformClick())
                                ' The form must still be visible after OK, since the click is
                                ' refused and nothing is drawn.
                                Assert.True(f.Visible)
                            End Sub)
        Next
        ' No blocks or texts may appear in model space after any of the three forms has run.
        Assert.Empty(ModelSpace(Of BlockReference)())
        Assert.Empty(ModelSpace(Of DBText)())
    End Sub
End Class
