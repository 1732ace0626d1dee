Imports Autodesk.Civil.DatabaseServices.Styles

''' <summary>Drawing settings and style switches, the example host, and the helpers they rest on.</summary>
Public Class FoundationTests
    Inherits DrawingTest

    <Fact>
    Public Sub MetricScale_SetsUnitsPrecisionAndScale()
        ' 500 gives a drawing scale of 0.5, which is 500 / 1000, together with metric units,
        ' elevation precision 2 and cubic-meter volumes.
        Civil3DApp.MetricScale(500.0)
        Dim s = Civil.Settings.DrawingSettings
        Assert.Equal(Autodesk.Civil.Settings.DrawingUnitType.Metric, s.UnitZoneSettings.DrawingUnits)
        Assert.Equal(0.5, s.UnitZoneSettings.DrawingScale, 9)
        Assert.Equal(2, s.AmbientSettings.Elevation.Precision.Value)
        Assert.Equal(Autodesk.Civil.VolumeUnitType.CubicMeter, s.AmbientSettings.Volume.Unit.Value)
        ' g_Scale reports the same 0.5 that was stored in the drawing settings.
        Assert.Equal(0.5, CDbl(Civil3DApp.g_Scale()), 9)
    End Sub

    <Fact>
    Public Sub StyleSwitches_ChangeEveryStyleOfTheirKind()
        Dim extraShape As New ShapeStyle With {.Name = "Lane"}
        ' A second shape style makes the loop prove that every style changes, not just the first.
        AddObjectToDrawing(extraShape)
        Civil3DApp.SubAssemblieFillShow(False)
        Civil3DApp.AssemblieMarkerShow(False)
        Civil3DApp.SetSubAssemblieLinkColor(3)
        For Each id As ObjectId In Civil.Styles.ShapeStyles
            Dim st = DirectCast(id.GetObject(OpenMode.ForRead), ShapeStyle)
            Assert.False(st.GetDisplayStylePlan(ShapeDisplayStyleType.Boundary).Visible)
            Assert.False(st.GetDisplayStyleSection(ShapeDisplayStyleType.Boundary).Visible)
        Next
        ' The drawing's own shape style plus "Lane" make 2, which shows the added style joined the
        ' collection.
        Assert.Equal(2, Civil.Styles.ShapeStyles.Count)
        Dim marker = DirectCast(Civil.Styles.MarkerStyles(0).GetObject(OpenMode.ForRead), MarkerStyle)
        Assert.False(marker.GetMarkerDisplayStyleModel().Visible)
        Dim link = DirectCast(Civil.Styles.LinkStyles(0).GetObject(OpenMode.ForRead), LinkStyle)
        ' 3S is a Short literal, matching the type of ColorIndex.
        Assert.Equal(3S, link.GetDisplayStylePlan().Color.ColorIndex)
        Civil3DApp.SubAssemblieFillShow(True)
        ' Switching back on makes the boundary visible in the model view of the first style.
        Assert.True(DirectCast(id0(Civil.Styles.ShapeStyles).GetObject(OpenMode.ForRead), ShapeStyle).GetDisplayStyleModel(ShapeDisplayStyleType.Boundary).Visible)
    End Sub

    Private Shared Function id0(c As Autodesk.Civil.DatabaseServices.ObjectIdList) As ObjectId
        Return c(0)
    End Function

    Private Sub AddObjectToDrawing(o As DBObject)
        ' Styles come with the host's template; the stand-in's drawing takes one more the same way.
        Dim add = GetType(Database).GetMethod("AddObject", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Database.AddObject is non-public, so it is reached through reflection.
        add.Invoke(Db, {o})
    End Sub

    <Fact>
    Public Sub ExampleHost_ListsCommandsAndAnswersUnknownOnes()
        ' The queued line is read as a command typed into the host.
        Answer("NO_SUCH_COMMAND")
        Dim plugin = GetType(Civil3DApp).Assembly.Location
        Assert.Equal(0, ExampleHost.Program.Main({plugin}))
        Dim text = Output.ToString()
        ' Output captures the console, because the DrawingTest constructor redirects standard
        ' output into it.
        Assert.Contains("Loaded Civil3DILTools2019.dll", text)
        Assert.Contains("Unknown command: NO_SUCH_COMMAND", text)
    End Sub

    <Fact>
    Public Sub AngleText_RoundTripsInDegrees()
        ' ToString uses the current culture on both sides, so the expected text matches whatever
        ' decimal mark the code under test writes. π/2 becomes "90.00".
        Assert.Equal((90.0).ToString("0.00"), AngleToString(Math.PI / 2))
        Assert.Equal(Math.PI / 4, StringToAngle((45.0).ToString("0.00")), 9)
    End Sub

    <Fact>
    Public Sub PolarPointAndAngleFromXAxis()
        ' From (1, 1, 5) at angle π/2 and distance 2, only Y grows, by 2; Z stays 5.
        Dim p = Utility.Polar_Point(New Point3d(1, 1, 5), Math.PI / 2, 2)
        Assert.Equal(1, p.X, 9) : Assert.Equal(3, p.Y, 9) : Assert.Equal(5, p.Z, 9)
        ' Angles below the X axis come back between π and 2π.
        Assert.Equal(1.5 * Math.PI, Utility.AngleFromXAxis(New Point3d(0, 0, 0), New Point3d(0, -1, 0)), 9)
        ' A bearing of 0 gives 2.5π, which is π/2 plus one full turn and is not reduced below 2π.
        Assert.Equal(2.5 * Math.PI, AcadUtilsFunctions.AngleFromBearing(0.0), 9)
    End Sub

    <Fact>
    Public Sub CreateLayer_KeepsAnExistingLayerAsItIs()
        Assert.Equal("WALLS", AcadUtilsFunctions.CreateLayer("WALLS", 1, False))
        ' The second call's color 5 and freeze flag are ignored: the layer keeps color 1 and stays
        ' thawed.
        Assert.Equal("WALLS", AcadUtilsFunctions.CreateLayer("WALLS", 5, True))
        Dim lt = DirectCast(Db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
        Dim rec = DirectCast(lt("WALLS").GetObject(OpenMode.ForRead), LayerTableRecord)
        Assert.Equal(1S, rec.Color.ColorIndex)
        Assert.False(rec.IsFrozen)
    End Sub

    <Fact>
    Public Sub CreateSelectionSet_AppliesKindAndLayerFilter()
        Dim l1 = AddEntity(New Line(New Point3d(0, 0, 0), New Point3d(1, 0, 0)) With {.Layer = "A"})
        Dim l2 = AddEntity(New Line(New Point3d(0, 1, 0), New Point3d(1, 1, 0)) With {.Layer = "B"})
        Dim pt = AddEntity(New DBPoint(New Point3d(2, 2, 0)) With {.Layer = "A"})
        ' The handles, separated by spaces, answer the selection prompt.
        Answer(Handle(l1) & " " & Handle(l2) & " " & Handle(pt))
        Dim ids = AcadUtilsFunctions.CreateSelectionSet("Select", "LINE", "A")
        ' Kind "LINE" removes the point and layer "A" removes l2, leaving only l1.
        Assert.Equal({l1}, ids)
        Answer("")
        ' An empty answer selects nothing, and the call returns Nothing.
        Assert.Null(AcadUtilsFunctions.CreateSelectionSet("Select"))
        ' With "X", both layer-A entities, the line and the point, are found, even though the
        ' single queued answer has already been read.
        Assert.Equal(2, AcadUtilsFunctions.CreateSelectionSet("X", "LINE,POINT", "A").Length)
    End Sub
End Class
