' Exports the COGO points of the Civil 3D point groups checked in a list into one text file of REG
' point records. On load the form fills the list with every point group and its point count,
' checks "_All Points", and builds a default file name from the drawing name plus the checked
' group names. Every change to the checks rebuilds that name once the bLoaded flag is set. OK
' opens the file, then calls Group2File once per checked group on the same writer inside a
' read-only transaction, and reports the total written.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Friend Class frmCogoPoints2REG
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing is written unless at least one group is checked. An existing file is replaced only
    ''' after the user answers Yes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim i As Integer
        Dim iPG, iAnswer As Short
        Dim sREGname, parMes As String
        Dim myStream As System.IO.StreamWriter
        Dim NOOfPoints As Integer

        iPG = 0
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items.Item(i).Checked Then iPG = iPG + 1
        Next i
        If iPG = 0 Then MsgBox("Any Points Group not selected", MsgBoxStyle.OkOnly, Me.Text) : Exit Sub

        sREGname = ""
        sREGname = txtFolder.Text & "\" & txtREG.Text
        myStream = Nothing
        If System.IO.File.Exists(sREGname) Then
            parMes = "REG(point) file " & sREGname & " alredy exsist" & vbCrLf & "Overwrite ?"
            iAnswer = MsgBox(parMes, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Me.Text)
            If iAnswer = MsgBoxResult.Yes Then
            ElseIf iAnswer = MsgBoxResult.No Then
                Err.Clear()
                Exit Sub
            End If
        End If
        Try
            myStream = New System.IO.StreamWriter(sREGname)
        Catch ex As System.Exception
            MsgBox("Can't open " & sREGname & " file for writing", MsgBoxStyle.Critical, Me.Text)
            Err.Clear()
            Exit Sub
        End Try
        NOOfPoints = 0
        For i = 0 To ListView1.Items.Count() - 1
            If ListView1.Items.Item(i).Checked Then
                ' Each checked group is exported on its own, so a point that belongs to two
                ' checked groups is written twice and counted twice. The writer stays open across
                ' all calls and is closed only after the summary message.
                NOOfPoints = NOOfPoints + Group2File(ListView1.Items.Item(i).Text.ToString, myStream, chkZ0.CheckState, comboXYPrec.Text, ComboZprec.Text)
            End If
        Next i


        MsgBox(CStr(NOOfPoints) & " points was writed in the " & sREGname & " file", MsgBoxStyle.OkOnly, Me.Text)
        myStream.Close()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Writes one line per point of the named group to the caller's open writer and returns how
    ''' many lines it wrote. The Z0 option skips points whose elevation is exactly zero.
    ''' </summary>
    Private Function Group2File(ByRef sGName As String, ByVal myStream As System.IO.StreamWriter, ByRef bZ0 As Boolean, ByRef sXYPrec As String, ByRef sZPrec As String) As Integer
        Dim numOfPoints As Integer
        numOfPoints = 0

        Try

            Using tr As Transaction = acd.tm().StartTransaction()
                Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim PtGrpId As ObjectId = ObjectId.Null
                PtGrpId = cDoc.PointGroups.Item(sGName)
                If PtGrpId <> ObjectId.Null Then
                    Dim pg As PointGroup = TryCast(PtGrpId.GetObject(OpenMode.ForRead), PointGroup)
                    If pg IsNot Nothing Then
                        Dim ptNums() As UInteger
                        ptNums = pg.GetPointNumbers
                        ' The guard keeps the UInteger loop from getting an upper bound of Count -
                        ' 1 = -1 for an empty group.
                        If ptNums.Count > 0 Then
                            For i As UInteger = 0 To ptNums.Count - 1
                                Dim p = cDoc.CogoPoints.GetPointByPointNumber(ptNums(i))
                                Dim cp As CogoPoint = CType(tr.GetObject(p, OpenMode.ForRead), CogoPoint)
                                Dim bGood As Boolean
                                bGood = True
                                If bZ0 Then
                                    If cp.Location.Z = 0 Then bGood = False
                                End If
                                If bGood Then
                                    Dim nm As String
                                    nm = cp.PointNumber.ToString
                                    ' Numbers longer than three digits keep their last three
                                    ' characters, so 12345 becomes 345.
                                    If Len(nm) > 3 Then nm = Mid(nm, Len(nm) - 2, 3)
                                    Dim sS As String
                                    ' Each line holds the shortened point number formatted with
                                    ' width 5 and pattern "0", five spaces, X and Y formatted with
                                    ' width 10 and the XY pattern, then Z with the Z pattern.
                                    sS = fpstring(5, "0", nm) & "     " & fpstring(10, sXYPrec, cp.Location.X, cp.Location.Y) & fpstring(10, sZPrec, cp.Location.Z)
                                    myStream.WriteLine(sS)
                                    numOfPoints = numOfPoints + 1
                                End If
                            Next
                        End If
                    End If
                End If
                ' Objects are only read, so the transaction is aborted rather than committed.
                tr.Abort()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return numOfPoints
    End Function

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills both precision combos, sizes two columns, and lists every point group with its point
    ''' count before the default file name is built.
    ''' </summary>
    Private Sub frmCogoPoints2REG_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Icon = My.Resources.LorriTo_Icon

        comboXYPrec.Items.Clear()
        ComboZprec.Items.Clear()

        comboXYPrec.Items.Add("0.00")
        comboXYPrec.Items.Add("0.000")
        comboXYPrec.SelectedIndex = 0

        ComboZprec.Items.Add("0.00")
        ComboZprec.Items.Add("0.000")
        ComboZprec.SelectedIndex = 0

        ListView1.Columns.Clear()
        ListView1.Items.Clear()
        Dim iLW As Integer
        ' Each column gets 49% of the list width. For example, a 400-pixel list gives CInt(400 *
        ' 0.98 / 2) = 196 per column.
        iLW = CInt(ListView1.Width * 0.98 / 2)
        ListView1.View = View.Details
        ListView1.Columns.Add("Point Group Name", iLW, HorizontalAlignment.Left)
        ListView1.Columns.Add("Number of points", iLW, HorizontalAlignment.Left)

        ' The flag stays False while items are added and checked below. This stops the check
        ' events from rebuilding the file name before txtFolder is filled.
        bLoaded = False

        Dim id As ObjectId = ObjectId.Null
        Try
            Using tr As Transaction = acd.tm().StartTransaction()

                Dim cDoc As CivilDocument = CivilApplication.ActiveDocument

                For i As Integer = 0 To cDoc.PointGroups.Count - 1
                    id = cDoc.PointGroups.Item(i)
                    If id <> ObjectId.Null Then
                        Dim pg As PointGroup = TryCast(id.GetObject(OpenMode.ForRead), PointGroup)
                        If pg IsNot Nothing Then
                            With pg
                                Dim liItem As ListViewItem
                                liItem = ListView1.Items.Add(.Name)
                                liItem.SubItems.Add(.PointsCount.ToString)
                                ' The group named "_All Points" is pre-checked, matched without
                                ' regard to case.
                                If UCase(.Name) = UCase("_All Points") Then liItem.Checked = True
                            End With
                        End If
                    End If
                Next i
                tr.Abort()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Err.Clear()

        txtFolder.Text = acd.Path()
        ToolTip1.SetToolTip(txtFolder, "Working (drawing) folder is: " & acd.Path)
        MakeFileName()

        bLoaded = True

    End Sub


    ''' <summary>
    ''' Cuts the name before the first ".DWG", ignoring case. For example, "Site.dwg": InStr gives
    ''' 5, minus 1 is 4, so the result is "Site". A name with no ".DWG", or one that starts with it,
    ''' comes back unchanged.
    ''' </summary>
    Private Function NoDwg(ByRef sName As String) As String
        'Удаляет расширение файла - борьба с ошибкой...
        Dim uName As String
        Dim i As Short
        uName = sName
        i = InStr(1, UCase(uName), ".DWG") - 1
        If i > 0 Then NoDwg = Mid(sName, 1, i) Else NoDwg = sName
    End Function

    Private bLoaded As Boolean
    ''' <summary>
    ''' Click, ItemCheck, ItemChecked and selection changes all rebuild the file name, but only
    ''' after loading has finished.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.Click
        If bLoaded Then
            If bLoaded Then MakeFileName()
        End If
    End Sub
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        If bLoaded Then MakeFileName()
    End Sub

    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If bLoaded Then MakeFileName()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If bLoaded Then MakeFileName()
    End Sub
    ''' <summary>
    ''' Joins the checked group names, each prefixed with "_", after the drawing name and a further
    ''' "_". For example, drawing "Site.dwg" with groups A and B checked gives "Site__A_B.reg". With
    ''' nothing checked, the name is cleared.
    ''' </summary>
    Private Sub MakeFileName()
        Dim i As Integer
        Dim s As String = ""
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items.Item(i).Checked Then
                s = s & "_" & ListView1.Items.Item(i).Text.ToString
            End If
        Next
        If s <> "" Then
            txtREG.Text = NoDwg(acd.DGWName) & "_" & s & ".reg"
        Else
            txtREG.Text = ""
        End If

    End Sub

End Class
