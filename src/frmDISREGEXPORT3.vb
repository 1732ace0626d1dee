' Exports the objects picked in the active drawing to two text files: point-like objects (blocks,
' points, text, Civil 3D COGO points) go to a REG file, and polyline vertices go to a DIS
' breakline file. Before the form is used, the caller hands over the selected ObjectIds through
' SelectedObjects and a sorted list of per-type, per-layer entries through ImportSelectedItems.
' The OK handler then runs ExportREG and ExportDIS in turn. Each export reads the objects in a
' transaction and looks up each object's type-and-layer key in the list to decide whether to write
' it. Each also numbers its written points from zero and drives the shared progress bar.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil


Public Class frmDISREGEXPORT3

    ''' <summary>
    ''' Number of points written by the last ExportREG run, reset at its start and reported in the
    ''' summary message.
    ''' </summary>
    Private G_RegCount As Long

    ''' <summary>
    ''' Breakline and vertex counts reported after ExportDIS; ExportDIS adds to them without
    ''' resetting, so they count from the zero each new form instance starts with.
    ''' </summary>
    Private g_DisLines As Long
    Private g_DisPoints As Long

    ''' <summary>
    ''' ObjectIds must be set before OK is pressed, because both exports loop over it directly; a
    ''' missing ListItems only throws inside the per-object Try blocks, which leaves nothing
    ''' exported.
    ''' </summary>
    Private ObjectIds() As ObjectId
    ''' <summary>
    ''' Keys are the type name, an underscore, the block name (empty for other types), an underscore
    ''' and the layer, e.g. "POINT__Survey" or "BLOCK_Tree_Veg"; only entries whose InUse is set are
    ''' exported.
    ''' </summary>
    Private ListItems As SortedList(Of String, SelectedObjectItem)

    Sub SelectedObjects(ByRef oList() As ObjectId)
        ObjectIds = oList
    End Sub

    Sub ImportSelectedItems(ByRef ResItems As SortedList(Of String, SelectedObjectItem))
        ListItems = ResItems
    End Sub

    Private Sub frmDISREGEXPORT3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Icon = My.Resources.LorriTo_Icon

        ' The chosen text is passed straight to the coordinate formatting in both exports; "0.00"
        ' is both the initial choice and the fallback when the box is cleared.
        ComboPrec.Items.Clear()
        ComboPrec.Items.Add("0.0")
        ComboPrec.Items.Add("0.00")
        ComboPrec.Items.Add("0.000")

        ComboPrec.Text = "0.00"


        ' Default output names reuse the drawing's folder and base name, e.g. Site.dwg gives
        ' Site.dis and Site.reg.
        Dim sFile As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Name
        txtDIS.Text = Path.ChangeExtension(sFile, "dis")
        txtREG.Text = Path.ChangeExtension(sFile, "reg")

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim sDIS As String = txtDIS.Text
        ' An empty name only matters when its export is checked; the DIS check runs first, so with
        ' both names empty only the DIS message shows.
        If chkDIS.Checked And sDIS = "" Then
            MsgBox("Select DIS (breaklines) file name first", , Me.Text)
            Exit Sub
        End If

        Dim sREG As String = txtREG.Text
        If chkREG.Checked And sREG = "" Then
            MsgBox("Select REG (points) file name first", , Me.Text)
            Exit Sub
        End If

        ' Answering No or Cancel to either overwrite prompt leaves the handler before any file is
        ' written, so neither export runs.
        If chkDIS.Checked Then
            If File.Exists(sDIS) Then
                If MsgBox(sDIS & " breaklines file alredy exist." & vbCrLf & " Do you want to replace it?", vbYesNoCancel, Me.Text) <> vbYes Then
                    Exit Sub
                End If
            End If
        End If

        If chkREG.Checked Then
            If File.Exists(sREG) Then
                If MsgBox(sREG & " Points file alredy exist." & vbCrLf & " Do you want to replace it?", vbYesNoCancel, Me.Text) <> vbYes Then
                    Exit Sub
                End If
            End If
        End If

        ' SS gets one paragraph per export that produced a file, REG first, with a blank line
        ' between; an export that wrote no point adds nothing.
        Dim SS As String = ""

        If chkREG.Checked Then
            Dim cResult As Boolean
            cResult = ExportREG(sREG)
            If cResult Then
                SS = "The REG (POINTS) file " & sREG & " was created"
                SS = SS & vbCrLf & CStr(G_RegCount) & " Points"
            End If
        End If

        If chkDIS.Checked Then
            Dim cResult As Boolean
            cResult = ExportDIS(sDIS)
            If cResult Then
                If SS <> "" Then SS = SS & vbCrLf & vbCrLf
                SS = SS & "The DIS (BREAKLINES) file " & sDIS & " was created"
                SS = SS & vbCrLf & CStr(g_DisLines) & " Lines"
                SS = SS & vbCrLf & CStr(g_DisPoints) & " Points"
            End If
        End If

        ' When neither export wrote anything, the form closes without a message.
        If SS <> "" Then
            MsgBox(SS, , Me.Text)
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only if at least one point line was written; the file is created on the first
    ''' point, so an empty result leaves any existing file untouched.
    ''' </summary>
    Private Function ExportREG(ByVal sFile As String) As Boolean
        Dim tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager

        Dim sItem As String

        Dim sw As StreamWriter = Nothing

        ' C_PtNo starts at -1, so the first written point gets number 0, and reaching 0 after the
        ' increment is the signal to open the file.
        Dim C_PtNo As Long = -1
        G_RegCount = 0
        Dim bInUse As Boolean

        ' Start Transaction that opens DB Objects
        Dim x As Double, y As Double, z As Double

        Dim sPrec As String = ComboPrec.Text
        If sPrec = "" Then sPrec = "0.00"

        Using trans As Transaction = tm.StartTransaction
            ' READ THE ARRAY OF SELECTED OBJECTS

            For Each ID As ObjectId In ObjectIds

                Dim dbObj As DBObject = trans.GetObject(ID, OpenMode.ForRead) ' Open the selected object for read

                ' Each object starts as exportable; a failed cast, a key missing from ListItems
                ' (the lookup throws) or an entry with InUse off clears the flag.
                bInUse = True
                If (TypeOf dbObj Is BlockReference) Then
                    Try
                        Dim BLK As BlockReference = CType(dbObj, BlockReference)
                        ' Only block keys carry a name between the two underscores; the other
                        ' types leave it empty, giving a double underscore.
                        sItem = "BLOCK" & "_" & BLK.Name & "_" & BLK.Layer
                        x = BLK.Position.X : y = BLK.Position.Y : z = BLK.Position.Z

                        If Not ListItems.Item(sItem).InUse Then
                            bInUse = False
                        End If
                    Catch ex As System.Exception
                        bInUse = False
                    End Try

                ElseIf (TypeOf dbObj Is DBPoint) Then
                    Try
                        Dim PT As DBPoint = CType(dbObj, DBPoint)
                        sItem = "POINT" & "__" & PT.Layer
                        x = PT.Position.X : y = PT.Position.Y : z = PT.Position.Z

                        If Not ListItems.Item(sItem).InUse Then
                            bInUse = False
                        End If
                    Catch ex As System.Exception
                        bInUse = False
                    End Try

                ElseIf (TypeOf dbObj Is DBText) Then
                    Try
                        Dim TX As DBText = CType(dbObj, DBText)
                        sItem = "TEXT" & "__" & TX.Layer
                        ' Text is placed by its alignment point rather than its insertion
                        ' position.
                        x = TX.AlignmentPoint.X : y = TX.AlignmentPoint.Y : z = TX.AlignmentPoint.Z

                        If Not ListItems.Item(sItem).InUse Then
                            bInUse = False
                        End If
                    Catch ex As System.Exception
                        bInUse = False
                    End Try

                ElseIf (TypeOf dbObj Is Autodesk.Civil.DatabaseServices.CogoPoint) Then
                    Try
                        ' COGO points build the same "POINT" key as plain points, so one list
                        ' entry per layer controls both.
                        Dim PT As Autodesk.Civil.DatabaseServices.CogoPoint = TryCast(dbObj, Autodesk.Civil.DatabaseServices.CogoPoint)
                        sItem = "POINT" & "__" & PT.Layer
                        x = PT.Location.X : y = PT.Location.Y : z = PT.Location.Z

                        If Not ListItems.Item(sItem).InUse Then
                            bInUse = False
                        End If

                    Catch ex As System.Exception
                        bInUse = False
                    End Try

                ElseIf (TypeOf dbObj Is Polyline3d) Then
                    Try
                        Dim PL As Polyline3d = CType(dbObj, Polyline3d)
                        ' The polyline branches only check the key; the Curve test below keeps
                        ' polylines out of the REG file whatever the result.
                        sItem = "3D Polyline" & "__" & PL.Layer

                        If Not ListItems.Item(sItem).InUse Then
                            bInUse = False
                        End If
                    Catch ex As System.Exception
                        bInUse = False
                    End Try

                ElseIf (TypeOf dbObj Is Polyline2d) Then
                    Try
                        Dim PL As Polyline2d = CType(dbObj, Polyline2d)
                        sItem = "2D Polyline" & "__" & PL.Layer

                        If Not ListItems.Item(sItem).InUse Then
                            bInUse = False
                        End If
                    Catch ex As System.Exception
                        bInUse = False
                    End Try

                ElseIf (TypeOf dbObj Is Polyline) Then
                    Try
                        Dim PL As Polyline = CType(dbObj, Polyline)
                        sItem = "2D Polyline" & "__" & PL.Layer

                        If Not ListItems.Item(sItem).InUse Then
                            bInUse = False
                        End If
                    Catch ex As System.Exception
                        bInUse = False
                    End Try
                End If

                ' Polylines set no point above; they go to the DIS file only.
                If TypeOf dbObj Is Curve Then bInUse = False
                If bInUse Then
                    ' When chkZeroIgnore is checked, points at exactly zero elevation are dropped,
                    ' and a dropped point uses up no number.
                    If Not (chkZeroIgnore.Checked And z = 0) Then
                        C_PtNo = C_PtNo + 1

                        If C_PtNo = 0 Then
                            sw = New StreamWriter(sFile)
                            pb1.Visible = True
                            pb1.Minimum = 0 : pb1.Maximum = 100
                        End If
                        ' Each line is two spaces, the point number passed with width 6, two
                        ' spaces, then X, Y and Z passed with width 10 and the chosen precision.
                        Dim sLine As String = "  " & fpstring(6, "0", C_PtNo) & "  " & fpstring(10, sPrec, x, y, z)
                        sw.WriteLine(sLine)

                        G_RegCount += 1

                        ' The bar has no known total, so it just cycles: after reaching 100 it
                        ' drops back to 1.
                        If pb1.Value <= 99 Then
                            pb1.Value = pb1.Value + 1
                        Else
                            pb1.Value = 1
                        End If
                    End If
                End If

            Next

            ' The transaction only read objects. The writer exists, and is closed, only when a
            ' point was written.
            trans.Commit()
            If C_PtNo >= 0 Then
                sw.Close()
            End If
        End Using

        If C_PtNo >= 0 Then
            ExportREG = True
        Else
            ExportREG = False
        End If

    End Function

    ''' <summary>
    ''' Writes the vertices of each exportable polyline, tagging each line with a breakline id.
    ''' Returns True only if any vertex was written, creating the file on the first one.
    ''' </summary>
    Private Function ExportDIS(ByVal sFile As String) As Boolean

        Dim tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager

        Dim sw As StreamWriter = Nothing
        Dim sItem As String

        Dim C_PtNo As Long = -1
        ' iLineId runs from 1 to 99 and then wraps, so the 100th breakline reuses id 1 (99 + 1 =
        ' 100, reset to 1).
        Dim iLineId As Integer
        iLineId = 0
        Dim bInUse As Boolean

        Dim sPrec As String = ComboPrec.Text
        If sPrec = "" Then sPrec = "0.00"


        Dim myPoints3d As Point3dCollection = Nothing

        ' Start Transaction that opens DB Objects
        Using trans As Transaction = tm.StartTransaction
            ' READ THE ARRAY OF SELECTED OBJECTS

            For Each ID As ObjectId In ObjectIds

                Dim dbObj As DBObject = trans.GetObject(ID, OpenMode.ForRead) ' Open the selected object for read

                bInUse = True
                ' Cleared for each object, so a skipped object cannot write the previous
                ' polyline's vertices again.
                myPoints3d = Nothing
                ' Point-like objects are left to ExportREG; any other type matches no branch,
                ' keeps myPoints3d Nothing and writes nothing.
                If Not (TypeOf dbObj Is BlockReference) AndAlso Not (TypeOf dbObj Is DBPoint) AndAlso Not (TypeOf dbObj Is DBText) AndAlso Not (TypeOf dbObj Is Autodesk.Civil.DatabaseServices.CogoPoint) Then

                    If (TypeOf dbObj Is Polyline3d) Then
                        Try
                            Dim PLD3D As Polyline3d = TryCast(dbObj, Polyline3d)
                            If PLD3D IsNot Nothing Then
                                sItem = "3D Polyline" & "__" & PLD3D.Layer

                                If Not ListItems.Item(sItem).InUse Then
                                    bInUse = False
                                Else
                                    ' Curve2LineSegments is given 0.01 as its second argument, and
                                    ' the collection it returns is what gets written below.
                                    myPoints3d = Curve2LineSegments(PLD3D, 0.01)
                                End If
                            End If
                        Catch ex As System.Exception
                            bInUse = False
                        End Try

                    ElseIf (TypeOf dbObj Is Polyline2d) Then
                        Try
                            Dim PLD2D As Polyline2d = TryCast(dbObj, Polyline2d)
                            If PLD2D IsNot Nothing Then
                                ' Heavy 2D polylines and lightweight polylines build the same "2D
                                ' Polyline" key, so one list entry per layer controls both.
                                sItem = "2D Polyline" & "__" & PLD2D.Layer

                                If Not ListItems.Item(sItem).InUse Then
                                    bInUse = False
                                Else
                                    myPoints3d = Curve2LineSegments(PLD2D, 0.01)
                                End If
                            End If
                        Catch ex As System.Exception
                            bInUse = False
                        End Try

                    ElseIf (TypeOf dbObj Is Polyline) Then
                        Try
                            Dim PLD As Polyline = TryCast(dbObj, Polyline)
                            If PLD IsNot Nothing Then
                                sItem = "2D Polyline" & "__" & PLD.Layer

                                If Not ListItems.Item(sItem).InUse Then
                                    bInUse = False
                                Else
                                    myPoints3d = Curve2LineSegments(PLD, 0.01)
                                End If
                            End If
                        Catch ex As System.Exception
                            bInUse = False
                        End Try
                    End If
                End If

                If bInUse Then
                    If myPoints3d IsNot Nothing Then
                        If myPoints3d.Count > 0 Then

                            ' The id is taken before the vertices are filtered, so a polyline
                            ' whose vertices are all dropped still uses up an id.
                            iLineId += 1
                            If iLineId > 99 Then iLineId = 1

                            Dim bInclude As Boolean = False

                            For Each pt3D As Point3d In myPoints3d
                                With pt3D
                                    ' Same zero-elevation filter as in ExportREG, applied vertex
                                    ' by vertex.
                                    If Not (chkZeroIgnore.Checked And .Z = 0) Then
                                        C_PtNo = C_PtNo + 1

                                        If C_PtNo = 0 Then
                                            sw = New StreamWriter(sFile)
                                            pb1.Visible = True
                                            pb1.Minimum = 0 : pb1.Maximum = 100
                                        End If

                                        bInclude = True
                                        ' Same layout as a REG line, with the breakline id
                                        ' appended at width 3; point numbers run on across
                                        ' breaklines instead of restarting for each line.
                                        Dim sLine As String = "  " & fpstring(6, "0", C_PtNo) & "  " & fpstring(10, sPrec, .X, .Y, .Z) & fpstring(3, "0", iLineId)
                                        sw.WriteLine(sLine)
                                        g_DisPoints += 1

                                        If pb1.Value <= 99 Then
                                            pb1.Value = pb1.Value + 1
                                        Else
                                            pb1.Value = 1
                                        End If
                                    End If

                                End With
                            Next

                            ' A breakline is counted only if at least one of its vertices was
                            ' written.
                            If bInclude Then g_DisLines += 1

                        End If
                    End If
                End If

            Next

            trans.Commit()
            If C_PtNo >= 0 Then
                sw.Close()
            End If
        End Using

        If C_PtNo >= 0 Then
            ExportDIS = True
        Else
            ExportDIS = False
        End If

    End Function


    ''' <summary>
    ''' The handler has no body, so a click runs no code of its own.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    End Sub

End Class
