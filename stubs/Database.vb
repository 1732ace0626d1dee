' Stand-in for the CAD host's drawing database (Autodesk.AutoCAD.DatabaseServices): an in-memory
' object table keyed by handle, symbol tables, transactions and extended data. Changes apply at
' once; a transaction tracks what it opened and created, and Abort erases what it created.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Enum FindFileHint
        [Default] = 0
    End Enum

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 1
        OpenForReadAndWriteNoShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Public Enum DxfCode
        Start = 0
        Text = 1
        BlockName = 2
        LayerName = 8
        ExtendedDataRegAppName = 1001
        ExtendedDataAsciiString = 1000
        ExtendedDataReal = 1040
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
        ExtendedDataHandle = 1005
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Class RXClass
        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Friend Sub New(name As String, dxf As String)
            Me.Name = name : DxfName = dxf
        End Sub
        Public Shared Function GetClass(t As Type) As RXClass
            Return New RXClass(t.Name, DBObject.DxfNameOf(t))
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, RXClass)
            Return o IsNot Nothing AndAlso o.Name = Name
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return Name.GetHashCode()
        End Function
        Public Shared Operator =(a As RXClass, b As RXClass) As Boolean
            Return Equals(a, b)
        End Operator
        Public Shared Operator <>(a As RXClass, b As RXClass) As Boolean
            Return Not Equals(a, b)
        End Operator
    End Class

    Public Structure ObjectId
        Friend ReadOnly Target As DBObject
        Friend Sub New(o As DBObject)
            Target = o
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Target IsNot Nothing AndAlso Target.IsErased
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Target Is Nothing, New Handle(0), Target.Handle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Target?.Database
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return RXClass.GetClass(Target.GetType())
            End Get
        End Property
        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False)
        End Function
        ''' <summary>
        ''' Opens the object even when no transaction is active, and it ignores the mode. In
        ''' AutoCAD, ObjectId.GetObject needs a top transaction and throws eNoActiveTransactions
        ''' without one.
        ''' </summary>
        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            If Target Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.NullObjectId)
            If Target.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(Runtime.ErrorStatus.WasErased)
            Target.Database?.TransactionManager.TopTransaction?.Opened(Target)
            Return Target
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target Is b.Target
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target IsNot b.Target
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso CType(obj, ObjectId) = Me
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Target Is Nothing, 0, Target.GetHashCode())
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Handle.Value & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits System.Collections.ObjectModel.Collection(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            For Each i In ids
                Add(i)
            Next
        End Sub
    End Class

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Sub New(typeCode As Integer)
            Me.New(typeCode, Nothing)
        End Sub
    End Structure

    Partial Public Class ResultBuffer
        Implements IEnumerable, IDisposable
        Private ReadOnly items As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            items.AddRange(values)
        End Sub
        Public Sub Add(v As TypedValue)
            items.Add(v)
        End Sub
        Public Function AsArray() As TypedValue()
            Return items.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Every object of the drawing.</summary>
    Public Class DBObject
        Implements IDisposable
        Friend Database As Database
        Private handleValue As Long
        Private xdataItems As New List(Of TypedValue)
        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Database Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(handleValue)
            End Get
        End Property
        Public Property OwnerId As ObjectId
        Public ReadOnly Property IsErased As Boolean
            Get
                Return erased
            End Get
        End Property
        Private erased As Boolean
        ''' <summary>
        ''' Always True, and nothing here checks the open mode, unlike AutoCAD, where an object
        ''' opened ForRead is not write-enabled and changing it throws eNotOpenForWrite until
        ''' UpgradeOpen is called. In this stub, UpgradeOpen and DowngradeOpen change nothing.
        ''' </summary>
        Public ReadOnly Property IsWriteEnabled As Boolean = True
        Public ReadOnly Property IsNewObject As Boolean
            Get
                Return Database Is Nothing
            End Get
        End Property

        Friend Sub Attach(db As Database, handle As Long)
            Database = db : handleValue = handle
        End Sub
        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](eraseIt As Boolean)
            erased = eraseIt
        End Sub
        Public Sub UpgradeOpen()
        End Sub
        Public Sub DowngradeOpen()
        End Sub
        Public Overridable Function Clone() As Object
            Dim c = DirectCast(MemberwiseClone(), DBObject)
            c.Database = Nothing : c.handleValue = 0 : c.erased = False
            c.xdataItems = New List(Of TypedValue)(xdataItems)
            Return c
        End Function
        ''' <summary>Extended data: groups each starting with a 1001 application name.</summary>
        Public Property XData As ResultBuffer
            Get
                If xdataItems.Count = 0 Then Return Nothing
                Return New ResultBuffer(xdataItems.ToArray())
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                ' Setting replaces only the groups of the applications named in the value.
                Dim incoming = value.AsArray()
                Dim apps = incoming.Where(Function(t) t.TypeCode = 1001).Select(Function(t) CStr(t.Value).ToUpperInvariant()).ToList()
                Dim kept As New List(Of TypedValue), keep = True
                For Each t In xdataItems
                    If t.TypeCode = 1001 Then keep = Not apps.Contains(CStr(t.Value).ToUpperInvariant())
                    If keep Then kept.Add(t)
                Next
                For Each t In incoming
                    If Not (t.TypeCode = 1001 AndAlso incoming.Length = 1) Then kept.Add(t)
                Next
                xdataItems = kept
            End Set
        End Property
        Public Function GetXDataForApplication(app As String) As ResultBuffer
            Dim r As New List(Of TypedValue), inApp = False
            For Each t In xdataItems
                If t.TypeCode = 1001 Then inApp = String.Equals(CStr(t.Value), app, StringComparison.OrdinalIgnoreCase)
                If inApp Then r.Add(t)
            Next
            Return If(r.Count = 0, Nothing, New ResultBuffer(r.ToArray()))
        End Function
        Friend Function HasXDataApp(app As String) As Boolean
            Return xdataItems.Any(Function(t) t.TypeCode = 1001 AndAlso Runtime.Wildcard.Matches(app, CStr(t.Value)))
        End Function
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
        ''' <summary>The DXF class name used by selection filters (group code 0).</summary>
        Friend Shared Function DxfNameOf(t As Type) As String
            Dim a = CType(Attribute.GetCustomAttribute(t, GetType(DxfNameAttribute)), DxfNameAttribute)
            Return If(a Is Nothing, t.Name.ToUpperInvariant(), a.Name)
        End Function
    End Class

    <AttributeUsage(AttributeTargets.Class, Inherited:=False)>
    Friend Class DxfNameAttribute
        Inherits Attribute
        Public ReadOnly Name As String
        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Partial Public Class Transaction
        Implements IDisposable
        Private ReadOnly manager As TransactionManager
        Private ReadOnly created As New List(Of DBObject)
        Private ended As Boolean
        Friend Sub New(m As TransactionManager)
            manager = m
        End Sub
        Friend Sub Opened(o As DBObject)
        End Sub
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.GetObject(mode, False)
        End Function
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return id.GetObject(mode, openErased)
        End Function
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Return id.GetObject(mode, openErased)
        End Function
        Public Sub AddNewlyCreatedDBObject(o As DBObject, add As Boolean)
            If add Then created.Add(o) Else o.Erase(True)
        End Sub
        Public Sub Commit()
            Finish()
        End Sub
        ''' <summary>
        ''' Only erases objects added through AddNewlyCreatedDBObject; changes made to objects that
        ''' already existed stay. In AutoCAD, Abort rolls back every change made in the transaction.
        ''' </summary>
        Public Sub Abort()
            For Each o In created
                o.Erase(True)
            Next
            Finish()
        End Sub
        Private Sub Finish()
            If ended Then Return
            ended = True
            manager.EndTransaction(Me)
        End Sub
        ''' <summary>
        ''' Ends the transaction without erasing anything it created, so its changes stay as if
        ''' committed. In AutoCAD, disposing a transaction that was not committed aborts it.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Finish()
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly stack As New List(Of Transaction)
        Friend Sub New()
        End Sub
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(stack.Count = 0, Nothing, stack(stack.Count - 1))
            End Get
        End Property
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return stack.Count
            End Get
        End Property
        Public Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            stack.Add(t)
            Return t
        End Function
        Friend Sub EndTransaction(t As Transaction)
            stack.Remove(t)
        End Sub
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.GetObject(mode, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return id.GetObject(mode, openErased)
        End Function
        Public Sub QueueForGraphicsFlush()
        End Sub
        Public Sub AddNewlyCreatedDBObject(o As DBObject, add As Boolean)
            TopTransaction?.AddNewlyCreatedDBObject(o, add)
        End Sub
    End Class

    Public Class HostApplicationServices
        Private Shared working As Database
        ''' <summary>The drawing worked on: the active document's, unless another one was set.</summary>
        Public Shared Property WorkingDatabase As Database
            Get
                Return If(working, ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database)
            End Get
            Set(value As Database)
                working = If(value Is ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, Nothing, value)
            End Set
        End Property
        Public Shared ReadOnly Property Current As New HostApplicationServices
        ''' <summary>Looks for the file as given, then beside the drawing.</summary>
        Public Function FindFile(fileName As String, db As Database, hint As FindFileHint) As String
            If IO.File.Exists(fileName) Then Return IO.Path.GetFullPath(fileName)
            If db IsNot Nothing AndAlso db.Filename <> "" Then
                Dim p = IO.Path.Combine(IO.Path.GetDirectoryName(db.Filename), IO.Path.GetFileName(fileName))
                If IO.File.Exists(p) Then Return p
            End If
            Throw New Runtime.Exception(Runtime.ErrorStatus.FileNotFound)
        End Function
    End Class

End Namespace
