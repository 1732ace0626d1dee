' Places marker blocks and upright layer-name labels in Civil 3D section views and profile views
' wherever drawing entities on the checked layers cross the view's sample line or alignment in
' plan. The dialog collects the checked layers, a block choice and an elevation mode. The OK
' button runs the section path (Apply, Obj2Sec, IntersectionWithLayerIncludeXref,
' SectionOffsElev), and the profile button runs the profile path (Apply2, Obj2Prof,
' IntersectionWithLayer2, ProfileOffsElev). Each path finds plan crossing points, turns them into
' offset or station plus elevation, and maps those to drawing X,Y through the view. It then
' inserts a block reference and a text, both tagged with xdata named after the layer and the view.
' One outer transaction, opened in Apply or Apply2 with model space open for write, is passed down
' and shared by every view and layer.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports aco = Autodesk.AutoCAD.Colors
Imports adb = Autodesk.AutoCAD.DatabaseServices
Imports aed = Autodesk.AutoCAD.EditorInput
Imports ag = Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.DatabaseServices
Imports SYVIREX_TOOL

Friend Class frmObj2Sections

    ''' <summary>
    ''' Collects the text of every checked layer item in list order. With nothing checked it warns
    ''' and leaves the dialog open. Otherwise it hides the form, runs Apply for section views and
    ''' then closes the form.
    ''' </summary>
    Private Sub cdmOK_Click(eventSender As Object, eventArgs As EventArgs) Handles cdmOK.Click
        Dim lI As Integer = lstLayers.Items.Count
        Dim j As Integer
        Dim sList As New List(Of String)
        Dim bLayerSelected As Boolean = False

        For j = 0 To lI - 1
            If lstLayers.GetItemChecked(j) Then
                bLayerSelected = True
                sList.Add(lstLayers.Items(j).ToString)
            End If
        Next
        If bLayerSelected = False Then
            MsgBox("Select layer(s) before", vbCritical, Me.Text)
            Exit Sub
        End If

        ' The form is hidden, not closed, before Apply's on-screen selection prompt. Obj2Sec still
        ' reads the checkboxes, text boxes and combo boxes for every view and layer, so the
        ' controls must stay alive until Apply returns.
        Me.Hide()

        Apply(sList)
        Me.Close()
    End Sub

    Private Sub cmdExit_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks every listed layer, so OK or the profile button then processes all of them.
    ''' </summary>
    Private Sub cmdSelect_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdSelect.Click
        Dim i As Integer
        For i = 0 To lstLayers.Items.Count - 1
            lstLayers.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears every check. OK and the profile button then refuse to run until at least one layer is
    ''' checked again.
    ''' </summary>
    Private Sub cmdUnsel_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdUnsel.Click
        Dim i As Integer
        For i = 0 To lstLayers.Items.Count - 1
            lstLayers.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Fills the layer, surface, profile and block lists and sets the first enable state of the
    ''' inputs. Here an empty filter becomes "*" and is upper-cased, but no trailing "*" is appended
    ''' as txtFilter_TextChanged does. A preset filter such as "ROAD" is therefore passed exactly as
    ''' written.
    ''' </summary>
    Private Sub frmObj2Sections_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.LorriTo_Icon

        Dim strFilter As String = txtFilter.Text

        If strFilter = "" Then strFilter = "*"
        strFilter = UCase(strFilter)

        AcadUtilsFunctions.FillLayersList(lstLayers, strFilter)
        AcadUtilsFunctions.FillSurfaceNamesCB(cb_SectionSurfaceName)
        ' Selecting index 0 on an empty ComboBox throws, so a first item is selected only when the
        ' fill produced one. The same guard is repeated for the profile names.
        If cb_SectionSurfaceName.Items.Count > 0 Then cb_SectionSurfaceName.SelectedIndex = 0
        AcadUtilsFunctions.FillProfileNamesCB(cb_ProfileNames)
        If cb_ProfileNames.Items.Count > 0 Then cb_ProfileNames.SelectedIndex = 0
        AcadUtilsFunctions.FillBlockList(cb_BlockName, "*")
        ' "default" is put ahead of the drawing's blocks and selected. Obj2Sec and Obj2Prof
        ' compare the selected text with "default" to choose between building a per-layer block
        ' and looking up an existing block by name. A drawing block literally named "default" is
        ' therefore never looked up by name.
        cb_BlockName.Items.Insert(0, "default")
        cb_BlockName.SelectedIndex = 0
        ' These calls set Enabled directly and do not read the checkboxes. The inputs only start
        ' following the checkboxes once a CheckedChanged handler runs.
        Me.DisableProfileNames()
        Me.DisableUserElevation()
        Me.DisableUserSectionElevation()
        Me.EnableSurfaceNames()
    End Sub

    ''' <summary>
    ''' The Enable/Disable helpers below only toggle input controls. Obj2Sec and Obj2Prof decide
    ''' from the checkboxes alone and read the text boxes whatever their Enabled state.
    ''' </summary>
    Private Sub DisableUserElevation()
        tb_Profile_User_Elevation.Enabled = False
    End Sub
    Private Sub EnableUserElevation()
        tb_Profile_User_Elevation.Enabled = True
    End Sub
    Private Sub DisableProfileNames()
        Me.cb_ProfileNames.Enabled = False
        Me.tb_Offset_Profile.Enabled = False
    End Sub
    Private Sub EnableProfileNames()
        Me.cb_ProfileNames.Enabled = True
        Me.tb_Offset_Profile.Enabled = True
    End Sub
    Private Sub EnableSurfaceNames()
        Me.cb_SectionSurfaceName.Enabled = True
        Me.tb_Offset_Section.Enabled = True
    End Sub
    Private Sub DisableSurfaceNames()
        Me.cb_SectionSurfaceName.Enabled = False
        Me.tb_Offset_Section.Enabled = False
    End Sub
    Private Sub EnableUserSectionElevation()
        Me.tb_UserElevationSection.Enabled = True

    End Sub
    Private Sub DisableUserSectionElevation()
        Me.tb_UserElevationSection.Enabled = False
    End Sub
    ''' <summary>
    ''' Surface elevation and user elevation for sections exclude each other. Checking one unchecks
    ''' the other, which fires that box's own handler and disables its text box. Both may be left
    ''' unchecked, in which case Obj2Sec computes crossings but places no marker.
    ''' </summary>
    Private Sub chkUseSectionSurfaceElev_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSectionSurfaceElev.CheckedChanged
        If chkUseSectionSurfaceElev.Checked Then
            EnableSurfaceNames()
            If chkUserElevationSection.Checked Then chkUserElevationSection.Checked = False
        Else
            DisableSurfaceNames()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the surface handler. The cascade stops after one step, because an unchecked box
    ''' takes the Else branch, which changes no checkbox.
    ''' </summary>
    Private Sub chkUserElevationSection_CheckedChanged(sender As Object, e As EventArgs) Handles chkUserElevationSection.CheckedChanged
        If chkUserElevationSection.Checked Then
            EnableUserSectionElevation()
            If chkUseSectionSurfaceElev.Checked Then chkUseSectionSurfaceElev.Checked = False
        Else
            DisableUserSectionElevation()
        End If
    End Sub

    ''' <summary>
    ''' Profile counterpart of the section pair. Checking it enables the profile combo and its
    ''' offset box and clears the user-elevation check. If both profile boxes stay unchecked,
    ''' Obj2Prof still places markers, using the crossing's own Z or the view's middle elevation.
    ''' </summary>
    Private Sub chkProfileElevation_CheckedChanged(sender As Object, e As EventArgs) Handles chkProfileElevation.CheckedChanged

        If chkProfileElevation.Checked Then
            EnableProfileNames()
            If chkUserElevation.Checked Then chkUserElevation.Checked = False
        Else
            DisableProfileNames()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the profile handler: a user elevation turns off the profile choice and its inputs.
    ''' </summary>
    Private Sub chkUserElevation_CheckedChanged(sender As Object, e As EventArgs) Handles chkUserElevation.CheckedChanged
        If chkUserElevation.Checked Then
            EnableUserElevation()
            If chkProfileElevation.Checked Then chkProfileElevation.Checked = False
        Else
            DisableUserElevation()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the layer list on every keystroke, so any checks already made are lost when the
    ''' list is cleared. Example: "road" becomes "ROAD" and then "ROAD*", listing layers that start
    ''' with ROAD. "*R*" is kept as typed because it already contains a star.
    ''' </summary>
    Private Sub txtFilter_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtFilter.TextChanged
        Dim strFilter As String = txtFilter.Text
        If strFilter = "" Then strFilter = "*"
        strFilter = UCase(strFilter)
        ' Always fit mask with *
        If InStr(1, strFilter, "*") <= 0 Then strFilter &= "*"

        lstLayers.Items.Clear()

        AcadUtilsFunctions.FillLayersList(lstLayers, strFilter)
    End Sub

