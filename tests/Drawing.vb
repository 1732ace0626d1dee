Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.ApplicationServices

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

    ''' <summary>Shows the form as the commands do; act runs once it is on screen, then the form is closed if still open.</summary>
    Protected Shared Sub ShowAndDo(form As Form, act As Action(Of Form))
        Dim err As Exception = Nothing
        AddHandler form.Shown, Sub()
                                   Try
                                       act(form)
                                   Catch ex As Exception
                                       err = ex
                                   End Try
                                   If form.Visible Then form.Close()
                               End Sub
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(IntPtr.Zero, form, False)
        If err IsNot Nothing Then Throw New Exception("The form's action failed", err)
    End Sub

    Protected Function TempFile(name As String, ParamArray lines As String()) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "c3dil-tests")
        Directory.CreateDirectory(dir)
        Dim p = Path.Combine(dir, name)
        File.WriteAllLines(p, lines)
        Return p
    End Function
End Class
