' Stand-in for the CAD host's application, documents, editor and runtime (Autodesk.AutoCAD.*
' ApplicationServices, EditorInput, Runtime). One document with its drawing; the editor reads
' each answer as one line of standard input and writes messages to standard output.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.Runtime
    Public Enum ErrorStatus
        OK = 0
        NullObjectId = 5
        InvalidInput = 3
        KeyNotFound = 74
        WasErased = 84
        DuplicateRecordName = 139
        InvalidExtents = 154
        UnknownHandle = 135
        FileNotFound = 130
        NotImplementedYet = 56
        NotApplicable = 59
    End Enum

    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Public Sub New(status As ErrorStatus)
            MyBase.New(status.ToString())
            ErrorStatus = status
        End Sub
    End Class

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        Session = &H200000
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName : Me.Flags = flags
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>The host's wildcard rules: comma-separated patterns with * and ?, case-insensitive.</summary>
    Friend Module Wildcard
        ''' <summary>
        ''' Only * and ? become patterns here. AutoCAD's wildcards also give meaning to #, @, ., ~,
        ''' brackets and the backquote. A Nothing pattern matches everything.
        ''' </summary>
        Function Matches(pattern As String, value As String) As Boolean
            If pattern Is Nothing Then Return True
            For Each p In pattern.Split(","c)
                Dim rx = "^" & Text.RegularExpressions.Regex.Escape(p.Trim()).Replace("\*", ".*").Replace("\?", ".") & "$"
                If Text.RegularExpressions.Regex.IsMatch(If(value, ""), rx, Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return True
            Next
            Return False
        End Function
    End Module
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices
    Public Class TransactionManager
        Inherits DatabaseServices.TransactionManager
    End Class

    Public Class DocumentLock
        Implements IDisposable
        ''' <summary>
        ''' This stub locks and unlocks nothing. In AutoCAD, disposing the lock returned by
        ''' LockDocument releases the document lock it took.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public ReadOnly Property Name As String
            Get
                Return If(Database.Filename = "", "Drawing1.dwg", Database.Filename)
            End Get
        End Property
        Public Sub New(db As Database)
            Database = db
            Editor = New Editor(Me)
        End Sub
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function
    End Class

    Public Class DocumentCollection
        ''' <summary>The one open drawing; tests may replace it with a new Document.</summary>
        Public Property MdiActiveDocument As Document = New Document(New Database())
    End Class

    Public Class Window
        Public ReadOnly Property DeviceIndependentLocation As New System.Windows.Point(100, 80)
        Public ReadOnly Property DeviceIndependentSize As New System.Windows.Size(1280, 800)
    End Class

    Public Class Application
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Core.Application.DocumentManager
            End Get
        End Property
        Public Shared ReadOnly Property MainWindow As Window
            Get
                Return Core.Application.MainWindow
            End Get
        End Property
        Public Shared Function ShowModalDialog(owner As IntPtr, form As System.Windows.Forms.Form, persist As Boolean) As System.Windows.Forms.DialogResult
            Return Core.Application.ShowModalDialog(owner, form, persist)
        End Function
        Public Shared Function ShowModalDialog(form As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return Core.Application.ShowModalDialog(form)
        End Function
        Public Shared Function GetSystemVariable(name As String) As Object
            Return Core.Application.GetSystemVariable(name)
        End Function
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Core.Application.SetSystemVariable(name, value)
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core
    Public Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
        Public Shared ReadOnly Property MainWindow As New Window
        Private Shared ReadOnly variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"DIMZIN", 0S}}
        Public Shared Function ShowModalDialog(owner As IntPtr, form As System.Windows.Forms.Form, persist As Boolean) As System.Windows.Forms.DialogResult
            ' The owner and persist arguments are ignored: the form is shown with ShowDialog and
            ' its size and position are never saved or restored. AutoCAD saves and restores them
            ' when persist is True.
            Return form.ShowDialog()
        End Function
        Public Shared Function ShowModalDialog(form As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return form.ShowDialog()
        End Function
        Public Shared Function GetSystemVariable(name As String) As Object
            ' Only DIMZIN (preset to 0) and names set here are known. Any other name throws the
            ' dictionary's KeyNotFoundException, whereas AutoCAD knows every system variable.
            Return variables(name)
        End Function
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            ' Any name and value are stored without a check. AutoCAD refuses unknown variables and
            ' out-of-range values.
            variables(name) = value
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.EditorInput
    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        [Error] = -5001
        Cancel = -5002
        OK = 5100
        Keyword = -5005
        Other = -5008
    End Enum

    Public Class PromptOptions
        Public Property Message As String = ""
        Public Property AllowNone As Boolean
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class
    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseDashedLine As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PromptCornerOptions
        Inherits PromptPointOptions
        Public Sub New(message As String, basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
        End Sub
    End Class
    Public Class PromptAngleOptions
        Inherits PromptPointOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PromptDoubleOptions
        Inherits PromptOptions
        Public Property DefaultValue As Double
        Public Property UseDefaultValue As Boolean
        Public Property AllowNegative As Boolean = True
        Public Property AllowZero As Boolean = True
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PromptEntityOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = ""
        Public Property AllowDuplicates As Boolean
        Public Property SingleOnly As Boolean
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(status As PromptStatus, text As String)
            Me.Status = status : StringResult = text
        End Sub
    End Class
    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, value As Point3d)
            MyBase.New(status, "")
            Me.Value = value
        End Sub
    End Class
    Public Class PromptDoubleResult
        Inherits PromptResult
        Public ReadOnly Property Value As Double
        Friend Sub New(status As PromptStatus, value As Double)
            MyBase.New(status, "")
            Me.Value = value
        End Sub
    End Class
    Public Class PromptEntityResult
        Inherits PromptResult
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
        Friend Sub New(status As PromptStatus, id As ObjectId, picked As Point3d)
            MyBase.New(status, "")
            ObjectId = id : PickedPoint = picked
        End Sub
    End Class
    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status : Me.Value = value
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly ids As ObjectId()
        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return ids.Length
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return CType(ids.Clone(), ObjectId())
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ids.Select(Function(i) New SelectedObject(i)).GetEnumerator()
        End Function
    End Class
    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class

    ''' <summary>Group codes ANDed together: 0 kind, 8 layer, 2 block name (wildcards), 1001 extended data application.</summary>
    Public Class SelectionFilter
        Private ReadOnly values As TypedValue()
        Public Sub New(values As TypedValue())
            Me.values = values
        End Sub
        Friend Function Accepts(e As Entity) As Boolean
            For Each v In values
                Dim pattern = If(v.Value Is Nothing, "*", v.Value.ToString())
                ' Only group codes 0, 8, 2 and 1001 are tested. Any other code, such as colour 62
                ' or the -4 operators that AutoCAD honours, is passed over, so this filter accepts
                ' more than AutoCAD would.
                Select Case v.TypeCode
                    Case 0
                        If Not Runtime.Wildcard.Matches(pattern, DBObject.DxfNameOf(e.GetType())) Then Return False
                    Case 8
                        If Not Runtime.Wildcard.Matches(pattern, e.Layer) Then Return False
                    Case 2
                        Dim br = TryCast(e, BlockReference)
                        If br Is Nothing OrElse Not Runtime.Wildcard.Matches(pattern, br.Name) Then Return False
                    Case 1001
                        If Not e.HasXDataApp(pattern) Then Return False
                End Select
            Next
            Return True
        End Function
    End Class

    Partial Public Class Editor
        Private ReadOnly document As ApplicationServices.Document
        Private implied As ObjectId()
        Friend Sub New(d As ApplicationServices.Document)
            document = d
        End Sub

        Public Sub WriteMessage(message As String, ParamArray args As Object())
            Console.Out.Write(If(args.Length = 0, message, String.Format(message, args)))
        End Sub

        ''' <summary>Shows the prompt and reads one answer; Nothing when the input is empty or ended.</summary>
        Private Function ReadAnswer(message As String) As String
            WriteMessage(message)
            Dim line = Console.In.ReadLine()
            Console.Out.WriteLine()
            If line Is Nothing OrElse line.Trim() = "" Then Return Nothing
            Return line.Trim()
        End Function
        Private Shared Function Num(text As String) As Double
            Return Double.Parse(text, Globalization.CultureInfo.InvariantCulture)
        End Function
        Private Shared Function NoAnswer(allowNone As Boolean, answer As String) As PromptStatus
            Return If(allowNone AndAlso answer Is Nothing, PromptStatus.None, PromptStatus.Cancel)
        End Function
        Private Shared Function ParsePoint(text As String) As Point3d
            Dim c = text.Split(","c).Select(Function(s) Num(s.Trim())).ToArray()
            Return New Point3d(c(0), c(1), If(c.Length > 2, c(2), 0))
        End Function

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function
        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Dim a = ReadAnswer(options.Message)
            If a Is Nothing Then Return New PromptPointResult(NoAnswer(options.AllowNone, a), Point3d.Origin)
            Try
                Return New PromptPointResult(PromptStatus.OK, ParsePoint(a))
            Catch ex As System.Exception
                Return New PromptPointResult(PromptStatus.Error, Point3d.Origin)
            End Try
        End Function
        Public Function GetCorner(options As PromptCornerOptions) As PromptPointResult
            Return GetPoint(options)
        End Function
        ''' <summary>A number as typed, times factor; no answer gives the default.</summary>
        Private Function ReadDouble(message As String, allowNone As Boolean, defaultValue As Double, factor As Double) As PromptDoubleResult
            Dim a = ReadAnswer(message)
            If a Is Nothing Then Return New PromptDoubleResult(NoAnswer(allowNone, a), defaultValue)
            Try
                Return New PromptDoubleResult(PromptStatus.OK, Num(a) * factor)
            Catch ex As System.Exception
                Return New PromptDoubleResult(PromptStatus.Error, 0)
            End Try
        End Function
        ''' <summary>The angle is typed in degrees, counter-clockwise from the X axis, and returned in radians.</summary>
        Public Function GetAngle(options As PromptAngleOptions) As PromptDoubleResult
            Return ReadDouble(options.Message, options.AllowNone, 0, Math.PI / 180)
        End Function
        Public Function GetDouble(message As String) As PromptDoubleResult
            Return GetDouble(New PromptDoubleOptions(message))
        End Function
        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            ' AllowNegative and AllowZero are not read, so any number comes back with OK. AutoCAD
            ' instead rejects such values and asks again.
            Return ReadDouble(options.Message, options.AllowNone, options.DefaultValue, 1)
        End Function

        Private Function FindHandle(text As String) As ObjectId
            Try
                Dim id = document.Database.GetObjectId(False, New Handle(Convert.ToInt64(text, 16)), 0)
                Return If(id.IsErased, ObjectId.Null, id)
            Catch ex As System.Exception
                Return ObjectId.Null
            End Try
        End Function
        ''' <summary>The answer is the entity's handle, optionally followed by the picked point.</summary>
        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Dim a = ReadAnswer(options.Message)
            If a Is Nothing Then Return New PromptEntityResult(NoAnswer(options.AllowNone, a), ObjectId.Null, Point3d.Origin)
            Dim parts = a.Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
            Dim id = FindHandle(parts(0))
            If id.IsNull Then Return New PromptEntityResult(PromptStatus.Error, id, Point3d.Origin)
            Return New PromptEntityResult(PromptStatus.OK, id, If(parts.Length > 1, ParsePoint(parts(1)), Point3d.Origin))
        End Function

        Private Function Selected(ids As IEnumerable(Of ObjectId)) As PromptSelectionResult
            Dim arr = ids.ToArray()
            If arr.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(arr))
        End Function
        Private Function Accepted(ids As IEnumerable(Of ObjectId), filter As SelectionFilter) As IEnumerable(Of ObjectId)
            Return ids.Where(Function(i) Not i.IsNull AndAlso TypeOf i.GetObject(OpenMode.ForRead) Is Entity AndAlso
                                          (filter Is Nothing OrElse filter.Accepts(DirectCast(i.GetObject(OpenMode.ForRead), Entity))))
        End Function
        Private Function SpaceEntities() As IEnumerable(Of ObjectId)
            Return document.Database.ModelSpace().Entities().Select(Function(e) e.ObjectId)
        End Function

        ''' <summary>The answer is a list of handles separated by spaces; the filter drops what does not fit.</summary>
        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), Nothing)
        End Function
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), filter)
        End Function
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim a = ReadAnswer(options.MessageForAdding)
            If a Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
            Dim ids = a.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(AddressOf FindHandle)
            If Not options.AllowDuplicates Then ids = ids.Distinct()
            Return Selected(Accepted(ids, filter))
        End Function
        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return Selected(Accepted(LayoutEntities(), filter))
        End Function
        ''' <summary>Entities whose extents touch the window between the two corners.</summary>
        Public Function SelectCrossingWindow(p1 As Point3d, p2 As Point3d) As PromptSelectionResult
            Return SelectCrossingWindow(p1, p2, Nothing)
        End Function
        Public Function SelectCrossingWindow(p1 As Point3d, p2 As Point3d, filter As SelectionFilter) As PromptSelectionResult
            Dim x1 = Math.Min(p1.X, p2.X), x2 = Math.Max(p1.X, p2.X), y1 = Math.Min(p1.Y, p2.Y), y2 = Math.Max(p1.Y, p2.Y)
            Dim touches = Function(id As ObjectId)
                              Try
                                  Dim ext = DirectCast(id.GetObject(OpenMode.ForRead), Entity).GeometricExtents
                                  ' Only bounding boxes are compared. An entity whose extents
                                  ' overlap the window is selected even when its geometry does not
                                  ' cross it, unlike AutoCAD's crossing selection.
                                  Return ext.MinPoint.X <= x2 AndAlso ext.MaxPoint.X >= x1 AndAlso ext.MinPoint.Y <= y2 AndAlso ext.MaxPoint.Y >= y1
                              Catch ex As Runtime.Exception
                                  Return False
                              End Try
                          End Function
            Return Selected(Accepted(SpaceEntities().Where(touches), filter))
        End Function
        Public Function SelectImplied() As PromptSelectionResult
            If implied Is Nothing OrElse implied.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return Selected(implied)
        End Function
        Public Sub SetImpliedSelection(ids As ObjectId())
            implied = ids
        End Sub

        ''' <summary>
        ''' Regen and UpdateScreen do nothing here. In AutoCAD they redraw the display.
        ''' </summary>
        Public Sub Regen()
        End Sub
        Public Sub UpdateScreen()
        End Sub
        Public Function GetCurrentView() As ViewTableRecord
            ' The stored record itself is returned, so edits to it change the current view at
            ' once. AutoCAD's GetCurrentView returns a new record, which takes effect only through
            ' SetCurrentView.
            Return currentView
        End Function
        Public Sub SetCurrentView(view As ViewTableRecord)
            currentView = view
        End Sub
        Private currentView As New ViewTableRecord With {.Height = 100, .Width = 160}
    End Class
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Class ViewTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Height As Double
        Public Property Width As Double
    End Class
End Namespace
