' Builds a surface from fixed-width REG point, DIS breakline and BOU boundary text files chosen on
' this form. Each of the three browse buttons fills one file box and then fills in any sibling
' file with the same base name, remembering the folder for the next dialog. OK rewrites the REG
' file as a numbered, space-separated .txt file. It splits the DIS file into a .flt breakline file
' and a Boundary_ file, and draws the BOU points as a 3D polyline in model space. It then passes
' those paths and the polyline id to Civil3DApp.fCreateSurfaceFromRegDisBou. All three parsers
' read X, Y and Z from the same columns and rely on On Error Resume Next to drop lines that do not
' parse.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Friend Class frmSurfaceFromDISREG
    ''' <summary>
    ''' Folder shared by all three browse dialogs; it stays empty until the first dialog, which
    ''' seeds it from acd.Path, and then follows the folder of the last picked file.
    ''' </summary>
    Dim cDialogPath As String = ""

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If cDialogPath = "" Then cDialogPath = acd.Path
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Reg (Points) file (*.reg)|*.reg"
        dlg.InitialDirectory = cDialogPath
        dlg.CheckFileExists = True
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Val As String = dlg.FileName.ToString()
            Me.txtRegFile.Text = Val
            cDialogPath = IO.Path.GetDirectoryName(Val)
            Me.chkReg.Checked = True
            ' The model name is filled only when empty, so a name typed by the user is never
            ' replaced by a file's base name.
            If Me.txtModel.Text = "" Then
                Me.txtModel.Text = IO.Path.GetFileNameWithoutExtension(Val)
            End If

            ' Sibling lookup swaps only the extension: picking site.reg checks for site.dis and
            ' site.bou in the same folder and ticks each one that exists.
            Dim vFile As String = IO.Path.ChangeExtension(Val, "dis")
            If IO.File.Exists(vFile) Then
                Me.txtDisFile.Text = vFile
                Me.chkDIS.Checked = True
            End If

            vFile = IO.Path.ChangeExtension(Val, "bou")
            If IO.File.Exists(vFile) Then
                Me.txtBouFile.Text = vFile
                Me.chkBOU.Checked = True
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If cDialogPath = "" Then cDialogPath = acd.Path
        Dim dlg As New OpenFileDialog
        dlg.Filter = "DIS(Breaklines) file (*.dis)|*.dis"
        dlg.InitialDirectory = cDialogPath
        dlg.CheckFileExists = True
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Val As String = dlg.FileName.ToString()
            Me.txtDisFile.Text = Val
            cDialogPath = IO.Path.GetDirectoryName(Val)
            Me.chkDIS.Checked = True
            If Me.txtModel.Text = "" Then
                Me.txtModel.Text = IO.Path.GetFileNameWithoutExtension(Val)
            End If

            ' Same sibling lookup as the REG button, here starting from the DIS file.
            Dim vFile As String = IO.Path.ChangeExtension(Val, "reg")
            If IO.File.Exists(vFile) Then
                Me.txtRegFile.Text = vFile
                Me.chkReg.Checked = True
            End If

            vFile = IO.Path.ChangeExtension(Val, "bou")
            If IO.File.Exists(vFile) Then
                Me.txtBouFile.Text = vFile
                Me.chkBOU.Checked = True
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If cDialogPath = "" Then cDialogPath = acd.Path
        Dim dlg As New OpenFileDialog
        dlg.Filter = "BOU(Boundary) file (*.bou)|*.bou"
        dlg.InitialDirectory = cDialogPath
        dlg.CheckFileExists = True
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Val As String = dlg.FileName.ToString()
            Me.txtBouFile.Text = Val
            cDialogPath = IO.Path.GetDirectoryName(Val)
            Me.chkBOU.Checked = True
            If Me.txtModel.Text = "" Then
                Me.txtModel.Text = IO.Path.GetFileNameWithoutExtension(Val)
            End If

            ' Same sibling lookup again, so whichever file is picked first, the other two are
            ' found if they share its base name.
            Dim vFile As String = IO.Path.ChangeExtension(Val, "reg")
            If IO.File.Exists(vFile) Then
                Me.txtRegFile.Text = vFile
                Me.chkReg.Checked = True
            End If

            vFile = IO.Path.ChangeExtension(Val, "dis")
            If IO.File.Exists(vFile) Then
                Me.txtDisFile.Text = vFile
                Me.chkDIS.Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the REG, DIS and BOU conversions in turn; each one runs only when its box is ticked,
    ''' its path is not empty and the file exists.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Every failing statement just continues, so the parsers below detect bad lines by reading
        ' Err.Number rather than by catching exceptions.
        On Error Resume Next
        Dim aHasPoints, aHasBreaks As Boolean
        Dim area As Polyline3d = Nothing

        Dim regFile As String = ""
        Dim disFile As String = ""
        Dim objId As ObjectId = ObjectId.Null

        Dim vFile As String = Me.txtRegFile.Text
        If vFile <> "" And Me.chkReg.Checked And IO.File.Exists(vFile) Then
            ' The converted points go next to the REG file with a .txt extension, replacing any
            ' file of that name, and this path, not the REG file, is what is passed on.
            Dim csvFile As String = IO.Path.ChangeExtension(vFile, "txt")

            Dim sr As IO.StreamReader = New IO.StreamReader(vFile)
            Dim sw2 As IO.StreamWriter = New IO.StreamWriter(csvFile)
            Dim vLine As String = sr.ReadLine()
            Dim vNoPoint As Long = 0
            Dim X, Y, Z As Double
            While vLine IsNot Nothing
                Err.Clear()
                ' Fields are fixed-width: X in characters 11-20, Y in 21-30, Z in 31-40. A blank
                ' or non-numeric field sets Err, so a header, blank or short line is skipped.
                X = Double.Parse(Mid(vLine, 11, 10), Globalization.CultureInfo.InvariantCulture)
                Y = Double.Parse(Mid(vLine, 21, 10), Globalization.CultureInfo.InvariantCulture)
                Z = Double.Parse(Mid(vLine, 31, 10), Globalization.CultureInfo.InvariantCulture)

                If Err.Number = 0 Then
                    Dim aX As String = Format(X, "")
                    Dim aY As String = Format(Y, "")
                    Dim aZ As String = Format(Z, "")
                    vNoPoint = vNoPoint + 1
                    ' Points are renumbered from 1 in file order, so a skipped header does not
                    ' leave a gap: the first valid line becomes "1 X Y Z".
                    vLine = CStr(vNoPoint) & " " & aX & " " & aY & " " & aZ
                    sw2.WriteLine(vLine)
                Else
                    Err.Clear()
                End If
                vLine = sr.ReadLine()
            End While
            sr.Close()
            sw2.Close()
            ' Err is cleared at the start of each iteration, so this mainly catches a failure
            ' while closing the streams; it aborts before any surface is built.
            If Err.Number <> 0 Then MsgBox("Cant create surface" & vbCrLf & vFile, MsgBoxStyle.Critical, Me.Text) : Exit Sub
            regFile = csvFile
            aHasPoints = True
        End If

        vFile = Me.txtDisFile.Text
        If vFile <> "" And Me.chkDIS.Checked And IO.File.Exists(vFile) Then
            ' For site.dis, breakline points go to site.flt and negative-coded lines to
            ' Boundary_site.dis, both in the DIS file's folder.
            Dim outFileChar As String = IO.Path.ChangeExtension(vFile, "flt") 'output break char file
            Dim vFileInfo As New IO.FileInfo(Me.txtDisFile.Text)
            Dim vDirsName As String = vFileInfo.Directory.FullName
            vDirsName = IO.Path.Combine(vDirsName, "Boundary_" & vFileInfo.Name)
            Dim outFileBou As String = IO.Path.ChangeExtension(vDirsName, "dis")

            Dim br As IO.StreamReader = New IO.StreamReader(vFile)
            Dim bw As IO.StreamWriter = New IO.StreamWriter(outFileChar)
            Dim bw2 As IO.StreamWriter = New IO.StreamWriter(outFileBou)
            Dim vExistBou As Boolean = False
            Dim vLine As String = br.ReadLine()
            Dim vNoPoint As Long = 0
            ' The sentinel makes the first valid line differ from the previous code, so the first
            ' breakline point gets the S prefix.
            Dim lastChar As String = "zzzz"
            Dim vLineTemp As String
            Dim X, Y, Z As Double
            While vLine IsNot Nothing
                vLineTemp = vLine
                Err.Clear()
                X = Double.Parse(Mid(vLine, 11, 10), Globalization.CultureInfo.InvariantCulture)
                Y = Double.Parse(Mid(vLine, 21, 10), Globalization.CultureInfo.InvariantCulture)
                Z = Double.Parse(Mid(vLine, 31, 10), Globalization.CultureInfo.InvariantCulture)
                ' Characters 41-44 hold the breakline code that separates one line from the next.
                Dim ch As String = Mid(vLine, 41, 4)
                If Err.Number = 0 Then
                    Dim aX As String = Format(X, "")
                    Dim aY As String = Format(Y, "")
                    Dim aZ As String = Format(Z, "")
                    vNoPoint = vNoPoint + 1
                    vLine = CStr(vNoPoint) & " " & aX & " " & aY & " " & aZ
                    vLine = " " & aX & " " & aY & " " & aZ

                    ' Val reads leading numeric text and gives 0 for a blank code, so uncoded
                    ' lines count as breakline points while a code such as "  -1" gives -1.
                    Dim vChar As Double = Val(ch)
                    If vChar >= 0 Then
                        ' An S prefix marks the first point of each run of equal codes. Codes 1,
                        ' 1, -1, 1 give S, plain, boundary, S, because the negative line also
                        ' updates lastChar.
                        If ch <> lastChar Then
                            lastChar = ch
                            vLine = "S" & aX & " " & aY & " " & aZ
                        End If
                        bw.WriteLine(vLine)
                    Else
                        If ch <> lastChar Then lastChar = ch
                        ' Boundary lines are copied unchanged, keeping their original fixed-width
                        ' layout.
                        bw2.WriteLine(vLineTemp)
                        vExistBou = True
                    End If
                Else
                    Err.Clear()
                End If
                vLine = br.ReadLine()
            End While
            br.Close()
            bw.Close()
            bw2.Close()
            If Err.Number <> 0 Then MsgBox("Cant create surface" & vbCrLf & vFile, MsgBoxStyle.Critical, Me.Text) : Exit Sub
            ' The Boundary_ file is created even when empty; the message appears only when at
            ' least one negative-coded line was written to it.
            If vExistBou Then
                System.Windows.Forms.MessageBox.Show("Boundary file created: " & outFileBou)
            End If
            ' Only the .flt file is passed on; the Boundary_ file is left on disk for the user.
            disFile = outFileChar
            aHasBreaks = True
        End If
        vFile = txtBouFile.Text
        If vFile <> "" And Me.chkBOU.Checked And IO.File.Exists(vFile) Then

            Dim br As IO.StreamReader = New IO.StreamReader(vFile)
            Dim vLine As String = br.ReadLine()
            Dim coll As New Point3dCollection
            Dim X, Y, Z As Double
            While vLine IsNot Nothing
                Err.Clear()
                X = Double.Parse(Mid(vLine, 11, 10), Globalization.CultureInfo.InvariantCulture)
                Y = Double.Parse(Mid(vLine, 21, 10), Globalization.CultureInfo.InvariantCulture)
                Z = Double.Parse(Mid(vLine, 31, 10), Globalization.CultureInfo.InvariantCulture)
                ' Only columns 11-40 are used here; the code column is read, but no point depends
                ' on it.
                Dim aCod As String = Mid(vLine, 41, 3)
                If Err.Number = 0 Then
                    Dim aPoint As New Point3d(X, Y, Z)
                    coll.Add(aPoint)
                Else
                    Err.Clear()
                End If
                vLine = br.ReadLine()
            End While
            br.Close()
            ' A polyline needs at least two vertices, so fewer points create no entity and objId
            ' stays Null.
            If coll.Count > 1 Then
                Dim db As Database = DocumentManager.MdiActiveDocument.Database
                Dim tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager = db.TransactionManager
                Using tr As Transaction = tm.StartTransaction()
                    ' The polyline is left open (False), so the last BOU point is not joined back
                    ' to the first.
                    area = New Polyline3d(Poly3dType.SimplePoly, coll, False)
                    Dim bt As BlockTable
                    bt = tm.GetObject(db.BlockTableId, OpenMode.ForRead, False)
                    objId = _
                      CType(tm.GetObject(bt.Item _
                      (BlockTableRecord.ModelSpace), OpenMode.ForWrite, False),  _
                    BlockTableRecord _
                    ).AppendEntity(area)
                    ' Registering the new entity with the transaction lets the commit save it to
                    ' the drawing.
                    tm.AddNewlyCreatedDBObject(area, True)
                    tr.Commit()
                End Using
            End If
            If Err.Number <> 0 Then MsgBox("Cant create surface" & vbCrLf & vFile, MsgBoxStyle.Critical, Me.Text) : Exit Sub
            ' A ticked, existing BOU file counts as input even when it yields no polyline, so
            ' surface creation can proceed with a Null boundary id.
            aHasBreaks = True
        End If
        If aHasPoints Or aHasBreaks Then
            Dim vSurfaceName As String
            Dim vMaxTriang As Double
            vSurfaceName = Module_UserInterfaseUtils.fGetTxtVal(Me.txtModel.Text, "Surface1")
            vMaxTriang = Module_UserInterfaseUtils.fGetRealVal(Me.txtMaxTriang, 0)
            ' An unticked max-triangle box always sends 0, whatever is typed in the box.
            If Not Me.chkMaxTriang.Checked Then vMaxTriang = 0
            ' Any of the three inputs is enough; regFile and disFile stay empty strings for the
            ' inputs that were not converted.
            Civil3DApp.fCreateSurfaceFromRegDisBou(vSurfaceName, regFile, disFile, objId,
                                                   vMaxTriang,
                                                   Me.chkZoom.Checked, "")
        Else
            ' Exiting here keeps the form open so the inputs can be corrected.
            MsgBox("Cant create surface", MsgBoxStyle.Critical, Me.Text) : Exit Sub
        End If


        ' Under Resume Next the form closes after the surface call even if that call raised an
        ' error.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel closes without converting anything; only OK writes the .txt, .flt and Boundary_
    ''' files.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmSurfaceFromDISREG_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon
    End Sub

End Class
