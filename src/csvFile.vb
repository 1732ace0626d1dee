Option Strict On

Imports System
Imports System.Windows.Forms

''' <summary>A csvFile object makes reading and writing Comma-Separated
''' Value (CSV) files easy.  Note that it is also compatible with 
''' tab-separated value files.  Use the object name followed by 
''' .whatever to access the different properties of the object.
''' </summary>
Public Class csvFile

    ''' <summary>
    ''' Path of the last file loaded or saved; save() with no argument writes back here and throws
    ''' filenameRequiredException while it is still Nothing.
    ''' </summary>
    Private filename As String = Nothing
    ''' <summary>
    ''' Becomes True only after a file has been read by one of the filename constructors.
    ''' </summary>
    Private _valid As Boolean = False
    ''' <summary>
    ''' Stays True until the first addField call creates row 0, which holds the field names;
    ''' addRecord refuses to run while it is True.
    ''' </summary>
    Private _empty As Boolean = True
    ''' <summary>
    ''' Row 0 is the header row of field names and later rows are records, so record and row indexes
    ''' share one numbering in which the first record is 1; width, bounds checks and addRecord all
    ''' take the column count from row 0.
    ''' </summary>
    Public _rows As New List(Of List(Of String))
    ''' <summary>
    ''' Controls the ignoreCase flag used by fieldColumnNumber, so field names match exactly by
    ''' default.
    ''' </summary>
    Private _dataHeadersCaseSensitive As Boolean = True
    ''' <summary>
    ''' Column count found by the last csvDecode after padding and trimming; later column edits do
    ''' not change it.
    ''' </summary>
    Private ListWidth As Integer

    ''' <summary>Creates an empty csvFile object</summary>
    Public Sub New()
    End Sub

    ''' <summary>Creates a csvFile object that is width fields
    ''' long and height records high.  The data in the fields
    ''' is set to en empty string</summary>
    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        ' The first addColumn goes through addField, which creates the header row, so the column
        ' loop both builds row 0 and sets the width.
        For i As Integer = 1 To width
            addColumn()
        Next
        ' Starts at 2 because row 0 already exists; New(3,2) gives a header row and one record,
        ' each three empty cells. With width 0 no header row is created, so a height above 1 makes
        ' addRecord throw.
        For i As Integer = 2 To height
            addRow()
        Next
    End Sub

    ''' <summary>Creates a csvFile object and fills it with
    ''' information from the CSV file specified.</summary>
    Public Sub New(ByVal filename As String)
        ' Seeds a single empty cell so csvDecode can overwrite _rows(0)(0) with the first field
        ' instead of adding to an empty list.
        Me.New(1, 1)
        Dim data As String = System.IO.File.ReadAllText(filename)
        Dim pb As ProgressBar = Nothing
        ' A Nothing progress bar makes csvDecode skip all progress updates.
        csvDecode(data, pb)
        Dim i As Integer
        For i = 0 To width - 1
        Next
        Me.filename = filename
        ' Marking the object non-empty stops a later addField from creating a second header row
        ' above the loaded data.
        _empty = False
        _valid = True
    End Sub

    ''' <summary>
    ''' Creates a csvFile object and fills it with 
    ''' informaiton from the CSV file specified.  Provides
    ''' a way to display an intiger in case the file is large.
    ''' </summary>
    ''' <param name="filename">location of the CSV file to load</param>
    ''' <param name="pb">progressBar object to display the progress of
    ''' the loading process</param>
    Public Sub New(ByVal filename As String, ByRef pb As ProgressBar)
        ' Same loading path as the constructor above, but csvDecode moves the given bar one step
        ' per 1000 characters read.
        Me.New(1, 1)
        Dim data As String = System.IO.File.ReadAllText(filename)
        csvDecode(data, pb)
        For i As Integer = 0 To width - 1
        Next
        Me.filename = filename
        _empty = False
        _valid = True
    End Sub

    ''' <summary>
    ''' Parses the text one character at a time with flags for quoted text, a closed quote, field
    ''' end and row end, then pads every row to the widest one, drops trailing columns and rows that
    ''' are blank throughout, and stores the final width in ListWidth.
    ''' </summary>
    Private Sub csvDecode(ByRef source As String, Optional ByRef pb As ProgressBar = Nothing)
        Dim currentRow As Integer = 0
        Dim currentColumn As Integer = 0
        Dim maxColl As Integer = 0
        Dim destination As String = ""
        Dim charNum As Integer
        Dim theChar As Char
        Dim theCharAndNext As String
        Dim theCharNum As Integer
        Dim inQuotes As Boolean = False
        Dim atEndOfQuotes As Boolean = False
        Dim atEndOfField As Boolean = False
        Dim atEndOfRow As Boolean = False
        Dim progress As Boolean
        If pb Is Nothing Then
            progress = False
        Else
            progress = True
            pb.Minimum = 0
            ' CInt rounds, so 2600 characters gives a maximum of 3, while the per-1000 increments
            ' below reach only 2.
            pb.Maximum = CInt(Len(source) / 1000)
        End If
        ' A line feed ends the row. A carriage return outside quotes is dropped, so both LF and
        ' CRLF line breaks read the same.
        For charNum = 1 To Len(source)
            theChar = CChar(Mid(source, charNum, 1))
            theCharAndNext = Mid(source, charNum, 2)
            theCharNum = Asc(theChar)
            Select Case theChar
                Case """"c
                    ' A quote opens quoted text only as the first character of a field; a quote in
                    ' the middle of an unquoted field matches neither branch and is dropped.
                    If destination = "" And inQuotes = False Then
                        inQuotes = True
                    ElseIf inQuotes = True Then
                        ' Inside quotes a doubled quote stands for one literal quote, so "a""b"
                        ' yields a"b.
                        If theCharAndNext = """""" Then
                            destination = destination & """"
                            ' Skips the second quote of the pair; Continue For then advances past
                            ' it, so it is not read again as a closing quote.
                            charNum = charNum + 1
                            Continue For
                        Else
                            inQuotes = False
                            ' After the closing quote, other characters up to the next comma or
                            ' line feed are discarded, so "ab"x, yields ab.
                            atEndOfQuotes = True
                        End If
                    End If
                Case ","c
                    If inQuotes = True Then
                        destination = destination & theChar
                    Else
                        atEndOfField = True
                    End If
                Case ControlChars.Lf
                    If inQuotes = True Then
                        destination = destination & theChar
                    Else
                        atEndOfField = True
                        atEndOfRow = True
                    End If
                Case ControlChars.Cr
                    If inQuotes = True Then
                        destination = destination & theChar
                    End If
                Case Else
                    If atEndOfQuotes = False And theCharNum <> 13 Then
                        destination = destination & CStr(theChar)
                    End If
            End Select
            ' Flushes the last field when the text does not end with a line break. When it does
            ' end with one, the empty row added below is removed again by the bottom-row trim.
            If charNum = Len(source) Then
                atEndOfField = True
            End If
            If atEndOfField = True Then
                ' The first field fills the seeded cell, and every later field is appended to the
                ' current row.
                If currentRow = 0 And currentColumn = 0 Then
                    _rows(0)(0) = destination
                Else
                    _rows(currentRow).Add(destination)
                End If
                currentColumn = currentColumn + 1
                atEndOfField = False
                atEndOfQuotes = False
                ' Resetting the quote state here lets each field decide for itself whether it is
                ' quoted.
                inQuotes = False
                destination = ""
            End If
            If atEndOfRow = True Then
                If currentColumn > maxColl Then
                    maxColl = currentColumn
                End If
                currentColumn = 0
                currentRow = currentRow + 1
                _rows.Add(New List(Of String))
                atEndOfRow = False
            End If
            If progress = True Then
                If charNum Mod 1000 = 0 Then
                    pb.Value += 1
                End If
            End If
        Next
        ' A last line without a line break ends its row here.
        If currentColumn > maxColl Then maxColl = currentColumn
        ' Pads short rows with empty strings so every row has maxColl cells; the indexing in the
        ' trimming loops below needs equal lengths.
        For rows = 0 To _rows.Count - 1
            Do Until _rows(rows).Count >= maxColl
                _rows(rows).Add("")
            Loop
        Next
        Dim removeColumn As Boolean = True
        Do While removeColumn = True And maxColl > 0
            For rows = 0 To _rows.Count - 1
                ' A column is dropped only if it is empty in every row, the header included. For
                ' rows a,b, and c,d, maxColl starts at 3, the third column is removed, and the
                ' width becomes 2.
                If _rows(rows)(maxColl - 1) = "" Then
                    removeColumn = True
                Else
                    removeColumn = False
                    Exit For
                End If
            Next
            If removeColumn = True Then
                maxColl = maxColl - 1
                For rows = 0 To _rows.Count - 1
                    _rows(rows).RemoveAt(maxColl)
                Next
            End If
        Loop
        ' remove empty rows from bottom of file
        Dim removeRow As Boolean = True
        ' Column trimming stops at a column that has a non-empty cell, so this loop stops at that
        ' cell's row and never empties the list. Blank rows above the last non-blank row are kept.
        Do While removeRow = True And maxColl > 0
            For cols = 0 To maxColl - 1
                If _rows(_rows.Count - 1)(cols) = "" Then
                    removeRow = True
                Else
                    removeRow = False
                    Exit For
                End If
            Next
            If removeRow = True Then
                _rows.RemoveAt(_rows.Count - 1)
            End If
        Loop
        ListWidth = maxColl
    End Sub

    ''' <summary>
    ''' Every value is quoted, whatever its content, and inner quotes are doubled: ab"c becomes
    ''' "ab""c" and an empty string becomes "".
    ''' </summary>
    Private Function csvEncode(ByVal source As String) As String
        Dim dest As String = """"
        Dim numChar As Integer
        Dim currentChar As String
        For numChar = 1 To Len(source)
            currentChar = Mid(source, numChar, 1)
            ' replace " with ""
            If currentChar = """" Then
                dest = dest & """"""
            Else
                dest = dest & currentChar
            End If
        Next
        dest = dest & """"
        Return dest
    End Function
    Public Sub addColumn(Optional ByVal defaultValue As String = "")
        ' The new column takes an empty header, and the loop then sets every row to defaultValue,
        ' including row 0, so the header cell also gets that value.
        addField("", "")
        For i = 0 To _rows.Count - 1
            Me.cell(i, width - 1) = defaultValue
        Next
    End Sub
    Public Sub addField(ByVal name As String, Optional ByVal defaultValue As String = "")
        ' The header row is created lazily on the first field, which is also what makes _empty
        ' False.
        If _empty = True Then
            _rows.Add(New List(Of String))
            _empty = False
        End If
        _rows(0).Add(name)
        For i As Integer = 1 To _rows.Count - 1
            _rows(i).Add(defaultValue)
        Next
    End Sub
    Public Function addRecord() As Integer
        If _empty = True Then
            ' No header row means there is no column count to give the new record.
            Throw New fieldNotFoundException()
        End If
        ' Returned as the row index; with the header in row 0, the first record added gets 1.
        Dim newRow As Integer = _rows.Count
        _rows.Add(New List(Of String))
        For i As Integer = 1 To _rows(0).Count
            _rows(newRow).Add("")
        Next
        Return newRow
    End Function
    Public Function addRecord(ByVal data() As String) As Integer
        Dim i As Integer
        Dim count As Integer = addRecord()
        For i = 0 To _rows(0).Count - 1
            ' Missing entries become empty and extra entries are ignored; with width 3, {"x"}
            ' gives x,"","". An empty array has UBound -1, so every cell is blanked.
            If i > UBound(data) Then
                Me.cell(count, i) = ""
            Else
                Me.cell(count, i) = data(i)
            End If
        Next
        Return count
    End Function
    Public Sub addRow(Optional defaultValue As String = "")
        addRecord()
        If defaultValue <> "" Then
            Dim row = _rows.Count - 1
            For i = 0 To width - 1
                Me.cell(row, i) = defaultValue
            Next
        End If
    End Sub
    Public Sub deleteColumn(ByVal col As Integer)
        Dim i As Integer
        ' Only the upper bound is checked. The column is removed from every row, the header
        ' included.
        If col >= _rows(0).Count Then
            Throw New deleteNonexistentColumnException
        End If
        For i = 0 To _rows.Count - 1
            _rows(i).RemoveAt(col)
        Next
    End Sub
    Public Sub deleteField(ByVal name As String)
        Dim i As Integer = fieldColumnNumber(name)
        If i = -1 Then
            Throw New fieldNotFoundException
        Else
            deleteColumn(i)
        End If
    End Sub
    Public Sub deleteRecord(ByVal num As Integer)
        deleteRow(num)
    End Sub
    Public Sub deleteRow(ByVal num As Integer)
        ' Row 0 can be removed as well, and the next row then serves as the header.
        If num >= _rows.Count Then
            Throw New readPastEndOfTableException
        Else
            _rows.RemoveAt(num)
        End If
    End Sub
    Public Function fieldExists(ByVal st As String) As Boolean
        Return (fieldColumnNumber(st) <> -1)
    End Function
    Public Sub insertColumn(ByVal before As Integer, Optional defaultValue As String = "")
        Dim count As Integer
        ' Only an existing index is accepted, so a column cannot be inserted after the last one;
        ' addColumn covers that.
        If before >= _rows(0).Count Then
            Throw New modifyPastEndOfTableException
        End If
        For count = 0 To _rows.Count - 1
            _rows(count).Insert(before, defaultValue)
        Next
    End Sub
    Public Sub insertField(name As String, ByVal before As String, Optional defaultValue As String = "")
        Dim count As Integer
        Dim beforeI As Integer = fieldColumnNumber(before)
        If beforeI = -1 Then
            Throw New fieldNotFoundException
        End If
        _rows(0).Insert(beforeI, name)
        For count = 1 To _rows.Count - 1
            _rows(count).Insert(beforeI, defaultValue)
        Next
    End Sub
    Public Sub insertRecord(ByVal before As Integer)
        If before >= _rows.Count Then
            Throw New modifyPastEndOfTableException
        End If
        ' The count is read before the insert because when before is 0 the new empty list itself
        ' becomes _rows(0).
        Dim noc As Integer = _rows(0).Count
        _rows.Insert(before, New List(Of String))
        Dim count As Integer
        For count = 1 To noc
            _rows(before).Add("")
        Next
    End Sub
    Public Sub insertRecord(
        ByVal before As Integer, ByVal data() As String)
        Dim count As Integer
        insertRecord(before)
        For count = 0 To _rows(0).Count - 1
            If count > UBound(data) Then
                _rows(before)(count) = ""
            Else
                _rows(before)(count) = data(count)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Every cell of the new row, including any header cell when before is 0, is set to
    ''' defaultValue.
    ''' </summary>
    Public Sub insertRow(ByVal before As Integer, Optional defaultValue As String = "")
        Dim count As Integer
        insertRecord(before)
        For count = 0 To _rows(0).Count - 1
            _rows(before)(count) = defaultValue
        Next
    End Sub
    Public Sub save()
        If filename Is Nothing Then
            Throw New filenameRequiredException
        Else
            save(filename)
        End If
    End Sub
    Public Sub save(ByVal filename As String)
        Dim row As Integer
        Dim col As Integer
        Dim raw As String = ""
        For row = 0 To height - 1
            For col = 0 To width - 1
                ' Every cell goes through csvEncode, so output fields are always quoted.
                raw = raw & csvEncode(_rows(row)(col))
                If col <> width - 1 Then
                    raw = raw & ","
                End If
            Next
            ' Rows are joined with CRLF and the text has no trailing line break; csvDecode drops
            ' the CR outside quotes, so the file reads back with the same rows.
            If row <> (height - 1) Then
                raw = raw & vbCrLf
            End If
        Next
        System.IO.File.WriteAllText(filename, raw)
        ' Later calls to save() with no argument write to this path.
        Me.filename = filename
    End Sub
    Default Public Property cell(ByVal row As Integer, ByVal col As Integer) As String
        Get
            ' Reading outside the table returns Nothing and writing outside it is silently
            ' ignored; the column bound comes from the header row. Negative indexes are not
            ' checked and are left to the List indexer.
            If row >= _rows.Count OrElse col >= _rows(0).Count Then
                Return Nothing
            End If
            Return _rows(row)(col)
        End Get
        Set(ByVal value As String)
            If row < _rows.Count AndAlso col < _rows(0).Count Then _rows(row)(col) = value
        End Set
    End Property

    Public Function RowArray(iInd As Integer) As Object()
        ' Cells beyond the header width are removed from the stored row itself, not only from the
        ' returned array.
        While _rows(iInd).Count > width
            _rows(iInd).RemoveAt(width)
        End While
        Return _rows(iInd).ToArray
    End Function

    Public Property data(ByVal field As String,
                         ByVal record As Integer) As String
        Get
            If record >= _rows.Count Then
                Throw New readPastEndOfTableException
            End If
            If fieldColumnNumber(field) = -1 Then
                Throw New fieldNotFoundException
            End If
            ' Record 0 is the header row, so data(f, 0) returns the field name itself.
            Return _rows(record)(fieldColumnNumber(field))
        End Get

        Set(ByVal value As String)
            Dim i As Integer
            ' Writing grows the table as needed. On an empty object, data("Name", 3) = "x" creates
            ' the header ["Name"], adds records 1 to 3, then sets row 3.
            If _empty = True Then addField(field)
            If record >= _rows.Count Then
                For i = _rows.Count To record
                    addRecord()
                Next
            End If
            If Me.fieldExists(field) = False Then
                Me.addField(field)
            End If
            _rows(record)(fieldColumnNumber(field)) = value
        End Set
    End Property
    Public Property dbTableCaseSensitive As Boolean
        Get
            Return _dataHeadersCaseSensitive
        End Get
        Set(ByVal value As Boolean)
            _dataHeadersCaseSensitive = value
        End Set
    End Property

    Private ReadOnly Property fieldColumnNumber(fieldName As String) As Integer
        Get
            Dim i As Integer
            For i = 0 To _rows(0).Count - 1
                ' The ignoreCase argument is the inverse of the case-sensitive flag. With
                ' duplicate names the first match wins, and -1 means not found.
                If String.Compare(fieldName, _rows(0)(i), Not _dataHeadersCaseSensitive) = 0 Then
                    Return i
                End If
            Next
            Return -1
        End Get
    End Property
    ''' <summary>
    ''' Counts the header row, so a table with two records has height 3.
    ''' </summary>
    Public ReadOnly Property height As Integer
        Get
            Return _rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Taken from the header row, so this throws while no header row exists.
    ''' </summary>
    Public ReadOnly Property width As Integer
        Get
            Return _rows(0).Count
        End Get
    End Property
    Public ReadOnly Property colls As Integer
        Get
            Return ListWidth
        End Get
    End Property

    ''' <summary>
    ''' These nested exceptions carry no message; callers tell failures apart only by catching the
    ''' specific type.
    ''' </summary>
    Public Class deleteNonexistentColumnException
        Inherits Exception
        Public Sub New()
        End Sub
    End Class

    Public Class deleteNonexistentRowException
        Inherits Exception
        Public Sub New()

        End Sub
    End Class

    Public Class fieldNotFoundException
        Inherits Exception
        Public Sub New()
        End Sub
    End Class

    Public Class filenameRequiredException
        Inherits Exception
        Public Sub New()
        End Sub
    End Class

    Public Class modifyPastEndOfTableException
        Inherits Exception
        Public Sub New()
        End Sub
    End Class

    Public Class readPastEndOfTableException
        Inherits Exception
        Public Sub New()
        End Sub
    End Class
End Class
