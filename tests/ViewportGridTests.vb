''' <summary>SYVIREX_ViewGridAnnot, the coordinate frame and grid of a paper-space viewport.</summary>
Public Class ViewportGridTests
    Inherits DrawingTest

    Private Function AddViewport(center As Point3d, width As Double, height As Double, viewCenter As Point2d,
                                 viewHeight As Double, twistDegrees As Double) As Viewport
        Dim vp As New Viewport With {.CenterPoint = center, .Width = width, .Height = height, .ViewCenter = viewCenter,
                                     .ViewHeight = viewHeight, .TwistAngle = twistDegrees * Math.PI / 180}
        Using tr = Db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            DirectCast(tr.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(vp)
            tr.Commit()
        End Using
        Return vp
    End Function

    ''' <summary>Runs the command's form: fills interval and text size, sets the boxes, presses Add and picks.</summary>
    Private Sub RunForm(pick As String, Optional setUp As Action(Of frmViewPortGridForm) = Nothing)
        Dim f As New frmViewPortGridForm
        ShowAndDo(f, Sub(x)
                         f.txtInterval.Text = "100"
                         f.txtSize.Text = "2.5"
                         setUp?.Invoke(f)
                         Answer(pick)
                         f.Command1.PerformClick()
                     End Sub)
    End Sub

    ''' <summary>The live paper-space entities tagged with the viewport's handle.</summary>
    Private Function Tagged(Of T As Entity)(vp As Viewport) As List(Of T)
        Dim bt = DirectCast(Db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
        Dim ps = DirectCast(bt(BlockTableRecord.PaperSpace).GetObject(OpenMode.ForRead), BlockTableRecord)
        Return ps.Cast(Of ObjectId)().Select(Function(i) TryCast(i.GetObject(OpenMode.ForRead), T)).
            Where(Function(e) e IsNot Nothing AndAlso e.XData IsNot Nothing AndAlso
                      CStr(e.XData.AsArray()(1).Value) = vp.Handle.ToString()).ToList()
    End Function

    ''' <summary>The viewport's window: a paper point's model coordinates (plan view about the target).</summary>
    Private Shared Function ToModel(vp As Viewport, p As Point3d) As Point3d
        Dim f = vp.ViewHeight / vp.Height, tw = -vp.TwistAngle
        Dim dx = vp.ViewCenter.X + (p.X - vp.CenterPoint.X) * f, dy = vp.ViewCenter.Y + (p.Y - vp.CenterPoint.Y) * f
        Return New Point3d(vp.ViewTarget.X + dx * Math.Cos(tw) - dy * Math.Sin(tw), vp.ViewTarget.Y + dx * Math.Sin(tw) + dy * Math.Cos(tw), 0)
    End Function

    ''' <summary>
    ''' Reads every tick of the frame: the two texts at its middle give the value, which must be the
    ''' model X or Y where the tick leaves the viewport. Returns the values read, by axis.
    ''' </summary>
    Private Function ReadLabels(vp As Viewport, ByRef xs As List(Of Double), ByRef ys As List(Of Double)) As Integer
        Dim ext = vp.GeometricExtents
        Dim inside = Function(p As Point3d) p.X > ext.MinPoint.X - 0.000001 AndAlso p.X < ext.MaxPoint.X + 0.000001 AndAlso
                                            p.Y > ext.MinPoint.Y - 0.000001 AndAlso p.Y < ext.MaxPoint.Y + 0.000001
        Dim texts = Tagged(Of DBText)(vp)
        Dim ticks = Tagged(Of Line)(vp).Where(Function(l) inside(l.StartPoint) AndAlso Not inside(l.EndPoint)).ToList()
        xs = New List(Of Double) : ys = New List(Of Double)
        For Each t In ticks
            Dim mid = t.StartPoint + t.StartPoint.GetVectorTo(t.EndPoint) * 0.5
            ' Both labels sit a quarter text height either side of the tick's middle.
            Dim pair = texts.Where(Function(x) Math.Abs(x.AlignmentPoint.DistanceTo(mid) - 2.5 * 0.25) < 0.000001).ToList()
            Assert.Equal(2, pair.Count)
            Dim upper = pair.Single(Function(x) x.VerticalMode = TextVerticalMode.TextBase)
            Dim lower = pair.Single(Function(x) x.VerticalMode = TextVerticalMode.TextTop)
            Dim value = CInt(upper.TextString) * 1000 + CInt(lower.TextString)
            Dim m = ToModel(vp, t.StartPoint)
            If Math.Abs(m.X - value) < 0.000001 Then
                xs.Add(value)
            Else
                Assert.Equal(value, m.Y, 6)
                ys.Add(value)
            End If
        Next
        Assert.Equal(ticks.Count * 2, texts.Count)
        Return ticks.Count
    End Function

    ''' <summary>Multiples of the interval strictly inside the model range the viewport's corners span on one axis.</summary>
    Private Shared Function GridValues(vp As Viewport, interval As Double, useX As Boolean) As List(Of Double)
        Dim e = vp.GeometricExtents
        Dim c = {e.MinPoint, e.MaxPoint, New Point3d(e.MinPoint.X, e.MaxPoint.Y, 0), New Point3d(e.MaxPoint.X, e.MinPoint.Y, 0)}.
            Select(Function(p) If(useX, ToModel(vp, p).X, ToModel(vp, p).Y)).ToList()
        Dim res As New List(Of Double)
        Dim v = (Math.Floor(c.Min() / interval) + 1) * interval
        While v < c.Max()
            res.Add(v) : v += interval
        End While
        Return res
    End Function

    <Fact>
    Public Sub ViewGridAnnot_LabelsTheGridOfEachViewportsWindow()
        ' 1:2 (200 model units per 100 mm) plain, and 1:4 turned by 30°.
        Dim vp1 = AddViewport(New Point3d(150, 100, 0), 200, 120, New Point2d(184250, 665400), 240, 0)
        Dim vp2 = AddViewport(New Point3d(420, 100, 0), 200, 150, New Point2d(52300, 71800), 600, 30)
        RunForm(Handle(vp1.ObjectId))
        RunForm(Handle(vp2.ObjectId))

        Dim xs As List(Of Double) = Nothing, ys As List(Of Double) = Nothing
        Assert.Equal(6, ReadLabels(vp1, xs, ys))
        Assert.Equal({184200.0, 184200, 184400, 184400}, xs.OrderBy(Function(v) v))
        Assert.Equal({665400.0, 665400}, ys)
        ReadLabels(vp2, xs, ys)
        Assert.Equal(GridValues(vp2, 400, True).SelectMany(Function(v) {v, v}), xs.OrderBy(Function(v) v))
        Assert.Equal(GridValues(vp2, 400, False).SelectMany(Function(v) {v, v}), ys.OrderBy(Function(v) v))
        Assert.True(xs.Count >= 4 AndAlso ys.Count >= 4)

        ' The frame lies 5 text heights outside the viewport; markers sit on the grid crossings.
        Dim frame = Tagged(Of Polyline2d)(vp1).Single().GeometricExtents
        Assert.Equal(New Point3d(37.5, 27.5, 0), frame.MinPoint)
        Assert.Equal(New Point3d(262.5, 172.5, 0), frame.MaxPoint)
        Dim marks = Tagged(Of BlockReference)(vp1)
        Assert.Equal({"VPCGRID", "VPCGRID", "VPCNORTH"}, marks.Select(Function(b) b.Name).OrderBy(Function(n) n))
        Assert.Equal({125.0, 225.0}, marks.Where(Function(b) b.Name = "VPCGRID").Select(Function(b) Math.Round(b.Position.X, 6)).OrderBy(Function(v) v))
        Assert.All(marks.Where(Function(b) b.Name = "VPCGRID"), Sub(b) Assert.Equal(100, b.Position.Y, 6))
        Dim north = Tagged(Of BlockReference)(vp2).Single(Function(b) b.Name = "VPCNORTH")
        Assert.Equal(New Point3d(470, 125, 0), north.Position)
        Assert.Equal(30.0, (north.Rotation * 180 / Math.PI) Mod 360, 6)
        ' The model-space outline used for the crossings is gone again.
        Assert.Empty(ModelSpace(Of Entity)())
    End Sub

    <Fact>
    Public Sub ViewGridAnnot_RerunReplacesOnlyThatViewportsFrame_AndTheBoxesChooseLinesOrSymbols()
        Dim vp1 = AddViewport(New Point3d(150, 100, 0), 200, 120, New Point2d(184250, 665400), 240, 0)
        Dim vp2 = AddViewport(New Point3d(420, 100, 0), 200, 150, New Point2d(52300, 71800), 600, 30)
        RunForm(Handle(vp1.ObjectId))
        RunForm(Handle(vp2.ObjectId))
        Dim before2 = Tagged(Of Entity)(vp2).Count

        ' Ticking grid lines clears the symbols: the three grid lines are drawn, no markers.
        RunForm(Handle(vp1.ObjectId), Sub(f)
                                          f.ChkGridLines.Checked = True
                                          Assert.False(f.ChkGridSym.Checked)
                                      End Sub)
        Dim lines = Tagged(Of Line)(vp1)
        Assert.Equal(6 + 3, lines.Count)
        Assert.Equal({"VPCNORTH"}, Tagged(Of BlockReference)(vp1).Select(Function(b) b.Name))
        Assert.Equal(12, Tagged(Of DBText)(vp1).Count)
        Assert.Equal(before2, Tagged(Of Entity)(vp2).Count)

        ' Without "Draw Viewport Grid" neither lines nor symbols come; ticks, texts and frame stay.
        RunForm(Handle(vp1.ObjectId), Sub(f) f.chkDrawGrid.Checked = False)
        Assert.Equal(6, Tagged(Of Line)(vp1).Count)
        Assert.Equal({"VPCNORTH"}, Tagged(Of BlockReference)(vp1).Select(Function(b) b.Name))
        Assert.Equal(12 + 6 + 1 + 1, Tagged(Of Entity)(vp1).Count)
    End Sub

    <Fact>
    Public Sub ViewGridAnnot_NoNorthArrowWhenUnticked()
        Dim vp = AddViewport(New Point3d(150, 100, 0), 200, 120, New Point2d(184250, 665400), 240, 0)
        RunForm(Handle(vp.ObjectId), Sub(f) f.ChkNorth.Checked = False)
        ' Only the markers on the two crossings (184200 and 184400 on 665400) are left.
        Assert.Equal({"VPCGRID", "VPCGRID"}, Tagged(Of BlockReference)(vp).Select(Function(b) b.Name))
    End Sub

    <Fact>
    Public Sub ViewGridAnnot_LinesFallOnWholeMultiplesOfTheIntervalAsGiven()
        ' 100 mm at scale 0.3 = 333.33: the 333.33 x 200 window about (10000, 20000) holds x = 10000 and y = 20000 only.
        Dim vp1 = AddViewport(New Point3d(150, 100, 0), 100, 60, New Point2d(10000, 20000), 200, 0)
        ' 100 mm at scale 0.002 = 50000: the 100000 x 50000 window about (175000, 430000) holds x = 150000, 200000 and y = 450000.
        Dim vp2 = AddViewport(New Point3d(400, 100, 0), 200, 100, New Point2d(175000, 430000), 50000, 0)
        RunForm(Handle(vp1.ObjectId))
        RunForm(Handle(vp2.ObjectId))
        Dim xs As List(Of Double) = Nothing, ys As List(Of Double) = Nothing
        ReadLabels(vp1, xs, ys)
        Assert.Equal({10000.0, 10000}, xs)
        Assert.Equal({20000.0, 20000}, ys)
        ReadLabels(vp2, xs, ys)
        Assert.Equal({150000.0, 150000, 200000, 200000}, xs.OrderBy(Function(v) v))
        Assert.Equal({450000.0, 450000}, ys)
    End Sub

    <Fact>
    Public Sub ViewGridAnnot_NorthArrowPointsNorthWithOnlyVerticalGridLines()
        ' 1:2 window 400 x 40 about (184250, 665450): x = 184200 and 184400 fall inside, no multiple of 200 in y.
        Dim vp = AddViewport(New Point3d(150, 100, 0), 200, 20, New Point2d(184250, 665450), 40, 0)
        RunForm(Handle(vp.ObjectId))
        Dim north = Tagged(Of BlockReference)(vp).Single(Function(b) b.Name = "VPCNORTH")
        Assert.Equal(1.0, Math.Cos(north.Rotation), 6)
    End Sub

    <Fact>
    Public Sub ViewGridAnnot_AWholeThousandReadsAsTheNextThousandAnd000()
        ' 1:3.5 (interval 350) about (13961, 20000): the lines x = 14000 and y = 19950, 14000 computed a hair below.
        Dim vp = AddViewport(New Point3d(150, 100, 0), 100, 60, New Point2d(13961, 20000), 210, 0)
        RunForm(Handle(vp.ObjectId))
        Assert.Equal({"000", "000", "014", "014", "019", "019", "950", "950"}, Tagged(Of DBText)(vp).Select(Function(t) t.TextString).OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub ViewGridAnnot_NoViewportPicked_DrawsNothing()
        Dim vp = AddViewport(New Point3d(150, 100, 0), 200, 120, New Point2d(184250, 665400), 240, 0)
        Dim notAViewport = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))
        Dim f As New frmViewPortGridForm
        ShowAndDo(f, Sub(x)
                         Answer("")
                         f.Command1.PerformClick()
                     End Sub)
        RunForm(Handle(notAViewport))
        Dim bt = DirectCast(Db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
        Dim ps = DirectCast(bt(BlockTableRecord.PaperSpace).GetObject(OpenMode.ForRead), BlockTableRecord)
        Assert.Equal({vp.ObjectId}, ps.Cast(Of ObjectId)())
        Assert.Single(ModelSpace(Of Entity)())
    End Sub
End Class
