Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.ApplicationServices
Imports Civ = Autodesk.Civil.DatabaseServices
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh drawing per test, the editor's answers fed on standard input, and modal forms driven
''' from their Shown event, as a user would.
''' </summary>
Public MustInherit Class DrawingTest
    Protected ReadOnly Output As New StringWriter()

    Protected Sub New()
        Core.Application.DocumentManager.MdiActiveDocument = New Document(New Database())
        Console.SetOut(Output)
        Answer()
    End Sub

    Protected ReadOnly Property Db As Database
        Get
            Return Core.Application.DocumentManager.MdiActiveDocument.Database
        End Get
    End Property
    Protected ReadOnly Property Civil As CivilDocument
        Get
            Return CivilApplication.ActiveDocument
        End Get
    End Property

    ''' <summary>The lines the editor will read, one per prompt.</summary>
    Protected Sub Answer(ParamArray lines As String())
        Console.SetIn(New StringReader(String.Join(vbLf, lines) & If(lines.Length > 0, vbLf, "")))
    End Sub

    Protected Function AddEntity(e As Entity) As ObjectId
        Using tr = Db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim id = ms.AppendEntity(e)
            tr.AddNewlyCreatedDBObject(e, True)
            tr.Commit()
            Return id
        End Using
    End Function

    Protected Function ModelSpace(Of T As Entity)() As List(Of T)
        Dim res As New List(Of T)
        Using tr = Db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In ms
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                If e IsNot Nothing Then res.Add(e)
            Next
        End Using
        Return res
    End Function

    Protected Shared Function Handle(id As ObjectId) As String
        Return id.Handle.ToString()
    End Function

    ''' <summary>An alignment along a polyline through the given x, y pairs.</summary>
    Protected Function Road(name As String, ParamArray xy As Double()) As ObjectId
        Dim pl As New Polyline()
        For i = 0 To xy.Length - 1 Step 2
            pl.AddVertexAt(i \ 2, New Point2d(xy(i), xy(i + 1)), 0, 0, 0)
        Next
        Return Civ.Alignment.Create(Civil, New Civ.PolylineOptions With {.PlineId = AddEntity(pl)}, name, ObjectId.Null, ObjectId.Null, ObjectId.Null, ObjectId.Null)
    End Function

    ''' <summary>A profile of the alignment with PVIs at the given station, elevation pairs.</summary>
    Protected Shared Function Prof(alignmentId As ObjectId, name As String, ParamArray se As Double()) As Civ.Profile
        Dim p = DirectCast(Civ.Profile.CreateByLayout(name, alignmentId, ObjectId.Null, ObjectId.Null, ObjectId.Null).GetObject(OpenMode.ForWrite), Civ.Profile)
        For i = 0 To se.Length - 1 Step 2
            p.PVIs.AddPVI(se(i), se(i + 1))
        Next
        Return p
    End Function

    ''' <summary>Shows the form as the commands do; act runs once it is on screen, then the form is closed if still open.</summary>
    Protected Shared Sub ShowAndDo(Of T As Form)(form As T, act As Action(Of T))
        WhenShown(Sub() Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(IntPtr.Zero, form, False), act, form)
    End Sub

    ''' <summary>
    ''' Runs start (which shows a form of type T, e.g. a command); act runs once that form is on screen (once only,
    ''' though Mono raises Shown again when a form that hid itself to let the user pick shows again), then it is closed if still open.
    ''' </summary>
    Protected Shared Sub WhenShown(Of T As Form)(start As Action, act As Action(Of T), Optional only As T = Nothing)
        Dim err As Exception = Nothing
        Dim tm As New Timer With {.Interval = 10}
        AddHandler tm.Tick, Sub()
                                Dim f = System.Windows.Forms.Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (only Is Nothing OrElse x Is only))
                                If f Is Nothing Then Return
                                tm.Stop()
                                Try
                                    act(f)
                                Catch ex As Exception
                                    err = ex
                                End Try
                                If f.Visible Then f.Close()
                            End Sub
        tm.Start()
        start()
        tm.Dispose()
        If err IsNot Nothing Then Throw New Exception("The form's action failed", err)
    End Sub

    ''' <summary>Texts and titles of the message boxes answered so far in this test.</summary>
    Protected ReadOnly Messages As New List(Of String), MessageTitles As New List(Of String)
    ''' <summary>Names for the file dialogs to come, in turn (a dialog past them is cancelled).</summary>
    Protected ReadOnly FileNames As New Queue(Of String)

    ''' <summary>
    ''' Runs act while the dialogs the code opens itself are answered: message boxes in turn with the given
    ''' DialogResults (OK past them), file dialogs with the given file names (then those queued in FileNames).
    ''' Returns the texts of the message boxes met.
    ''' </summary>
    Protected Function WithDialogs(act As Action, ParamArray answers As Object()) As List(Of String)
        Const bf = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim first = Messages.Count, results = answers.OfType(Of DialogResult)().ToList(), answered As New HashSet(Of Form)
        For Each name In answers.OfType(Of String)()
            FileNames.Enqueue(name)
        Next
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                                   Dim text = f.GetType().GetField("msgbox_text", bf)
                                   Dim fd = TryCast(f.GetType().GetField("owner", bf)?.GetValue(f), FileDialog)
                                   If text IsNot Nothing AndAlso answered.Add(f) Then
                                       Messages.Add(CStr(text.GetValue(f))) : MessageTitles.Add(f.Text)
                                       f.DialogResult = If(Messages.Count - first <= results.Count, results(Messages.Count - first - 1), DialogResult.OK)
                                   ElseIf fd IsNot Nothing AndAlso FileNames.Count = 0 Then
                                       f.Close()
                                   ElseIf fd IsNot Nothing Then
                                       DirectCast(GetType(FileDialog).GetField("fileNameComboBox", bf).GetValue(fd), ComboBox).Text = FileNames.Dequeue()
                                       DirectCast(GetType(FileDialog).GetField("openSaveButton", bf).GetValue(fd), Button).PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop() : t.Dispose()
        End Try
        Return Messages.Skip(first).ToList()
    End Function

    ''' <summary>ShowAndDo with the dialogs the form opens answered (see WithDialogs); returns the message boxes' texts.</summary>
    Protected Function ShowAndAnswer(Of T As Form)(form As T, act As Action(Of T)) As List(Of String)
        Return WithDialogs(Sub() ShowAndDo(form, act))
    End Function

    Protected Function TempFile(name As String, ParamArray lines As String()) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "c3dil-tests")
        Directory.CreateDirectory(dir)
        Dim p = Path.Combine(dir, name)
        File.WriteAllLines(p, lines)
        Return p
    End Function
End Class
