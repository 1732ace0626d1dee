' A Windows Forms dialog that imports two fixed-width survey text files into the current AutoCAD
' drawing: a .reg file of points and a .dis file of coded point runs. The two browse buttons fill
' the file boxes and share the last-used folder, and each one also picks up the companion file
' with the other extension when it exists. On OK, Apply reads the option buttons and layer combos
' and calls DistoObjects and RegtoObjects. Each of these parses its file line by line inside one
' transaction, collects Point3d values and passes them to AcadUtilsFunctions or Civil3DApp to
' build polylines, points or Civil 3D points on the chosen layer.
Imports System.IO
Imports autocad = Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Public Class frmDisRegReader
    Private Sub lblUnused_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The progress bar range is 0 to 1000, which the import loops wrap with Mod. Both combos list
    ''' every layer ("*"). The default texts DIS and REG need not exist yet, because the import
    ''' routines create the layer when it is missing.
    ''' </summary>
    Private Sub frmTmplate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = My.Resources.LorriTo_Icon

        Me.pb1.Minimum = 0
        Me.pb1.Maximum = 1000
        Me.pb1.Value = 0

        Me.ComboDisLayer.Items.Clear()
        Me.ComboRegLayer.Items.Clear()

        AcadUtilsFunctions.FillLayersList(ComboDisLayer, "*")
        AcadUtilsFunctions.FillLayersList(ComboRegLayer, "*")


        Me.ComboDisLayer.Text = "DIS"
        Me.ComboRegLayer.Text = "REG"

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Folder shared by both browse handlers. It starts empty, so the first dialog opens in
    ''' acd.Path(), and each successful pick moves it to the chosen file's directory.
    ''' </summary>
    Dim cDialogPath As String
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If Me.cDialogPath = "" Then
            Me.cDialogPath = acd.Path()
        End If

        Dim MyDlg As New OpenFileDialog
        Dim UserResponse As DialogResult


        MyDlg.Filter = "Reg (Points) file (*.reg)|*.reg"

        MyDlg.InitialDirectory = Me.cDialogPath
        MyDlg.CheckFileExists = True


        UserResponse = MyDlg.ShowDialog()

        If (UserResponse = DialogResult.OK) Then
            ' Get file name selected/typed in by the user.
            Dim UserFileName As String = MyDlg.FileName.ToString()

            Me.txtRegFile.Text = UserFileName
            Me.cDialogPath = Path.GetDirectoryName(UserFileName)
            Me.chkReg.Checked = True
            ' Pairs the files by base name: picking site.reg also fills in site.dis and ticks it,
            ' but only if that file is already on disk.
            Dim cDisfilename As String = Path.ChangeExtension(UserFileName, "dis")
            If System.IO.File.Exists(cDisfilename) Then
                Me.txtDisFile.Text = cDisfilename
                Me.chkDIS.Checked = True
            End If
        Else
            ' "Cancel" or "X" (close) was clicked,
            ' handle accordingly.
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        If Me.cDialogPath = "" Then
            Me.cDialogPath = acd.Path()
        End If

        Dim MyDlg As New OpenFileDialog
        Dim UserResponse As DialogResult

        MyDlg.Filter = "DIS(Breaklines) file (*.dis)|*.dis"

        MyDlg.InitialDirectory = Me.cDialogPath
        MyDlg.CheckFileExists = True

        UserResponse = MyDlg.ShowDialog()

        If (UserResponse = DialogResult.OK) Then
            ' Get file name selected/typed in by the user.
            Dim UserFileName As String = MyDlg.FileName.ToString()

            Me.txtDisFile.Text = UserFileName
            Me.cDialogPath = Path.GetDirectoryName(UserFileName)
            Me.chkDIS.Checked = True
            ' REG FILE 
            Dim cRegfilename As String = Path.ChangeExtension(UserFileName, "reg")
            If System.IO.File.Exists(cRegfilename) Then
                Me.txtRegFile.Text = cRegfilename
                Me.chkReg.Checked = True
            End If
        Else
            ' "Cancel" or "X" (close) was clicked,
            ' handle accordingly.
        End If

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Apply returns False only when both file boxes are empty, so the dialog stays open in
        ' that case.
        If Apply() Then Me.Close()
    End Sub

    Private Function Apply() As Boolean

        ' With Resume Next, an error in one import moves on to the next statement, so the other
        ' import and the final Return True still run.
        On Error Resume Next

        Dim cRegfilename As String = Me.txtRegFile.Text
        Dim cDisfilename As String = Me.txtDisFile.Text

        If cRegfilename = "" And cDisfilename = "" Then
            Return False
        End If
        ' Itype stays 0 if no option is checked, and then none of the creation branches in the
        ' import routines match. The value also carries into the .reg branch below when neither
        ' .reg option is checked.
        Dim Itype As Short
        Dim cLayer As String
        ' An import runs only when its path is non-empty, the file exists and its checkbox is
        ' ticked.
        If cDisfilename <> "" And System.IO.File.Exists(cDisfilename) And Me.chkDIS.CheckState = CheckState.Checked Then
            If Me.optDisAs3DPoly.Checked Then Itype = 1
            If Me.optDisAs2DPoly.Checked Then Itype = 2
            If Me.optDisAsPoint.Checked Then Itype = 3
            If Me.optDisAsC3DPoint.Checked Then Itype = 4
            cLayer = Me.ComboDisLayer.Text
            DistoObjects(cDisfilename, Itype, cLayer)

        End If
        ' Only types 3 and 4 are set here, but a type 1 or 2 left over from the .dis branch
        ' reaches RegtoObjects unchanged.
        If cRegfilename <> "" And System.IO.File.Exists(cRegfilename) And Me.chkReg.CheckState = CheckState.Checked Then
            If Me.optRegAsPoint.Checked Then Itype = 3
            If Me.optRegAsC3DPoint.Checked Then Itype = 4
            cLayer = Me.ComboRegLayer.Text
            RegtoObjects(cRegfilename, Itype, cLayer)
        End If
        Return True

    End Function
    ''' <summary>
    ''' Splits the .dis file into runs of consecutive lines that share the three-character code in
    ''' columns 41–43. Each run becomes one polyline or one set of points.
    ''' </summary>
    Sub DistoObjects(ByRef cFileName As String, ByRef Itype As Short, Optional ByRef cLayer As String = "")
        Dim cCodice As String
        Dim cPrevCode As String
        Dim nEast As Double
        Dim nNorth As Double
        Dim nElev As Double
        Dim i As Integer = 0
        ' "zzzz" has four characters while Mid returns at most three, so the first valid line
        ' always counts as a code change. It starts a group, and nothing is flushed because the
        ' collection is still empty.
        cPrevCode = "zzzz"

        ' Layer colour index 7; the layer is created before any objects are placed on it.
        If cLayer <> "" Then AcadUtilsFunctions.CreateLayer(cLayer, 7, False)


        Dim dPoint(2) As Double

        Dim FileToOpen As String = Me.txtDisFile.Text
        Dim objReader As StreamReader
        objReader = New System.IO.StreamReader(FileToOpen)
        Dim PointsNumber As Integer = 0
        Dim myPoint3dCollection As New Autodesk.AutoCAD.Geometry.Point3dCollection
        Try
            Dim myT As Transaction = Nothing
            Dim bCommit As Boolean = True
            ' GetTransaction fills both variables by reference. The commit at the end happens only
            ' when bCommit comes back True.
            acd.GetTransaction(myT, bCommit)
            Using myT
                Dim xLine As String = objReader.ReadLine()
                Do While xLine IsNot Nothing
                    ' Lines shorter than 40 characters are skipped entirely and do not advance the
                    ' progress count.
                    If xLine.Length >= 40 Then
                        Try
                            ' Val reads the leading numeric text of each 10-character field and
                            ' gives 0 when there is none. Columns 11–20 go to X, 21–30 to Y and
                            ' 31–40 to Z of the point.
                            nNorth = Val(Mid(xLine, 11, 10))
                            nEast = Val(Mid(xLine, 21, 10))
                            nElev = Val(Mid(xLine, 31, 10))
                            cCodice = Mid(xLine, 41, 3)
                        Catch ex As autocad.Runtime.Exception

                            ' Ignore
                            Continue Do
                        End Try
                        PointsNumber += 1
                        ' For codes A01, A01, B02, the arrival of B02 flushes the two A01 points
                        ' as one object, then starts a fresh collection holding the B02 point.
                        If cCodice <> cPrevCode Then
                            cPrevCode = cCodice
                            If myPoint3dCollection.Count > 0 Then
                                If Itype = 1 Then
                                    ' A polyline needs at least two vertices, so a one-point run
                                    ' is dropped for types 1 and 2, while types 3 and 4 still
                                    ' place it.
                                    If myPoint3dCollection.Count > 1 Then AcadUtilsFunctions.CreatePolylineFromPoints(myPoint3dCollection, False, cLayer, False)
                                End If
                                If Itype = 2 Then
                                    If myPoint3dCollection.Count > 1 Then AcadUtilsFunctions.CreatePolyline2DFromPoints(myPoint3dCollection, False, cLayer, False)
                                End If
                                If Itype = 3 Then
                                    AcadUtilsFunctions.CreatePointsByPointsCollection(myPoint3dCollection, cLayer)
                                End If
                                If Itype = 4 Then
                                    Civil3DApp.C3DPointsFromPointsCollection(myPoint3dCollection, cLayer)
                                End If
                            End If
                            i = 0
                            myPoint3dCollection = New Autodesk.AutoCAD.Geometry.Point3dCollection
                        End If
                        i = i + 1
                        ' Mod keeps the value within 0–999, inside the bar's range; for example,
                        ' the 1500th point shows as 500.
                        pb1.Value = (PointsNumber Mod pb1.Maximum)
                        ' The loop runs on the UI thread, so Refresh forces the bar to repaint
                        ' during the import.
                        Me.pb1.Refresh()
                        myPoint3dCollection.Add(New Autodesk.AutoCAD.Geometry.Point3d(nNorth, nEast, nElev))
                    End If
                    xLine = objReader.ReadLine()
                Loop
                objReader.Close()

                ' The last run never sees a code change, so it is flushed here after the loop.
                If myPoint3dCollection.Count > 0 Then
                    If Itype = 1 Then
                        If myPoint3dCollection.Count > 1 Then AcadUtilsFunctions.CreatePolylineFromPoints(myPoint3dCollection, False, cLayer, False)
                    End If
                    If Itype = 2 Then
                        If myPoint3dCollection.Count > 1 Then AcadUtilsFunctions.CreatePolyline2DFromPoints(myPoint3dCollection, False, cLayer, False)
                    End If
                    If Itype = 3 Then
                        AcadUtilsFunctions.CreatePointsByPointsCollection(myPoint3dCollection, cLayer)
                    End If
                    If Itype = 4 Then
                        Civil3DApp.C3DPointsFromPointsCollection(myPoint3dCollection, cLayer)
                    End If

                End If
                ' Save the new object to the database
                If bCommit Then myT.Commit()
            End Using
        Catch ex As autocad.Runtime.Exception
            ' Only AutoCAD runtime exceptions are reported. Because of the Using block, leaving
            ' early disposes the transaction without committing.
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            objReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads every line of 40 or more characters, but keeps only those whose first two characters
    ''' evaluate to 0. All kept points go into one collection, which is turned into objects once at
    ''' the end.
    ''' </summary>
    Sub RegtoObjects(ByRef cFileName As String, ByRef Itype As Short, Optional ByRef cLayer As String = "")
        Dim nNord As Double
        Dim nEst As Double
        Dim nElev As Double


        If cLayer <> "" Then AcadUtilsFunctions.CreateLayer(cLayer, 7, False)

        Dim iCode As Short

        Dim PointsNumber As Integer = 0
        Dim myPoint3dCollection As New Autodesk.AutoCAD.Geometry.Point3dCollection
        Dim FileToOpen As String = Me.txtRegFile.Text
        Dim objReader As StreamReader
        objReader = New System.IO.StreamReader(FileToOpen)
        Dim xLine As String = objReader.ReadLine()
        Dim myT As Transaction = Nothing
        Dim bCommit As Boolean = True
        ' Unlike DistoObjects, the transaction is obtained before the Try, so errors from
        ' GetTransaction are not caught here.
        acd.GetTransaction(myT, bCommit)
        Try
            Using myT
                Do While xLine IsNot Nothing
                    If Len(xLine) >= 40 Then
                        Try
                            iCode = 0
                            ' A leading " 5" yields 5 and the line is skipped, while blank or
                            ' non-numeric leading characters give 0 and the point is kept.
                            iCode = CShort(Val(Mid(xLine, 1, 2)))
                            nEst = Val(Mid(xLine, 11, 10))
                            nNord = Val(Mid(xLine, 21, 10))
                            nElev = Val(Mid(xLine, 31, 10))

                        Catch ex As autocad.Runtime.Exception

                            ' Ignore
                            Continue Do
                        End Try
                        If iCode = 0 Then
                            ' Columns 11–20 become X and 21–30 become Y, the same column order as
                            ' in DistoObjects.
                            myPoint3dCollection.Add(New Autodesk.AutoCAD.Geometry.Point3d(nEst, nNord, nElev))
                        End If

                        ' Counts every long line, including skipped codes, so the bar tracks lines
                        ' read rather than points kept.
                        PointsNumber += 1
                        pb1.Value = (PointsNumber Mod pb1.Maximum)
                        Me.pb1.Refresh()

                    End If
                    xLine = objReader.ReadLine()
                Loop
                objReader.Close()
                ' Types 1 and 2 can only arrive here through the Itype value carried over in
                ' Apply.
                If myPoint3dCollection.Count > 0 Then
                    If Itype = 1 Then
                        If myPoint3dCollection.Count > 1 Then AcadUtilsFunctions.CreatePolylineFromPoints(myPoint3dCollection, False, cLayer, False)
                    End If
                    If Itype = 2 Then
                        If myPoint3dCollection.Count > 1 Then AcadUtilsFunctions.CreatePolyline2DFromPoints(myPoint3dCollection, False, cLayer, False)
                    End If
                    If Itype = 3 Then
                        AcadUtilsFunctions.CreatePointsByPointsCollection(myPoint3dCollection, cLayer)
                    End If
                    If Itype = 4 Then
                        Civil3DApp.C3DPointsFromPointsCollection(myPoint3dCollection, cLayer)
                    End If
                End If
                ' Save the new object to the database
                If bCommit Then myT.Commit()
            End Using
        Catch ex As autocad.Runtime.Exception

        Finally
            ' The Finally block closes the reader on both normal and exceptional exits. A second
            ' Close after the one following the loop has no further effect.
            objReader.Close()
        End Try

    End Sub


End Class
