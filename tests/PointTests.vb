Imports Autodesk.Civil.DatabaseServices
Imports Inv = System.Globalization.CultureInfo

''' <summary>Points by station/offset, their report, rotating points, and polylines to alignments.</summary>
Public Class PointTests
    Inherits DrawingTest

    ''' <summary>120° into the half circle, where the alignment runs at 120° from the X axis.</summary>
    Private Shared ReadOnly SArc As Double = 100 + 50 * 2 * Math.PI / 3

    ''' <summary>A line east from (0,0) to (100,0), then a half circle of radius 50 turning left to (100,100).</summary>
    Private Function MakeAlignment(name As String) As ObjectId
        ' A bulge of 1 on vertex 1 turns the segment to (100,100) into a half circle, and a
        ' positive bulge turns it counterclockwise, so its centre is (100,50). The alignment is
        ' therefore 100 + 50π ≈ 257.08 long, and every station check below depends on that length.
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(100, 0), 1, 0, 0)
        pl.AddVertexAt(2, New Point2d(100, 100), 0, 0, 0)
        Return Alignment.Create(Civil, New PolylineOptions With {.PlineId = AddEntity(pl)}, name, ObjectId.Null, ObjectId.Null, ObjectId.Null, ObjectId.Null)
    End Function
    ''' <summary>Where station s and offset o (right positive) of that alignment lie, worked out by hand.</summary>
    Private Shared Function At(s As Double, o As Double) As Point2d
        ' On the east-running line, right is south, so a positive offset gives a negative Y. For
        ' example, station 10 with offset 5 gives (10,-5).
        If s <= 100 Then Return New Point2d(s, -o)
        ' Station 100 sits at (100,0), which is angle -π/2 seen from the centre (100,50). Each
        ' unit of station beyond that adds 1/50 radian. For SArc, th = -π/2 + 2π/3 = π/6.
        Dim th = -Math.PI / 2 + (s - 100) / 50
        ' Right of a left-turning curve points outward, so the offset is added to the radius. For
        ' SArc with offset -10, the radius is 40, which gives (100 + 40·cos 30°, 50 + 40·0.5) ≈
        ' (134.64, 70).
        Return New Point2d(100 + (50 + o) * Math.Cos(th), 50 + (50 + o) * Math.Sin(th))
    End Function
    Private Function AddPoint(p As Point2d, z As Double) As CogoPoint
        Dim id = Civil.CogoPoints.Add(New Point3d(p.X, p.Y, z), True)
        ' Returned open for read, so later assertions read the rotations the forms wrote to the
        ' same point.
        Return DirectCast(id.GetObject(OpenMode.ForRead), CogoPoint)
    End Function
    Private Sub AddGroupOfAll(name As String)
        ' IncludeAll puts every point in the group, and the forms need a point group before they
        ' act (see MissingPointGroupOrAlignment).
        DirectCast(Civil.PointGroups.Add(name).GetObject(OpenMode.ForWrite), PointGroup).IncludeAll = True
    End Sub
    ''' <summary>
    ''' Compares cosine and sine instead of raw radians, so angles a whole turn apart, such as -60°
    ''' and 300°, count as equal.
    ''' </summary>
    Private Shared Sub SameAngle(expected As Double, actual As Double)
        Assert.Equal(Math.Cos(expected), Math.Cos(actual), 6)
        Assert.Equal(Math.Sin(expected), Math.Sin(actual), 6)
    End Sub
    ''' <summary>
    ''' Formats with the current culture, so the expected report text for the irrational arc
    ''' coordinates is rounded the same way as the form's "0.00" output.
    ''' </summary>
    Private Shared Function F(v As Double, fmt As String) As String
        Return v.ToString(fmt)
    End Function

    <Fact>
    Public Sub PointsByAOE_MakesPointsAtStationOffsetOnLineAndArc()
        MakeAlignment("CL")
        ' Each row is a station followed by offset,elevation pairs, so two rows hold four points.
        ' SArc is written with the invariant culture, which always uses a dot for decimals.
        Dim csv = TempFile("aoe.csv", "10,5,100,-5,99", SArc.ToString(Inv.InvariantCulture) & ",-10,101,10,102")
        ShowAndAnswer(New frmPointsByAlignmentStaOffset, Sub(w)
                                                     ' OK pressed before a file is chosen must only
                                                     ' report the missing file.
                                                     w.cmdOK.PerformClick()
                                                     Assert.Equal({"Select Distance,Offset,Elevation File first"}, Messages)
                                                     ' The queued name answers the open-file dialog that
                                                     ' Browse shows.
                                                     FileNames.Enqueue(csv)
                                                     w.cmdBrowse.PerformClick()
                                                     ' One grid row per file line, not one per point.
                                                     Assert.Equal(2, w.DataGridView1.RowCount)
                                                     w.cmdOK.PerformClick()
                                                 End Sub)
        Assert.Equal("4 Points was created", Messages.Last())
        Dim pts = ModelSpace(Of CogoPoint)().OrderBy(Function(p) p.PointNumber).ToList()
        ' Each tuple is station, offset, elevation and the expected marker rotation: 0 on the east
        ' line, 120° at SArc on the arc.
        Dim expected = {(10.0, 5.0, 100.0, 0.0), (10.0, -5.0, 99.0, 0.0), (SArc, -10.0, 101.0, 2 * Math.PI / 3), (SArc, 10.0, 102.0, 2 * Math.PI / 3)}
        Assert.Equal(expected.Length, pts.Count)
        ' Points are compared in point-number order, which follows the order of the pairs in the
        ' file.
        For i = 0 To pts.Count - 1
            Dim p = At(expected(i).Item1, expected(i).Item2)
            Assert.Equal(p.X, pts(i).Easting, 6) : Assert.Equal(p.Y, pts(i).Northing, 6)
            Assert.Equal(expected(i).Item3, pts(i).Elevation, 9)
            SameAngle(expected(i).Item4, pts(i).MarkerRotation)
        Next
    End Sub

    <Fact>
    Public Sub PointsByAOE_SkipsUnparsedFields_GoodRowsStillMakePoints()
        MakeAlignment("CL")
        Dim csv = TempFile("aoe-header.csv", "Station,Offset,Elevation", "10,5,100", "20", "30,-5,99")
        ShowAndAnswer(New frmPointsByAlignmentStaOffset, Sub(w)
                                                     FileNames.Enqueue(csv)
                                                     w.cmdBrowse.PerformClick()
                                                     w.cmdOK.PerformClick()
                                                 End Sub)
        ' Header and the short row "20" are skipped; on the east line station s, offset o (right) lies at (s, -o).
        Dim pts = ModelSpace(Of CogoPoint)().OrderBy(Function(p) p.PointNumber).Select(Function(p) (Math.Round(p.Easting, 6), Math.Round(p.Northing, 6), p.Elevation))
        ' Offset 5 puts the first point at y = -5, and offset -5 puts the second at y = 5.
        Assert.Equal({(10.0, -5.0, 100.0), (30.0, 5.0, 99.0)}, pts)
    End Sub

    <Fact>
    Public Sub PointsByAOE_RowBeyondTheAlignmentMakesNoPoint_OthersStillMade()
        MakeAlignment("CL")
        ' Station 500 lies past the alignment's end at about 257.08, so that row is dropped while
        ' the rows on either side still count.
        Dim csv = TempFile("aoe-beyond.csv", "10,5,100", "500,0,90", "30,-5,99")
        ShowAndAnswer(New frmPointsByAlignmentStaOffset, Sub(w)
                                                     FileNames.Enqueue(csv)
                                                     w.cmdBrowse.PerformClick()
                                                     w.cmdOK.PerformClick()
                                                 End Sub)
        ' The count message counts only the points actually made.
        Assert.Equal("2 Points was created", Messages.Last())
        Dim pts = ModelSpace(Of CogoPoint)().OrderBy(Function(p) p.PointNumber).Select(Function(p) (Math.Round(p.Easting, 6), Math.Round(p.Northing, 6), p.Elevation))
        Assert.Equal({(10.0, -5.0, 100.0), (30.0, 5.0, 99.0)}, pts)
    End Sub

    <Fact>
    Public Sub PointsByAOE_EmptyFileOrLastLineWithoutNewline_ReadAsWritten()
        MakeAlignment("CL")
        ' TempFile with no lines gives the empty file. The one-line file is then overwritten so
        ' its only line has no trailing newline.
        Dim good = TempFile("aoe-good.csv", "10,5,100"), empty = TempFile("aoe-empty.csv"), oneLine = TempFile("aoe-oneline.csv")
        File.WriteAllText(oneLine, "20,-5,99")
        ShowAndAnswer(New frmPointsByAlignmentStaOffset, Sub(w)
                                                     FileNames.Enqueue(good) : w.cmdBrowse.PerformClick()
                                                     ' The empty file takes the earlier one's place, so OK makes nothing.
                                                     FileNames.Enqueue(empty) : w.cmdBrowse.PerformClick()
                                                     ' With the empty file loaded, OK makes no point,
                                                     ' which proves that Browse replaced the earlier
                                                     ' file's rows.
                                                     w.cmdOK.PerformClick()
                                                     FileNames.Enqueue(oneLine) : w.cmdBrowse.PerformClick()
                                                     ' The single unterminated line still yields its
                                                     ' point.
                                                     w.cmdOK.PerformClick()
                                                 End Sub)
        Dim pts = ModelSpace(Of CogoPoint)().Select(Function(p) (Math.Round(p.Easting, 6), Math.Round(p.Northing, 6), p.Elevation))
        ' Offset -5 on the line puts the point at (20, 5).
        Assert.Equal({(20.0, 5.0, 99.0)}, pts)
    End Sub

    <Fact>
    Public Sub PointsByAOE_QuotedEmptyFieldsEndTheirField()
        MakeAlignment("CL")
        ' The first row is station 10, an empty quoted pair, then -5,99. The empty pair makes no
        ' point, and the pair after it still makes one.
        Dim csv = TempFile("aoe-quoted.csv", """10"","""","""",""-5"",""99""", """30"",""-5"",""98""")
        ShowAndAnswer(New frmPointsByAlignmentStaOffset, Sub(w)
                                                     FileNames.Enqueue(csv)
                                                     w.cmdBrowse.PerformClick()
                                                     w.cmdOK.PerformClick()
                                                 End Sub)
        Dim pts = ModelSpace(Of CogoPoint)().OrderBy(Function(p) p.PointNumber).Select(Function(p) (Math.Round(p.Easting, 6), Math.Round(p.Northing, 6), p.Elevation))
        ' Both points come from offset -5, hence y = 5.
        Assert.Equal({(10.0, 5.0, 99.0), (30.0, 5.0, 98.0)}, pts)
    End Sub

    <Fact>
    Public Sub ReportPointsByAlignment_ListsSortedByStationAndExports()
        MakeAlignment("CL")
        ' Station 50 and offset -3, since north of the east-running line is left.
        AddPoint(New Point2d(50, 3), 7)
        ' Station 10 and offset 4 (south, right).
        AddPoint(New Point2d(10, -4), 8)
        ' On the arc at station SArc ≈ 204.72, offset 6.
        Dim onArc = At(SArc, 6)
        AddPoint(onArc, 9)
        ' Point 4 is before station 0, so it gets no row in the main list.
        AddPoint(New Point2d(-20, 0), 1)  ' before the start: listed as unused
        AddGroupOfAll("ALL")
        Dim outFile = TempFile("report.txt")
        ' Deleted so the file read back holds only what Export wrote.
        File.Delete(outFile) : FileNames.Enqueue(outFile)
        Dim rows As New List(Of String)
        ShowAndAnswer(New frmPoints_LS_Offs, Sub(w)
                                         ' Button1 builds both lists from the group and the
                                         ' alignment.
                                         w.Button1.PerformClick()
                                         For Each it As ListViewItem In w.ListView1.Items
                                             ' Each row is
                                             ' number|easting|northing|elevation|station|offset.
                                             rows.Add(String.Join("|", it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
                                         Next
                                         Assert.Equal({"4"}, w.ListViewUnused.Items.Cast(Of ListViewItem).Select(Function(it) it.Text))
                                         w.cmdExport.PerformClick()
                                     End Sub)
        ' Station order 10, 50, 204.7 (as padded text 204.7 still comes last).
        Assert.Equal({"2|10.00|-4.00|8.00|10.00|4.00", "1|50.00|3.00|7.00|50.00|-3.00",
                      "3|" & F(onArc.X, "0.00") & "|" & F(onArc.Y, "0.00") & "|9.00|" & F(SArc, "0.00") & "|6.00"}, rows)
        ' The exported CSV has the same fields as the list but writes the offset with three
        ' decimals.
        Assert.Equal({"2,10.00,-4.00,8.00,10.00,4.000", "1,50.00,3.00,7.00,50.00,-3.000",
                      "3," & F(onArc.X, "0.00") & "," & F(onArc.Y, "0.00") & ",9.00," & F(SArc, "0.00") & ",6.000"}, File.ReadAllLines(outFile))
    End Sub

    <Fact>
    Public Sub ReportPointsByAlignment_RegLayoutPadsFieldsWithChosenPrecision()
        MakeAlignment("CL")
        AddPoint(New Point2d(60, 2.5), 5)
        AddGroupOfAll("ALL")
        Dim outFile = TempFile("report.reg")
        File.Delete(outFile) : FileNames.Enqueue(outFile)
        ShowAndAnswer(New frmPoints_LS_Offs, Sub(w)
                                         ' Export stays disabled until a report has been built.
                                         Assert.False(w.cmdExport.Enabled)
                                         ' The precision pattern sets the decimals of the
                                         ' fixed-width fields.
                                         w.txtPrecision.Text = "0.000"
                                         w.chkRegFormat.Checked = True
                                         w.Button1.PerformClick()
                                         w.cmdExport.PerformClick()
                                     End Sub)
        ' The number is right-aligned in 8 characters and followed by two spaces. Then come
        ' ten-character fields: easting, northing, elevation, a blank field, station and offset,
        ' each with three decimals.
        Assert.Equal({"       1" & "  " & "    60.000" & "     2.500" & "     5.000" & New String(" "c, 10) & "    60.000" & "    -2.500"}, File.ReadAllLines(outFile))
    End Sub

    <Fact>
    Public Sub RotatePointsByObjects_TurnsPointsAlongNearbyCurves()
        ' This line runs at 45°, and p1 lies 0.2/√2 ≈ 0.14 off it.
        AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(10, 10, 0)))
        AddEntity(New Line(New Point3d(30, 0, 0), New Point3d(20, 10, 0)))   ' runs at 135°
        Dim p1 = AddPoint(New Point2d(5, 5.2), 0)
        ' Lies on x + y = 30.1, about 0.07 off the 135° line.
        Dim p2 = AddPoint(New Point2d(25, 5.1), 0)
        Dim p3 = AddPoint(New Point2d(60, 60), 0)                            ' no curve near
        AddGroupOfAll("ALL")
        ShowAndAnswer(New frmRotatePointsByObjects, Sub(w) w.cmdOK.PerformClick())
        ' Both the marker and the label turn.
        Assert.Equal(Math.PI / 4, p1.MarkerRotation, 9) : Assert.Equal(Math.PI / 4, p1.LabelRotation, 9)
        ' 135° would read upside down, so it is turned to -45°.
        Assert.Equal(-Math.PI / 4, p2.MarkerRotation, 9)
        ' With no curve nearby, the rotation is left untouched.
        Assert.Equal(0.0, p3.MarkerRotation)
    End Sub

    <Fact>
    Public Sub RotatePointsByObjects_TurnsDownLeftDirectionsUpright()
        ' Runs down-left from (330,80) to (300,50), along y = x - 250.
        AddEntity(New Line(New Point3d(330, 80, 0), New Point3d(300, 50, 0)))   ' runs at 225°
        AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(40, 30, 0)))
        ' Lies 0.2 above the 225° line, at its middle.
        Dim beside = AddPoint(New Point2d(315, 65.2), 0)
        Dim atEnd = AddPoint(New Point2d(40.2, 30.1), 0)                        ' step back from the end: 216.87°
        AddGroupOfAll("ALL")
        ShowAndAnswer(New frmRotatePointsByObjects, Sub(w) w.cmdOK.PerformClick())
        ' 225° - 180° = 45°; 216.87° - 180° = 36.87° = atan(30 / 40).
        SameAngle(Math.PI / 4, beside.MarkerRotation) : SameAngle(Math.PI / 4, beside.LabelRotation)
        ' Atan(0.75) is the 36.87° of the 3-4-5 line from (0,0) to (40,30).
        SameAngle(Math.Atan(0.75), atEnd.MarkerRotation) : SameAngle(Math.Atan(0.75), atEnd.LabelRotation)
    End Sub

    <Fact>
    Public Sub RotatePointsByAlignment_TurnsPointsToTheAlignmentDirection()
        MakeAlignment("CL")
        ' Station 50 on the east line, heading 0.
        Dim onLine = AddPoint(New Point2d(50, 3), 0)
        ' At station 100 + 25π, th = -π/4 in At, so the tangent runs at -π/4 + π/2 = 45°.
        Dim at45 = AddPoint(At(100 + 50 * Math.PI / 4, 2), 0)
        Dim at120 = AddPoint(At(SArc, -6), 0)
        ' Before station 0, so it is not rotated.
        Dim before = AddPoint(New Point2d(-20, 0), 0)
        AddGroupOfAll("ALL")
        ShowAndAnswer(New frmRotatePointsbyAlignment, Sub(w) w.cmdOK.PerformClick())
        SameAngle(0, onLine.MarkerRotation)
        SameAngle(Math.PI / 4, at45.LabelRotation)
        ' 120° would read upside down, so it is turned to -60°.
        Assert.Equal(-Math.PI / 3, at120.MarkerRotation, 9)
        ' Points off the alignment's range keep rotation 0.
        Assert.Equal(0.0, before.MarkerRotation)
    End Sub

    <Fact>
    Public Sub ConvertAxis_TurnsPolylinesOfALayerIntoNumberedAlignments()
        ' An existing AX1 makes the converted alignments take the next numbers, AX2 and AX3.
        MakeAlignment("AX1")
        Dim pl1 As New Polyline With {.Layer = "AXES"}
        ' A straight run of length 50 (a 30-40-50 triangle).
        pl1.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0) : pl1.AddVertexAt(1, New Point2d(30, 40), 0, 0, 0)
        Dim pl2 As New Polyline With {.Layer = "AXES"}
        ' Bulge -1 turns this segment into a clockwise half circle over a chord of 20, so its
        ' radius is 10 and its length is 10π.
        pl2.AddVertexAt(0, New Point2d(0, 100), -1, 0, 0) : pl2.AddVertexAt(1, New Point2d(20, 100), 0, 0, 0)
        Dim other As New Polyline With {.Layer = "OTHER"}
        other.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0) : other.AddVertexAt(1, New Point2d(1, 0), 0, 0, 0)
        AddEntity(pl1) : AddEntity(pl2) : AddEntity(other)
        ShowAndAnswer(New frmConvertAxis, Sub(w)
                                      w.ComboSourseLayer.Text = "AXES"
                                      w.Command1.PerformClick()
                                  End Sub)
        Dim axes = ModelSpace(Of Alignment)().ToDictionary(Function(a) a.Name)
        ' The other-layer polyline makes no alignment.
        Assert.Equal({"AX1", "AX2", "AX3"}, axes.Keys.OrderBy(Function(k) k))
        Assert.Equal(50, axes("AX2").Length, 9)
        Assert.Equal(10 * Math.PI, axes("AX3").Length, 9)
        Dim x, y As Double
        ' Station 25 is halfway along (0,0)-(30,40), which is (15,20).
        axes("AX2").PointLocation(25, 0, x, y) : Assert.Equal(15, x, 9) : Assert.Equal(20, y, 9)
        ' A clockwise half circle over the chord: its middle lies 10 above.
        axes("AX3").PointLocation(5 * Math.PI, 0, x, y) : Assert.Equal(10, x, 9) : Assert.Equal(110, y, 9)
        ' No AXES polyline remains. The polyline behind AX1, on layer 0, and the OTHER polyline
        ' stay.
        Assert.Equal({"0", "OTHER"}, ModelSpace(Of Polyline)().Select(Function(p) p.Layer))
    End Sub

    <Fact>
    Public Sub ConvertAxis_ManualModeWithNothingPickedMakesNothing()
        Dim pl As New Polyline
        pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0) : pl.AddVertexAt(1, New Point2d(5, 0), 0, 0, 0)
        AddEntity(pl)
        Dim stillOpen = False
        ShowAndAnswer(New frmConvertAxis, Sub(w)
                                      ' The pick button is enabled only in manual mode, and
                                      ' switching to manual clears the layer text.
                                      Assert.False(w.Command3.Enabled)
                                      w.ComboSourseLayer.Text = "0"
                                      w.optman.Checked = True
                                      Assert.True(w.Command3.Enabled) : Assert.Equal("", w.ComboSourseLayer.Text)
                                      ' An empty answer is queued for any prompt the OK press
                                      ' raises.
                                      Answer("")
                                      w.Command1.PerformClick()
                                      ' Captured inside the callback, while the form still exists.
                                      stillOpen = w.Visible
                                  End Sub)
        Assert.True(stillOpen)
        Assert.Empty(ModelSpace(Of Alignment)())
        ' With nothing picked, the polyline is neither converted nor erased.
        Assert.Single(ModelSpace(Of Polyline)())
    End Sub

    <Fact>
    Public Sub ConvertAxis_CancelledPickShowsTheFormAgain_OkThenAsksForASelection()
        Dim shown = False, count = "", stillOpen = False
        Dim msgs = ShowAndAnswer(New frmConvertAxis, Sub(w)
                                                     w.optman.Checked = True
                                                     ' The empty answer cancels the pick prompt, so the
                                                     ' form returns with a count of 0.
                                                     Answer("")
                                                     w.Command3.PerformClick()
                                                     shown = w.Visible : count = w.lblSelected.Text
                                                     Answer("")
                                                     ' OK with nothing picked reports it and keeps the
                                                     ' form open.
                                                     w.Command1.PerformClick()
                                                     stillOpen = w.Visible
                                                 End Sub)
        Assert.True(shown) : Assert.Equal("0", count)
        Assert.Equal({"Select Object(s) first"}, msgs)
        Assert.True(stillOpen)
    End Sub

    <Fact>
    Public Sub MissingPointGroupOrAlignment_IsReportedAndNothingChanges()
        Dim p = AddPoint(New Point2d(1, 1), 0)
        ShowAndAnswer(New frmPoints_LS_Offs, Sub(w) w.Button1.PerformClick())
        ShowAndAnswer(New frmRotatePointsByObjects, Sub(w) w.cmdOK.PerformClick())
        AddGroupOfAll("ALL")
        ShowAndAnswer(New frmPoints_LS_Offs, Sub(w) w.Button1.PerformClick())
        ShowAndAnswer(New frmPointsByAlignmentStaOffset, Sub(w) w.cmdOK.PerformClick())
        ' The report form and the rotate form each ask for the group (with their own spelling)
        ' until one exists. Then the report form and the station-offset form ask for an alignment.
        Assert.Equal({"Select Point Group first", "Select POint Group first", "Select Alignment first", "Select Alignment first"}, Messages)
        ' No form changed the point.
        Assert.Equal(0.0, p.MarkerRotation)
        Assert.Single(ModelSpace(Of CogoPoint)())
    End Sub
End Class
