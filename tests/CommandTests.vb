Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Civil3D_IL_Tools_2019.RDVC3DILTools

''' <summary>The command class in the build, behind the licence check, and its own wiring.</summary>
Public Class CommandTests
    Inherits DrawingTest

    ''' <summary>
    ''' Reads the CommandMethod attributes off the public methods of SYVIREX_C3DIL_Tools and keeps
    ''' each GlobalName, so a method with two such attributes adds two names and no list of commands
    ''' is kept by hand.
    ''' </summary>
    Private Shared Function CommandNames() As List(Of String)
        Return GetType(SYVIREX_C3DIL_Tools).GetMethods().
            SelectMany(Function(m) m.GetCustomAttributes(GetType(CommandMethodAttribute), False).Cast(Of CommandMethodAttribute)()).
            Select(Function(a) a.GlobalName).ToList()
    End Function

    <Fact>
    Public Sub EveryCommand_EndsAtTheRefusedLicenceCheck_AndChangesNothing()
        Dim names = CommandNames()
        ' Pins the size of the command set: adding or removing a command means changing 39 here.
        Assert.Equal(39, names.Count)
        ' Each command runs from the example host by name; the editor's answers stay unread.
        Answer(names.Concat({"250", "1", "2"}).ToArray())
        Dim objectsBefore = ModelSpace(Of Entity)().Count
        ExampleHost.Program.Main({GetType(SYVIREX_C3DIL_Tools).Assembly.Location})
        Dim text = Output.ToString()
        For Each n In names
            Assert.Contains(n, text)
        Next
        ' "250" is queued after every name, so it reaching the host as an unknown command, with
        ' the scale still 1.0 below, shows that no command read an answer after the check; a scale
        ' prompt would have taken 250 and set 0.25.
        Assert.Contains("Unknown command: 250", text)
        Assert.DoesNotContain("Command failed", text)
        Assert.Equal(1.0, Civil.Settings.DrawingSettings.UnitZoneSettings.DrawingScale)
        ' An unchanged model-space entity count shows the refused commands drew nothing.
        Assert.Equal(objectsBefore, ModelSpace(Of Entity)().Count)
    End Sub

    ''' <summary>SYVIREX_MScale2's prompt, as the command runs it after the check.</summary>
    Private Sub MScale2()
        Dim dScale As PromptDoubleResult = acd.ed.GetDouble(vbCrLf & "Drawing scale :")
        If dScale.Status <> PromptStatus.OK Then Exit Sub
        If dScale.Value <= 0.0 Then Exit Sub
        Civil3DApp.MetricScale(dScale.Value)
    End Sub

    <Fact>
    Public Sub MScale2_TypedScaleIsSet_ZeroOrCancelEndsIt()
        ' The first run reads 0 and stops at the value check, the second gets an empty answer that
        ' cancels the prompt, and the third passes 250, which MetricScale turns into a drawing
        ' scale of 0.25.
        Answer("0", "", "250")
        MScale2()
        MScale2()
        Assert.Equal(1.0, Civil.Settings.DrawingSettings.UnitZoneSettings.DrawingScale)
        MScale2()
        Assert.Equal(0.25, Civil.Settings.DrawingSettings.UnitZoneSettings.DrawingScale, 9)
    End Sub

    <Fact>
    Public Sub SetFormPosition_PlacesTheForm50RightOfAndBelowTheMainWindow()
        Dim f As New Form
        Call New SYVIREX_C3DIL_Tools().SetFormPosition(f)
        Dim at = Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.DeviceIndependentLocation
        Assert.Equal(CInt(at.X) + 50, f.Left)
        Assert.Equal(CInt(at.Y) + 50, f.Top)
    End Sub

    ''' <summary>SYVIREX_CrossSectionLabels' pick and scale prompts, as the command runs them after the check.</summary>
    Private Function CrossSectionPick(ByRef dSectionScale As Double) As SelectionSet
        Dim selsetres As PromptSelectionResult = acd.ed.SelectImplied
        ' SelectImplied reports Error when nothing is preselected, and only then is the user asked
        ' to pick.
        If selsetres.Status = PromptStatus.Error Then
            selsetres = acd.ed.GetSelection(New PromptSelectionOptions With {.MessageForAdding = "Select Section View objects to annotation: "})
        Else
            Dim ss() As ObjectId
            ' ss is never assigned, so this passes Nothing and empties the implied selection,
            ' which makes the next call fall through to the pick prompt.
            acd.ed.SetImpliedSelection(ss)
        End If
        If selsetres.Status <> PromptStatus.OK Then Return Nothing
        Dim dOpt As New PromptDoubleOptions("Annotation scale (100,200,...) :") With {.DefaultValue = dSectionScale}
        Dim pdr As PromptDoubleResult = acd.ed.GetDouble(dOpt)
        ' dSectionScale is ByRef: an OK answer replaces it, while any other status leaves the
        ' caller's last scale in place and the selection is still returned.
        If pdr.Status = PromptStatus.OK Then dSectionScale = pdr.Value
        Return selsetres.Value
    End Function

    <Fact>
    Public Sub CrossSectionLabels_PreselectionIsUsedOnce_CancelledPickEnds_CancelledScaleKeepsTheLastOne()
        Dim a = AddEntity(New Line(Point3d.Origin, New Point3d(1, 0, 0)))
        Dim b = AddEntity(New Line(Point3d.Origin, New Point3d(0, 1, 0)))
        Dim dScale As Double = 200
        acd.ed.SetImpliedSelection({a})
        ' Answers are consumed in order: "" cancels the first run's scale prompt, Handle(b) and
        ' "500" serve the second run's pick and scale, and the last "" cancels the third run's
        ' pick, which then returns Nothing.
        Answer("", Handle(b), "500", "")
        ' The preselection is taken without a pick; the empty answer then cancels only the scale.
        Assert.Equal({a}, CrossSectionPick(dScale).GetObjectIds())
        Assert.Equal(200, dScale)
        ' The preselection was cleared, so the next run asks for a pick.
        Assert.Equal({b}, CrossSectionPick(dScale).GetObjectIds())
        Assert.Equal(500, dScale)
        Assert.Null(CrossSectionPick(dScale))
        Assert.Equal(500, dScale)
    End Sub
End Class
