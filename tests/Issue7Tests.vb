Imports Autodesk.Civil.DatabaseServices

''' <summary>Issues 7 and 12: centre-line elevations, fast profiles, polyline to profile, junctions; support wall areas and rail grades.</summary>
Public Class Issue7Tests
    Inherits DrawingTest

    ''' <summary>An alignment along a polyline through the given x, y pairs.</summary>
    Private Function Road(name As String, ParamArray xy As Double()) As ObjectId
        Dim pl As New Polyline()
        For i = 0 To xy.Length - 1 Step 2
            pl.AddVertexAt(i \ 2, New Point2d(xy(i), xy(i + 1)), 0, 0, 0)
        Next
        Dim plId = AddEntity(pl)
        Return Alignment.Create(Civil, New PolylineOptions With {.PlineId = plId}, name, ObjectId.Null, ObjectId.Null, ObjectId.Null, ObjectId.Null)
    End Function

    ''' <summary>A profile of the alignment with PVIs at the given station, elevation pairs.</summary>
    Private Shared Function Prof(alignmentId As ObjectId, name As String, ParamArray se As Double()) As Profile
        Dim p = DirectCast(Profile.CreateByLayout(name, alignmentId, ObjectId.Null, ObjectId.Null, ObjectId.Null).GetObject(OpenMode.ForWrite), Profile)
        For i = 0 To se.Length - 1 Step 2
            p.PVIs.AddPVI(se(i), se(i + 1))
        Next
        Return p
    End Function

    Private Shared Function Profiles(alignmentId As ObjectId) As List(Of Profile)
        Dim al = DirectCast(alignmentId.GetObject(OpenMode.ForRead), Alignment)
        Return al.GetProfileIds().Cast(Of ObjectId)().Select(Function(i) DirectCast(i.GetObject(OpenMode.ForRead), Profile)).ToList()
    End Function

    ''' <summary>Runs act with the form on screen; message boxes it shows are closed and their text kept.</summary>
    Private Shared Function ShowAndCollectMessages(form As Form, act As Action(Of Form)) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f IsNot form AndAlso f.GetType().Name.Contains("MessageBox") Then
                                       Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       texts.Add(If(fld Is Nothing, f.Text, CStr(fld.GetValue(f))))
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            ShowAndDo(form, act)
        Finally
            t.Stop()
        End Try
        Return texts
    End Function

    Private Function Texts(layer As String) As List(Of DBText)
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
                                       Assert.Equal({"A1", "A2"}, frm.AxisTree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                                       For Each n As TreeNode In frm.AxisTree.Nodes
                                           n.Checked = True
                                       Next
                                       Assert.True(frm.AxisTree.Nodes(1).Nodes(0).Checked)
                                       frm.txt_TextSize.Text = "2"
                                       frm.ComboLayer.Text = "CL-EL"
                                       frm.cmdOK.PerformClick()
                                   End Sub)
        Dim labels = Texts("CL-EL")
        Assert.Equal(6 + 4, labels.Count)
        ' A1 runs east: labels 2 to its right (south) at every 20 of station; A2 runs north: 2 to the east.
        For s = 0 To 100 Step 20
            Dim st = s
            Dim l = labels.Single(Function(x) Math.Abs(x.Position.X - st) < 0.000001 AndAlso Math.Abs(x.Position.Y + 2) < 0.000001)
            Assert.Equal((10 + 0.2 * s).ToString("0.00"), l.TextString)
            Assert.Equal(10 + 0.2 * s, l.Position.Z, 9)
            Assert.Equal(2.0, l.Height, 9)
        Next
        Dim north = labels.Where(Function(x) Math.Abs(x.Position.X - 2) < 0.000001).OrderBy(Function(x) x.Position.Y).ToList()
        Assert.Equal({"5.00", "7.00", "9.00", "11.00"}, north.Select(Function(x) x.TextString))
        Assert.True(layerExists("CL-EL"))
    End Sub

    Private Function layerExists(name As String) As Boolean
        Return DirectCast(Db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable).Has(name)
    End Function

    <Fact>
    Public Sub CLElev_NothingTicked_SaysSo_EraseOptionReplacesOnlyThatAlignmentsLabels()
        Dim a1 = Road("A1", 0, 0, 100, 0)
        Prof(a1, "P1", 0, 10, 100, 30)
        Dim a2 = Road("A2", 0, 0, 0, 60)
        Prof(a2, "Q1", 0, 5, 60, 11)
        Dim run = Function(check As Integer(), erase_ As Boolean)
                      Return ShowAndCollectMessages(New frmCLElsv(), Sub(f)
                                                                         Dim frm = DirectCast(f, frmCLElsv)
                                                                         For Each i In check
                                                                             frm.AxisTree.Nodes(i).Nodes(0).Checked = True
                                                                         Next
                                                                         frm.chkErace.Checked = erase_
                                                                         frm.cmdOK.PerformClick()
                                                                     End Sub)
                  End Function
        Assert.Equal({"Axis and profile not selected"}, run({}, False))
        Assert.Empty(Texts("SEC-ELEV"))
        run({0, 1}, False)
        Assert.Equal(10, Texts("SEC-ELEV").Count)
        ' Ticking a profile ticks its alignment; the erase option clears the earlier A1 labels only.
        run({0}, True)
        Assert.Equal(10, Texts("SEC-ELEV").Count)
        run({0}, False)
        Assert.Equal(16, Texts("SEC-ELEV").Count)
    End Sub
End Class
