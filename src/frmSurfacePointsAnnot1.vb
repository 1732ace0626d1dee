' Labels the vertices of a design TIN surface with block references that show a running number,
' the design elevation, the existing elevation below the vertex and the difference between the
' two. The form collects two surface names, an optional alignment, a rotation angle and a target
' layer. The pick buttons hide the form so the user can select objects in the drawing, and they
' copy the selected object's name into a combo box. The OK handler checks that both surface names
' are filled in and then runs fMake. fMake opens both surfaces and samples the existing surface
' under each design vertex. It makes sure the RDVGRIDPOINT block definition exists through
' CreateDifferenceBlock, then inserts one attributed reference per sampled vertex into model space
' within a single transaction.
Imports Autodesk

Friend Class frmSurfacePointsAnnot1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One entry per design vertex that has an existing-surface elevation. fMake fills dx, dy,
    ''' dTopz, dBotZ and dDiff, where dDiff is design Z minus existing Z, so it is positive where
    ''' the design vertex is higher.
    ''' </summary>
    Private Structure tGridNode
        Dim bExist As Boolean
        Dim lRow As Integer
        Dim cRow As String
        Dim lCol As Integer
        Dim dx As Double
        Dim dy As Double
        Dim dTopz As Double
        Dim dBotZ As Double
        Dim dDiff As Double
    End Structure

    Private Sub cmdPickAngle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPickAngle.Click
        ' With Resume Next, a failing prompt leaves dAngle at 0, so the text box then shows a zero
        ' angle instead of raising an error.
        On Error Resume Next
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim dAngle As Double = 0
        ' The default shown in the prompt is dAngle converted from radians to degrees, which is
        ' always 0.00 here because dAngle was just set to 0.
        Dim ang_options As New Autodesk.AutoCAD.EditorInput.PromptAngleOptions("" & vbNewLine & "Angle tolerance <" & Format(dAngle * 180 / Math.PI, "0.00") & ">")
        ' AllowNone lets the user press Enter. Any status other than OK keeps dAngle at 0, so
        ' Enter or Escape writes a zero angle into txtAng and replaces the earlier value.
        ang_options.AllowNone = True
        Dim ang_Res As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = ed.GetAngle(ang_options)
        If ang_Res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then dAngle = ang_Res.Value
        txtAng.Text = AngleToString(dAngle)
        Refresh()
    End Sub

    Private Sub cmdPickBase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPickBase.Click
        ' The form is hidden so the user can pick in the drawing. Show runs after the Try in every
        ' case, because every exception is caught.
        Hide()
        Try
            ' A cancelled pick or a selection that is not a Civil surface reaches either the empty
            ' catches or the Nothing check, and in both cases comboDesign keeps its previous text.
            Dim objectId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity("" & vbNewLine & "Select Surface :").ObjectId
            Using myT As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction
                Dim mySurf As Autodesk.Civil.DatabaseServices.Surface = TryCast(myT.GetObject(objectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                If mySurf IsNot Nothing Then
                    comboDesign.Text = mySurf.Name
                End If
            End Using
        Catch objException As Autodesk.Civil.CivilException
        Catch ex As Exception
        End Try
        Show()
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Only emptiness is checked here. A name that matches no TIN surface passes and is
        ' reported later by fMake.
        If comboDesign.Text = "" Then
            Dim i As Short = MsgBox("Design Surface Name not specified !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Missing Surfase Name")
            comboDesign.Focus()
            Exit Sub
        End If
        If comboEG.Text = "" Then
            Dim i As Short = MsgBox("Existing Surface Name not specified !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Missing Surfase Name")
            comboEG.Focus()
            Exit Sub
        End If
        ' The form closes after fMake even when fMake exits early because a surface could not be
        ' opened.
        Hide()
        Call fMake()
        Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Close()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Hide()
        Try
            ' Same flow as cmdPickBase_Click, but the picked surface's name goes into comboEG, the
            ' existing-ground combo read by fMake.
            Dim objectId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity("" & vbNewLine & "Select Surface :").ObjectId
            Using myT As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction
                Dim mySurf As Autodesk.Civil.DatabaseServices.Surface = TryCast(myT.GetObject(objectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                If mySurf IsNot Nothing Then
                    comboEG.Text = mySurf.Name
                End If
            End Using
        Catch objException As Autodesk.Civil.CivilException
        Catch ex As Exception
        End Try
        Show()
    End Sub

    Private Sub Form_Initialize_Renamed()
    End Sub

    Private Sub frmSurfacePointsAnnot1_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        comboDesign.Items.Clear()
        comboEG.Items.Clear()
        combo_Alingment.Items.Clear()
        ' Both surface lists are filled the same way, so each combo can name any of the listed
        ' surfaces.
        fFillSurfacesCombo(comboDesign, CType(-1, Autodesk.Civil.SurfaceType))
        fFillSurfacesCombo(comboEG, CType(-1, Autodesk.Civil.SurfaceType))
        fAlignmentComboList(Me.combo_Alingment)
        ' Setting Checked to False raises cb_UseAlingment_CheckedChanged only if the value
        ' actually changes.
        cb_UseAlingment.Checked = False
        ' With two or more surfaces, design defaults to item 1 and existing defaults to item 0.
        ' For example, with the list [EG, FG], design starts as FG and existing starts as EG, so
        ' the two defaults differ.
        If comboDesign.Items.Count > 1 Then
            comboDesign.SelectedIndex = 1
        ElseIf comboDesign.Items.Count > 0 Then
            comboDesign.SelectedIndex = 0
        End If
        ' The existing combo's default is chosen whenever the design list has items, because both
        ' lists are filled by the same call.
        If comboDesign.Items.Count > 0 Then
            comboEG.SelectedIndex = 0
        End If
        Me.BringToFront()
    End Sub

    Private Sub fMake()
        Dim sSurfNewName As String = ""
        Dim sSurfBaseName As String = ""
        Dim sSurfNew As Autodesk.Civil.DatabaseServices.TinSurface = Nothing
        Dim sSurfBase As Autodesk.Civil.DatabaseServices.TinSurface = Nothing
        Dim Alig As Autodesk.Civil.DatabaseServices.Alignment = Nothing
        Dim isAlignment As Boolean = False
        sSurfNewName = Me.comboDesign.Text
        sSurfBaseName = Me.comboEG.Text
        Dim myT As AutoCAD.DatabaseServices.Transaction = Nothing
        Dim bNeedCommit As Boolean = False
        ' GetTransaction supplies the transaction and reports whether this method owns it. Only an
        ' owned transaction is disposed by the Using below and committed at the end.
        GetTransaction(myT, bNeedCommit)
        Using If(bNeedCommit, myT, Nothing)
            ' A name that opens no TIN surface (stale, or a grid surface) is reported like a read
            ' error, and nothing is labelled.
            Try
                sSurfNew = TryCast(fOpenSurface(sSurfNewName, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface)
                If sSurfNew Is Nothing Then MsgBox("Can't read data from " & sSurfNewName & " surface", vbExclamation, "Missing Surface")
            Catch eSurf As Autodesk.Civil.CivilException
                MsgBox("Can't read data from " & sSurfNewName & " surface" & vbCrLf & eSurf.Message, vbExclamation, "Missing Surface")
            Catch eSurf As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Can't read data from " & sSurfNewName & " surface" & vbCrLf & eSurf.Message, vbExclamation, "Missing Surface")
            End Try
            Try
                sSurfBase = TryCast(fOpenSurface(sSurfBaseName, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface)
                If sSurfBase Is Nothing Then MsgBox("Can't read data from " & sSurfBaseName & " surface", vbExclamation, "Missing Surface")
            Catch eSurf As Autodesk.Civil.CivilException
                MsgBox("Can't read data from " & sSurfBaseName & " surface" & vbCrLf & eSurf.Message, vbExclamation, "Missing Surface")
            Catch eSurf As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Can't read data from " & sSurfBaseName & " surface" & vbCrLf & eSurf.Message, vbExclamation, "Missing Surface")
            End Try
            ' Leaving here happens before any layer or entity is touched. If the transaction is
            ' owned, the Using disposes it without a commit.
            If sSurfNew Is Nothing Or sSurfBase Is Nothing Then Exit Sub
            If Me.cb_UseAlingment.Checked = True Then
                Try
                    ' If the alignment cannot be read, the exception is swallowed and isAlignment
                    ' stays False, so labels fall back to the fixed angle from txtAng.
                    Alig = fReadAlignment(Me.combo_Alingment.Text, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If Alig IsNot Nothing Then
                        isAlignment = True
                    Else
                        isAlignment = False
                    End If
                Catch eAlig As Autodesk.Civil.CivilException
                Catch eAlign As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End If
            Dim dAng As Double
            ' The angle text is read with a default of "0.00" and converted by StringToAngle. The
            ' result is used directly as the block rotation when no alignment is used.
            dAng = StringToAngle(Module_UserInterfaseUtils.fGetTxtVal((txtAng.Text), "0.00"))
            Dim sLayer As String = txtLayer.Text
            If chkPrefix.CheckState = CheckState.Checked Then
                ' With the prefix option, the surface name is prepended. For example, design
                ' surface FG with layer DIFF gives layer FG-DIFF.
                sLayer = sSurfNew.Name & "-" & sLayer
            End If
            CreateLayer(sLayer, 7, False)
            ' The target layer is made or checked before EraseByLayer, and erasing happens before
            ' any new label is created, so the new labels survive the erase.
            If chkErase.CheckState = CheckState.Checked Then EraseByLayer(sLayer, "*")
            Dim vGrid As New List(Of tGridNode)
            Dim lV As Autodesk.Civil.DatabaseServices.TinSurfaceVertexCollection
            Dim acObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            lV = sSurfNew.Vertices
            ' Every vertex of the design surface is visited. A vertex is kept only if the existing
            ' surface returns an elevation there.
            For i = 0 To lV.Count - 1
                Dim vert As Autodesk.Civil.DatabaseServices.TinSurfaceVertex = lV(i)
                Dim p As AutoCAD.Geometry.Point3d = vert.Location
                ' -999 marks a missing elevation. Each caught exception leaves or resets dBotElev
                ' at -999, and the test below keeps only values above -999.
                Dim dTopElev As Double = -999
                Dim dBotElev As Double = -999
                Dim dDiff As Double
                Try
                    dBotElev = sSurfBase.FindElevationAtXY(vert.Location.X, vert.Location.Y)
                Catch eSurf As Autodesk.Civil.SurfaceException
                Catch eSurf As Autodesk.Civil.CivilException
                Catch eSurf As Autodesk.AutoCAD.Runtime.Exception
                    dBotElev = -999
                End Try
                ' A vertex outside the existing surface's extent throws in FindElevationAtXY,
                ' keeps -999, and gets no label. Because of this, vGrid can be shorter than the
                ' vertex count.
                If dBotElev > -999 Then
                    Dim tmpGrid As tGridNode = New tGridNode
                    tmpGrid.dx = vert.Location.X
                    tmpGrid.dy = vert.Location.Y
                    tmpGrid.dTopz = vert.Location.Z
                    tmpGrid.dBotZ = dBotElev
                    ' Worked example: a design Z of 102.35 over an existing Z of 101.80 stores
                    ' dDiff = 0.55. A design vertex 0.40 below the existing surface stores -0.40.
                    tmpGrid.dDiff = vert.Location.Z - dBotElev
                    vGrid.Add(tmpGrid)
                End If
            Next
            ' This is called before the count check, so the block definition is created even when
            ' no vertex qualifies. If CreateDifferenceBlock fails, it returns ObjectId.Null.
            acObjId = CreateDifferenceBlock()
            If vGrid.Count > 0 Then

                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                ' The block table is opened through fMake's own transaction only to look up the
                ' model space record. Model space is opened for write because each new label is
                ' appended to it.
                acBlkTbl = myT.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                Using acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = myT.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)


                    ' X and Y receive the station and offset from StationOffset. dTemp receives
                    ' the bearing and is then reused for the rotation in radians.
                    Dim X As Double = 0, Y As Double = 0, tempX As Double = 0, tempY As Double = 0, dTemp As Double = 0
                    For i = 0 To vGrid.Count - 1
                        ' Labels are placed at Z = 0 at the vertex's XY, not at the vertex
                        ' elevation.
                        Dim acPt3d As New Autodesk.AutoCAD.Geometry.Point3d(vGrid.Item(i).dx, vGrid.Item(i).dy, 0)
                        Dim acBlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = New Autodesk.AutoCAD.DatabaseServices.BlockReference(acPt3d, acObjId)
                        If isAlignment = True Then
                            ' StationOffset gives the label's station and offset along the
                            ' alignment. PointLocation then returns the alignment bearing at that
                            ' station and offset, which becomes the rotation. A vertex beyond
                            ' either end of the alignment throws; its label keeps rotation 0.
                            Try
                                Alig.StationOffset(acPt3d.X, acPt3d.Y, X, Y)
                                Alig.PointLocation(X, Y, 0.01, tempX, tempY, dTemp)

                                dTemp = AngleFromBearing(dTemp)
                                ' dAng is overwritten here, so within this branch it holds the
                                ' last label's angle in degrees and no longer holds the value read
                                ' from txtAng.
                                dAng = dTemp * 180 / Math.PI
                                ' Bearings between 90 and 270 degrees would put the text upside
                                ' down, so they are turned by 180 degrees. For example, 120
                                ' degrees becomes 300 degrees, about 5.236 rad. Exactly 90 or 270
                                ' is not turned.
                                If dAng > 90 And dAng < 270 Then
                                    dTemp = (dAng + 180) * Math.PI / 180
                                End If
                                acBlkRef.Rotation = dTemp
                            Catch ex As Autodesk.Civil.PointNotOnEntityException
                            End Try
                        Else
                            ' Without an alignment, every label gets the same rotation, taken from
                            ' txtAng.
                            acBlkRef.Rotation = dAng
                        End If

                        ' The same g_Scale value is applied on all three axes, so the unit-sized
                        ' block is scaled uniformly.
                        acBlkRef.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(g_Scale(), g_Scale(), g_Scale())
                        ' Only the block reference goes on the chosen layer. The cross and
                        ' attribute text keep the GridNode layers set in the block definition.
                        acBlkRef.Layer = sLayer

                        acBlkTblRec.AppendEntity(acBlkRef)
                        ' Add the new object to transaction - making it 
                        ' known to the transaction manager
                        myT.AddNewlyCreatedDBObject(acBlkRef, True)

                        ' The block table record for this block
                        ' is stored in the block reference
                        ' (just opened for read)
                        Dim acBlkTblRec2 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = acBlkRef.BlockTableRecord.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                        ' For each attribute definition, in the block,
                        ' create and add a corresponding attribute reference
                        ' to the block reference
                        '
                        ' Then add the attribute reference to the transaction
                        '
                        For Each attDefId As Autodesk.AutoCAD.DatabaseServices.ObjectId In acBlkTblRec2

                            ' We want only the attribute definitions - skip the rest
                            If TypeOf attDefId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) Is Autodesk.AutoCAD.DatabaseServices.AttributeDefinition Then

                                ' Get the definition to access its properties
                                Dim attDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = attDefId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                ' Create a new AttributeReference
                                Dim attRef As Autodesk.AutoCAD.DatabaseServices.AttributeReference = New Autodesk.AutoCAD.DatabaseServices.AttributeReference()

                                ' Set the AttributeReference to have the 
                                ' same properties as the AttributeDefinition
                                attRef.SetAttributeFromBlock(attDef, acBlkRef.BlockTransform)

                                ' Set the position of the AttributeReference
                                attRef.Position = attDef.Position.TransformBy(acBlkRef.BlockTransform)

                                ' Set the value of the AttributeReference
                                If attRef.Tag = "POINTNUMB" Then
                                    ' The number is the index in vGrid, starting at 0, not the TIN
                                    ' vertex index. If five vertices are sampled and the third is
                                    ' skipped, the labels read 0, 1, 2, 3 without a gap.
                                    attRef.TextString = i.ToString
                                ElseIf attRef.Tag = "DESIGNELEV" Then
                                    ' Elevations and differences are rounded to two decimals with
                                    ' the current culture's number format. The matching checkbox
                                    ' wraps the value in parentheses, for example (101.80).
                                    attRef.TextString = vGrid(i).dTopz.ToString("0.00")
                                    If chkDes.Checked = True Then
                                        attRef.TextString = "(" & attRef.TextString & ")"
                                    End If
                                ElseIf attRef.Tag = "EXISTELEV" Then
                                    attRef.TextString = vGrid(i).dBotZ.ToString("0.00")
                                    If chkExist.Checked = True Then
                                        attRef.TextString = "(" & attRef.TextString & ")"
                                    End If
                                ElseIf attRef.Tag = "DIFFERENCE" Then
                                    ' dDiff keeps its sign, so a vertex below the existing surface
                                    ' shows something like -0.40.
                                    attRef.TextString = vGrid(i).dDiff.ToString("0.00")
                                    If chkDiff.Checked = True Then
                                        attRef.TextString = "(" & attRef.TextString & ")"
                                    End If
                                End If
                                ' Add the AttributeReference to the 
                                ' BlockReference
                                acBlkRef.AttributeCollection.AppendAttribute(attRef)

                                ' Add the AttributeReference to the 
                                ' transaction
                                myT.AddNewlyCreatedDBObject(attRef, True)

                            End If
                        Next
                    Next
                End Using
            End If
            If bNeedCommit Then myT.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the id of the RDVGRIDPOINT block definition, creating it in its own transaction when
    ''' the drawing lacks it. The definition is a unit cross with four attribute definitions at its
    ''' corners, each on its own layer. An existing definition is reused unchanged and the
    ''' transaction is aborted because nothing was modified. A new definition is committed. An
    ''' AutoCAD runtime exception leaves the result as ObjectId.Null.
    ''' </summary>
    Private Function CreateDifferenceBlock() As Autodesk.AutoCAD.DatabaseServices.ObjectId

        'CREATE BLOK
        'DEFINE BLOCK PROPERTIES
        Dim dHeight As Double = 0.2
        Dim objectID As AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        Dim isBlockExists As Boolean = False
        Try
            Using OpenCloseTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = OpenCloseTransaction.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                If acBlkTbl.Has("RDVGRIDPOINT") = False Then


                    ' The Standard text style is preferred, and the current style is used when
                    ' Standard is not found.
                    Dim style_id As Autodesk.AutoCAD.DatabaseServices.ObjectId = AcadUtilsFunctions.TextStyleID("Standard")
                    If style_id = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then
                        style_id = AcadUtilsFunctions.GetCurrentTestStyleID()
                    End If


                    Dim acBlkTblRec As New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord()
                    acBlkTblRec.Name = "RDVGRIDPOINT"
                    acBlkTblRec.Origin = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)
                    acBlkTblRec.Units = Autodesk.AutoCAD.DatabaseServices.UnitsValue.Undefined
                    ' The block is annotative, so its displayed size also follows the annotation
                    ' scale, on top of the insertion scale set in fMake.
                    acBlkTblRec.Annotative = Autodesk.AutoCAD.DatabaseServices.AnnotativeStates.True
                    ' The table was opened for read. It must be upgraded to write to add the new
                    ' record and is then downgraded again.
                    acBlkTbl.UpgradeOpen()
                    acBlkTbl.Add(acBlkTblRec)
                    acBlkTbl.DowngradeOpen()
                    'cross
                    CreateLayer("GridNode", 7, False)
                    ' The cross is 1.0 unit wide and 0.6 units tall, centred on the insertion
                    ' point, with ByLayer color (index 256) on the GridNode layer.
                    Dim acLine1 As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(-0.5, 0, 0), New Autodesk.AutoCAD.Geometry.Point3d(0.5, 0, 0))
                    Dim acLine2 As New Autodesk.AutoCAD.DatabaseServices.Line(New Autodesk.AutoCAD.Geometry.Point3d(0, 0.3, 0), New Autodesk.AutoCAD.Geometry.Point3d(0, -0.3, 0))
                    acLine1.ColorIndex = 256
                    acLine1.Layer = "GridNode"
                    acLine2.Layer = "GridNode"
                    'ByLayer
                    acLine1.ColorIndex = 256
                    acLine2.ColorIndex = 256
                    acBlkTblRec.AppendEntity(acLine1)
                    acBlkTblRec.AppendEntity(acLine2)
                    OpenCloseTransaction.AddNewlyCreatedDBObject(acLine1, True)
                    OpenCloseTransaction.AddNewlyCreatedDBObject(acLine2, True)
                    'point number
                    CreateLayer("GridNodeNumber", 6, False)
                    ' The four attributes sit at the corners of a 0.3 by 0.3 square around the
                    ' origin: number at upper left, design at upper right, existing at lower
                    ' right, difference at lower left. Their justification anchors each text to
                    ' its corner so the text grows away from the cross.
                    Dim AttDef1 As New AutoCAD.DatabaseServices.AttributeDefinition(New AutoCAD.Geometry.Point3d(-0.15, 0.15, 0), "", "POINTNUMB", "Point Number", style_id)
                    AttDef1.Layer = "GridNodeNumber"
                    AttDef1.Height = dHeight
                    AttDef1.VerticalMode = AutoCAD.DatabaseServices.TextVerticalMode.TextBottom
                    AttDef1.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                    ' With a justification other than left-baseline, the text is placed by
                    ' AlignmentPoint, so it is set to the same corner as Position.
                    AttDef1.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(-0.15, 0.15, 0)
                    acBlkTblRec.AppendEntity(AttDef1)
                    OpenCloseTransaction.AddNewlyCreatedDBObject(AttDef1, True)
                    'design elevation
                    CreateLayer("GridNodeDesign", 1, False)
                    Dim AttDef2 As New AutoCAD.DatabaseServices.AttributeDefinition(New AutoCAD.Geometry.Point3d(0.15, 0.15, 0), "", "DESIGNELEV", "Design Elevation", style_id)
                    AttDef2.Layer = "GridNodeDesign"
                    AttDef2.Height = dHeight
                    AttDef2.VerticalMode = AutoCAD.DatabaseServices.TextVerticalMode.TextBottom
                    AttDef2.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
                    AttDef2.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(0.15, 0.15, 0)
                    acBlkTblRec.AppendEntity(AttDef2)
                    OpenCloseTransaction.AddNewlyCreatedDBObject(AttDef2, True)
                    'existing elevation
                    CreateLayer("GridNodeExist", 3, False)
                    Dim AttDef3 As New AutoCAD.DatabaseServices.AttributeDefinition(New AutoCAD.Geometry.Point3d(0.15, -0.15, 0), "", "EXISTELEV", "Exist Elevation", style_id)
                    AttDef3.Layer = "GridNodeExist"
                    AttDef3.Height = dHeight
                    AttDef3.VerticalMode = AutoCAD.DatabaseServices.TextVerticalMode.TextTop
                    AttDef3.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
                    AttDef3.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(0.15, -0.15, 0)
                    acBlkTblRec.AppendEntity(AttDef3)
                    OpenCloseTransaction.AddNewlyCreatedDBObject(AttDef3, True)
                    'difference
                    CreateLayer("GridNodeDifference", 7, False)
                    Dim AttDef4 As New AutoCAD.DatabaseServices.AttributeDefinition(New AutoCAD.Geometry.Point3d(-0.15, -0.15, 0), "", "DIFFERENCE", "Difference", style_id)
                    AttDef4.Layer = "GridNodeDifference"
                    AttDef4.Height = dHeight
                    AttDef4.VerticalMode = AutoCAD.DatabaseServices.TextVerticalMode.TextTop
                    AttDef4.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                    AttDef4.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(-0.15, -0.15, 0)
                    acBlkTblRec.AppendEntity(AttDef4)
                    OpenCloseTransaction.AddNewlyCreatedDBObject(AttDef4, True)
                    ' The record itself is registered with the transaction only after its
                    ' entities. It was already added to the block table, so its ObjectId is valid
                    ' here.
                    OpenCloseTransaction.AddNewlyCreatedDBObject(acBlkTblRec, True)
                    objectID = acBlkTblRec.ObjectId
                    isBlockExists = False
                Else
                    ' An existing definition is returned as it is, even if it was built
                    ' differently from the layout above.
                    objectID = acBlkTbl.Item("RDVGRIDPOINT")
                    isBlockExists = True
                End If
                If isBlockExists = True Then
                    OpenCloseTransaction.Abort()
                Else
                    OpenCloseTransaction.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


        Return objectID

    End Function

    ''' <summary>
    ''' Same pick-and-hide flow as the surface buttons, but the selection must be a Civil alignment.
    ''' Its name goes into combo_Alingment, which fMake reads only when cb_UseAlingment is checked.
    ''' </summary>
    Private Sub btn_SelectAlingment_Click(sender As System.Object, e As System.EventArgs) Handles btn_SelectAlingment.Click
        Hide()
        Try
            Dim objectId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity("" & vbNewLine & "Select Alingment :").ObjectId
            Using myT As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction
                Dim myAlign As Autodesk.Civil.DatabaseServices.Alignment = TryCast(myT.GetObject(objectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                If myAlign IsNot Nothing Then
                    Me.combo_Alingment.Text = myAlign.Name
                End If
            End Using
        Catch objException As Autodesk.Civil.CivilException
        Catch ex As Exception
        End Try
        Show()
    End Sub

    Private Sub cb_UseAlingment_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cb_UseAlingment.CheckedChanged
        ' The alignment combo is editable only while alignment-based rotation is switched on.
        If Me.cb_UseAlingment.Checked = True Then
            Me.combo_Alingment.Enabled = True
        Else
            Me.combo_Alingment.Enabled = False
        End If

    End Sub

End Class
