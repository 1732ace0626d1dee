Imports System.Globalization
Imports Autodesk.Civil.DatabaseServices

''' <summary>DIS/REG files drawn into the drawing, and a TIN surface built from them.</summary>
Public Class DisRegImportTests
    Inherits DrawingTest

    ''' <summary>A REG row: code in 1-2, number in 3-10, X 11-20, Y 21-30, Z 31-40.</summary>
    Private Shared Function Reg(code As Integer, num As Integer, x As Double, y As Double, z As Double) As String
        ' Pads each field to a fixed width: 2, 8, then three of 10, so a row is 40 characters. The
        ' code is right-aligned, so code 0 becomes " 0". InvariantCulture keeps "." as the decimal
        ' mark whatever the machine's culture, so the reader's column slicing sees the same text
        ' everywhere.
        Return String.Format(CultureInfo.InvariantCulture, "{0,2}{1,8}{2,10:0.000}{3,10:0.000}{4,10:0.000}", code, num, x, y, z)
    End Function
    ''' <summary>A DIS row: X 11-20, Y 21-30, Z 31-40, line code 41-43.</summary>
    Private Shared Function Dis(x As Double, y As Double, z As Double, code As Integer) As String
        ' The empty first argument, padded to 10, fills columns 1-10 with spaces. The code takes
        ' the last 3 columns, right-aligned, so -1 becomes " -1" and a row is 43 characters long.
        Return String.Format(CultureInfo.InvariantCulture, "{0,10}{1,10:0.000}{2,10:0.000}{3,10:0.000}{4,3}", "", x, y, z, code)
    End Function
    Private Shared Function Vertices(c As Curve) As Point3d()
        ' Reads the point at each whole parameter from 0 to EndParam, taken as one per vertex; a
        ' polyline of three vertices has EndParam 2 and gives 3 points.
        Return Enumerable.Range(0, CInt(c.EndParam) + 1).Select(Function(i) c.GetPointAtParameter(i)).ToArray()
    End Function
    ''' <summary>Fills the form's file fields as the browse buttons would, presses OK, and tells whether the form closed.</summary>
    Private Shared Function PressOK(f As Form, reg As String, dis As String, Optional bou As String = "") As Boolean
        Dim closed = False
        ' FormClosing fires only if the OK handler accepts the input and closes the form. When the
        ' form refuses, closed stays False; each call gets its own flag.
        AddHandler f.FormClosing, Sub() closed = True
        ' Find searches nested containers too; indexing (0) throws if no control has that name.
        Dim ctl = Function(n As String) f.Controls.Find(n, True)(0)
        ' A path of "" also clears its checkbox, so an empty argument means that file is not used.
        ctl("txtRegFile").Text = reg : DirectCast(ctl("chkReg"), CheckBox).Checked = reg <> ""
        ctl("txtDisFile").Text = dis : DirectCast(ctl("chkDIS"), CheckBox).Checked = dis <> ""
        ' In a single-line If, every colon-separated statement belongs to Then, so the boundary
        ' checkbox is touched only on forms that have the field.
        If f.Controls.Find("txtBouFile", True).Length > 0 Then ctl("txtBouFile").Text = bou : DirectCast(ctl("chkBOU"), CheckBox).Checked = bou <> ""
        ' PerformClick runs the OK handler synchronously, so closed is already final on the next
        ' line.
        DirectCast(ctl("cmdOK"), Button).PerformClick()
        Return closed
    End Function

    <Fact>
    Public Sub ImportDisReg_DrawsDisLinesAsPolylinesAndRegRowsAsPoints()
        Dim regFile = TempFile("imp3.reg", Reg(0, 1, 100, 200, 10), Reg(0, 2, 110, 200, 11), Reg(5, 3, 120, 200, 12), "too short", Reg(0, 4, 130, 205, 13))
        ' Two runs of line codes, 1 for three rows and then 2 for two rows, so the drawing should
        ' hold two polylines split where the code changes.
        Dim disFile = TempFile("imp3.dis", Dis(100, 200, 10, 1), Dis(110, 200, 11, 1), Dis(110, 210, 12, 1), Dis(0, 0, 5, 2), Dis(5, 5, 6, 2))
        ShowAndDo(New frmDisRegReader, Sub(f) Assert.True(PressOK(f, regFile, disFile)))
        Dim lines = ModelSpace(Of Polyline3d)()
        Assert.Equal(2, lines.Count)
        Assert.All(lines, Sub(l) Assert.Equal("DIS", l.Layer))
        Assert.Equal({New Point3d(100, 200, 10), New Point3d(110, 200, 11), New Point3d(110, 210, 12)}, Vertices(lines(0)))
        Assert.Equal({New Point3d(0, 0, 5), New Point3d(5, 5, 6)}, Vertices(lines(1)))
        ' Only code 0 rows of the REG file are points.
        Dim pts = ModelSpace(Of DBPoint)()
        ' Of the five REG rows, the code 5 row at (120, 200, 12) and the "too short" row leave no
        ' point, so only rows 1, 2 and 4 remain.
        Assert.Equal({New Point3d(100, 200, 10), New Point3d(110, 200, 11), New Point3d(130, 205, 13)}, pts.Select(Function(p) p.Position))
        Assert.All(pts, Sub(p) Assert.Equal("REG", p.Layer))
    End Sub

    <Fact>
    Public Sub ImportDisReg_Options_2DPolylinesOfTwoOrMorePointsAndCivilPoints()
        Dim regFile = TempFile("opt3.reg", Reg(0, 1, 1, 2, 3), Reg(0, 2, 4, 5, 6))
        ' A code that comes back later starts a new object; a one-point run makes no polyline.
        Dim disFile = TempFile("opt3.dis", Dis(0, 0, 1, 7), Dis(10, 0, 2, 8), Dis(10, 10, 3, 8), Dis(0, 10, 4, 8), Dis(0, 20, 5, 7), Dis(5, 20, 6, 7))
        ShowAndDo(New frmDisRegReader, Sub(f)
                                           Dim frm = DirectCast(f, frmDisRegReader)
                                           ' The options and layer names are set before OK because
                                           ' the form reads them when OK is pressed.
                                           frm.optDisAs2DPoly.Checked = True : frm.optRegAsC3DPoint.Checked = True
                                           frm.ComboDisLayer.Text = "BREAKS" : frm.ComboRegLayer.Text = "SURVEY"
                                           PressOK(f, regFile, disFile)
                                       End Sub)
        Dim lines = ModelSpace(Of Polyline2d)()
        Assert.Equal(2, lines.Count)
        ' The 2D polylines come back with Z 0 at every vertex, so the DIS elevations are not kept
        ' in these positions. The single code 7 row at the start forms no polyline.
        Assert.Equal({New Point3d(10, 0, 0), New Point3d(10, 10, 0), New Point3d(0, 10, 0)}, Vertices(lines(0)))
        Assert.Equal({New Point3d(0, 20, 0), New Point3d(5, 20, 0)}, Vertices(lines(1)))
        Assert.All(lines, Sub(l) Assert.Equal("BREAKS", l.Layer))
        Dim cogo = ModelSpace(Of CogoPoint)()
        Assert.Equal({New Point3d(1, 2, 3), New Point3d(4, 5, 6)}, cogo.Select(Function(p) p.Location))
        Assert.All(cogo, Sub(p) Assert.Equal("SURVEY", p.Layer))
    End Sub

    <Fact>
    Public Sub ImportDisReg_WithoutFileNamesStaysOpen_MissingFileDrawsNothing()
        ShowAndDo(New frmDisRegReader, Sub(f)
                                           Assert.False(PressOK(f, "", ""))
                                           ' The same form is pressed again; a named but absent
                                           ' file still lets it close, yet nothing reaches model
                                           ' space.
                                           Assert.True(PressOK(f, Path.Combine(Path.GetTempPath(), "no-such-file.reg"), ""))
                                       End Sub)
        Assert.Empty(ModelSpace(Of Entity)())
    End Sub

    Private Function SurfaceNamed(name As String) As TinSurface
        ' Single throws unless exactly one surface has the name, so callers also check that names
        ' are unique. DirectCast fails on any surface that is not a TIN.
        Return Civil.GetSurfaceIds().Cast(Of ObjectId)().Select(Function(id) DirectCast(id.GetObject(OpenMode.ForRead), TinSurface)).Single(Function(s) s.Name = name)
    End Function

    <Fact>
    Public Sub SurfFromDisReg_BuildsSurfaceFromRegPointsAndDisBreaklines()
        Dim regFile = TempFile("ground3.reg", Reg(0, 1, 0, 0, 0), Reg(0, 2, 10, 0, 0), Reg(0, 3, 10, 10, 0), Reg(0, 4, 0, 10, 0))
        Dim disFile = TempFile("ground3.dis", Dis(2, 5, 10, 1), Dis(8, 5, 10, 1))
        ShowAndDo(New frmSurfaceFromDISREG, Sub(f)
                                                DirectCast(f, frmSurfaceFromDISREG).txtModel.Text = "Ground"
                                                Assert.True(PressOK(f, regFile, disFile))
                                            End Sub)
        Dim s = SurfaceNamed("Ground")
        ' Four corner points plus the two breakline ends give 6 vertices.
        Assert.Equal(6, s.Vertices.Count)
        ' The breakline at elevation 10 is an edge of the surface; the ground falls to 0 at the corners.
        Assert.Equal(10, s.FindElevationAtXY(5, 5), 6)
        ' Between the edge y = 0 (z 0) and the breakline y = 5 (z 10), every triangle lies on z =
        ' 2y, so y = 2.5 gives 5.
        Assert.Equal(5, s.FindElevationAtXY(5, 2.5), 6)
        ' The converted files beside the input: numbered points, and breaklines starting with S.
        Assert.Equal({"1 0 0 0", "2 10 0 0", "3 10 10 0", "4 0 10 0"}, File.ReadAllLines(Path.ChangeExtension(regFile, "txt")))
        ' The first point of a breakline is prefixed with S and later points with a space; the
        ' line code is dropped.
        Assert.Equal({"S2 5 10", " 8 5 10"}, File.ReadAllLines(Path.ChangeExtension(disFile, "flt")))
    End Sub

    <Fact>
    Public Sub SurfFromDisReg_BouFileClipsSurface_NegativeCodesGoToBoundaryFile()
        ' A 5 m grid on the plane z = x / 5 + y / 10.
        Dim rows = Enumerable.Range(0, 25).Select(Function(i) Reg(0, i + 1, (i Mod 5) * 5, (i \ 5) * 5, (i Mod 5) + (i \ 5) / 2)).ToArray()
        ' Row i = 7 lies at x 10 and y 5. Its z is 2 + 1 / 2 = 2.5, because \ is integer division
        ' and / then gives a Double.
        Dim regFile = TempFile("clip3.reg", rows)
        ' Both DIS rows carry code -1, so they are expected in the boundary file rather than as
        ' breaklines.
        Dim disFile = TempFile("clip3.dis", Dis(1, 1, 0, -1), Dis(2, 2, 0, -1))
        ' The square from 5 to 15 repeats its first point, which makes 5 rows and a closed
        ' outline.
        Dim bouFile = TempFile("clip3.bou", Dis(5, 5, 0, 0), Dis(15, 5, 0, 0), Dis(15, 15, 0, 0), Dis(5, 15, 0, 0), Dis(5, 5, 0, 0))
        Dim messages As List(Of String) = Nothing
        ShowAndDo(New frmSurfaceFromDISREG, Sub(f)
                                                DirectCast(f, frmSurfaceFromDISREG).txtModel.Text = "Clipped"
                                                ' WithDialogs answers the message box with OK so the
                                                ' command can finish.
                                                messages = WithDialogs(Sub() PressOK(f, regFile, disFile, bouFile))
                                            End Sub)
        ' The boundary file sits beside the DIS file, named "Boundary_" plus the DIS file name.
        Dim boundaryFile = Path.Combine(Path.GetDirectoryName(disFile), "Boundary_clip3.dis")
        Assert.Equal({"Boundary file created: " & boundaryFile}, messages)
        ' The negative-code rows are copied unchanged.
        Assert.Equal({Dis(1, 1, 0, -1), Dis(2, 2, 0, -1)}, File.ReadAllLines(boundaryFile))
        ' The boundary is drawn as a 3D polyline and clips the surface.
        Assert.Equal(5, Vertices(ModelSpace(Of Polyline3d)().Single()).Length)
        Dim s = SurfaceNamed("Clipped")
        ' (11, 12) is inside the clip square: 11/5 + 12/10 = 2.2 + 1.2 = 3.4.
        Assert.Equal(11 / 5 + 12 / 10, s.FindElevationAtXY(11, 12), 6)
        ' (2, 2) lies outside the boundary, so the clipped surface has no elevation there.
        Assert.Throws(Of Autodesk.Civil.PointNotOnEntityException)(Function() s.FindElevationAtXY(2, 2))
    End Sub

    <Fact>
    Public Sub SurfFromDisReg_NoFileRefused_EmptyNameIsSurface1_TakenNameReplaced()
        Dim messages As List(Of String) = Nothing
        ShowAndDo(New frmSurfaceFromDISREG, Sub(f) messages = WithDialogs(Sub() Assert.False(PressOK(f, "", ""))))
        Assert.Equal({"Cant create surface"}, messages)
        Assert.Equal(0, Civil.GetSurfaceIds().Count)
        ' The two files hold the same triangle, flat at elevation 1 and at elevation 7.
        Dim low = TempFile("low3.reg", Reg(0, 1, 0, 0, 1), Reg(0, 2, 10, 0, 1), Reg(0, 3, 0, 10, 1))
        Dim high = TempFile("high3.reg", Reg(0, 1, 0, 0, 7), Reg(0, 2, 10, 0, 7), Reg(0, 3, 0, 10, 7))
        ShowAndDo(New frmSurfaceFromDISREG, Sub(f) PressOK(f, low, ""))
        ' With no name given, the surface is called Surface1. (2, 2) lies inside the triangle and
        ' has the flat height 1.
        Assert.Equal(1, SurfaceNamed("Surface1").FindElevationAtXY(2, 2), 6)
        ShowAndDo(New frmSurfaceFromDISREG, Sub(f)
                                                DirectCast(f, frmSurfaceFromDISREG).txtModel.Text = "Surface1"
                                                PressOK(f, high, "")
                                            End Sub)
        ' Reusing the name replaces the surface instead of adding a second one; the elevation at
        ' (2, 2) moves to 7.
        Assert.Equal(1, Civil.GetSurfaceIds().Count)
        Assert.Equal(7, SurfaceNamed("Surface1").FindElevationAtXY(2, 2), 6)
    End Sub

    <Fact>
    Public Sub SurfFromDisReg_LockedRegFileIsSaid_TheSurfaceOfThatNameStays()
        Dim regFile = TempFile("locked3.reg", Reg(0, 1, 0, 0, 1), Reg(0, 2, 10, 0, 1), Reg(0, 3, 0, 10, 1))
        ShowAndDo(New frmSurfaceFromDISREG, Sub(f) PressOK(f, regFile, ""))
        Dim messages As List(Of String) = Nothing
        ' FileShare.None keeps every other reader out while the Using block is open, so the form
        ' cannot read the REG file.
        Using File.Open(regFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            ShowAndDo(New frmSurfaceFromDISREG, Sub(f) messages = WithDialogs(Sub() Assert.False(PressOK(f, regFile, ""))))
        End Using
        ' The message names the file on a second line.
        Assert.Equal({"Cant create surface" & vbCrLf & regFile}, messages)
        ' The failed run leaves the earlier Surface1 in place, still at elevation 1.
        Assert.Equal(1, SurfaceNamed("Surface1").FindElevationAtXY(2, 2), 6)
    End Sub

    <Fact>
    Public Sub SurfFromDisReg_HeaderAndBlankLinesAreNoVertices()
        ' The header and the blank line come before the data rows and must yield no vertex.
        Dim regFile = TempFile("head3.reg", "Points of the site", "", Reg(0, 1, 10, 10, 1), Reg(0, 2, 30, 10, 2), Reg(0, 3, 10, 30, 3))
        Dim disFile = TempFile("head3.dis", "Breaklines", "", Dis(12, 12, 1, 1), Dis(20, 20, 2, 1))
        Dim sq = {New Point3d(5, 5, 0), New Point3d(35, 5, 0), New Point3d(35, 35, 0), New Point3d(5, 35, 0), New Point3d(5, 5, 0)}
        Dim bouFile = TempFile("head3.bou", {"Boundary", ""}.Concat(sq.Select(Function(p) Dis(p.X, p.Y, 0, 0))).ToArray())
        ShowAndDo(New frmSurfaceFromDISREG, Sub(f) PressOK(f, regFile, disFile, bouFile))
        Assert.Equal({"1 10 10 1", "2 30 10 2", "3 10 30 3"}, File.ReadAllLines(Path.ChangeExtension(regFile, "txt")))
        Assert.Equal({"S12 12 1", " 20 20 2"}, File.ReadAllLines(Path.ChangeExtension(disFile, "flt")))
        ' After its own two header lines, the boundary is drawn through the five square corners
        ' exactly.
        Assert.Equal(sq, Vertices(ModelSpace(Of Polyline3d)().Single()))
    End Sub
End Class
