Imports Autodesk.Civil.DatabaseServices
Imports Civ = Autodesk.Civil.DatabaseServices

''' <summary>DIS/REG export, surface to REG/DIS (SYVIREX_Surface2Dis, MAKEDIS) and point group to REG.</summary>
Public Class DisRegExportTests
    Inherits DrawingTest

    ''' <summary>
    ''' This is the folder TempFile uses; the surface and point-group exports are pointed at it and
    ''' write their files there.
    ''' </summary>
    Private ReadOnly Folder As String = Path.GetDirectoryName(TempFile("i4.tmp"))

    ''' <summary>Fixed columns of a REG/DIS line: X, Y, Z and what follows.</summary>
    Private Shared Function Cols(line As String) As Tuple(Of Point3d, String)
        ' Each field is ten characters wide: X from column 10, Y from 20, Z from 30, and the text
        ' from 40 on. They are parsed with the invariant culture, so a point is read as the
        ' decimal separator whatever the machine's locale.
        Dim n = Function(i As Integer) Double.Parse(line.Substring(i, 10), Globalization.CultureInfo.InvariantCulture)
        Return Tuple.Create(New Point3d(n(10), n(20), n(30)), line.Substring(40).Trim())
    End Function

    Private Shared Sub Near(expected As Point3d, actual As Point3d)
        ' 0.006 allows for coordinates written to two decimals, such as 600.456 read back as
        ' 600.46.
        Assert.True(expected.DistanceTo(actual) < 0.006, $"{expected} <> {actual}")
    End Sub

    ''' <summary>SYVIREX_EXPORTREGDIS after the licence check: the three steps wired as the command wires them.</summary>
    Private Function ExportRegDis(step1 As Action(Of frmDISREGEXPORT1), step2 As Action(Of frmDISREGEXPORT2), dis As String, reg As String) As String
        Dim f1 As New frmDISREGEXPORT1
        ShowAndDo(f1, Sub(f)
                          step1(f1)
                          f1.cmdOK.PerformClick()
                      End Sub)
        ' Each early return gives a marker string, so a test can tell which step ended the
        ' command.
        If f1.isCancelled Then Return "cancelled"
        If f1.sFilterString = "" Then Return "no kinds"
        Dim ids = AcadUtilsFunctions.CreateSelectionSet("Select Objects to Export:", f1.sFilterString, "*")
        ' Nothing here means the pick held no object of the kinds in the filter.
        If ids Is Nothing Then Return "nothing selected"
        Dim f2 As New frmDISREGEXPORT2
        f2.SelectedObjects(ids)
        ShowAndDo(f2, Sub(f)
                          step2(f2)
                          f2.cmdOK.PerformClick()
                      End Sub)
        If f2.isCancelled Then Return "cancelled"
        Dim f3 As New frmDISREGEXPORT3
        f3.SelectedObjects(ids)
        Dim items As SortedList(Of String, SelectedObjectItem) = Nothing
        f2.ExportSelectedItems(items)
        ' The list chosen in step two reaches step three through the ByRef items argument.
        f3.ImportSelectedItems(items)
        If f1.chkDoDIS.Checked Then f3.chkDIS.Checked = True
        If f1.chkDoREG.Checked Then f3.chkREG.Checked = True
        ' Step one's choices tick step three's boxes, but a kind for which step two counted no
        ' items is unticked again, so that kind is not written.
        If f2.iDisCount = 0 Then f3.chkDIS.Checked = False
        If f2.iRegCount = 0 Then f3.chkREG.Checked = False
        Dim said As List(Of String) = Nothing
        ShowAndDo(f3, Sub(f)
                          f3.txtDIS.Text = dis : f3.txtREG.Text = reg
                          ' Any confirmations that come up, such as replacing an existing file,
                          ' are answered Yes (two are queued). The shown messages are joined with
                          ' "|" so the tests can search them.
                          said = WithDialogs(Sub() f3.cmdOK.PerformClick(), DialogResult.Yes, DialogResult.Yes)
                      End Sub)
        Return String.Join("|", said)
    End Function

    Private Function Pline(layer As String, z As Double, ParamArray xy As Double()) As ObjectId
        Dim p As New Polyline With {.Layer = layer, .Elevation = z}
        For i = 0 To xy.Length - 1 Step 2
            ' Pairs of numbers become vertices in turn: (0,0, 10,0, 10,10) gives vertices at i \ 2
            ' = 0, 1 and 2, all at the polyline's Elevation z.
            p.AddVertexAt(i \ 2, New Point2d(xy(i), xy(i + 1)), 0, 0, 0)
        Next
        Return AddEntity(p)
    End Function

    <Fact>
    Public Sub ExportRegDis_PointsLinesAndPolylines_WritesRegAndDis()
        Dim p1 = AddEntity(New DBPoint(New Point3d(100.5, 200.25, 10)) With {.Layer = "PTS"})
        Dim p2 = AddEntity(New DBPoint(New Point3d(110, 210, 0)) With {.Layer = "PTS"})
        Dim cp = Civil.CogoPoints.Add(New Point3d(120, 220, 12.5), "TOP", True)
        Dim ln = AddEntity(New Line(New Point3d(0, 0, 1), New Point3d(5, 5, 1)))
        Dim pl = Pline("BRK", 7, 0, 0, 10, 0, 10, 10)
        Dim p3 = AddEntity(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(1, 2, 3), New Point3d(4, 5, 6)}), False) With {.Layer = "B3"})
        Dim dis = TempFile("exp.dis"), reg = TempFile("exp.reg")
        File.Delete(dis) : File.Delete(reg)
        ' All six handles go in one space-separated answer, so a single pick selects them all.
        Answer(String.Join(" ", {p1, p2, cp, ln, pl, p3}.Select(AddressOf Handle)))
        ' Step two lists four rows for the five picked objects of the chosen kinds; the line never
        ' reaches it.
        Dim said = ExportRegDis(Sub(f) Assert.True(f.chkDoREG.Checked AndAlso f.chkDoDIS.Checked), Sub(f) Assert.Equal(4, f.ListView1.Items.Count), dis, reg)
        Assert.True(said.Contains("2 Points"), said)
        ' The zero-elevation point is left out (the box is ticked by default); numbering starts at 0.
        Dim r = File.ReadAllLines(reg)
        Assert.Equal(2, r.Length)
        ' The point number sits in characters 2 to 7 of each REG line.
        Assert.Equal("0", r(0).Substring(2, 6).Trim())
        Near(New Point3d(100.5, 200.25, 10), Cols(r(0)).Item1)
        Near(New Point3d(120, 220, 12.5), Cols(r(1)).Item1)
        ' The line is not among the kinds asked for; each polyline's vertices carry its own line number.
        Dim d = File.ReadAllLines(dis).Select(AddressOf Cols).ToList()
        Assert.Equal({"1", "1", "1", "2", "2"}, d.Select(Function(c) c.Item2))
        ' The 2D polyline's vertices take its Elevation 7 as Z; the 3D polyline keeps its own Z
        ' values.
        Dim expected = {New Point3d(0, 0, 7), New Point3d(10, 0, 7), New Point3d(10, 10, 7), New Point3d(1, 2, 3), New Point3d(4, 5, 6)}
        For i = 0 To 4
            Near(expected(i), d(i).Item1)
        Next
    End Sub

    <Fact>
    Public Sub ExportRegDis_NoKindsOrNothingSelectedEndsIt_UntickedGroupIsLeftOut()
        Dim pt = AddEntity(New DBPoint(New Point3d(1, 2, 3)) With {.Layer = "PTS"})
        Dim ln = AddEntity(New Line(New Point3d(0, 0, 1), New Point3d(5, 5, 1)))
        Dim pl = Pline("BRK", 7, 0, 0, 10, 0)
        ' With both boxes unticked, step one builds no filter, so the command stops before any
        ' pick.
        Assert.Equal("no kinds", ExportRegDis(Sub(f)
                                                  f.chkDoREG.Checked = False : f.chkDoDIS.Checked = False
                                              End Sub, Nothing, "", ""))
        Answer(Handle(ln))
        ' The only object picked is the line, which the filter leaves out, so nothing is selected.
        Assert.Equal("nothing selected", ExportRegDis(Sub(f)
                                                      End Sub, Nothing, "", ""))
        Dim dis = TempFile("untick.dis"), reg = TempFile("untick.reg", "old")
        ' Only dis is deleted, so the REG file is still present when the export runs; that is why
        ' a replace question appears among the messages.
        File.Delete(dis)
        Answer(Handle(pt) & " " & Handle(pl))
        ' Groups are listed by key: "2D Polyline__BRK" before "POINT__PTS"; the polylines' group is unticked.
        Dim said = ExportRegDis(Sub(f)
                                End Sub, Sub(f) f.ListView1.Items(0).Checked = False, dis, reg)
        ' With the polylines' row unticked, step two counts no DIS items, so step three's DIS box
        ' is cleared and no DIS file is made. The REG file then holds only the one point.
        Assert.False(File.Exists(dis))
        Assert.Contains("replace", said)
        Near(New Point3d(1, 2, 3), Cols(File.ReadAllLines(reg).Single()).Item1)
    End Sub

    Private Function Surface(name As String, ParamArray pts As Point3d()) As TinSurface
        Dim id = TinSurface.Create(Db, name)
        Dim s = DirectCast(id.GetObject(OpenMode.ForWrite), TinSurface)
        s.AddVertices(New Point3dCollection(pts))
        Return s
    End Function

    ''' <summary>
    ''' The four corners, with Z 1 to 4, sit at indices 0 to 3 going round the square, and the
    ''' centre, with Z 5, is index 4. The tests below refer to these points by index.
    ''' </summary>
    Private Shared ReadOnly Square As Point3d() = {New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(10, 10, 3), New Point3d(0, 10, 4), New Point3d(5, 5, 5)}

    <Fact>
    Public Sub Surface2Dis_WritesVerticesToRegAndEachTriangleEdgeOnceToDis()
        Dim s = Surface("EG", Square)
        Dim f As New frmSurf2RegDis
        Dim said As List(Of String) = Nothing
        ShowAndDo(f, Sub(x)
                         Assert.Equal("EG", f.comboSurf.Text)
                         Assert.False(f.chkBRK.Checked)
                         f.txtFolder.Text = Folder
                         said = WithDialogs(Sub() f.cmdOK.PerformClick())
                     End Sub)
        ' The default file name joins the drawing name and the surface name.
        Assert.Equal("Drawing1_EG.dis", f.txtDIS.Text)
        Assert.Contains("8 Edges", said.Single())
        Dim r = File.ReadAllLines(Path.Combine(Folder, "Drawing1_EG.reg")).Select(AddressOf Cols).ToList()
        Assert.Equal(5, r.Count)
        For Each p In Square
            Assert.Contains(r, Function(c) c.Item1.DistanceTo(p) < 0.006)
        Next
        ' Two lines per edge with one number; the square's four sides and four spokes to the middle.
        Dim d = File.ReadAllLines(Path.Combine(Folder, "Drawing1_EG.dis")).Select(AddressOf Cols).ToList()
        ' Eight edges at two lines each give 16 lines.
        Assert.Equal(16, d.Count)
        Dim edges As New HashSet(Of String)
        For i = 0 To 15 Step 2
            Assert.Equal(CStr(i \ 2 + 1), d(i).Item2) : Assert.Equal(d(i).Item2, d(i + 1).Item2)
            Dim a = Array.FindIndex(Square, Function(p) p.DistanceTo(d(i).Item1) < 0.006)
            Dim b = Array.FindIndex(Square, Function(p) p.DistanceTo(d(i + 1).Item1) < 0.006)
            ' An edge must either touch the centre (index 4) or join neighbouring corners, whose
            ' indices differ by 1 or 3. A diagonal such as 0-2 differs by 2 and fails.
            Assert.True(a >= 0 AndAlso b >= 0 AndAlso (a = 4 OrElse b = 4 OrElse Math.Abs(a - b) Mod 2 = 1))
            ' Writing each pair smallest first makes 3-0 and 0-3 the same key, so eight distinct
            ' keys show that no edge was written twice.
            edges.Add(Math.Min(a, b) & "-" & Math.Max(a, b))
        Next
        Assert.Equal(8, edges.Count)
    End Sub

    <Fact>
    Public Sub MakeDis_WritesTheSurfaceBreaklinesOneNumberEach()
        Dim s = Surface("FG", Square)
        Dim b1 = AddEntity(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 1), New Point3d(10, 10, 3)}), False))
        Dim b2 = AddEntity(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(10, 0, 2), New Point3d(5, 5, 5), New Point3d(0, 10, 4)}), False))
        ' b1 runs from corner 0 to corner 2, and b2 runs from corner 1 through the centre to
        ' corner 3.
        s.BreaklinesDefinition.AddStandardBreaklines(New ObjectIdCollection({b1, b2}), 0, 0, 0, 0)
        s.Rebuild()
        Dim f As New frmMakeDis
        ShowAndDo(f, Sub(x)
                         ' For MakeDis the breakline box starts ticked and the DIS box unticked;
                         ' REG is turned off here.
                         Assert.True(f.chkBRK.Checked) : Assert.False(f.chkDIS.Checked)
                         f.txtFolder.Text = Folder : f.chkREG.Checked = False
                         WithDialogs(Sub() f.cmdOK.PerformClick())
                     End Sub)
        Dim d = File.ReadAllLines(Path.Combine(Folder, "Drawing1_FG.dis")).Select(AddressOf Cols).ToList()
        ' b1's two vertices carry number 1, and b2's three carry number 2, each in the order the
        ' breakline was drawn.
        Assert.Equal({"1", "1", "2", "2", "2"}, d.Select(Function(c) c.Item2))
        Dim expected = {Square(0), Square(2), Square(1), Square(4), Square(3)}
        For i = 0 To 4
            Near(expected(i), d(i).Item1)
        Next
    End Sub

    <Fact>
    Public Sub Surface2Dis_WithoutTinSurfaceTheOkButtonStaysOff()
        Dim f As New frmSurf2RegDis
        ShowAndDo(f, Sub(x)
                         Assert.Equal("", f.comboSurf.Text)
                         ' With no TIN surface in the drawing there is nothing to choose, so OK
                         ' stays disabled.
                         Assert.False(f.cmdOK.Enabled)
                     End Sub)
    End Sub

    Private Function Group(name As String, Optional all As Boolean = False, Optional descr As String = "") As ObjectId
        Dim id = Civil.PointGroups.Add(name)
        Dim g = DirectCast(id.GetObject(OpenMode.ForWrite), PointGroup)
        ' IncludeAll takes every point, and IncludeRawDescriptions takes the points whose raw
        ' description matches the pattern, such as "TOP*".
        g.IncludeAll = all : g.IncludeRawDescriptions = descr
        Return id
    End Function

    <Fact>
    Public Sub PGroup2REG_WritesTheGroupsPointsToAFileNamedAfterDrawingAndGroup()
        Civil.CogoPoints.Add(New Point3d(500.123, 600.456, 70.5), "TOP", True)
        Civil.CogoPoints.Add(New Point3d(510, 610, 0), "TOP", True)
        Dim third = DirectCast(Civil.CogoPoints.Add(New Point3d(520, 620, 72), "BOT", True).GetObject(OpenMode.ForWrite), CogoPoint)
        ' Renumbering the third point to 1234 shows how a number wider than the file's field is
        ' written; the first two points keep numbers 1 and 2.
        third.PointNumber = 1234
        Group("_All Points", all:=True) : Group("TOPS", descr:="TOP*")
        File.Delete(Path.Combine(Folder, "Drawing1___All Points_TOPS.reg"))
        Dim f As New frmCogoPoints2REG
        Dim said As List(Of String) = Nothing
        ShowAndDo(f, Sub(x)
                         ' "_All Points" holds all three points, and "TOPS" holds the two
                         ' described TOP.
                         Assert.Equal("3", f.ListView1.Items(0).SubItems(1).Text)
                         Assert.Equal("2", f.ListView1.Items(1).SubItems(1).Text)
                         Assert.Equal("Drawing1___All Points.reg", f.txtREG.Text)
                         f.ListView1.Items(0).Checked = False
                         ' The file name follows the checked groups, so with none checked it is
                         ' empty.
                         Assert.Equal("", f.txtREG.Text)
                         Assert.Contains("not selected", WithDialogs(Sub() f.cmdOK.PerformClick()).Single())
                         f.ListView1.Items(0).Checked = True : f.ListView1.Items(1).Checked = True
                         f.txtFolder.Text = Folder
                         said = WithDialogs(Sub() f.cmdOK.PerformClick())
                     End Sub)
        Assert.Equal("Drawing1___All Points_TOPS.reg", f.txtREG.Text)
        Assert.StartsWith("3 points", said.Single())
        ' Zero elevations are left out (ticked by default); a long number keeps its last three digits.
        Dim r = File.ReadAllLines(Path.Combine(Folder, f.txtREG.Text))
        ' Point 2 has zero elevation and is dropped from both groups. "_All Points" writes 1 and
        ' 1234 (as 234), and "TOPS" writes 1 again, giving three lines.
        Assert.Equal({"1", "234", "1"}, r.Select(Function(l) l.Substring(0, 5).Trim()))
        Near(New Point3d(500.12, 600.46, 70.5), Cols(r(0)).Item1)
        Near(New Point3d(520, 620, 72), Cols(r(1)).Item1)
        ' Point 1 belongs to both groups and is written once per group, so the two lines are
        ' identical.
        Assert.Equal(r(0), r(2))
    End Sub

    <Fact>
    Public Sub PGroup2REG_MissingFolderIsSaidAndTheFormStaysOpen()
        Civil.CogoPoints.Add(New Point3d(1, 2, 3), "TOP", True)
        Group("_All Points", all:=True)
        Dim f As New frmCogoPoints2REG
        ShowAndDo(f, Sub(x)
                         f.txtFolder.Text = Path.Combine(Folder, "no-such-folder")
                         Assert.StartsWith("Can't open", WithDialogs(Sub() f.cmdOK.PerformClick()).Single())
                         ' The missing folder stops the export with a message, and the form stays
                         ' shown for another try.
                         Assert.True(f.Visible)
                     End Sub)
    End Sub
End Class
