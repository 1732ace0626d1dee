Imports Autodesk.Civil.DatabaseServices

''' <summary>SYVIREX_RoadElevations (CMD.ExecuteCMD and frmCorridorElevations) labels corridor elevations.</summary>
Public Class CorridorElevationTests
    Inherits DrawingTest

    ''' <summary>
    ''' An alignment running east from (0,0) for 100, a profile rising from 100 to 110, and an assembly
    ''' of a right lane (Top/Pave and Datum links), a left lane and a right shoulder, applied at
    ''' stations 10 and 30 of each corridor named.
    ''' </summary>
    Private Sub MakeCorridors(ParamArray names As String())
        Dim alId = Road("CL", 0, 0, 100, 0)
        Dim prof = Me.Prof(alId, "FG", 0, 100, 100, 110)

        Dim asmId = Civil.AssemblyCollection.Add("Road", New Point3d(500, 500, 0))
        Dim asm = DirectCast(asmId.GetObject(OpenMode.ForWrite), Assembly)
        Dim subs = Civil.SubassemblyCollection
        Dim lr = subs.ImportStockSubassembly("Lane-Right", "BasicLane", New Point3d(500, 500, 0))
        Sub0(lr).Links.Add(New Link({"Top", "Pave"}, New Point2d(0, 0), New Point2d(3.5, -0.07)))
        Sub0(lr).Links.Add(New Link({"Datum"}, New Point2d(0, -0.5), New Point2d(3.5, -0.57)))
        Dim ll = subs.ImportStockSubassembly("Lane-Left", "BasicLane", New Point3d(500, 500, 0))
        Sub0(ll).Links.Add(New Link({"Top", "Pave"}, New Point2d(0, 0), New Point2d(-3.5, -0.07)))
        Dim sh = subs.ImportStockSubassembly("Shoulder-Right", "BasicShoulder", New Point3d(503.5, 499.93, 0))
        Sub0(sh).Links.Add(New Link({"Top"}, New Point2d(0, 0), New Point2d(1.5, -0.06)))
        asm.AddSubassembly(lr) : asm.AddSubassembly(ll) : asm.AddSubassembly(sh)

        For Each n In names
            Dim cor = DirectCast(Civil.CorridorCollection.Add(n).GetObject(OpenMode.ForWrite), Corridor)
            Dim reg = cor.Baselines.Add("BL", alId, prof.ObjectId).BaselineRegions.Add("R", asmId, 10, 30)
            reg.Frequency = 20
        Next
    End Sub

    Private Shared Function Sub0(id As ObjectId) As Subassembly
        Return DirectCast(id.GetObject(OpenMode.ForWrite), Subassembly)
    End Function

    ''' <summary>The labels as "station offset text" (station = X, offset right = -Y on this alignment).</summary>
    Private Function Labels() As List(Of String)
        Return ModelSpace(Of DBText)().Select(Function(t) $"{t.Position.X:0.##} {-t.Position.Y:0.##} {t.TextString}").OrderBy(Function(s) s).ToList()
    End Function

    Private Shared Function Expected(ParamArray items As String()) As List(Of String)
        Return items.Select(Function(s) s.Replace("|", (0.0).ToString("0.0").Substring(1, 1))).OrderBy(Function(s) s).ToList()
    End Function

    <Fact>
    Public Sub RoadElevations_LabelsTopPointsAtEachStation()
        MakeCorridors("Road A")
        WhenShown(AddressOf Civil3DIL.CorridorElevation.CMD.ExecuteCMD, Sub(f As frmCorridorElevations)
                       Assert.Equal({"Road A"}, f.lstCorridor.Items.Cast(Of String)())
                       Assert.Equal("Top", f.Inc_comboLinkCodes.Text)
                       Assert.Equal("Datum", f.Exc_comboLinkCodes.Text)
                       Assert.Equal({"Lane", "Shoulder"}, f.Inc_ListSubAss.CheckedItems.Cast(Of String)())
                       f.lstCorridor.SetItemChecked(0, True)
                       f.cmdOK.PerformClick()
                   End Sub)
        ' Station 10 sits at elevation 101, station 30 at 103; the lanes fall 0.07, the shoulder 0.06
        ' more. The point on the baseline shows once, the Datum link not at all, and each label is
        ' moved off its point by the spacing rules (0.6 toward the baseline, 1.2 past a close one).
        Assert.Equal(Expected("10 -2|9 100|93", "10 -0|6 101|00", "10 2|9 100|93", "10 5|6 100|87",
                              "30 -2|9 102|93", "30 -0|6 103|00", "30 2|9 102|93", "30 5|6 102|87"), Labels())
        Dim t0 = ModelSpace(Of DBText)().First()
        Assert.Equal("SEC-ELEV", t0.Layer)
        Assert.Equal(2.0, t0.Height, 9)
        Assert.Equal("Road A", CStr(t0.XData.AsArray()(1).Value))
    End Sub

    <Fact>
    Public Sub NoSubassemblyChosen_PlacesNoLabels()
        MakeCorridors("Road A")
        ShowAndDo(New frmCorridorElevations(), Sub(f0)
                                                   Dim f = DirectCast(f0, frmCorridorElevations)
                                                   f.lstCorridor.SetItemChecked(0, True)
                                                   f.cmdClear.PerformClick()
                                                   f.cmdOK.PerformClick()
                                               End Sub)
        Assert.Empty(Labels())
    End Sub

    <Fact>
    Public Sub FullNamesAndExcludeCode_NarrowThePoints()
        MakeCorridors("Road A")
        ShowAndDo(New frmCorridorElevations(), Sub(f0)
                                                   Dim f = DirectCast(f0, frmCorridorElevations)
                                                   f.chkSubFullNames.Checked = True
                                                   Assert.Equal({"Lane-Right", "Lane-Left", "Shoulder-Right"}, f.Inc_ListSubAss.Items.Cast(Of String)())
                                                   f.Inc_ListSubAss.SetItemChecked(2, False)
                                                   f.Inc_ListSubAss.SetItemChecked(1, False)
                                                   f.lstCorridor.SetItemChecked(0, True)
                                                   f.cmdOK.PerformClick()
                                               End Sub)
        ' Only the right lane: its two top points at each station.
        Assert.Equal(Expected("10 -0|6 101|00", "10 2|9 100|93", "30 -0|6 103|00", "30 2|9 102|93"), Labels())

        ShowAndDo(New frmCorridorElevations(), Sub(f0)
                                                   Dim f = DirectCast(f0, frmCorridorElevations)
                                                   f.Exc_comboLinkCodes.Text = "Pave"
                                                   f.lstCorridor.SetItemChecked(0, True)
                                                   f.cmdOK.PerformClick()
                                               End Sub)
        ' Links coded Pave drop out even though they are Top too; the earlier labels were erased.
        Assert.Equal(Expected("10 2|9 100|93", "10 5|6 100|87", "30 2|9 102|93", "30 5|6 102|87"), Labels())
    End Sub

    <Fact>
    Public Sub ErasePrevious_RemovesOnlyThatCorridorsLabels()
        MakeCorridors("Road A", "Road B")
        For Each checkedIndex In {0, 1, 0}
            ShowAndDo(New frmCorridorElevations(), Sub(f0)
                                                       Dim f = DirectCast(f0, frmCorridorElevations)
                                                       f.lstCorridor.SetItemChecked(checkedIndex, True)
                                                       f.cmdOK.PerformClick()
                                                   End Sub)
        Next
        Dim byCorridor = ModelSpace(Of DBText)().GroupBy(Function(t) CStr(t.XData.AsArray()(1).Value)).ToDictionary(Function(g) g.Key, Function(g) g.Count())
        Assert.Equal(8, byCorridor("Road A"))
        Assert.Equal(8, byCorridor("Road B"))
    End Sub
End Class