#Region "Application"

    ''' <summary>
    ''' Runs Obj2Sec once for every selected section view and every checked layer, in selection
    ''' order and then list order. An empty or cancelled selection does nothing. sList is only read.
    ''' </summary>
    Private Sub Apply(ByRef sList As List(Of String))
        ' Asks the user to pick objects filtered to the section view type, with "*" as the third
        ' argument. xid can come back Nothing, which the next line handles.
        Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("Select Section View Object(s):", "AECC_GRAPH_SECTION_VIEW", "*")

        If xid IsNot Nothing AndAlso xid.Length > 0 Then

            ' All views and layers share this transaction. Entities added by earlier view/layer
            ' pairs are kept by the Commit below even after a later pair throws one of the caught
            ' exception types. Any other exception leaves the Using without Commit, and disposing
            ' the transaction rolls back the whole run.
            Using tm As adb.Transaction = acd.tm().StartTransaction
                Dim bt As adb.BlockTable = tm.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, adb.OpenMode.ForRead)
                ' Model space is opened for write here once, because Obj2Sec and its helpers
                ' append markers, labels and temporary polylines to it.
                Using btr As adb.BlockTableRecord = tm.GetObject(bt(adb.BlockTableRecord.ModelSpace), adb.OpenMode.ForWrite)
                    Try
                        For Each id As adb.ObjectId In xid
                            ' TryCast skips any picked object that is not a SectionView. The view
                            ' is opened for write.
                            Dim oSectionView As SectionView = TryCast(tm.GetObject(id, adb.OpenMode.ForWrite), SectionView)
                            If oSectionView IsNot Nothing Then
                                For Each sLaName As String In sList
                                    Obj2Sec(tm, btr, oSectionView, sLaName)
                                Next
                            End If
                        Next
                    Catch Ex As Autodesk.Civil.CivilException
                        ' Each caught exception type is shown to the user with its full text and
                        ' ends the loop over the remaining views.
                        System.Windows.MessageBox.Show(Ex.ToString)
                    Catch Ex As ArgumentException
                        System.Windows.MessageBox.Show(Ex.ToString)
                    Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                        System.Windows.MessageBox.Show(Ex.ToString)
                    End Try
                End Using
                tm.Commit()

            End Using
        End If

    End Sub
    ''' <summary>
    ''' Profile counterpart of Apply: it picks profile views and calls Obj2Prof for each view and
    ''' checked layer. The three caught exception types end the loop silently, and the markers
    ''' already added are still committed.
    ''' </summary>
    Private Sub Apply2(ByRef sList As List(Of String))
        Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("Select Profile View Object(s):", "AECC_PROFILE_VIEW", "*")

        If xid IsNot Nothing AndAlso xid.Length > 0 Then
            Using tm As adb.Transaction = acd.tm().StartTransaction
                Dim bt As adb.BlockTable = tm.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, adb.OpenMode.ForRead)
                Using btr As adb.BlockTableRecord = tm.GetObject(bt(adb.BlockTableRecord.ModelSpace), adb.OpenMode.ForWrite)
                    Try
                        For Each id As adb.ObjectId In xid
                            Dim oProfileView As ProfileView = TryCast(tm.GetObject(id, adb.OpenMode.ForWrite), ProfileView)
                            If oProfileView IsNot Nothing Then
                                For Each sLaName As String In sList
                                    Obj2Prof(tm, btr, oProfileView, sLaName)
                                Next
                            End If
                        Next
                    Catch Ex As Autodesk.Civil.CivilException
                    Catch Ex As ArgumentException
                    Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                End Using
                tm.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Called before the new markers are tagged. Anything it removes is gone before this run adds
    ''' entities carrying the same app name.
    ''' </summary>
    Private Sub ErasePreviousData(ByVal xDataName As String)
        AcadUtilsFunctions.EraseByXData_Name(xDataName, "*")
    End Sub
    ''' <summary>
    ''' Profile path for one view and one layer. It registers the xdata app name, optionally erases
    ''' the previous run's output and resolves the marker block. It then finds the layer's crossings
    ''' with the view's alignment and converts them to station and elevation. For each crossing
    ''' inside the view's station range, it inserts the block and an upright label.
    ''' </summary>
    Public Sub Obj2Prof(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
              ByRef oProfileView As ProfileView, ByRef sLaName As String)

        ' Example: layer "Pipe-A" in view "PV-1" gives "CSL-PIPE-A - PV-1". The same string is the
        ' app name and the stored value, and with "default" it is also the block name. Each
        ' profile view therefore gets its own default block, unlike Obj2Sec.
        Dim sXDataValue As String = "CSL-" & UCase(sLaName) & " - " & oProfileView.Name
        Dim oXDataRB As New adb.ResultBuffer


        ' The app name is registered before any entity receives xdata under it, because AutoCAD
        ' accepts xdata only for a registered app name.
        AcadUtilsFunctions.WriteRegApp(sXDataValue)
        If chkErasePrevious.Checked Then
            ErasePreviousData(sXDataValue)
        End If
        ' One ResultBuffer is built here and assigned to every block reference and text created in
        ' this call.
        oXDataRB.Add(New adb.TypedValue(adb.DxfCode.ExtendedDataRegAppName, sXDataValue))
        oXDataRB.Add(New adb.TypedValue(adb.DxfCode.ExtendedDataAsciiString, sXDataValue))

        ' Init oAlignment
        Dim oAlignment As Alignment


        ' Verify if Block exists
        Dim oObjId As New adb.ObjectId
        Dim sBName As String
        ' With "default" selected, CheckExistBlock returns or builds the arrow-shaped block named
        ' after the app name. Any other choice looks up that block by name through
        ' CheckExistBlock2.
        If String.Compare(cb_BlockName.SelectedItem.ToString, "default".ToString) = 0 Then
            oObjId = CheckExistBlock(sXDataValue, sLaName)
        Else
            sBName = cb_BlockName.SelectedItem.ToString
            oObjId = CheckExistBlock2(sBName)
        End If

        '---------- process 3D polyline intersection
        oAlignment = Nothing
        ' The crossings are measured against the alignment the profile view belongs to. If that id
        ' does not resolve to an Alignment, nothing is placed.
        oAlignment = TryCast(tm.GetObject(oProfileView.AlignmentId, adb.OpenMode.ForRead), Alignment)
        If oAlignment IsNot Nothing Then

            ' The crossings come from entities on the layer in this drawing and in loaded xrefs.
            ' Each point carries the Z of the crossing entity at that plan position.
            Dim oPoint3Colf As ag.Point3dCollection = IntersectionWithLayer2(tm, btr, oAlignment, sLaName)
            Dim oPoint2Col As ag.Point2dCollection

            If oPoint3Colf IsNot Nothing Then

                '------ call routine for selection of alignment and xref and vertical offset and elevation
                If chkProfileElevation.Checked Then
                    sBName = cb_ProfileNames.SelectedItem.ToString
                    oPoint2Col = ProfileOffsElev(tm, btr, oPoint3Colf, oProfileView, oAlignment, sBName)
                Else
                    sBName = "none"
                    oPoint2Col = ProfileOffsElev(tm, btr, oPoint3Colf, oProfileView, oAlignment, sBName)
                End If

                For Each oPoint2f As ag.Point2d In oPoint2Col
                    ' Only crossings whose station lies inside the view's station range are drawn.
                    ' Example: for a view spanning 100 to 500, a crossing at station 520 is
                    ' skipped. Both comparisons are always evaluated because And does not
                    ' short-circuit.
                    If oPoint2f.X >= oProfileView.StationStart And oPoint2f.X <= oProfileView.StationEnd Then

                        Dim dOvlElev As Double = oPoint2f.Y
                        Dim bProcess As Boolean = False
                        ' Choice of elevation. With a profile, the profile elevation is raised by
                        ' the offset box: 52.3 plus "1.5" gives 53.8, and text that will not parse
                        ' counts as 0. With a user elevation, that fixed value is used for every
                        ' crossing. With neither, the crossing Z is kept, except that exactly 0 is
                        ' replaced by the view's middle elevation (min 40, max 60 gives 50).
                        If chkProfileElevation.Checked Then
                            Dim dOvlProfileElev As Double = 0.0
                            Double.TryParse(tb_Offset_Profile.Text, dOvlProfileElev)

                            dOvlElev = oPoint2f.Y + dOvlProfileElev
                            bProcess = True
                        ElseIf chkUserElevation.Checked Then
                            Dim dUserElev As Double = 0.0
                            Double.TryParse(tb_Profile_User_Elevation.Text, dUserElev)
                            dOvlElev = dUserElev
                            bProcess = True
                        Else
                            If oPoint2f.Y = 0 Then
                                dOvlElev = (oProfileView.ElevationMin + oProfileView.ElevationMax) * 0.5
                            End If
                            bProcess = True
                        End If

                        If bProcess Then
                            ' make it constant
                            AcadUtilsFunctions.AddTextStyle()
                            Dim iStyle As adb.ObjectId = AcadUtilsFunctions.TextStyleID("Civil3dIL_simhebFont")
                            If iStyle = adb.ObjectId.Null Then iStyle = AcadUtilsFunctions.GetCurrentTestStyleID()

                            Dim dOvlX As Double
                            Dim dOvlY As Double
                            ' Converts station and elevation into drawing X,Y inside this profile
                            ' view. The insertion point is then built with Z set to 0.
                            oProfileView.FindXYAtStationAndElevation(oPoint2f.X, dOvlElev, dOvlX, dOvlY)

                            Dim oPTf2 As New ag.Point2d(dOvlX, dOvlY)
                            Dim oPT3d As ag.Point3d = New ag.Point3d(oPTf2.X, oPTf2.Y, 0)

                            ' The block reference is inserted at the mapped point with zero
                            ' rotation, uniform scale from Civil3DApp.g_Scale, the crossing's
                            ' layer and the shared xdata.
                            Dim oBref As New adb.BlockReference(oPT3d, oObjId)
                            oBref.Rotation = 0.0
                            oBref.ScaleFactors = New ag.Scale3d(Civil3DApp.g_Scale(), Civil3DApp.g_Scale(), Civil3DApp.g_Scale())
                            oBref.Layer = sLaName
                            oBref.XData = oXDataRB
                            btr.AppendEntity(oBref)
                            tm.AddNewlyCreatedDBObject(oBref, True)

                            ' The label shows the layer name. Left/vertical-middle justification
                            ' makes AlignmentPoint, not Position, decide where it sits. Example:
                            ' with g_Scale 2 the height is 3, and the label's centreline is 3
                            ' units left of the block insertion. The π/2 rotation makes it read
                            ' upward from the block's Y.
                            Dim oText As New adb.DBText
                            oText.TextStyleId = iStyle
                            oText.TextString = sLaName
                            oText.Position = oPT3d
                            oText.HorizontalMode = adb.TextHorizontalMode.TextLeft
                            oText.VerticalMode = adb.TextVerticalMode.TextVerticalMid
                            oText.Height = Civil3DApp.g_Scale() * 1.5
                            oText.AlignmentPoint = New ag.Point3d(oPTf2.X - oText.Height, oPTf2.Y, 0)
                            oText.Layer = sLaName
                            oText.Rotation = Math.PI / 2
                            oText.XData = oXDataRB
                            btr.AppendEntity(oText)
                            tm.AddNewlyCreatedDBObject(oText, True)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Section path for one view and one layer. It resolves the view's sample line and the
    ''' alignment owning it, then intersects the layer's entities (host drawing and xrefs) with the
    ''' sample line in plan. The crossings are converted to offset and elevation from the chosen
    ''' surface's section. For crossings inside the view's offset range, it places the block and
    ''' label when a surface or user elevation option is on.
    ''' </summary>
    Public Sub Obj2Sec(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                      ByRef oSecView As SectionView, ByRef sLaName As String)

        Dim sXDataValue As String = "CSL-" & UCase(sLaName) & " - " & oSecView.Name
        ' The default block is named without the view name, for example "CSL-PIPE-A", so all
        ' section views share one block per layer. The xdata name still includes the view, so
        ' erasing previous data only touches this view's markers.
        Dim sXDataValueNoViewName As String = "CSL-" & UCase(sLaName)
        Dim oXDataRB As New adb.ResultBuffer


        AcadUtilsFunctions.WriteRegApp(sXDataValue)
        If chkErasePrevious.Checked Then
            ErasePreviousData(sXDataValue)
        End If
        oXDataRB.Add(New adb.TypedValue(adb.DxfCode.ExtendedDataRegAppName, sXDataValue))
        oXDataRB.Add(New adb.TypedValue(adb.DxfCode.ExtendedDataAsciiString, sXDataValue))

        ' Init oAlignment, oSampleLine
        Dim oSL As SampleLine
        Dim oSLGrId As adb.ObjectId
        Dim oAlignment As Alignment
        Dim oCDoc As Autodesk.Civil.ApplicationServices.CivilDocument
        Dim oPline2d As adb.Polyline2d

        ' Verify if Block exists
        Dim oObjId As adb.ObjectId
        Dim sBName As String
        If String.Compare(cb_BlockName.SelectedItem.ToString, "default".ToString) = 0 Then
            oObjId = CheckExistBlock(sXDataValueNoViewName, sLaName)
        Else
            sBName = cb_BlockName.SelectedItem.ToString
            oObjId = CheckExistBlock2(sBName)
        End If

        '---------- process 3D polyline intersection
        oSL = Nothing
        ' The section view's parent entity has to be a SampleLine. Otherwise this view is skipped
        ' for the layer.
        oSL = TryCast(tm.GetObject(oSecView.ParentEntityId, adb.OpenMode.ForRead), SampleLine)
        If oSL IsNot Nothing Then
            oSLGrId = oSL.GroupId
            Dim oSlg As SampleLineGroup = tm.GetObject(oSLGrId, adb.OpenMode.ForRead)

            oAlignment = Nothing
            '- Iterate through all Alignments extracting a reference to the Alignment
            ' the SampleLine belongs to.
            oCDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument()
            ' Searches every alignment in the document for the one whose sample line groups
            ' include this sample line's group; a later match overwrites an earlier one. If none
            ' matches, oAlignment stays Nothing. SectionOffsElev needs it only when the sample
            ' line has no origin vertex.
            For i As Integer = 0 To oCDoc.GetAlignmentIds().Count - 1
                Dim oAliId As adb.ObjectId = oCDoc.GetAlignmentIds()(i)
                If oAliId <> adb.ObjectId.Null Then
                    Dim oAlign As Alignment = TryCast(oAliId.GetObject(adb.OpenMode.ForRead), Alignment)

                    For Each objId As adb.ObjectId In oAlign.GetSampleLineGroupIds()
                        If objId = oSLGrId Then
                            oAlignment = oAlign
                        End If
                    Next
                End If
            Next ' End loop through all alignments in document looking for group

            ' Copy the sampleline geometry.
            Dim oPoint3Col As New ag.Point3dCollection()
            ' Copies the sample line's vertex locations, in order, into an open 2D polyline. The
            ' polyline is never added to the database and serves only as the target for the plan
            ' crossings.
            For Each oSLV As SampleLineVertex In oSL.Vertices
                oPoint3Col.Add(oSLV.Location)
            Next
            oPline2d = New adb.Polyline2d(adb.Poly2dType.SimplePoly, oPoint3Col, 0.0, False, 0.0, 0.0, Nothing)

            ' Both corners of the view's extents are converted to offset and elevation. Only the
            ' offsets are used, as the range filter below: for example, corners at offsets -30 and
            ' 30 keep crossings between them.
            Dim oSectionViewExt3d As adb.Extents3d = oSecView.GeometricExtents
            Dim oPoint2df As ag.Point2d
            Dim dTemp1 As Double = 0.0, dTemp2 As Double = 0.0


            oSecView.FindOffsetAndElevationAtXY(oSectionViewExt3d.MinPoint.X(), oSectionViewExt3d.MinPoint.Y(), dTemp1, dTemp2)
            oPoint2df = New ag.Point2d(dTemp1, dTemp2)

            oSecView.FindOffsetAndElevationAtXY(oSectionViewExt3d.MaxPoint.X(), oSectionViewExt3d.MaxPoint.Y(), dTemp1, dTemp2)
            Dim oPoint2dEndf As New ag.Point2d(dTemp1, dTemp2)

            ' Crossings from the host drawing come first, followed by crossings with transformed
            ' copies of xref entities.
            Dim oPoint3Colf As ag.Point3dCollection = IntersectionWithLayerIncludeXref(tm, btr, oPline2d, sLaName)
            Dim oPoint2Col As ag.Point2dCollection

            ' The surface combo's text is passed as a name fragment. SectionOffsElev keeps only
            ' sections whose names contain it.
            oPoint2Col = SectionOffsElev(tm, btr, oPoint3Colf, oSL, oAlignment, cb_SectionSurfaceName.Text)

            For Each oPoint2f As ag.Point2d In oPoint2Col
                ' Unlike the profile path, a crossing is drawn only when one of the two elevation
                ' options is on. With surface elevation, a section elevation of 101.2 and an
                ' offset box of "-0.5" give 100.7. With user elevation, the typed value replaces
                ' the section elevation. Text that will not parse counts as 0.
                If oPoint2f.X >= oPoint2df.X And oPoint2f.X <= oPoint2dEndf.X Then
                    Dim dOvlElev As Double = oPoint2f.Y
                    Dim bProcess As Boolean = False
                    If chkUseSectionSurfaceElev.Checked Then
                        Dim dOvlSurfElev As Double = 0.0
                        Double.TryParse(tb_Offset_Section.Text, dOvlSurfElev)
                        dOvlElev = oPoint2f.Y + dOvlSurfElev
                        bProcess = True
                    ElseIf chkUserElevationSection.Checked Then
                        Dim dUserElev As Double = 0.0
                        Double.TryParse(tb_UserElevationSection.Text, dUserElev)
                        dOvlElev = dUserElev
                        bProcess = True
                    End If
                    If bProcess Then
                        ' make it constant
                        AcadUtilsFunctions.AddTextStyle()
                        Dim iStyle As adb.ObjectId = AcadUtilsFunctions.TextStyleID("Civil3dIL_simhebFont")
                        If iStyle = adb.ObjectId.Null Then iStyle = AcadUtilsFunctions.GetCurrentTestStyleID()

                        Dim dOvlX As Double
                        Dim dOvlY As Double
                        ' Maps offset and elevation to drawing X,Y inside this section view. The
                        ' block and label below are built the same way as in Obj2Prof.
                        oSecView.FindXYAtOffsetAndElevation(oPoint2f.X, dOvlElev, dOvlX, dOvlY)

                        Dim oPTf2 As New ag.Point2d(dOvlX, dOvlY)
                        Dim oPT3d As ag.Point3d = New ag.Point3d(oPTf2.X, oPTf2.Y, 0)

                        Dim oBref As New adb.BlockReference(oPT3d, oObjId)
                        oBref.Rotation = 0.0
                        oBref.ScaleFactors = New ag.Scale3d(Civil3DApp.g_Scale(), Civil3DApp.g_Scale(), Civil3DApp.g_Scale())
                        oBref.Layer = sLaName
                        oBref.XData = oXDataRB
                        btr.AppendEntity(oBref)
                        tm.AddNewlyCreatedDBObject(oBref, True)

                        Dim oText As New adb.DBText
                        oText.TextStyleId = iStyle
                        oText.TextString = sLaName
                        oText.Position = oPT3d
                        oText.HorizontalMode = adb.TextHorizontalMode.TextLeft
                        oText.VerticalMode = adb.TextVerticalMode.TextVerticalMid
                        oText.Height = Civil3DApp.g_Scale() * 1.5
                        oText.AlignmentPoint = New ag.Point3d(oPTf2.X - oText.Height, oPTf2.Y, 0)
                        oText.Layer = sLaName
                        oText.Rotation = Math.PI / 2
                        oText.XData = oXDataRB
                        btr.AppendEntity(oText)
                        tm.AddNewlyCreatedDBObject(oText, True)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the plan crossings between the sample line polyline and entities on sLayer, first in
    ''' the host drawing and then inside each loaded xref. If no INSERT is selected, only the host
    ''' crossings are returned.
    ''' </summary>
    Private Function IntersectionWithLayerIncludeXref(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef oPline As adb.Polyline2d, ByRef sLayer As String) As ag.Point3dCollection
        Dim oPoint3Col As New ag.Point3dCollection
        Dim bOneXrefCrossed As Boolean = False
        ' The host crossings start the collection, which is then extended in place with the xref
        ' crossings.
        oPoint3Col = IntersectionWithLayer(tm, btr, oPline, sLayer)

        ' Only INSERTs whose definition comes from an external reference are examined.
        ' GetXrefDatabase(False) returns Nothing for an xref that is not resolved, and such xrefs
        ' are skipped.
        Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("X", "INSERT", "*")

        If xid Is Nothing Then
            Return oPoint3Col
        Else
            bOneXrefCrossed = True
            If bOneXrefCrossed Then
                Dim db As adb.Database = acApp.DocumentManager.MdiActiveDocument.Database
                For Each id As adb.ObjectId In xid
                    Dim oBRef As adb.BlockReference = TryCast(tm.GetObject(id, adb.OpenMode.ForRead), adb.BlockReference)
                    If oBRef IsNot Nothing Then
                        Dim oBTRec As adb.BlockTableRecord = tm.GetObject(oBRef.BlockTableRecord, adb.OpenMode.ForRead)
                        If oBTRec.IsFromExternalReference Then
                            Dim xDb As adb.Database = oBTRec.GetXrefDatabase(False)
                            If xDb IsNot Nothing Then
                                ' The working database is switched to the xref's database while
                                ' its model space is read, and set back to the active drawing's
                                ' database after each xref.
                                adb.HostApplicationServices.WorkingDatabase = xDb
                                Dim oBlTa As adb.BlockTable = tm.GetObject(xDb.BlockTableId, adb.OpenMode.ForRead)
                                Dim oBlTrec As adb.BlockTableRecord = tm.GetObject(oBlTa.Item(adb.BlockTableRecord.ModelSpace), adb.OpenMode.ForRead)
                                Using oBlTrec
                                    ' Giving IntersectWith a projection plane on XY finds
                                    ' crossings as seen from above. Entities at any elevation
                                    ' therefore still meet the flat sample line polyline.
                                    Dim oPlane As New ag.Plane(New ag.Point3d(0, 0, 0), New ag.Vector3d(0, 0, 1))
                                    For Each oid As adb.ObjectId In oBlTrec
                                        Dim oPoint3ColInside As New ag.Point3dCollection
                                        Dim oEnti As adb.Entity = TryCast(tm.GetObject(oid, adb.OpenMode.ForRead), adb.Entity)
                                        If oEnti.Layer = sLayer Then
                                            ' A copy placed by the reference's transform, so it meets the sample line
                                            ' in this drawing's coordinates.
                                            oEnti = oEnti.Clone()
                                            oEnti.TransformBy(oBRef.BlockTransform)
                                            ' The copy is moved by the reference's BlockTransform,
                                            ' so the crossings are in the host drawing's
                                            ' coordinates. Unlike IntersectionWithLayer, points at
                                            ' the origin are not dropped here.
                                            oEnti.IntersectWith(oPline, adb.Intersect.OnBothOperands, oPlane, oPoint3ColInside, Nothing, Nothing)
                                            For Each oPoint3 As Object In oPoint3ColInside
                                                oPoint3Col.Add(oPoint3)
                                            Next
                                        End If
                                    Next
                                End Using
                                adb.HostApplicationServices.WorkingDatabase = db
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return oPoint3Col
    End Function
    ''' <summary>
    ''' Returns only xref crossings: plan intersections between oPline, which may be any entity, and
    ''' transformed copies of entities on sLayer in each loaded xref's model space. The
    ''' IntersectionWithLayer overload that takes an alignment calls this once for each host entity.
    ''' </summary>
    Private Function IntersectionWithLayerIncludeXref2(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef oPline As adb.Entity, ByRef sLayer As String) As ag.Point3dCollection
        Dim oPoint3Col As New ag.Point3dCollection

        Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("X", "INSERT", "*")

        Dim db As adb.Database = acApp.DocumentManager.MdiActiveDocument.Database
        For Each id As adb.ObjectId In xid
            Dim oBRef As adb.BlockReference = TryCast(tm.GetObject(id, adb.OpenMode.ForRead), adb.BlockReference)
            If oBRef IsNot Nothing Then
                Dim oBTRec As adb.BlockTableRecord = tm.GetObject(oBRef.BlockTableRecord, adb.OpenMode.ForRead)
                If oBTRec.IsFromExternalReference Then
                    Dim xDb As adb.Database = oBTRec.GetXrefDatabase(False)
                    If xDb IsNot Nothing Then
                        adb.HostApplicationServices.WorkingDatabase = xDb
                        Dim oBlTa As adb.BlockTable = tm.GetObject(xDb.BlockTableId, adb.OpenMode.ForRead)
                        Dim oBlTrec As adb.BlockTableRecord = tm.GetObject(oBlTa.Item(adb.BlockTableRecord.ModelSpace), adb.OpenMode.ForRead)
                        Using oBlTrec
                            Dim oPlane As New ag.Plane(New ag.Point3d(0, 0, 0), New ag.Vector3d(0, 0, 1))
                            For Each oid As adb.ObjectId In oBlTrec
                                Dim oPoint3ColInside As New ag.Point3dCollection
                                Dim oEnti As adb.Entity = TryCast(tm.GetObject(oid, adb.OpenMode.ForRead), adb.Entity)
                                If oEnti.Layer = sLayer Then
                                    ' A copy placed by the reference's transform, so it meets oPline
                                    ' in this drawing's coordinates.
                                    oEnti = oEnti.Clone()
                                    oEnti.TransformBy(oBRef.BlockTransform)
                                    oEnti.IntersectWith(oPline, adb.Intersect.OnBothOperands, oPlane, oPoint3ColInside, Nothing, Nothing)
                                    For Each oPoint3 As Object In oPoint3ColInside
                                        oPoint3Col.Add(oPoint3)
                                    Next
                                End If
                            Next
                        End Using
                        adb.HostApplicationServices.WorkingDatabase = db
                    End If
                End If
            End If
        Next

        Return oPoint3Col
    End Function
    ''' <summary>
    ''' Collects copies of the entities on sLayer in each loaded xref's model space, each placed by its
    ''' reference's transform. Returns an empty Collection when no INSERT is found.
    ''' </summary>
    Private Function SelectAllOnLayerXref(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef oPline As adb.Entity, ByRef sLayer As String) As Collection
        Dim oCol As New Collection

        ' The copies returned here belong to no database. IntersectionWithLayer2 puts them in one
        ' Collection with entities from the host drawing.
        Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("X", "INSERT", "*")
        If xid Is Nothing Then
            Return oCol
        Else
            Dim db As adb.Database = acApp.DocumentManager.MdiActiveDocument.Database
            For Each id As adb.ObjectId In xid
                Dim oBRef As adb.BlockReference = TryCast(tm.GetObject(id, adb.OpenMode.ForRead), adb.BlockReference)
                If oBRef IsNot Nothing Then
                    Dim oBTRec As adb.BlockTableRecord = tm.GetObject(oBRef.BlockTableRecord, adb.OpenMode.ForRead)
                    If oBTRec.IsFromExternalReference Then
                        Dim xDb As adb.Database = oBTRec.GetXrefDatabase(False)
                        If xDb IsNot Nothing Then
                            adb.HostApplicationServices.WorkingDatabase = xDb
                            Dim oBlTa As adb.BlockTable = tm.GetObject(xDb.BlockTableId, adb.OpenMode.ForRead)
                            Dim oBlTrec As adb.BlockTableRecord = tm.GetObject(oBlTa.Item(adb.BlockTableRecord.ModelSpace), adb.OpenMode.ForRead)
                            Using oBlTrec
                                Dim oPlane As New ag.Plane(New ag.Point3d(0, 0, 0), New ag.Vector3d(0, 0, 1))
                                For Each oid As adb.ObjectId In oBlTrec
                                    Dim oPoint3ColInside As New ag.Point3dCollection
                                    Dim oEnti As adb.Entity = TryCast(tm.GetObject(oid, adb.OpenMode.ForRead), adb.Entity)
                                    If oEnti.Layer = sLayer Then
                                        ' A copy placed by the reference's transform, so it meets the alignment
                                        ' in this drawing's coordinates.
                                        oEnti = oEnti.Clone()
                                        oEnti.TransformBy(oBRef.BlockTransform)
                                        oCol.Add(oEnti)
                                    End If
                                Next
                            End Using
                            adb.HostApplicationServices.WorkingDatabase = db
                        End If
                    End If
                End If
            Next
            Return oCol
        End If
    End Function

    ''' <summary>
    ''' Returns the plan crossings between the sample line polyline and host-drawing lines,
    ''' polylines, arcs and splines on sLayer. Points exactly at (0,0,0) are dropped. A caught
    ''' ArgumentException or AutoCAD exception ends the loop and returns the points gathered so far.
    ''' </summary>
    Private Function IntersectionWithLayer(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef oPline As adb.Polyline2d, ByRef sLayer As String) As ag.Point3dCollection
        Dim oPoint3Col As New ag.Point3dCollection
        Try

            Dim oPlane As New ag.Plane(New ag.Point3d(0, 0, 0), New ag.Vector3d(0, 0, 1))
            Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("X", "LINE,LWPOLYLINE,POLYLINE,ARC,SPLINE", sLayer)
            Dim oPoint3ColInside As ag.Point3dCollection = Nothing

            ' No matching entities gives an empty collection rather than Nothing, so callers can
            ' iterate the result directly.
            If xid Is Nothing Then
                Return oPoint3Col
            End If
            For Each id As adb.ObjectId In xid
                Dim oEnti As adb.Entity = tm.GetObject(id, adb.OpenMode.ForRead)
                oPoint3ColInside = New ag.Point3dCollection
                oEnti.IntersectWith(oPline, adb.Intersect.OnBothOperands, oPlane, oPoint3ColInside, Nothing, Nothing)
                If oPoint3ColInside.Count > 0 Then
                    For Each oPoint3 As Object In oPoint3ColInside
                        Dim oPT3d As ag.Point3d = CType(oPoint3, ag.Point3d)
                        If Not oPT3d = ag.Point3d.Origin Then oPoint3Col.Add(oPT3d)
                    Next
                End If
            Next
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return oPoint3Col
    End Function
    ''' <summary>
    ''' Gathers xref content only: transformed copies of entities on sLayer from each loaded xref's
    ''' model space. Entities in the host drawing are not included, and an empty Collection is
    ''' returned when no INSERT is selected.
    ''' </summary>
    Private Function SelectEntitiesOnLayer(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef sLayer As String) As Collection
        Dim oCol As New Collection
        Dim bOneXrefCrossed As Boolean = False
        Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("X", "INSERT", "*")
        If xid Is Nothing Then
            Return oCol
        Else
            bOneXrefCrossed = True
            If bOneXrefCrossed Then
                Dim db As adb.Database = acApp.DocumentManager.MdiActiveDocument.Database
                For Each id As adb.ObjectId In xid
                    Dim oBRef As adb.BlockReference = TryCast(tm.GetObject(id, adb.OpenMode.ForRead), adb.BlockReference)
                    If oBRef IsNot Nothing Then
                        Dim oBTRec As adb.BlockTableRecord = tm.GetObject(oBRef.BlockTableRecord, adb.OpenMode.ForRead)
                        If oBTRec.IsFromExternalReference Then
                            Dim xDb As adb.Database = oBTRec.GetXrefDatabase(False)
                            If xDb IsNot Nothing Then
                                adb.HostApplicationServices.WorkingDatabase = xDb
                                Dim oBlTa As adb.BlockTable = tm.GetObject(xDb.BlockTableId, adb.OpenMode.ForRead)
                                Dim oBlTrec As adb.BlockTableRecord = tm.GetObject(oBlTa.Item(adb.BlockTableRecord.ModelSpace), adb.OpenMode.ForRead)
                                Using oBlTrec
                                    For Each oid As adb.ObjectId In oBlTrec
                                        Dim oEnti As adb.Entity = TryCast(tm.GetObject(oid, adb.OpenMode.ForRead), adb.Entity)
                                        If oEnti.Layer = sLayer Then
                                            oEnti = oEnti.Clone()
                                            oEnti.TransformBy(oBRef.BlockTransform)
                                            oCol.Add(oEnti)
                                        End If
                                    Next
                                End Using
                                adb.HostApplicationServices.WorkingDatabase = db
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return oCol
    End Function
    ''' <summary>
    ''' Host-drawing entities only, despite the name: each plan crossing with oAli is lifted to the
    ''' crossing entity's own Z. Returns Nothing when nothing on the layer is selected.
    ''' </summary>
    Private Function IntersectionWithLayerIncludeXrefAlingment(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef oAli As adb.Entity, ByRef sLayer As String) As ag.Point3dCollection

        Dim oPoint3Col As New ag.Point3dCollection

        Try
            Dim oPlane As New ag.Plane(New ag.Point3d(0, 0, 0), New ag.Vector3d(0, 0, 1))
            Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("X", "LINE,LWPOLYLINE,POLYLINE,ARC,SPLINE,3DPOLYLINE", sLayer)

            If xid Is Nothing Then
                Return Nothing
            End If
            Dim oPoint3ColInside As ag.Point3dCollection = Nothing
            For Each id As adb.ObjectId In xid
                Dim oEnti As adb.Entity = tm.GetObject(id, adb.OpenMode.ForRead)
                oPoint3ColInside = New ag.Point3dCollection
                oEnti.IntersectWith(oAli, adb.Intersect.OnBothOperands, oPlane, oPoint3ColInside, Nothing, Nothing)
                If oPoint3ColInside.Count > 0 Then
                    For Each oPoint3 As Object In oPoint3ColInside
                        Dim oPT3d As ag.Point3d = CType(oPoint3, ag.Point3d)
                        If Not oPT3d = ag.Point3d.Origin Then

                            Dim oPoint3Colf As New ag.Point3dCollection
                            ' A temporary two-vertex 3D polyline is created through the crossing's
                            ' X,Y, running vertically from Z -999999 to 999999. It goes into model
                            ' space first because its vertices are appended as database objects.
                            ' Intersecting it with the entity, without projection, gives the point
                            ' on the entity at that X,Y and so restores the Z lost by the
                            ' projected test. Example: a 3D polyline at 12.4 crossing at (500,200)
                            ' yields (500,200,12.4). The helper is erased before the next point.
                            Using oPlineOffset As New adb.Polyline3d
                                btr.AppendEntity(oPlineOffset)
                                tm.AddNewlyCreatedDBObject(oPlineOffset, True)
                                Dim oPoint3ColO As New ag.Point3dCollection
                                oPoint3ColO.Add(New ag.Point3d(oPT3d.X, oPT3d.Y, -999999.0))
                                oPoint3ColO.Add(New ag.Point3d(oPT3d.X, oPT3d.Y, 999999.0))
                                For Each oPoint3o As Object In oPoint3ColO
                                    Dim oPT3do As ag.Point3d = CType(oPoint3o, ag.Point3d)
                                    Using oPv3d As New adb.PolylineVertex3d(oPT3do)
                                        oPlineOffset.AppendVertex(oPv3d)
                                        tm.AddNewlyCreatedDBObject(oPv3d, True)
                                    End Using
                                Next
                                ' ExtendBoth lets an entity that ends just short of the vertical
                                ' helper still produce a point.
                                oPlineOffset.IntersectWith(oEnti, adb.Intersect.ExtendBoth, oPoint3Colf, Nothing, Nothing)
                                If oPoint3Colf.Count > 0 Then
                                    For Each oPoint3f As Object In oPoint3Colf
                                        Dim oPT3df As ag.Point3d = CType(oPoint3f, ag.Point3d)
                                        oPoint3Col.Add(oPT3df)
                                    Next
                                End If
                                oPlineOffset.Erase(True)
                            End Using
                        End If
                    Next
                End If
            Next
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return oPoint3Col
    End Function
    ''' <summary>
    ''' Profile-path crossings with Z. Transformed xref copies and host entities on sLayer are
    ''' pooled into one Collection, each projected crossing with the alignment is found, and each is
    ''' lifted to the crossing entity's Z with a temporary vertical polyline. The result is never
    ''' Nothing; a caught exception returns what was gathered so far.
    ''' </summary>
    Private Function IntersectionWithLayer2(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef oAli As Alignment, ByRef sLayer As String) As ag.Point3dCollection
        Dim oPoint3Col As New ag.Point3dCollection

        Dim oPlane As ag.Plane
        Dim xid() As adb.ObjectId
        Dim oPoint3ColInside As ag.Point3dCollection
        Dim oCol As Collection
        Dim oEnti As adb.Entity
        Try
            oPlane = New ag.Plane(New ag.Point3d(0, 0, 0), New ag.Vector3d(0, 0, 1))
            xid = AcadUtilsFunctions.CreateSelectionSet("X", "LINE,LWPOLYLINE,POLYLINE,ARC,SPLINE,3DPOLYLINE", sLayer)

            oPoint3ColInside = Nothing
            ' The xref copies go in first and the host entities are appended. The collection holds
            ' plain Objects, so the IntersectWith call below is late-bound.
            oCol = SelectAllOnLayerXref(tm, btr, oAli, sLayer)

            If xid IsNot Nothing Then
                For Each id As adb.ObjectId In xid
                    oEnti = tm.GetObject(id, adb.OpenMode.ForRead)
                    oCol.Add(oEnti)
                Next
            End If

            For Each oEntit As Object In oCol
                oPoint3ColInside = New ag.Point3dCollection
                oEntit.IntersectWith(oAli, adb.Intersect.OnBothOperands, oPlane, oPoint3ColInside, IntPtr.Zero, IntPtr.Zero)
                If oPoint3ColInside.Count > 0 Then
                    For Each oPoint3 As Object In oPoint3ColInside
                        Dim oPT3d As ag.Point3d = CType(oPoint3, ag.Point3d)
                        ' Projected crossings exactly at the origin are skipped before lifting.
                        If Not oPT3d = ag.Point3d.Origin Then

                            Dim oPoint3Colf2 As New ag.Point3dCollection
                            Using oPlineOffset As New adb.Polyline3d
                                btr.AppendEntity(oPlineOffset)
                                tm.AddNewlyCreatedDBObject(oPlineOffset, True)
                                Dim oPoint3Col0 As New ag.Point3dCollection
                                oPoint3Col0.Add(New ag.Point3d(oPT3d.X, oPT3d.Y, -999999.0))
                                oPoint3Col0.Add(New ag.Point3d(oPT3d.X, oPT3d.Y, 999999.0))
                                For Each oPoint3o As Object In oPoint3Col0
                                    Dim oPT3do As ag.Point3d = CType(oPoint3o, ag.Point3d)
                                    Using oPv3d As New adb.PolylineVertex3d(oPT3do)
                                        oPlineOffset.AppendVertex(oPv3d)
                                        tm.AddNewlyCreatedDBObject(oPv3d, True)
                                    End Using
                                Next
                                ' For an xref copy, the helper meets the transformed copy, so the
                                ' recovered Z includes the reference's placement.
                                oPlineOffset.IntersectWith(oEntit, adb.Intersect.ExtendBoth, oPoint3Colf2, Nothing, Nothing)
                                If oPoint3Colf2.Count > 0 Then
                                    For Each oPoint3f2 As Object In oPoint3Colf2
                                        Dim oPT3df2 As ag.Point3d = CType(oPoint3f2, ag.Point3d)
                                        oPoint3Col.Add(oPT3df2)
                                    Next
                                End If
                                oPlineOffset.Erase(True)
                            End Using
                        End If
                    Next
                End If
            Next
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return oPoint3Col
    End Function

    ''' <summary>
    ''' Alignment overload using host entities on sLayer. For each one it merges that entity's
    ''' projected crossings with all xref crossings from IntersectionWithLayerIncludeXref2, which is
    ''' computed again for every host entity. Every merged point is then lifted against the current
    ''' host entity. Returns Nothing when nothing on the layer is selected.
    ''' </summary>
    Private Function IntersectionWithLayer(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef oAli As Alignment, ByRef sLayer As String) As ag.Point3dCollection
        Dim oPoint3Col As New ag.Point3dCollection
        Try

            Dim oPlane As New ag.Plane(New ag.Point3d(0, 0, 0), New ag.Vector3d(0, 0, 1))
            Dim xid() As adb.ObjectId = AcadUtilsFunctions.CreateSelectionSet("X", "LINE,LWPOLYLINE,POLYLINE,ARC,SPLINE,3DPOLYLINE", sLayer)

            If xid Is Nothing Then
                Return Nothing
            End If
            Dim oPoint3ColInside As ag.Point3dCollection = Nothing
            For Each id As adb.ObjectId In xid
                Dim oEnti As adb.Entity = tm.GetObject(id, adb.OpenMode.ForRead)
                oPoint3ColInside = New ag.Point3dCollection
                oEnti.IntersectWith(oAli, adb.Intersect.OnBothOperands, oPlane, oPoint3ColInside, Nothing, Nothing)

                Dim oPoint3Col2 As New ag.Point3dCollection
                oPoint3Col2 = IntersectionWithLayerIncludeXref2(tm, btr, oAli, sLayer)

                For Each oPoint32 As Object In oPoint3Col2
                    oPoint3ColInside.Add(oPoint32)
                Next

                If oPoint3ColInside.Count > 0 Then
                    For Each oPoint3 As Object In oPoint3ColInside
                        Dim oPT3d As ag.Point3d = CType(oPoint3, ag.Point3d)
                        If Not oPT3d = ag.Point3d.Origin Then

                            Dim oPoint3Colf As New ag.Point3dCollection
                            Using oPlineOffset As New adb.Polyline3d
                                btr.AppendEntity(oPlineOffset)
                                tm.AddNewlyCreatedDBObject(oPlineOffset, True)
                                Dim oPoint3ColO As New ag.Point3dCollection
                                oPoint3ColO.Add(New ag.Point3d(oPT3d.X, oPT3d.Y, -999999.0))
                                oPoint3ColO.Add(New ag.Point3d(oPT3d.X, oPT3d.Y, 999999.0))
                                For Each oPoint3o As Object In oPoint3ColO
                                    Dim oPT3do As ag.Point3d = CType(oPoint3o, ag.Point3d)
                                    Using oPv3d As New adb.PolylineVertex3d(oPT3do)
                                        oPlineOffset.AppendVertex(oPv3d)
                                        tm.AddNewlyCreatedDBObject(oPv3d, True)
                                    End Using
                                Next
                                oPlineOffset.IntersectWith(oEnti, adb.Intersect.ExtendBoth, oPoint3Colf, Nothing, Nothing)
                                If oPoint3Colf.Count > 0 Then
                                    For Each oPoint3f As Object In oPoint3Colf
                                        Dim oPT3df As ag.Point3d = CType(oPoint3f, ag.Point3d)
                                        oPoint3Col.Add(oPT3df)
                                    Next
                                End If
                                oPlineOffset.Erase(True)
                            End Using
                        End If
                    Next
                End If
            Next
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return oPoint3Col
    End Function
    ''' <summary>
    ''' Converts plan crossings into section coordinates: the offset along the sample line measured
    ''' from its origin, and the elevation read from the sample line's sections. One point is added
    ''' for every section whose name contains surfaceName, so a crossing can yield zero, one or
    ''' several points.
    ''' </summary>
    Private Function SectionOffsElev(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef planPoints As ag.Point3dCollection, ByRef oSL As SampleLine, ByVal oAli As Autodesk.Civil.DatabaseServices.Alignment, ByVal surfaceName As String) As ag.Point2dCollection
        Dim result As ag.Point2dCollection = New ag.Point2dCollection()

        Try

            ' if the sampleline's offset & elevation profile does not go through the origin, then 
            ' we also need to calculate the offset at this offset & elevation profile's origin,
            ' and use it as a correction. 
            Dim offsetCorrection As Double = 0.0
            Dim elevationCorrection As Double = 0.0

            Dim oSLVertices As ag.Point3dCollection = New ag.Point3dCollection()
            Dim previousPosition As ag.Point3d = ag.Point3d.Origin
            Dim currentPosition As ag.Point3d = ag.Point3d.Origin
            Dim currentSideType As SampleLineVertexSideType = SampleLineVertexSideType.OffsetLeft
            Dim currentVertexIndex As Integer = 0
            Dim distance As Double = 0.0
            Dim containsOriginSegment As Boolean = False

            ' process rawData
            For Each oSLV As SampleLineVertex In oSL.Vertices
                oSLVertices.Add(oSLV.Location)
                Dim vertexSide As SampleLineVertexSideType = oSLV.Side
                If oSLV.Side = SampleLineVertexSideType.Origin Then
                    containsOriginSegment = True
                End If

                currentPosition = oSLV.Location

                ' The only output of this loop is distance: minus the total length of the segments
                ' that begin at a left-side vertex. The side tested is the previous vertex's,
                ' because currentSideType is updated afterwards. Example: vertices L2, L1, Origin,
                ' R1, with L2–L1 = 8 and L1–Origin = 12, give distance -20.
                If currentVertexIndex > 0 Then
                    Dim currentDistance As Double = AcadUtilsFunctions.Dst2D(previousPosition, currentPosition)
                    If currentSideType = SampleLineVertexSideType.OffsetLeft Then
                        distance -= currentDistance
                    End If
                End If

                previousPosition = currentPosition
                currentSideType = oSLV.Side
                currentVertexIndex = currentVertexIndex + 1
            Next

            ' Without an origin vertex, the alignment point at the sample line's station and
            ' offset 0 stands in for the origin. Its distance from the last vertex is subtracted
            ' as well: -20 with a gap of 5 becomes -25.
            If Not containsOriginSegment Then

                ' calculate the corrections now.
                ' Note: SampleLine & Alignment offset & elevation profiles are reversed,
                '       so the offset correction should be negated!
                Dim xOrigin As Double = 0.0
                Dim yOrigin As Double = 0.0
                oAli.PointLocation(oSL.Station, 0.0, xOrigin, yOrigin)
                Dim slOriginDistance As Double = AcadUtilsFunctions.Dst2D(oSL.Vertices(oSL.Vertices.Count - 1).Location, New ag.Point3d(xOrigin, yOrigin, 0.0))
                distance -= slOriginDistance

            End If


            ' A second, database-free polyline is built over the same vertices to measure distance
            ' along the sample line from its first vertex.
            Dim oPline2d As New adb.Polyline2d(adb.Poly2dType.SimplePoly, oSLVertices, 0.0, False, 0.0, 0.0, Nothing)
            Dim currentDistance_ As Double = -999.0

            For Each oPoint3d As Object In planPoints
                Dim oPoint3df As ag.Point3d = CType(oPoint3d, ag.Point3d)
                Dim ClosestPoint3d As ag.Point3d

                Try
                    ' The nearest point on the sample line is taken without extending it, and its
                    ' distance from the start becomes the crossing's offset. With distance -20, a
                    ' crossing 25 along the line gets offset 5. If either call throws, the catch
                    ' skips the point; the -999 check only catches a result of exactly -999.
                    ClosestPoint3d = oPline2d.GetClosestPointTo(oPoint3df, False)
                    currentDistance_ = -999.0
                    currentDistance_ = oPline2d.GetDistAtPoint(ClosestPoint3d)

                    If (currentDistance_ <> -999.0) Then
                        offsetCorrection = currentDistance_ + distance
                        ' The elevation starts as the crossing's Z and is replaced by every
                        ' section elevation that is read successfully.
                        elevationCorrection = oPoint3df.Z

                        Dim lowestElevation As Double = 10000
                        Dim highestElevation As Double = -10000

                        ' Get all section ropes
                        For Each id As Object In oSL.GetSectionIds
                            Dim sectionId As adb.ObjectId = CType(id, adb.ObjectId)
                            Dim oSection As Section = TryCast(tm.GetObject(sectionId, adb.OpenMode.ForWrite), Section)
                            If oSection IsNot Nothing Then
                                Dim dElevation As Double = New Double

                                Try
                                    dElevation = oSection.AcadObject.elevationat(offsetCorrection)
                                    elevationCorrection = dElevation

                                    If lowestElevation > dElevation Then
                                        lowestElevation = dElevation
                                    End If
                                    If highestElevation < dElevation Then
                                        highestElevation = dElevation
                                    End If

                                Catch eEx As System.Runtime.InteropServices.COMException

                                Catch ex As ArgumentException
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                End Try

                            End If
                            ' The name test is a case-sensitive substring match: "EG" matches "EG"
                            ' and "EG - Main". An empty surfaceName matches every section. The
                            ' value added is the elevation as it stands after this section's read.
                            If oSection.Name.Contains(surfaceName) Then
                                result.Add(New ag.Point2d(offsetCorrection, elevationCorrection))
                            End If
                        Next
                    End If
                Catch ex As ArgumentException
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try

            Next
        Catch Ex As Autodesk.Civil.CivilException
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Converts plan crossings into profile coordinates: the station along oAli and an elevation.
    ''' The elevation is the crossing's Z unless a profile on the alignment is named sProfileName,
    ''' compared ignoring case. Exactly one point is added for each crossing that StationOffset
    ''' resolves.
    ''' </summary>
    Private Function ProfileOffsElev(ByRef tm As adb.Transaction, ByRef btr As adb.BlockTableRecord,
                                       ByRef planPoints As ag.Point3dCollection, ByRef oProfView As ProfileView,
                                       ByVal oAli As Autodesk.Civil.DatabaseServices.Alignment,
                                       Optional ByRef sProfileName As String = "none") As ag.Point2dCollection
        Dim result As ag.Point2dCollection = New ag.Point2dCollection()

        Try

            Dim offsetCorrection As Double = 0.0
            Dim elevationCorrection As Double = 0.0

            Dim oSLVertices As ag.Point3dCollection = New ag.Point3dCollection()
            Dim previousPosition As ag.Point3d = ag.Point3d.Origin
            Dim currentPosition As ag.Point3d = ag.Point3d.Origin
            Dim currentDistance_ As Double = -999.0

            For Each oPoint3d As Object In planPoints
                Dim oPoint3df As ag.Point3d = CType(oPoint3d, ag.Point3d)

                Try
                    currentDistance_ = -999.0
                    ' StationOffset returns the station and offset of the plan point. The offset
                    ' is kept in offsetCorrection but only the station is used.
                    oAli.StationOffset(oPoint3df.X, oPoint3df.Y, currentDistance_, offsetCorrection)

                    If (currentDistance_ <> -999.0) Then
                        elevationCorrection = oPoint3df.Z

                        ' Get all Profile
                        For Each profID As Object In oAli.GetProfileIds
                            Dim profileId As adb.ObjectId = CType(profID, adb.ObjectId)

                            Try
                                Dim oProfile As Profile = TryCast(profileId.GetObject(adb.OpenMode.ForRead), Profile)
                                If oProfile IsNot Nothing Then
                                    If String.Compare(oProfile.Name, sProfileName, True) = 0 Then
                                        Try
                                            elevationCorrection = oProfile.ElevationAt(currentDistance_)
                                        Catch eEx As System.Runtime.InteropServices.COMException

                                        Catch ex As ArgumentException
                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                        End Try
                                    End If

                                End If
                            Catch Ex As Autodesk.Civil.CivilException
                            Catch ex As ArgumentException
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            End Try
                        Next
                        ' X holds the station, which Obj2Prof checks against the view's station
                        ' range and passes to FindXYAtStationAndElevation.
                        result.Add(New ag.Point2d(currentDistance_, elevationCorrection))

                    End If
                Catch ex As ArgumentException
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try

            Next
        Catch Ex As Autodesk.Civil.CivilException
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Looks up a block definition by name in a short transaction that is aborted because it only
    ''' reads. A name that is not in the table makes the indexer raise an AutoCAD exception, which
    ''' is caught, so ObjectId.Null is returned.
    ''' </summary>
    Private Function CheckExistBlock2(ByRef cBName As String) As adb.ObjectId
        Dim oId As adb.ObjectId = adb.ObjectId.Null
        Try
            Using t As adb.Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim bt As adb.BlockTable = t.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, adb.OpenMode.ForRead)
                oId = bt(cBName)
                t.Abort()
            End Using
        Catch Ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return oId
    End Function

    ''' <summary>
    ''' Returns the id of block cBName, building it when absent. The new block is annotative and
    ''' holds a stem from (0,0) to (0,10) with arms to (-3,13) and (3,13), so its foot sits on the
    ''' insertion point at the crossing. The lines lie on sLaName with ByLayer colour (index 256).
    ''' The transaction is committed only when the block was created.
    ''' </summary>
    Private Function CheckExistBlock(ByRef cBName As String, ByRef sLaName As String) As adb.ObjectId
        Dim oId As adb.ObjectId = adb.ObjectId.Null
        Dim bAbort As Boolean = False
        Try
            Using t As adb.Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim bt As adb.BlockTable = t.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, adb.OpenMode.ForRead)
                If bt.Has(cBName) = False Then
                    Dim btr As New adb.BlockTableRecord
                    btr.Name = cBName
                    btr.Origin = New ag.Point3d(0, 0, 0)
                    btr.Units = adb.UnitsValue.Undefined
                    btr.Annotative = adb.AnnotativeStates.True
                    ' The block table is opened for write only for the Add and then set back to
                    ' read.
                    bt.UpgradeOpen()
                    bt.Add(btr)
                    bt.DowngradeOpen()
                    AcadUtilsFunctions.CreateLayer("GridNode", 7, False)
                    ' Create basic graphic

                    Dim oLine1 As New adb.Line(New ag.Point3d(0, 0, 0), New ag.Point3d(0, 10, 0))
                    Dim oLine2 As New adb.Line(New ag.Point3d(0, 10, 0), New ag.Point3d(-3, 13, 0))
                    Dim oLine3 As New adb.Line(New ag.Point3d(0, 10, 0), New ag.Point3d(3, 13, 0))

                    oLine1.Layer = sLaName
                    oLine2.Layer = sLaName
                    oLine3.Layer = sLaName
                    oLine1.ColorIndex = 256
                    oLine2.ColorIndex = 256
                    oLine3.ColorIndex = 256
                    ' The record was added to the table above, so appending the lines makes them
                    ' database-resident. The new lines and the record are then registered with
                    ' this transaction.
                    btr.AppendEntity(oLine1)
                    btr.AppendEntity(oLine2)
                    btr.AppendEntity(oLine3)
                    t.AddNewlyCreatedDBObject(oLine1, True)
                    t.AddNewlyCreatedDBObject(oLine2, True)
                    t.AddNewlyCreatedDBObject(oLine3, True)
                    t.AddNewlyCreatedDBObject(btr, True)
                    oId = btr.ObjectId
                    bAbort = False
                Else
                    oId = bt.Item(cBName)
                    bAbort = True
                End If

                ' An existing block needs no change, so the transaction is aborted; a new block is
                ' committed.
                If bAbort Then
                    t.Abort()
                Else
                    t.Commit()
                End If


            End Using
        Catch Ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return oId
    End Function

    ''' <summary>
    ''' Profile counterpart of the OK button: it gathers the checked layers the same way, refuses to
    ''' run with none, hides the form, runs Apply2 and closes the form.
    ''' </summary>
    Private Sub cmd2Profile_Click(sender As Object, e As EventArgs) Handles cmd2Profile.Click
        Dim lI As Integer = lstLayers.Items.Count
        Dim j As Integer
        Dim sList As New List(Of String)
        Dim bLayerSelected As Boolean = False

        For j = 0 To lI - 1
            If lstLayers.GetItemChecked(j) Then
                bLayerSelected = True
                sList.Add(lstLayers.Items(j).ToString)
            End If
        Next
        If bLayerSelected = False Then
            MsgBox("Select layer(s) before", vbCritical, Me.Text)
            Exit Sub
        End If

        Me.Hide()

        Apply2(sList)
        Me.Close()
    End Sub
#End Region
End Class
