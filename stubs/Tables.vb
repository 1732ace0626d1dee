' Stand-in for the CAD host's drawing database (Autodesk.AutoCAD.DatabaseServices): the Database
' object itself, its symbol tables (blocks, layers, text styles, registered applications) and the
' base class of drawn entities.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Class Database
        Implements IDisposable
        Private ReadOnly objects As New Dictionary(Of Long, DBObject)
        Private nextHandle As Long = 1
        Public ReadOnly Property TransactionManager As ApplicationServices.TransactionManager = New ApplicationServices.TransactionManager()
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property TextStyleTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Public Property Clayer As ObjectId
        Public Property Textstyle As ObjectId
        Public Property Tablestyle As ObjectId
        Public Property Filename As String = ""
        ''' <summary>Extra data that other parts of the stand-in (the civil document) keep per drawing.</summary>
        Friend ReadOnly Extensions As New Dictionary(Of String, Object)

        Public Sub New()
            Me.New(True, False)
        End Sub
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            Dim bt As New BlockTable(), lt As New LayerTable(), ts As New TextStyleTable(), ra As New RegAppTable()
            _BlockTableId = AddObject(bt) : _LayerTableId = AddObject(lt)
            _TextStyleTableId = AddObject(ts) : _RegAppTableId = AddObject(ra)
            If Not buildDefaultDrawing Then Return
            bt.Add(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
            bt.Add(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace})
            Clayer = lt.Add(New LayerTableRecord With {.Name = "0"})
            Textstyle = ts.Add(New TextStyleTableRecord With {.Name = "Standard"})
            Tablestyle = AddObject(New DBObject())
            ra.Add(New RegAppTableRecord With {.Name = "ACAD"})
        End Sub

        Friend Function AddObject(o As DBObject) As ObjectId
            If o.Database Is Nothing Then
                o.Attach(Me, nextHandle)
                objects(nextHandle) = o
                nextHandle += 1
            End If
            Return o.ObjectId
        End Function

        ''' <summary>Every live object of the drawing, in the order it was added.</summary>
        Friend Function AllObjects() As IEnumerable(Of DBObject)
            Return objects.Values.Where(Function(o) Not o.IsErased)
        End Function

        Friend Function ModelSpace() As BlockTableRecord
            Dim bt = DirectCast(BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Return DirectCast(bt(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead), BlockTableRecord)
        End Function

        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            Dim o As DBObject = Nothing
            If objects.TryGetValue(objHandle.Value, o) Then Return o.ObjectId
            Throw New Runtime.Exception(Runtime.ErrorStatus.UnknownHandle)
        End Function

        ''' <summary>Reading drawing files is the CAD host's own work and is not rebuilt here.</summary>
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            Throw New Runtime.Exception(Runtime.ErrorStatus.NotImplementedYet)
        End Sub

        ''' <summary>Copies the source drawing's model space into a new block definition.</summary>
        Public Function Insert(blockName As String, source As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim btr As New BlockTableRecord With {.Name = blockName}
            Dim id = DirectCast(BlockTableId.GetObject(OpenMode.ForWrite), BlockTable).Add(btr)
            For Each e In source.ModelSpace().Entities()
                btr.AppendEntity(DirectCast(e.Clone(), Entity))
            Next
            Return id
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Overridable Property Name As String = ""
    End Class

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Private ReadOnly records As New List(Of SymbolTableRecord)
        Private Function Find(name As String) As SymbolTableRecord
            Return records.FirstOrDefault(Function(r) Not r.IsErased AndAlso String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return records.Any(Function(r) r.ObjectId = id AndAlso Not r.IsErased)
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim r = Find(name)
                If r Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.KeyNotFound)
                Return r.ObjectId
            End Get
        End Property
        Public Function Add(record As SymbolTableRecord) As ObjectId
            If Has(record.Name) Then Throw New Runtime.Exception(Runtime.ErrorStatus.DuplicateRecordName)
            Database.AddObject(record)
            record.OwnerId = ObjectId
            records.Add(record)
            Return record.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return records.Where(Function(r) Not r.IsErased).Select(Function(r) r.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class
    Public Class LayerTable
        Inherits SymbolTable
    End Class
    Public Class TextStyleTable
        Inherits SymbolTable
    End Class
    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Public Property IsFrozen As Boolean
        Public Property IsOff As Boolean
        Public Property IsLocked As Boolean
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property FileName As String = ""
        Public Property IsShapeFile As Boolean
        Public Property TextSize As Double
        Public Property XScale As Double = 1
    End Class

    Partial Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Private ReadOnly items As New List(Of Entity)
        Public Property Origin As Point3d
        Public ReadOnly Property IsFromExternalReference As Boolean
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*")
            End Get
        End Property
        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                Return items.Any(Function(e) TypeOf e Is AttributeDefinition AndAlso Not e.IsErased)
            End Get
        End Property
        Public Function AppendEntity(e As Entity) As ObjectId
            Database.AddObject(e)
            e.OwnerId = ObjectId
            items.Add(e)
            Return e.ObjectId
        End Function
        Friend Function Entities() As IEnumerable(Of Entity)
            Return items.Where(Function(e) Not e.IsErased).ToList()
        End Function
        Public Function GetXrefDatabase(includeUnresolved As Boolean) As Database
            Return Nothing
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entities().Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Entity
        Inherits DBObject
        Public Property Layer As String = "0"
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
        Public Property ColorIndex As Integer
            Get
                Return Color.ColorIndex
            End Get
            Set(value As Integer)
                Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(value))
            End Set
        End Property
        Public Property Linetype As String = "ByLayer"
        Public Property LinetypeScale As Double = 1
        Public Property Visible As Boolean = True
        Public ReadOnly Property BlockId As ObjectId
            Get
                Return OwnerId
            End Get
        End Property
        Public ReadOnly Property LayerId As ObjectId
            Get
                Dim lt = DirectCast(Database.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                Return lt(Layer)
            End Get
        End Property
        Public Sub SetDatabaseDefaults()
        End Sub
        ''' <summary>The points that bound the entity; each kind of entity gives its own.</summary>
        Friend Overridable Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {}
        End Function
        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim pts = ExtentPoints().ToList()
                If pts.Count = 0 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidExtents)
                Return New Extents3d(New Point3d(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Min(Function(p) p.Z)),
                                     New Point3d(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), pts.Max(Function(p) p.Z)))
            End Get
        End Property
        Public Overridable Sub TransformBy(m As Matrix3d)
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Colors
    Public Enum ColorMethod
        ByAci = 195
        ByBlock = 193
        ByLayer = 192
        ByColor = 194
    End Enum

    Public Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Public ReadOnly Property ColorIndex As Short
        Private Sub New(m As ColorMethod, i As Short)
            ColorMethod = m : ColorIndex = i
        End Sub
        Public Shared Function FromColorIndex(m As ColorMethod, index As Short) As Color
            If m = ColorMethod.ByLayer Then index = 256
            If m = ColorMethod.ByBlock Then index = 0
            Return New Color(m, index)
        End Function
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return ColorMethod = ColorMethod.ByLayer
            End Get
        End Property
    End Class
End Namespace
