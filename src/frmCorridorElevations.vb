' Labels the elevations of Civil 3D corridor link points as rotated text in model space, driven by
' a Windows Forms dialog. On OK, each checked corridor may first have its earlier labels erased by
' their XData, then its baselines, regions and applied assemblies are walked, and points are
' gathered from links in the checked subassemblies whose codes match the include code and not the
' exclude code. For each station the points are deduplicated, sorted by offset and spread out as
' labels on both sides of the baseline. Each label carries XData naming its corridor so a later
' run can find and erase it. SubAssList is rebuilt in cmdOK_Click before each corridor and read by
' CheckSubList during the walk.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Friend Class frmCorridorElevations
    Inherits System.Windows.Forms.Form

    Private clabel1, clabel2, clabel3 As String
    Private xDataType(1) As Short, xData(1) As Object
    Private bAdv, bGroup, bPoints, bLinks, bTopOnly, bCleanup As Boolean
    Private iWorkCount As Short

    ''' <summary>
    ''' Stays False while Load fills the lists, so chkSubFullNames_CheckedChanged ignores any change
    ''' raised before loading ends.
    ''' </summary>
    Private bLoaded As Boolean

    Private dTextSize As Double

    'The future list, a SubAssembliesName List
    Private SubAssList As List(Of String)

    ''' <summary>
    ''' One collected section point: dx, dy and dZ are world coordinates from the baseline, and dOff
    ''' is the offset from the baseline that is used for sorting and for placing the label.
    ''' </summary>
    Private Structure OffsetPoints
        Dim dx As Double
        Dim dy As Double
        Dim dZ As Double
        Dim dOff As Double
    End Structure

    Private Sub cmdCamcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCamcel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the corridor list, both link-code combos and the subassembly names before the dialog
    ''' is shown; bLoaded is raised only after all three.
    ''' </summary>
    Private Sub frmCorridorElevations_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon
        Dim oList1 As System.Windows.Forms.ListBox

        bLoaded = False
        lstCorridor.Items().Clear()
        oList1 = lstCorridor
        fFillCorridorComboList(oList1)
        lstCorridor = oList1
        fillLinkCodes()
        fillSubAssNames()


        bLoaded = True
    End Sub

    Private Sub fillLinkCodes()
        ' With On Error Resume Next, a failing helper call leaves the combos partly filled instead
        ' of stopping the form from loading.
        On Error Resume Next
        Inc_comboLinkCodes.Items().Clear()
        Exc_comboLinkCodes.Items().Clear()

        fCorridorLinksCodes(Inc_comboLinkCodes)
        fCorridorLinksCodes(Exc_comboLinkCodes)
        ' "<None>" goes only into the exclude combo, so the user can pick an exclude code that
        ' matches no link code.
        Exc_comboLinkCodes.Items.Add("<None>")

        Dim idx As Integer

        idx = Inc_comboLinkCodes.Items().IndexOf("Top")
        If idx >= 0 Then Inc_comboLinkCodes.SelectedIndex = idx

        idx = -1
        ' The index is found in the include list but applied to the exclude combo, so Datum is
        ' picked only while both combos hold the same items in the same order.
        idx = Inc_comboLinkCodes.Items().IndexOf("Datum")
        If idx >= 0 Then Exc_comboLinkCodes.SelectedIndex = idx
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Try
            If Inc_comboLinkCodes.Text = "" Then
                MsgBox("Select Include Link Code to process", MsgBoxStyle.Critical, Text)
                Exit Sub
            End If

            ' DIMZIN is saved here, set to 0 for the whole run and set back once every checked
            ' corridor has been processed.
            Dim oDIMZIN As Object = Application.GetSystemVariable("DIMZIN")
            Application.SetSystemVariable("DIMZIN", 0)

            Dim cLayer As String = fGetTxtVal(ComboLayer.Text, "SEC-ELEV")
            ' The text size is a factor and not a drawing height: it is multiplied by the drawing
            ' scale later, so 2 at scale 50 gives text 100 units high.
            Dim dTH As Double = fGetRealVal(txt_TextSize.Text, 2)

            Dim cIncLink As String = fGetTxtVal(Inc_comboLinkCodes.Text, "Top")
            Dim cExcLink As String = fGetTxtVal(Exc_comboLinkCodes.Text, "Datum")

            For Each obj In lstCorridor.CheckedItems
                Dim cCorrName As String = obj.ToString

                ' Erasing first keeps repeated runs from stacking duplicate labels for the same
                ' corridor.
                If chkErace.Checked = True Then
                    DeleteByXData(cCorrName)
                End If

                'get the SubAssembliesName List
                SubAssList = New List(Of String)
                For Each item As Object In Inc_ListSubAss.CheckedItems
                    SubAssList.Add(UCase(item.ToString))
                Next

                Corridor2SectionsTexts(cCorrName, cIncLink, cExcLink, cLayer, dTH)
            Next obj

            Application.SetSystemVariable("DIMZIN", oDIMZIN)

            Me.Close()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, Me.Text)
        End Try
    End Sub


    ''' <summary>
    ''' Reuses the database's top transaction when one is open, or else starts its own; the Using
    ''' block disposes the transaction and Commit runs only when this method started it.
    ''' </summary>
    Private Function Corridor2SectionsTexts(ByVal cCorrName As String, ByVal cIncLink As String, ByVal cExcLink As String, ByVal cLayer As String, ByVal dTH As Double)
        Dim cAlignmentID As ObjectId
        Dim cCorridorID As ObjectId = ObjectId.Null

        Dim tr As Transaction = Nothing
        Dim bStartedTr As Boolean = False
        Dim cBaseLineID As ObjectId = ObjectId.Null
        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                bStartedTr = True
            End If

            Using If(bStartedTr, tr, Nothing)
                Dim bt As BlockTable = tr.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                Using btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim oCivDoc As CivilDocument = CivilApplication.ActiveDocument
                    Dim coColl As CorridorCollection = oCivDoc.CorridorCollection
                    If coColl.Count > 0 Then
                        ' The corridor is looked up by the name shown in the list box.
                        cCorridorID = coColl.Item(cCorrName)

                        Dim oCorridor As Corridor = TryCast(cCorridorID.GetObject(OpenMode.ForRead), Corridor)
                        If oCorridor IsNot Nothing Then

                            Dim bLColl As BaselineCollection = oCorridor.Baselines
                            For Each oBline As Baseline In bLColl
                                Dim ptcPavementRight3Ds As New Point3dCollection()
                                Dim ptcPavementLeft3Ds As New Point3dCollection()

                                cAlignmentID = oBline.AlignmentId
                                Dim oAli As Alignment = cAlignmentID.GetObject(OpenMode.ForRead)
                                Dim sSMultiplier As Double = oAli.StationIndexIncrement

                                Dim oBaselineRegionColl As BaselineRegionCollection
                                oBaselineRegionColl = oBline.BaselineRegions
                                For Each oBaReg As BaselineRegion In oBaselineRegionColl
                                    oBaReg.SortedStations()

                                    ' Array.IndexOf returns the first matching index, which equals
                                    ' iM unless a station value repeats: with stations {0, 20,
                                    ' 40}, iM = 1 gives 20 and index 1.
                                    Dim stations As Double() = oBaReg.AppliedAssemblies.Stations()
                                    For iM As Integer = 0 To oBaReg.AppliedAssemblies.Count - 1
                                        Dim dStation As Double = stations(iM)
                                        Dim iStation As Integer = Array.IndexOf(stations, dStation)
                                        Dim oAss As AppliedAssembly = oBaReg.AppliedAssemblies.Item(iStation)
                                        ' Every applied assembly gets its own call, so labels are
                                        ' drawn one station at a time into model space under the
                                        ' same transaction.
                                        OneSection_new(tr, btr, cCorrName, oAli, oBline, oAss, dStation, cIncLink, cExcLink, cLayer, dTH)

                                        oAss.Dispose()
                                    Next

                                    oBaReg.Dispose()
                                Next oBaReg

                                oBaselineRegionColl.Dispose()

                                oBline.Dispose()
                            Next oBline

                            bLColl.Dispose()
                        End If

                        oCorridor.Dispose()
                    End If

                    coColl.Dispose()
                    oCivDoc.Dispose()
                End Using

                If bStartedTr Then tr.Commit()
            End Using

        Catch ex As Autodesk.Civil.CivilException
            ' Catch custom exceptions implemented
            ' in the Autodesk.Civil library
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, Me.Text)
        End Try

        Return cBaseLineID
    End Function

    ''' <summary>
    ''' In full-name mode a list entry must equal the name exactly; otherwise the entry need only
    ''' appear inside it, so "LANE" matches "LANEOUTSIDESUPER". Both sides are uppercased, so case
    ''' is ignored.
    ''' </summary>
    Private Function CheckSubList(ByVal cSubName As String) As Boolean
        Dim bFullNames As Boolean = chkSubFullNames.Checked

        For Each SubNameObj As String In SubAssList
            SubNameObj = UCase(SubNameObj)
            cSubName = UCase(cSubName)
            If bFullNames Then
                If cSubName = SubNameObj Then
                    Return True
                End If
            Else
                If InStr(cSubName, SubNameObj) > 0 Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Gathers the matching link points of one applied assembly, sorts them by offset and writes
    ''' one elevation label per point. Collection errors are reported, and any points already
    ''' gathered are still labelled.
    ''' </summary>
    Private Sub OneSection_new(ByRef tr As Transaction, ByVal btr As BlockTableRecord, ByVal cCorrName As String, ByRef oali As Alignment, ByRef oBline As Baseline, ByRef oAss As AppliedAssembly, ByVal dStation As Double, ByVal cIncLink As String, ByVal cExcLink As String, ByVal sLayer As String, ByVal dTH As Double)
        Dim SecPoints() As OffsetPoints = Nothing
        Dim iPoints As Integer = -1

        Dim regAppC3DRDTI As String = "RDVCORRELEV"
        Dim rb As ResultBuffer = New ResultBuffer()
        ' The application name must be registered in the drawing before XData with that name can
        ' be attached to the labels.
        WriteRegApp(regAppC3DRDTI)

        ' This buffer (application name, then corridor name) is shared by every label from this
        ' call; DeleteByXData reads the corridor name back from its index 1.
        rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, regAppC3DRDTI))
        rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, cCorrName))

        Try
            For iA As Integer = 0 To oAss.GetAppliedSubassemblies.Count - 1
                Dim oAppSubAss As AppliedSubassembly = oAss.GetAppliedSubassemblies.Item(iA)
                Dim oSubAss As Subassembly = tr.GetObject(oAppSubAss.SubassemblyId, OpenMode.ForRead)

                If CheckSubList(oSubAss.Name) Then
                    For j As Integer = 0 To oAppSubAss.Links.Count - 1
                        Dim oLink1 As CalculatedLink = oAppSubAss.Links.Item(j)

                        If Not oLink1 Is Nothing Then
                            If bPave(oLink1, cIncLink, cExcLink) Then
                                ' MiddleDist is the mean offset of the link's points: offsets 3.5
                                ' and 7.0 give 5.25.
                                Dim MiddleDist As Double = 0
                                For i As Integer = 0 To oLink1.CalculatedPoints.Count - 1
                                    MiddleDist = MiddleDist + oLink1.CalculatedPoints.Item(i).StationOffsetElevationToBaseline.Coordinate(1)
                                Next i
                                MiddleDist = MiddleDist / oLink1.CalculatedPoints.Count

                                For i As Integer = 0 To oLink1.CalculatedPoints.Count - 1
                                    Dim oBasePT As Point3d = oLink1.CalculatedPoints.Item(i).StationOffsetElevationToBaseline
                                    Dim PT As Point3d = oBline.StationOffsetElevationToXYZ(oBasePT)
                                    Dim dy As Double = oBasePT.Y

                                    ' Only the stored offset is nudged by 0.000001 toward the
                                    ' link's middle, because PT was already computed; 7.0 is
                                    ' stored as 6.999999 and 3.5 as 3.500001.
                                    If oBasePT.Coordinate(1) > MiddleDist Then
                                        oBasePT = New Point3d(oBasePT.X, oBasePT.Y - (0.000001), oBasePT.Z)
                                    Else
                                        oBasePT = New Point3d(oBasePT.X, oBasePT.Y + (0.000001), oBasePT.Z)
                                    End If
                                    add_point(PT, oBasePT, SecPoints, iPoints)
                                Next
                            End If

                            oLink1.Dispose()
                        End If
                    Next j
                End If

                oAppSubAss.Dispose()
                oSubAss.Dispose()
            Next iA

        Catch ex As Autodesk.Civil.CivilException
            ' Catch custom exceptions implemented
            ' in the Autodesk.Civil library
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, "OneSection - step1")
        End Try

        ' iPoints stays -1 when no point was gathered, and then nothing is drawn. Otherwise passes
        ' repeat until one of them makes no swap, which leaves SecPoints in ascending offset
        ' order.
        If iPoints <> -1 Then
            Dim bEO As Boolean = False
            Do While bEO = False
                bEO = True
                For nSh As Integer = 1 To iPoints
                    If SecPoints(nSh).dOff < SecPoints(nSh - 1).dOff Then
                        Dim OfP, OfP1 As OffsetPoints
                        OfP = SecPoints(nSh - 1)
                        OfP1 = SecPoints(nSh)
                        SecPoints(nSh - 1) = OfP1
                        SecPoints(nSh) = OfP
                        bEO = False
                    End If
                Next nSh
            Loop

            Try
                Dim dScale As Double
                CreateLayer(sLayer, 7, False)

                Dim dX, dY As Double
                ' Atan(1) * 2 is a quarter turn, which is used as the direction when the station
                ' lies within 0.01 of the alignment end and PointLocation is not called.
                Dim dAng As Double = Math.Atan(1) * 2
                If dStation + 0.01 < oali.EndingStation Then
                    oali.PointLocation(dStation, 0, 0, dX, dY, dAng)
                End If
                dAng = AngleFromBearing(dAng)
                ' An angle between a quarter and three quarters of a turn is turned by half a
                ' turn, so the text never reads upside down.
                If dAng > Math.Atan(1) * 2 And dAng < Math.Atan(1) * 6 Then dAng = dAng + Math.Atan(1) * 4

                ' -999 marks that no label has been placed yet on the right side.
                Dim dPO As Double = -999
                Dim dPOF As Double = 0

                ' The drawing scale sets both the label spacing (0.6, 1.1 and 1.2 times scale) and
                ' the text height.
                dScale = CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.DrawingScale

                ' The right side (offset zero or more) is walked from the baseline outward. A
                ' label is placed 0.6 scale inside its point, moved 0.6 outside when it falls
                ' within 1.1 of the previous point, then pushed 1.2 past the previous label if
                ' still too close. At scale 1, points at 3.0 and 3.5 give labels at 2.4 and 4.1.
                For nSh As Integer = 0 To iPoints
                    If SecPoints(nSh).dOff >= 0 Then
                        If SecPoints(nSh).dOff >= 0 Then
                            dPOF = SecPoints(nSh).dOff - dScale * 0.6
                        Else
                            dPOF = SecPoints(nSh).dOff + dScale * 0.6
                        End If

                        If nSh > 0 Then
                            If Math.Abs(dPOF - SecPoints(nSh - 1).dOff) < dScale * 1.1 Then
                                dPOF = SecPoints(nSh).dOff + dScale * 0.6
                            End If
                        End If

                        If dPO <> -999 Then
                            If Math.Abs(dPOF - dPO) < dScale * 1.1 Then
                                dPOF = dPO + dScale * 1.2
                            End If
                        End If

                        ' Converts the station and the label offset into plan X and Y; the label's
                        ' Z is the point's own elevation.
                        oali.PointLocation(dStation, dPOF, dX, dY)

                        Dim ptLabel As Point3d = New Point3d(dX, dY, SecPoints(nSh).dZ)

                        Dim T1 As DBText = New DBText()
                        T1.TextString = SecPoints(nSh).dZ.ToString("0.00")
                        T1.Position = ptLabel
                        ' With middle justification AutoCAD places the text by AlignmentPoint, so
                        ' it is set to the same point as Position.
                        T1.HorizontalMode = TextHorizontalMode.TextMid
                        T1.VerticalMode = TextVerticalMode.TextVerticalMid
                        T1.AlignmentPoint = ptLabel
                        T1.Layer = sLayer
                        T1.Height = dScale * dTH
                        T1.Rotation = dAng
                        T1.XData = rb

                        btr.AppendEntity(T1)
                        tr.AddNewlyCreatedDBObject(T1, True)

                        dPO = dPOF
                    End If
                Next nSh

                ' dPO starts at 0 here, so the first left label is also kept clear of the
                ' baseline: at scale 1 a point at -1.1 gives -0.5, which is pushed to -1.2.
                dPO = 0
                ' Going backward over the ascending array walks the left-side points from the
                ' baseline outward, and crowded labels are pushed further left by 1.2 scale.
                For nSh As Integer = iPoints To 0 Step -1
                    If SecPoints(nSh).dOff < 0 Then
                        If SecPoints(nSh).dOff >= 0 Then
                            dPOF = SecPoints(nSh).dOff - dScale * 0.6
                        Else
                            dPOF = SecPoints(nSh).dOff + dScale * 0.6
                        End If

                        If nSh < iPoints Then
                            If Math.Abs(dPOF - SecPoints(nSh + 1).dOff) < dScale * 1.1 Then
                                dPOF = SecPoints(nSh).dOff - dScale * 0.6
                            End If
                        End If

                        If dPO <> -999 Then
                            If Math.Abs(dPOF - dPO) < dScale * 1.1 Then
                                dPOF = dPO - dScale * 1.2
                            End If
                        End If

                        oali.PointLocation(dStation, dPOF, dX, dY)

                        Dim ptLabel As Point3d = New Point3d(dX, dY, SecPoints(nSh).dZ)

                        Dim T1 As DBText = New DBText()
                        T1.TextString = SecPoints(nSh).dZ.ToString("0.00")
                        T1.Position = ptLabel
                        T1.HorizontalMode = TextHorizontalMode.TextMid
                        T1.VerticalMode = TextVerticalMode.TextVerticalMid
                        T1.AlignmentPoint = ptLabel
                        T1.Layer = sLayer
                        T1.Height = dScale * dTH
                        T1.Rotation = dAng
                        T1.XData = rb

                        btr.AppendEntity(T1)
                        tr.AddNewlyCreatedDBObject(T1, True)

                        dPO = dPOF
                    End If
                Next nSh

            Catch ex As Autodesk.Civil.CivilException
                ' Catch custom exceptions implemented
                ' in the Autodesk.Civil library
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, "OneSection - step2")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' lPoints is the last used index (-1 when empty). A point is skipped when an existing one lies
    ''' within 0.15 in offset and 0.01 in elevation, so offsets 5.00 and 5.10 at elevations 100.004
    ''' and 100.010 count as one point. The comparison uses the nudged offsets.
    ''' </summary>
    Private Sub add_point(ByRef WorldPoint As Point3d, ByRef SecPoint As Point3d, ByRef SecPoints() As OffsetPoints, ByRef lPoints As Integer)
        If lPoints = -1 Then
            lPoints = lPoints + 1
            ReDim SecPoints(lPoints)
            SecPoints(lPoints).dx = WorldPoint.X
            SecPoints(lPoints).dy = WorldPoint.Y
            SecPoints(lPoints).dZ = WorldPoint.Z
            SecPoints(lPoints).dOff = SecPoint.Y
            Exit Sub
        Else
            For nSh As Integer = 0 To lPoints
                If Math.Abs(SecPoints(nSh).dOff - SecPoint.Y) < 0.15 Then
                    If Math.Abs(SecPoints(nSh).dZ - WorldPoint.Z) < 0.01 Then
                        Exit Sub
                    End If
                End If
            Next
        End If

        lPoints = lPoints + 1
        ReDim Preserve SecPoints(lPoints)
        SecPoints(lPoints).dx = WorldPoint.X
        SecPoints(lPoints).dy = WorldPoint.Y
        SecPoints(lPoints).dZ = WorldPoint.Z
        SecPoints(lPoints).dOff = SecPoint.Y
    End Sub


    ''' <summary>
    ''' A link passes when any of its codes equals the include combo text, unless any code also
    ''' equals the exclude combo text. Both comparisons ignore case, and the texts are read straight
    ''' from the combos.
    ''' </summary>
    Public Function bPave(ByRef oLink1 As CalculatedLink, ByVal cIncLink As String, ByVal cExcLink As String) As Boolean
        bPave = False

        For j As Integer = 0 To oLink1.CorridorCodes.Count - 1
            If UCase(oLink1.CorridorCodes(j)) = UCase(Inc_comboLinkCodes.Text) Then bPave = True : Exit For
        Next j

        For j As Integer = 0 To oLink1.CorridorCodes.Count - 1
            If UCase(oLink1.CorridorCodes(j)) = UCase(Exc_comboLinkCodes.Text) Then bPave = False : Exit For
        Next j
    End Function

    ''' <summary>
    ''' Selects every TEXT entity that carries this application's XData and erases those whose
    ''' stored corridor name matches. An empty selection returns without a transaction, and any
    ''' exception is swallowed.
    ''' </summary>
    Private Sub DeleteByXData(ByRef cCorrName As String)
        Try

            Dim XTypes(1) As TypedValue
            XTypes(0) = New TypedValue(DxfCode.Start, "TEXT")
            XTypes(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVCORRELEV")

            Dim Filter As SelectionFilter = New SelectionFilter(XTypes)
            Dim pRes As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(Filter)

            If pRes.Status <> PromptStatus.OK Then Exit Sub

            Dim ids As ObjectId() = pRes.Value.GetObjectIds()
            Dim tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager

            Using tr As Transaction = tm.StartTransaction()
                For Each id As ObjectId In ids
                    ' GetObject is called with the open-erased flag set, so an entity that is
                    ' already erased can still be opened here.
                    Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = tm.GetObject(id, OpenMode.ForWrite, True)

                    If ent.XData(1).value = cCorrName Then
                        ent.Erase(True)
                    End If
                Next
                tr.Commit()
            End Using
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' At load the names are listed in the mode chosen by passing False;
    ''' chkSubFullNames_CheckedChanged passes the checkbox state instead.
    ''' </summary>
    Private Sub fillSubAssNames()
        Inc_ListSubAss.Items.Clear()
        fSubAssembliesNames(Inc_ListSubAss, False)
    End Sub

    ''' <summary>
    ''' Refilling the list also clears every check mark, so the user has to pick the subassemblies
    ''' again after switching modes.
    ''' </summary>
    Private Sub chkSubFullNames_CheckedChanged(sender As Object, e As EventArgs) Handles chkSubFullNames.CheckedChanged
        If bLoaded = True Then
            Inc_ListSubAss.Items.Clear()
            If chkSubFullNames.Checked = True Then
                fSubAssembliesNames(Inc_ListSubAss, True)
            Else
                fSubAssembliesNames(Inc_ListSubAss, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks every subassembly, so each one passes CheckSubList.
    ''' </summary>
    Private Sub cmdCheck_Click(sender As Object, e As EventArgs) Handles cmdCheck.Click
        For nLB As Integer = 0 To Inc_ListSubAss.Items.Count - 1
            Inc_ListSubAss.SetItemChecked(nLB, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every subassembly; with nothing checked, a run writes no labels.
    ''' </summary>
    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        For nLB As Integer = 0 To Inc_ListSubAss.Items.Count - 1
            Inc_ListSubAss.SetItemChecked(nLB, False)
        Next
    End Sub


End Class
