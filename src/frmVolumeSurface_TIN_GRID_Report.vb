' Builds a grid-based cut and fill report for a Civil 3D TIN volume surface and draws it in model
' space. When the form loads, and whenever the selection changes, it lists the TIN volume surfaces
' and shows the chosen surface's base and comparison surface names and volume statistics. The pick
' buttons fill the base point, angle and steps from the drawing editor. OK collects these fields,
' optionally erases earlier annotation for the same surface, then runs CalcGrig. CalcGrig samples
' the three surfaces at every grid node, adds up two-triangle volumes per cell, makes sure the
' three block definitions exist, and draws lines, blocks and the optional tables. Every drawn
' entity carries RDVTINGRIDVOL xdata holding the surface name, which is the link DeleteByXData
' uses to find annotation to erase; Report_in_work and bCancel_pressed connect the running report
' to the Close button.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Friend Class frmVolumeSurface_TIN_GRID_Report
    Inherits System.Windows.Forms.Form

    Private bAdv As Boolean
    ''' <summary>
    ''' Set True by CalcGrig only after the grid has at least one row and one column, and back to
    ''' False at its end. Command2_Click closes at once while it is False and raises the cancel flag
    ''' first while it is True.
    ''' </summary>
    Private Report_in_work As Boolean
    ''' <summary>
    ''' Read once per cell in CalcGrig's volume loop; both the constructor and the Load handler set
    ''' it back to False.
    ''' </summary>
    Private bCancel_pressed As Boolean

    ''' <summary>
    ''' One grid corner. dTopz is sampled from the comparison surface, dBotZ from the base surface
    ''' and dDiff from the volume surface, each -999 where that surface has no elevation. bExist is
    ''' set only when a neighbouring cell counts, and only such nodes get a block and a table row.
    ''' </summary>
    Private Structure tGridNode
        Dim bExist As Boolean
        Dim lRow As Integer
        ''' <summary>
        ''' Letter label from Row2Letter for lRow; joined with lCol it forms the point number shown
        ''' in the block, e.g. "B3".
        ''' </summary>
        Dim cRow As String
        Dim lCol As Integer
        ''' <summary>
        ''' World position with z 0, obtained by rotating the grid's (u, v) coordinates back about
        ''' the base point.
        ''' </summary>
        Dim po As Point3d
        Dim dTopz As Double
        Dim dBotZ As Double
        Dim dDiff As Double
    End Structure

    ''' <summary>
    ''' One grid cell. dFill and dCut stay 0 unless all four of its nodes lie on the surface.
    ''' </summary>
    Private Structure tVolumeCell
        ''' <summary>
        ''' Cell centre, the midpoint of the diagonal corners n1 and n3; the cell block is inserted
        ''' here.
        ''' </summary>
        Dim po As Point3d
        ''' <summary>
        ''' True when the volume surface has an elevation at the centre; only such cells get a block
        ''' and a table row.
        ''' </summary>
        Dim bExist As Boolean
        Dim lRow As Integer
        Dim lCol As Integer
        Dim dFill As Double
        Dim dCut As Double
        Dim cRow As String
    End Structure

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Both flags start cleared; Load clears them again before the form is used.
        Report_in_work = False
        bCancel_pressed = False
    End Sub

    ''' <summary>
    ''' The brackets put around the label here match the brackets InsertGridBlock wraps around
    ''' design elevations when this box is ticked.
    ''' </summary>
    Private Sub chkDes_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkDes.CheckStateChanged
        If (chkDes.CheckState = System.Windows.Forms.CheckState.Checked) Then
            lblDes.Text = "(Design)"
        Else
            lblDes.Text = "Design"
        End If
    End Sub

    ''' <summary>
    ''' When ticked, InsertGridBlock also wraps the node's volume-surface value in brackets; the
    ''' label shows the same.
    ''' </summary>
    Private Sub chkDiff_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkDiff.CheckStateChanged
        If (chkDiff.CheckState = System.Windows.Forms.CheckState.Checked) Then
            lblDiff.Text = "(Difference)"
        Else
            lblDiff.Text = "Difference"
        End If
    End Sub

    ''' <summary>
    ''' When ticked, InsertGridBlock wraps the base-surface elevation in brackets.
    ''' </summary>
    Private Sub chkExist_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkExist.CheckStateChanged
        If (chkExist.CheckState = System.Windows.Forms.CheckState.Checked) Then
            lblExist.Text = "(Existing)"
        Else
            lblExist.Text = "Existing"
        End If
    End Sub

    ''' <summary>
    ''' Erases every entity whose RDVTINGRIDVOL xdata names the surface cName, removing a previous
    ''' report for that surface only. Any exception is swallowed. If the exception happens before
    ''' Commit, the Using block disposes the transaction uncommitted, so no erasure from that run
    ''' stays.
    ''' </summary>
    Private Sub DeleteByXData(ByRef cName As String)
        Try
            Dim values(1) As TypedValue
            ' "*" matches any entity type, so lines, blocks and tables are all caught; the second
            ' value keeps only entities that carry this application's xdata.
            values(0) = New TypedValue(DxfCode.Start, "*")
            values(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVTINGRIDVOL")
            Dim filter As New SelectionFilter(values)
            Dim res As PromptSelectionResult = acApp.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)

            ' An empty selection or a failed scan gives a status other than OK, and nothing is
            ' erased.
            If res.Status <> PromptStatus.OK Then Exit Sub

            Dim acIDs() As ObjectId = res.Value.GetObjectIds()
            Dim tmx As Autodesk.AutoCAD.ApplicationServices.TransactionManager = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager

            Using tm As Transaction = tmx.StartTransaction()
                For Each acID As ObjectId In acIDs
                    Dim acEnt As Entity
                    ' The third argument also opens objects that are already erased.
                    acEnt = tmx.GetObject(acID, OpenMode.ForWrite, True)
                    'check xdata name
                    If (acEnt.XData.ElementAtOrDefault(1).value = cName) Then
                        acEnt.Erase(True)
                    End If
                Next
                tm.Commit()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the form fields, builds the target layer name, optionally erases the old report, draws
    ''' the new one and closes. Because of On Error Resume Next, a failing step goes on to the next
    ''' one and the form still closes.
    ''' </summary>
    Private Sub cmdOK_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOK.Click
        On Error Resume Next
        '
        Dim cLayer As String
        Dim sSurfName As String
        Dim i As Short
        '
        '
        If comboTinVol.Text = "" Then
            i = MsgBox("Select TIN Volume Surface First", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "TIN Volume Report")
            comboTinVol.Focus()
            Exit Sub
        End If

        sSurfName = comboTinVol.Text
        '
        Dim pBase As Point3d
        Dim xVal As String
        '
        Dim cAng As String
        Dim cLname As String
        '
        Dim dAng As Double
        Dim dXbasew As Double
        Dim dYbasew As Double
        Dim dStepX As Double
        Dim dStepY As Double
        '
        xVal = Me.txtXbase.Text
        ' The base point coordinates are read through fGetRealVal with 0.0 as the second argument.
        ' z is fixed at 0, so the grid lies in the XY plane.
        dXbasew = Module_UserInterfaseUtils.fGetRealVal(xVal, 0.0#)
        xVal = Me.txtYbase.Text
        dYbasew = Module_UserInterfaseUtils.fGetRealVal(xVal, 0.0#)
        '
        pBase = New Point3d(dXbasew, dYbasew, 0)
        '
        xVal = Me.txtAng.Text
        cAng = Module_UserInterfaseUtils.fGetTxtVal(xVal, "0.00")
        ' The angle text goes through acd.StringToAngle, and CalcGrig passes the result straight
        ' to Math.Cos and Math.Sin, which take radians.
        dAng = acd.StringToAngle(cAng)
        '
        xVal = Me.TextStepX.Text
        ' A step of zero or below makes CalcGrig return at its first check, so nothing is drawn
        ' and the form still closes.
        dStepX = Module_UserInterfaseUtils.fGetRealVal(xVal, 0.0#)
        '
        xVal = Me.TextStepY.Text
        dStepY = Module_UserInterfaseUtils.fGetRealVal(xVal, 0.0#)
        '
        cLname = Module_UserInterfaseUtils.fGetTxtVal(Me.txtLayer.Text, "GridVolumeAnnotation")
        '
        cLayer = cLname
        '
        If Me.chkPrefix.Checked Then cLayer = sSurfName & "-" & cLayer
        '
        If Me.chkErase.Checked Then
            'delete all objects with xdata
            DeleteByXData(sSurfName)
        End If
        '
        CalcGrig(sSurfName, pBase, dAng, dStepX, dStepY, cLayer)
        '
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lays a grid from pBase at angle dAng with steps dStepX, dStepY over the TIN volume surface
    ''' sSurfName and annotates it on layer cLayer: grid lines with row letters and column numbers,
    ''' a node block per node (existing, design, difference), a cut/fill block per cell and the two
    ''' tables, all tagged with RDVTINGRIDVOL xdata holding the surface name.
    ''' </summary>
    Private Sub CalcGrig(ByVal sSurfName As String, ByVal pBase As Point3d, ByVal dAng As Double, ByVal dStepX As Double, ByVal dStepY As Double, ByVal cLayer As String)
        ' Guards the step sizes against division by zero and against reversed grids; a surface
        ' that cannot be opened also ends the report with nothing drawn.
        If dStepX <= 0 Or dStepY <= 0 Then Exit Sub
        Dim oVolSurf As Autodesk.Civil.DatabaseServices.TinVolumeSurface = Civil3DApp.fOpenSurface(sSurfName, OpenMode.ForRead)
        If oVolSurf Is Nothing Then Exit Sub
        Dim volprop As Autodesk.Civil.DatabaseServices.VolumeSurfaceProperties = oVolSurf.GetVolumeProperties()
        ' The base and comparison surfaces come from the volume surface's own properties. The
        ' comparison surface feeds the design elevation (dTopz) and the base surface feeds the
        ' existing elevation (dBotZ).
        Dim surfBase As Autodesk.Civil.DatabaseServices.Surface = volprop.BaseSurface.GetObject(OpenMode.ForRead)
        Dim surfComp As Autodesk.Civil.DatabaseServices.Surface = volprop.ComparisonSurface.GetObject(OpenMode.ForRead)
        '
        ' The surface extents, taken into the grid's axes about pBase, give the rows and columns.
        Dim oExt As Extents3d = oVolSurf.GeometricExtents
        Dim dMinU As Double = Double.MaxValue, dMaxU As Double = Double.MinValue
        Dim dMinV As Double = Double.MaxValue, dMaxV As Double = Double.MinValue
        ' Each of the four plan corners is rotated into grid axes: u runs along dAng and v at
        ' right angles to it. With dAng 0 and pBase at (0,0), u = x and v = y.
        For Each oPo As Point3d In {oExt.MinPoint, oExt.MaxPoint, New Point3d(oExt.MinPoint.X, oExt.MaxPoint.Y, 0), New Point3d(oExt.MaxPoint.X, oExt.MinPoint.Y, 0)}
            Dim dU As Double = (oPo.X - pBase.X) * Math.Cos(dAng) + (oPo.Y - pBase.Y) * Math.Sin(dAng)
            Dim dV As Double = -(oPo.X - pBase.X) * Math.Sin(dAng) + (oPo.Y - pBase.Y) * Math.Cos(dAng)
            dMinU = Math.Min(dMinU, dU) : dMaxU = Math.Max(dMaxU, dU)
            dMinV = Math.Min(dMinV, dV) : dMaxV = Math.Max(dMaxV, dV)
        Next
        ' With extents X 3..47, Y 2..18 and step 10: iU0 = floor(0.3) = 0, iCols = ceil(4.7) - 0 =
        ' 5, iV0 = 0 and iRows = ceil(1.8) = 2, giving 6 x 3 nodes. The 0.000001 nudges keep an
        ' edge that lies on a grid line on that line. For example, 20/10 computed as 1.9999999
        ' still floors to 2.
        Dim iU0 As Integer = Math.Floor(dMinU / dStepX + 0.000001)
        Dim iV0 As Integer = Math.Floor(dMinV / dStepY + 0.000001)
        Dim iCols As Integer = Math.Ceiling(dMaxU / dStepX - 0.000001) - iU0
        Dim iRows As Integer = Math.Ceiling(dMaxV / dStepY - 0.000001) - iV0
        ' Zero-width extents give no columns or rows. The report flag is set only after this
        ' check, so none of the early exits leave it set.
        If iCols < 1 Or iRows < 1 Then Exit Sub
        Report_in_work = True
        '
        ' One row and column more than needed, as the tables stop one short of the upper bound.
        Dim NodeList(iRows + 1, iCols + 1) As tGridNode
        ' Cells run from 0 to iRows-1 and 0 to iCols-1; the extra index at each upper bound is
        ' never filled with volumes.
        Dim CellList(iRows, iCols) As tVolumeCell
        For i As Integer = 0 To iRows
            For j As Integer = 0 To iCols
                ' Node (0,0) sits at multiples of the steps from pBase (iU0*dStepX, iV0*dStepY),
                ' not necessarily at pBase itself. The next line rotates (u, v) back by dAng and
                ' adds pBase.
                Dim dU As Double = (iU0 + j) * dStepX, dV As Double = (iV0 + i) * dStepY
                NodeList(i, j).po = New Point3d(pBase.X + dU * Math.Cos(dAng) - dV * Math.Sin(dAng), pBase.Y + dU * Math.Sin(dAng) + dV * Math.Cos(dAng), 0)
                NodeList(i, j).lRow = i
                NodeList(i, j).lCol = j
                ' The row letter comes from the array index, not from iV0, so row A is always the
                ' lowest-v row and columns are numbered from 0.
                NodeList(i, j).cRow = Row2Letter(i)
                ' All three samples are taken for every node, including those that later get no
                ' block; each is -999 where SurfZ finds no elevation.
                NodeList(i, j).dTopz = SurfZ(surfComp, NodeList(i, j).po)
                NodeList(i, j).dBotZ = SurfZ(surfBase, NodeList(i, j).po)
                NodeList(i, j).dDiff = SurfZ(oVolSurf, NodeList(i, j).po)
            Next
        Next
        '
        ' A cell counts when the volume surface has an elevation at its centre; its corners then
        ' become nodes. Its two triangles give cut (below zero) and fill through GetItemVolumes.
        Dim oPar As TINVolRepParameters
        ' The cancel check leaves only the column loop. With the flag set, every later row also
        ' stops at its first cell, so the remaining cells stay empty.
        For i As Integer = 0 To iRows - 1
            For j As Integer = 0 To iCols - 1
                If bCancel_pressed Then Exit For
                ' Corners go counterclockwise from (i,j). These are structure copies, so the
                ' bExist writes below go to the array and not to n1..n4.
                Dim n1 As tGridNode = NodeList(i, j), n2 As tGridNode = NodeList(i, j + 1)
                Dim n3 As tGridNode = NodeList(i + 1, j + 1), n4 As tGridNode = NodeList(i + 1, j)
                Dim pC As New Point3d((n1.po.X + n3.po.X) / 2, (n1.po.Y + n3.po.Y) / 2, 0)
                CellList(i, j).lRow = i
                CellList(i, j).lCol = j
                CellList(i, j).cRow = Row2Letter(i)
                CellList(i, j).po = pC
                ' A cell with no volume-surface elevation at its centre keeps bExist False and
                ' leaves its corners untouched.
                If SurfZ(oVolSurf, pC) = -999 Then Continue For
                CellList(i, j).bExist = True
                NodeList(i, j).bExist = True : NodeList(i, j + 1).bExist = True
                NodeList(i + 1, j + 1).bExist = True : NodeList(i + 1, j).bExist = True
                ' If any corner lacks a difference value, the cell is still drawn and tabulated,
                ' but its volumes stay zero.
                If n1.dDiff = -999 Or n2.dDiff = -999 Or n3.dDiff = -999 Or n4.dDiff = -999 Then Continue For
                CellList(i, j).dFill = 0
                CellList(i, j).dCut = 0
                ' The square is split along the n1–n3 diagonal. Vertex z is the volume surface's
                ' value, so each triangle measures against zero.
                For Each oTri As tGridNode() In {New tGridNode() {n1, n2, n3}, New tGridNode() {n1, n3, n4}}
                    Dim oItem As TINVolTriang
                    ' For each triangle, oItem is cleared with TriClean, given the three vertices,
                    ' and then passed to CalcAreas and GetItemVolumes in that order. Fill is added
                    ' as returned; cut is added as an absolute value, so both cell totals are
                    ' non-negative.
                    frmVolumeSurface_GRID_Report.TriClean(oItem)
                    oItem.dx1 = oTri(0).po.X : oItem.dy1 = oTri(0).po.Y : oItem.dZ1 = oTri(0).dDiff
                    oItem.dx2 = oTri(1).po.X : oItem.dy2 = oTri(1).po.Y : oItem.dZ2 = oTri(1).dDiff
                    oItem.dX3 = oTri(2).po.X : oItem.dY3 = oTri(2).po.Y : oItem.dZ3 = oTri(2).dDiff
                    frmVolumeSurface_GRID_Report.CalcAreas(oItem)
                    frmVolumeSurface_GRID_Report.GetItemVolumes(oItem, oPar)
                    CellList(i, j).dFill += oItem.dFillVol
                    CellList(i, j).dCut += Math.Abs(oItem.dCutVol)
                Next
            Next
        Next
        '
        AcadUtilsFunctions.CreateLayer(cLayer, 7, False)
        AcadUtilsFunctions.WriteRegApp("RDVTINGRIDVOL")
        ' Each definition is created only on the first run in a drawing; later runs reuse the
        ' existing block.
        Dim bCellID As ObjectId = CreateCellBlock()
        Dim bNodeID As ObjectId = CreateDifferenceBlock()
        Dim bLineID As ObjectId = CreateGridLinesEndAnnotationBlock()
        ' One buffer is assigned to every entity drawn below. Its second value is what
        ' DeleteByXData compares against.
        Dim _xdata As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVTINGRIDVOL"), New TypedValue(DxfCode.ExtendedDataAsciiString, sSurfName))
        '
        Using tm As Transaction = acd.tm.StartTransaction
            ' Everything below goes into model space in a single transaction, so either the whole
            ' grid is committed or, on an exception, none of it is.
            Dim btbl As BlockTable = tm.GetObject(acd.db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tm.GetObject(btbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For i As Integer = 0 To iRows
                ' Each row line spans column 0 to column iCols and is labelled at both ends with
                ' its row letter.
                Dim pocol As New Point3dCollection({NodeList(i, 0).po, NodeList(i, iCols).po})
                DrawPline(tm, btr, pocol, cLayer, _xdata)
                InsertLineBlock(tm, btr, pocol, bLineID, dAng, Row2Letter(i), cLayer, _xdata)
            Next
            For j As Integer = 0 To iCols
                ' Each column line spans row 0 to row iRows and is labelled at both ends with its
                ' column index, through the integer overload.
                Dim pocol As New Point3dCollection({NodeList(0, j).po, NodeList(iRows, j).po})
                DrawPline(tm, btr, pocol, cLayer, _xdata)
                InsertLineBlock(tm, btr, pocol, bLineID, dAng, j, cLayer, _xdata)
            Next
            ' Node blocks are placed only where InsertGridBlock finds bExist set.
            For i As Integer = 0 To iRows
                For j As Integer = 0 To iCols
                    InsertGridBlock(tm, btr, NodeList(i, j), bNodeID, dAng, cLayer, _xdata)
                Next
            Next
            ' Cell blocks are placed only for cells whose centre had a volume-surface elevation.
            For i As Integer = 0 To iRows - 1
                For j As Integer = 0 To iCols - 1
                    InsertCellBlock(tm, btr, CellList(i, j), bCellID, dAng, cLayer, _xdata)
                Next
            Next
            tm.Commit()
        End Using
        '
        ' The tables asked for stand to the right of the surface, side by side.
        Dim dScale As Double = Civil3DApp.g_Scale
        ' Example: with extents max X 500 and g_Scale 1, tables start at x 520, level with the top
        ' of the surface. If the nodes table is 140 wide, the cells table starts at 520 + 140 + 10
        ' = 670.
        Dim oTablePo As New Point3d(oExt.MaxPoint.X + 20 * dScale, oExt.MaxPoint.Y, 0)
        Dim dWidth As Double = 0
        ' With the points table turned off, dWidth stays 0 and the cells table takes its place.
        If chkDrawPointsTable.Checked Then dWidth = DrawNodesTable(sSurfName, NodeList, oTablePo, dScale, _xdata) + 10 * dScale
        If chkDrawGridTable.Checked Then DrawGridTable(sSurfName, CellList, New Point3d(oTablePo.X + dWidth, oTablePo.Y, 0), dScale, _xdata)
        ' This point is reached only on the path that set the flag at the sizing step.
        Report_in_work = False
    End Sub

    ''' <summary>
    ''' Elevation of oSurf at oPo, or -999 where it has none.
    ''' </summary>
    Private Function SurfZ(ByVal oSurf As Autodesk.Civil.DatabaseServices.Surface, ByVal oPo As Point3d) As Double
        ' Any exception, such as a point outside the surface, maps to the -999 marker. Every
        ' caller tests against that marker.
        Try
            Return oSurf.FindElevationAtXY(oPo.X, oPo.Y)
        Catch ex As System.Exception
            Return -999
        End Try
    End Function

    ''' <summary>
    ''' Asks for an angle in the editor. A base point is used only if one was typed. Enter, cancel
    ''' or an error leaves rAng at 0, which is then written to the angle box.
    ''' </summary>
    Private Sub cmdPickAngle_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdPickAngle.Click
        On Error Resume Next

        Dim rAng As Double
        Dim arBase(2) As Double
        '
        Dim oed As Editor
        Dim opa As PromptAngleOptions
        Dim ares As PromptDoubleResult

        arBase(0) = Module_UserInterfaseUtils.fGetRealVal(txtXbase.Text, 0.0#)
        arBase(1) = Module_UserInterfaseUtils.fGetRealVal(txtYbase.Text, 0.0#)

        oed = acApp.DocumentManager.MdiActiveDocument.Editor

        rAng = 0.00
        ' The default shown in the prompt is always 0.00 degrees, since rAng is zero at this
        ' point.
        opa = New PromptAngleOptions(vbCrLf + "Angle tolerance <" + Format((rAng * 180) / Math.PI, "0.00") + ">")
        opa.AllowNone = True


        ' A rubber band from the base point is offered only when both coordinates are non-zero; a
        ' base lying on either axis gets none.
        If arBase(0) <> 0.0# And arBase(1) <> 0.0# Then

            opa.BasePoint = New Point3d(arBase)
            opa.UseBasePoint = True

        End If


        ares = oed.GetAngle(opa)
        If ares.Status = PromptStatus.OK Then
            rAng = ares.Value
        End If

        ' Written back through acd.AngleToString, the counterpart of the StringToAngle call in
        ' cmdOK_Click.
        Me.txtAng.Text = acd.AngleToString(rAng)

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the form, asks for the grid base point and then for the grid angle measured from it,
    ''' and fills the matching text boxes.
    ''' </summary>
    Private Sub cmdPickBase_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdPickBase.Click
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim ppo As PromptPointOptions
        Dim pRes As PromptPointResult
        Dim ppa As PromptAngleOptions
        Dim ares As PromptDoubleResult
        '
        Me.Visible = False
        '
        ppo = New PromptPointOptions(vbCrLf + "Pick Grid Base Point:")
        ppo.AllowNone = True
        '
        ' Collect point
        '
        Try
            pRes = ed.GetPoint(ppo)
            If pRes.Status = PromptStatus.OK Then
                ' Ten decimals keep the picked coordinates almost exact when cmdOK_Click reads
                ' them back.
                txtXbase.Text = pRes.Value.X.ToString("0.0000000000")
                txtYbase.Text = pRes.Value.Y.ToString("0.0000000000")
            Else
                ' Cancelling or pressing Enter at the point prompt shows the form again and skips
                ' the angle prompt.
                Me.Visible = True
                Exit Sub
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            ' An AutoCAD exception during the point prompt brings the form back through
            ' ShowDialog, not by setting Visible.
            ShowDialog()

            Exit Sub
        End Try
        '
        '  Collect Angle

        ppa = New PromptAngleOptions(vbCrLf + "Grid Base Angle:")
        ppa.AllowNone = True
        ' The angle is measured from the point just picked, so the rubber band starts there.
        ppa.UseBasePoint = True
        ppa.BasePoint = pRes.Value

        Try
            ares = ed.GetAngle(ppa)
            If ares.Status = PromptStatus.OK Then
                ' If the angle prompt is not answered with OK, the angle box keeps its previous
                ' text.
                Me.txtAng.Text = acd.AngleToString(ares.Value)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Me.Visible = True
            Exit Sub
        End Try
        '
        Me.Visible = True
        Me.Refresh()
        '
    End Sub

    ''' <summary>
    ''' Takes step sizes from a base point and an opposite corner. They are absolute world X and Y
    ''' differences rounded to two decimals, so drag direction does not matter and the grid angle is
    ''' not applied. Example: base (100,200) and corner (90,215) give 10.00 and 15.00. Exceptions
    ''' are caught, so the form is always shown again.
    ''' </summary>
    Private Sub cmdPickGrid_Click(sender As Object, e As EventArgs) Handles cmdPickGrid.Click
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        '
        Dim ppo As PromptPointOptions
        Dim pRes As PromptPointResult
        Dim ppc As PromptCornerOptions
        Dim posN As PromptPointResult

        ppo = New PromptPointOptions(vbCrLf + "Grid Base :")
        ppo.AllowNone = True
        Me.Hide()

        Try
            pRes = ed.GetPoint(ppo)
            If pRes.Status = PromptStatus.OK Then
                ppc = New PromptCornerOptions(vbCrLf + "Grid X,Y :", pRes.Value)
                ppc.AllowNone = True
                ppc.BasePoint = pRes.Value

                Try
                    posN = ed.GetCorner(ppc)
                    If posN.Status = PromptStatus.OK Then
                        TextStepX.Text = (Math.Abs((posN.Value.X - pRes.Value.X))).ToString("0.00")
                        TextStepY.Text = (Math.Abs((posN.Value.Y - pRes.Value.Y))).ToString("0.00")
                    End If

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Me.Show()
        Me.Refresh()
    End Sub

    Private Sub comboTinVol_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles comboTinVol.SelectedIndexChanged
        If (comboTinVol.Text <> "") Then
            Dim cName As String = comboTinVol.Text
            ' Refreshes the base and comparison names and the statistics list for the newly chosen
            ' surface.
            FillSurfaces(cName)
        End If
    End Sub

    ''' <summary>
    ''' With no report running, the button simply closes the form. Otherwise it sets the cancel flag
    ''' and lets queued messages run through DoEvents before closing.
    ''' </summary>
    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles Command2.Click
        If Not Report_in_work Then
            Close()
            Exit Sub
        End If

        bCancel_pressed = True
        System.Windows.Forms.Application.DoEvents()
        '
        Close()
        '
    End Sub

    Private Sub frmCompVolGrid_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        '
        Me.comboTinVol.Items.Clear()
        ' The combo box is filled only with TIN volume surfaces; if it shows a name afterwards,
        ' that surface's details are loaded at once.
        Civil3DApp.fFillSurfacesCombo(Me.comboTinVol, Autodesk.Civil.SurfaceType.TinVolume)
        '
        If (comboTinVol.Text <> "") Then
            Dim cName As String = comboTinVol.Text
            FillSurfaces(cName)
        End If
        '
        Report_in_work = False
        bCancel_pressed = False
        '
    End Sub


    ''' <summary>
    ''' Shows the base and comparison surface names and the unadjusted cut, fill and net volumes
    ''' plus the triangle count of surface cname. A Civil or AutoCAD exception stops it partway,
    ''' leaving the labels and list in whatever state they had reached.
    ''' </summary>
    Private Sub FillSurfaces(ByRef cname As String)
        '
        Try
            Using tm As Transaction = acd.tm.StartTransaction()

                Dim SurveyTin As Autodesk.Civil.DatabaseServices.TinVolumeSurface
                SurveyTin = Civil3DApp.fOpenSurface(cname, OpenMode.ForRead)
                ' The volume properties hold the ObjectIds of the two source surfaces; both are
                ' opened through tm below.
                Dim volprop As Autodesk.Civil.DatabaseServices.VolumeSurfaceProperties = SurveyTin.GetVolumeProperties()
                Dim Tinprop As Autodesk.Civil.DatabaseServices.TinSurfaceProperties = SurveyTin.GetTinProperties
                '
                Dim surfBase As Autodesk.Civil.DatabaseServices.Surface = tm.GetObject(volprop.BaseSurface, OpenMode.ForRead)
                Dim surfComp As Autodesk.Civil.DatabaseServices.Surface = tm.GetObject(volprop.ComparisonSurface, OpenMode.ForRead)
                '
                Me.lblBase.Text = surfBase.Name
                Me.lblComp.Text = surfComp.Name
                '
                Me.StatList.Items.Clear()
                Me.StatList.Items.Add("Cut Volume = " & volprop.UnadjustedCutVolume.ToString("0.00"))
                Me.StatList.Items.Add("Fill Volume = " & volprop.UnadjustedFillVolume.ToString("0.00"))
                Me.StatList.Items.Add("Net Volume = " & volprop.UnadjustedNetVolume.ToString("0.00"))
                Me.StatList.Items.Add("Number of Triangles = " & Tinprop.NumberOfTriangles.ToString("0.00"))
                ' Nothing is changed, so the transaction is aborted rather than committed.
                tm.Abort()
            End Using
        Catch ex As Autodesk.Civil.CivilException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Turns a row index into its label: 0 gives "A" and 25 gives "Z". Each further block of 25
    ''' adds a counter, so 26 gives "B1", 50 gives "Z1" and 51 gives "B2". A negative index is
    ''' labelled like its absolute value.
    ''' </summary>
    Private Function Row2Letter(ByRef lRow As Integer) As String
        Dim mnr As Integer
        Dim ml As Integer
        mnr = lRow
        If mnr < 0 Then mnr = Math.Abs(mnr)
        ml = 0
        Do Until mnr <= 25
            mnr = mnr - 25
            ml = ml + 1
        Loop
        If ml <> 0 Then
            Row2Letter = Chr(mnr + 65) & CStr(ml)
        Else
            Row2Letter = Chr(mnr + 65)
        End If
    End Function

    ''' <summary>
    ''' Adds an open, zero-width simple 2D polyline through the points, at elevation 0, on clayer
    ''' and carrying the report xdata. An empty collection draws nothing, and AutoCAD exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub DrawPline(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef pocol As Point3dCollection, clayer As String, ByRef _xdata As ResultBuffer)
        '
        Try
            If pocol.Count > 0 Then
                Dim po1 As Polyline2d = New Polyline2d(Poly2dType.SimplePoly, pocol, 0, False, 0, 0, Nothing)
                po1.Layer = clayer
                po1.XData = _xdata
                btr.AppendEntity(po1)
                tm.AddNewlyCreatedDBObject(po1, True)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Row labels: one label block 11*g_Scale before the first point (angle dAng + PI) and one
    ''' 11*g_Scale past the last point (angle dAng). Example: with dAng 0 and g_Scale 1, a row from
    ''' (0,0) to (50,0) is labelled at (-11,0) and (61,0).
    ''' </summary>
    Private Sub InsertLineBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef pocol As Point3dCollection, ByRef bID As ObjectId, dAng As Double, cVal As String, clayer As String, ByRef _xdata As ResultBuffer)
        '
        Try
            If pocol.Count > 0 Then
                Dim InPt As Point3d = pocol.Item(0)
                Dim InPt1 As Point3d = Utility.Polar_Point(InPt, dAng + Math.PI, 11 * Civil3DApp.g_Scale)
                pocol.Item(0) = InPt
                '
                Dim bref1 As New BlockReference(InPt1, bID)
                bref1.Rotation = dAng
                bref1.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                bref1.Layer = clayer
                '
                bref1.XData = _xdata
                btr.AppendEntity(bref1)
                tm.AddNewlyCreatedDBObject(bref1, True)
                '
                Dim btr1 As BlockTableRecord = bref1.BlockTableRecord.GetObject(OpenMode.ForRead)
                ' A new BlockReference has no attributes of its own. Each AttributeDefinition in
                ' the block is turned into an AttributeReference placed through the block
                ' transform, and only the GRIDANNOT tag receives cVal.
                For Each obje In btr1
                    If TypeOf obje.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        Dim BtrAttDef As AttributeDefinition = obje.GetObject(OpenMode.ForRead)
                        Dim bAttRef As AttributeReference
                        bAttRef = New AttributeReference()
                        bAttRef.SetAttributeFromBlock(BtrAttDef, bref1.BlockTransform)
                        bAttRef.Position = BtrAttDef.Position.TransformBy(bref1.BlockTransform)
                        If (bAttRef.Tag = "GRIDANNOT") Then
                            bAttRef.TextString = cVal
                        End If
                        bref1.AttributeCollection.AppendAttribute(bAttRef)
                        tm.AddNewlyCreatedDBObject(bAttRef, True)
                    End If

                Next
                '
                InPt = pocol.Item(pocol.Count - 1)
                InPt1 = Utility.Polar_Point(InPt, dAng, 11 * Civil3DApp.g_Scale)
                pocol.Item(pocol.Count - 1) = InPt

                Dim bref2 As New BlockReference(InPt1, bID)

                bref2.Rotation = dAng
                bref2.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                bref2.Layer = clayer
                bref2.XData = _xdata
                btr.AppendEntity(bref2)
                tm.AddNewlyCreatedDBObject(bref2, True)
                '
                btr1 = bref2.BlockTableRecord.GetObject(OpenMode.ForRead)
                For Each obje In btr1
                    If TypeOf obje.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        Dim BtrAttDef As AttributeDefinition = obje.GetObject(OpenMode.ForRead)
                        Dim bAttRef As AttributeReference
                        bAttRef = New AttributeReference()
                        bAttRef.SetAttributeFromBlock(BtrAttDef, bref2.BlockTransform)
                        bAttRef.Position = BtrAttDef.Position.TransformBy(bref2.BlockTransform)
                        If (bAttRef.Tag = "GRIDANNOT") Then
                            bAttRef.TextString = cVal
                        End If
                        bref2.AttributeCollection.AppendAttribute(bAttRef)
                        tm.AddNewlyCreatedDBObject(bAttRef, True)
                    End If

                Next

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Column labels: the offsets run 6*g_Scale at right angles to dAng, down (dAng + 3PI/2) at the
    ''' row-0 end and up (dAng + PI/2) at the last-row end. Example: with dAng 0, a column from
    ''' (10,0) to (10,20) is labelled at (10,-6) and (10,26).
    ''' </summary>
    Private Sub InsertLineBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef pocol As Point3dCollection, ByRef bID As ObjectId, dAng As Double, iVal As Integer, clayer As String, ByRef _xdata As ResultBuffer)
        '
        Try
            If pocol.Count > 0 Then
                Dim InPt As Point3d = pocol.Item(0)
                Dim InPt1 As Point3d = Utility.Polar_Point(InPt, dAng + Math.PI * 3 / 2, 6 * Civil3DApp.g_Scale)
                pocol.Item(0) = InPt
                '
                Dim bref1 As New BlockReference(InPt1, bID)
                bref1.Rotation = dAng
                bref1.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                bref1.Layer = clayer
                bref1.XData = _xdata
                btr.AppendEntity(bref1)
                tm.AddNewlyCreatedDBObject(bref1, True)
                '
                Dim btr1 As BlockTableRecord = bref1.BlockTableRecord.GetObject(OpenMode.ForRead)
                For Each obje In btr1
                    If TypeOf obje.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        Dim BtrAttDef As AttributeDefinition = obje.GetObject(OpenMode.ForRead)
                        Dim bAttRef As AttributeReference
                        bAttRef = New AttributeReference()
                        bAttRef.SetAttributeFromBlock(BtrAttDef, bref1.BlockTransform)
                        bAttRef.Position = BtrAttDef.Position.TransformBy(bref1.BlockTransform)
                        If (bAttRef.Tag = "GRIDANNOT") Then
                            bAttRef.TextString = iVal.ToString
                        End If
                        bref1.AttributeCollection.AppendAttribute(bAttRef)
                        tm.AddNewlyCreatedDBObject(bAttRef, True)
                    End If

                Next
                '
                InPt = pocol.Item(pocol.Count - 1)
                InPt1 = Utility.Polar_Point(InPt, dAng + Math.PI / 2, 6 * Civil3DApp.g_Scale)
                pocol.Item(pocol.Count - 1) = InPt

                Dim bref2 As New BlockReference(InPt1, bID)

                bref2.Rotation = dAng
                bref2.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                bref2.Layer = clayer
                bref2.XData = _xdata
                btr.AppendEntity(bref2)
                tm.AddNewlyCreatedDBObject(bref2, True)
                '
                btr1 = bref2.BlockTableRecord.GetObject(OpenMode.ForRead)
                For Each obje In btr1
                    If TypeOf obje.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        Dim BtrAttDef As AttributeDefinition = obje.GetObject(OpenMode.ForRead)
                        Dim bAttRef As AttributeReference
                        bAttRef = New AttributeReference()
                        bAttRef.SetAttributeFromBlock(BtrAttDef, bref2.BlockTransform)
                        bAttRef.Position = BtrAttDef.Position.TransformBy(bref2.BlockTransform)
                        If (bAttRef.Tag = "GRIDANNOT") Then
                            bAttRef.TextString = iVal.ToString
                        End If
                        bref2.AttributeCollection.AppendAttribute(bAttRef)
                        tm.AddNewlyCreatedDBObject(bAttRef, True)
                    End If

                Next

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Inserts the node block at the node, rotated by the grid angle, and fills its four attributes
    ''' by tag. A value of -999 becomes empty text, and each ticked check box wraps its value in
    ''' brackets, e.g. "(12.35)".
    ''' </summary>
    Private Sub InsertGridBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef oNode As tGridNode, ByRef bID As ObjectId, dAng As Double, clayer As String, ByRef _xdata As ResultBuffer)
        '
        Try

            If oNode.bExist = True Then

                Dim bref1 As New BlockReference(oNode.po, bID)
                bref1.Rotation = dAng
                bref1.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                bref1.Layer = clayer
                '
                bref1.XData = _xdata
                btr.AppendEntity(bref1)
                tm.AddNewlyCreatedDBObject(bref1, True)
                '
                Dim btr1 As BlockTableRecord = bref1.BlockTableRecord.GetObject(OpenMode.ForRead)
                For Each obje In btr1
                    If TypeOf obje.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        Dim BtrAttDef As AttributeDefinition = obje.GetObject(OpenMode.ForRead)
                        Dim bAttRef As AttributeReference

                        bAttRef = New AttributeReference()
                        bAttRef.SetAttributeFromBlock(BtrAttDef, bref1.BlockTransform)
                        bAttRef.Position = BtrAttDef.Position.TransformBy(bref1.BlockTransform)

                        ' Point number is the row letter followed by the column index, e.g. "C4".
                        If bAttRef.Tag = "POINTNUMB" Then
                            bAttRef.TextString = oNode.cRow & oNode.lCol.ToString
                        ElseIf bAttRef.Tag = "DESIGNELEV" Then
                            ' The design elevation comes from the comparison surface sample.
                            If oNode.dTopz <> -999# Then
                                bAttRef.TextString = oNode.dTopz.ToString("0.00")
                                If chkDes.Checked Then
                                    bAttRef.TextString = "(" & bAttRef.TextString & ")"
                                End If
                            Else
                                bAttRef.TextString = ""
                            End If
                        ElseIf bAttRef.Tag = "EXISTELEV" Then
                            ' The existing elevation comes from the base surface sample.
                            If oNode.dBotZ <> -999# Then
                                bAttRef.TextString = oNode.dBotZ.ToString("0.00")
                                If chkExist.Checked Then
                                    bAttRef.TextString = "(" & bAttRef.TextString & ")"
                                End If
                            Else
                                bAttRef.TextString = ""
                            End If
                        ElseIf bAttRef.Tag = "DIFFERENCE" Then
                            ' The difference is the volume surface's own elevation at the node.
                            If oNode.dDiff <> -999# Then
                                bAttRef.TextString = oNode.dDiff.ToString("0.00")
                                If chkDiff.Checked Then
                                    bAttRef.TextString = "(" & bAttRef.TextString & ")"
                                End If
                            Else
                                bAttRef.TextString = ""
                            End If
                        End If

                        bref1.AttributeCollection.AppendAttribute(bAttRef)
                        tm.AddNewlyCreatedDBObject(bAttRef, True)
                    End If
                Next

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Inserts the cell block at the cell centre and writes "F=" and "C=" texts with two decimals,
    ''' e.g. "F=12.35". The -999 branch prints zero instead.
    ''' </summary>
    Private Sub InsertCellBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef oNode As tVolumeCell, ByRef bID As ObjectId, dAng As Double, clayer As String, ByRef _xdata As ResultBuffer)
        '
        Try

            If oNode.bExist = True Then

                Dim bref1 As New BlockReference(oNode.po, bID)
                bref1.Rotation = dAng
                bref1.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                bref1.Layer = clayer
                '
                bref1.XData = _xdata
                btr.AppendEntity(bref1)
                tm.AddNewlyCreatedDBObject(bref1, True)
                '
                Dim btr1 As BlockTableRecord = bref1.BlockTableRecord.GetObject(OpenMode.ForRead)
                For Each obje In btr1
                    If TypeOf obje.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        Dim BtrAttDef As AttributeDefinition = obje.GetObject(OpenMode.ForRead)
                        Dim bAttRef As AttributeReference

                        bAttRef = New AttributeReference()
                        bAttRef.SetAttributeFromBlock(BtrAttDef, bref1.BlockTransform)
                        bAttRef.Position = BtrAttDef.Position.TransformBy(bref1.BlockTransform)

                        If bAttRef.Tag = "FILLVOLUME" Then
                            If oNode.dFill <> -999.0# Then
                                bAttRef.TextString = "F=" & oNode.dFill.ToString("0.00")
                            Else
                                bAttRef.TextString = "F=0.00"
                            End If
                        ElseIf bAttRef.Tag = "CUTVOLUME" Then
                            If oNode.dCut <> -999.0# Then
                                bAttRef.TextString = "C=" & oNode.dCut.ToString("0.00")
                            Else
                                bAttRef.TextString = "C=0.00"
                            End If
                        End If

                        bref1.AttributeCollection.AppendAttribute(bAttRef)
                        tm.AddNewlyCreatedDBObject(bAttRef, True)
                    End If
                Next

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the id of block RDVCELLVOLUME, creating it on first use. On an AutoCAD exception it
    ''' returns ObjectId.Null, which CalcGrig passes on to every cell insertion.
    ''' </summary>
    Private Function CreateCellBlock() As ObjectId
        CreateCellBlock = ObjectId.Null
        Dim bExist As Boolean = False
        Try
            Using tm As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable
                acBlkTbl = tm.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                Dim AttID As ObjectId
                ' "Standard" text style is preferred; the current style is the fallback when it is
                ' missing.
                If (Not acBlkTbl.Has("RDVCELLVOLUME")) Then

                    AttID = AcadUtilsFunctions.TextStyleID("Standard")
                    If (AttID = ObjectId.Null) Then
                        AttID = AcadUtilsFunctions.GetCurrentTestStyleID()
                    End If

                    Dim acBlkTblRec As New BlockTableRecord()
                    acBlkTblRec.Name = "RDVCELLVOLUME"
                    acBlkTblRec.Origin = New Point3d(0, 0, 0)
                    acBlkTblRec.Units = UnitsValue.Undefined
                    acBlkTblRec.Annotative = AnnotativeStates.True
                    ' The record joins the block table before any entity is appended, so the
                    ' attributes go into a database-resident record.
                    acBlkTbl.UpgradeOpen()
                    acBlkTbl.Add(acBlkTblRec)
                    acBlkTbl.DowngradeOpen()

                    AcadUtilsFunctions.CreateLayer("CellVolume_Fill", 3, False)
                    AcadUtilsFunctions.CreateLayer("CellVolume_Cut", 1, False)

                    ' Fill text sits bottom-aligned one unit above the origin and cut text
                    ' top-aligned one unit below it, so the two stack about the insertion point
                    ' without overlapping.
                    Dim BAttFill As AttributeDefinition = New AttributeDefinition(New Point3d(0.0, 1.0, 0.0), "", "FILLVOLUME", "Fill Volume", AttID)
                    BAttFill.Layer = "CellVolume_Fill"
                    BAttFill.Height = 2
                    BAttFill.VerticalMode = TextVerticalMode.TextBottom
                    BAttFill.HorizontalMode = TextHorizontalMode.TextCenter
                    BAttFill.AlignmentPoint = New Point3d(0.0, 1.0, 0.0)
                    acBlkTblRec.AppendEntity(BAttFill)
                    tm.AddNewlyCreatedDBObject(BAttFill, True)

                    Dim BAttCut As AttributeDefinition = New AttributeDefinition(New Point3d(0.0, -1.0, 0.0), "", "CUTVOLUME", "Cul Volume", AttID)
                    BAttCut.Layer = "CellVolume_Cut"
                    BAttCut.Height = 2
                    BAttCut.VerticalMode = TextVerticalMode.TextTop
                    BAttCut.HorizontalMode = TextHorizontalMode.TextCenter
                    BAttCut.AlignmentPoint = New Point3d(0.0, -1.0, 0.0)
                    acBlkTblRec.AppendEntity(BAttCut)
                    tm.AddNewlyCreatedDBObject(BAttCut, True)

                    tm.AddNewlyCreatedDBObject(acBlkTblRec, True)
                    CreateCellBlock = acBlkTblRec.ObjectId
                    bExist = False
                Else
                    CreateCellBlock = acBlkTbl.Item("RDVCELLVOLUME")
                    bExist = True
                End If
                ' An existing block means nothing was changed, so the transaction is aborted.
                If bExist Then
                    tm.Abort()
                Else
                    tm.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of block RDVGRIDPOINT, creating it on first use. It is a cross with four
    ''' attributes, one per quadrant: number upper left, design upper right, existing lower right
    ''' and difference lower left.
    ''' </summary>
    Private Function CreateDifferenceBlock() As ObjectId
        CreateDifferenceBlock = ObjectId.Null
        Dim bExist As Boolean = False
        Try
            Using tm As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable
                acBlkTbl = tm.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                Dim AttID As ObjectId
                If (Not acBlkTbl.Has("RDVGRIDPOINT")) Then

                    AttID = AcadUtilsFunctions.TextStyleID("Standard")
                    If (AttID = ObjectId.Null) Then
                        AttID = AcadUtilsFunctions.GetCurrentTestStyleID()
                    End If

                    Dim acBlkTblRec As New BlockTableRecord()
                    acBlkTblRec.Name = "RDVGRIDPOINT"
                    acBlkTblRec.Origin = New Point3d(0, 0, 0)
                    acBlkTblRec.Units = UnitsValue.Undefined
                    acBlkTblRec.Annotative = AnnotativeStates.True
                    acBlkTbl.UpgradeOpen()
                    acBlkTbl.Add(acBlkTblRec)
                    acBlkTbl.DowngradeOpen()

                    AcadUtilsFunctions.CreateLayer("GridNode", 7, False)
                    ' The cross is 10 units wide and 6 tall, scaled at insertion by g_Scale.
                    Dim acLine As New Line(New Point3d(-5, 0, 0), New Point3d(5, 0, 0))
                    Dim aLine As New Line(New Point3d(0, 3, 0), New Point3d(0, -3, 0))
                    '
                    acLine.ColorIndex = 256
                    acLine.Layer = "GridNode"
                    aLine.Layer = "GridNode"
                    acLine.ColorIndex = 256
                    aLine.ColorIndex = 256
                    acBlkTblRec.AppendEntity(acLine)
                    acBlkTblRec.AppendEntity(aLine)
                    tm.AddNewlyCreatedDBObject(acLine, True)
                    tm.AddNewlyCreatedDBObject(aLine, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeNumber", 6, False)
                    Dim BAttRow As AttributeDefinition = New AttributeDefinition(New Point3d(-1.0, 1.0, 0.0), "", "POINTNUMB", "Point Number", AttID)
                    BAttRow.Layer = "GridNodeNumber"
                    BAttRow.Height = 1.9
                    BAttRow.VerticalMode = TextVerticalMode.TextBottom
                    BAttRow.HorizontalMode = TextHorizontalMode.TextRight
                    BAttRow.AlignmentPoint = New Point3d(-1.0, 1.0, 0.0)
                    acBlkTblRec.AppendEntity(BAttRow)
                    tm.AddNewlyCreatedDBObject(BAttRow, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeDesign", 1, False)
                    Dim BAttDesign As AttributeDefinition = New AttributeDefinition(New Point3d(1.0, 1.0, 0.0), "", "DESIGNELEV", "Design Elevation", AttID)
                    BAttDesign.Layer = "GridNodeDesign"
                    BAttDesign.Height = 1.9
                    BAttDesign.VerticalMode = TextVerticalMode.TextBottom
                    BAttDesign.HorizontalMode = TextHorizontalMode.TextLeft
                    BAttDesign.AlignmentPoint = New Point3d(1.0, 1.0, 0.0)
                    acBlkTblRec.AppendEntity(BAttDesign)
                    tm.AddNewlyCreatedDBObject(BAttDesign, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeExist", 3, False)
                    Dim BAttExist As AttributeDefinition = New AttributeDefinition(New Point3d(1.0, -1.0, 0.0), "", "EXISTELEV", "Exist Elevation", AttID)
                    BAttExist.Layer = "GridNodeExist"
                    BAttExist.Height = 1.9
                    BAttExist.VerticalMode = TextVerticalMode.TextTop
                    BAttExist.HorizontalMode = TextHorizontalMode.TextLeft
                    BAttExist.AlignmentPoint = New Point3d(1.0, -1.0, 0.0)
                    acBlkTblRec.AppendEntity(BAttExist)
                    tm.AddNewlyCreatedDBObject(BAttExist, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeDifference", 7, False)
                    Dim BAttDiference As AttributeDefinition = New AttributeDefinition(New Point3d(-1.0, -1.0, 0.0), "", "DIFFERENCE", "Difference", AttID)
                    BAttDiference.Layer = "GridNodeDifference"
                    BAttDiference.Height = 1.9
                    BAttDiference.VerticalMode = TextVerticalMode.TextTop
                    BAttDiference.HorizontalMode = TextHorizontalMode.TextRight
                    BAttDiference.AlignmentPoint = New Point3d(-1.0, -1.0, 0.0)
                    acBlkTblRec.AppendEntity(BAttDiference)
                    tm.AddNewlyCreatedDBObject(BAttDiference, True)

                    tm.AddNewlyCreatedDBObject(acBlkTblRec, True)
                    CreateDifferenceBlock = acBlkTblRec.ObjectId
                    bExist = False
                Else
                    CreateDifferenceBlock = acBlkTbl.Item("RDVGRIDPOINT")
                    bExist = True
                End If
                ' As in CreateCellBlock, an existing definition is returned untouched and the
                ' transaction is aborted.
                If bExist Then
                    tm.Abort()
                Else
                    tm.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of block RDVGRIDANNOT, creating it on first use: a circle of radius 2 with
    ''' one attribute centred inside it.
    ''' </summary>
    Public Function CreateGridLinesEndAnnotationBlock() As ObjectId

        CreateGridLinesEndAnnotationBlock = ObjectId.Null
        Dim bExist As Boolean = False

        Try
            Using tm As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                Dim acBlkTbl As BlockTable
                acBlkTbl = tm.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                Dim AttID As ObjectId
                If (Not acBlkTbl.Has("RDVGRIDANNOT")) Then
                    AttID = AcadUtilsFunctions.TextStyleID("Standard")
                    If (AttID = ObjectId.Null) Then
                        AttID = AcadUtilsFunctions.GetCurrentTestStyleID()
                    End If

                    Dim acBlkTblRec As New BlockTableRecord()
                    acBlkTblRec.Name = "RDVGRIDANNOT"
                    acBlkTblRec.Origin = New Point3d(0, 0, 0)
                    acBlkTblRec.Units = UnitsValue.Undefined
                    acBlkTblRec.Annotative = AnnotativeStates.True
                    acBlkTbl.UpgradeOpen()
                    acBlkTbl.Add(acBlkTblRec)
                    acBlkTbl.DowngradeOpen()
                    Dim c As New Circle(Point3d.Origin, Vector3d.ZAxis, 2)
                    ' Layer 0 with colour 0 (ByBlock) makes the circle and text take the colour of
                    ' the inserted reference, which CalcGrig puts on its report layer.
                    c.ColorIndex = 0
                    c.Layer = "0"
                    acBlkTblRec.AppendEntity(c)
                    tm.AddNewlyCreatedDBObject(c, True)
                    '
                    Dim attdefA As New AttributeDefinition(Point3d.Origin, "", "GRIDANNOT", "Grid Annot", AttID)
                    attdefA.Layer = "0"
                    attdefA.ColorIndex = 0
                    attdefA.Height = 2
                    attdefA.VerticalMode = TextVerticalMode.TextVerticalMid
                    attdefA.HorizontalMode = TextHorizontalMode.TextMid
                    attdefA.AlignmentPoint = Point3d.Origin
                    '
                    acBlkTblRec.AppendEntity(attdefA)
                    tm.AddNewlyCreatedDBObject(attdefA, True)
                    tm.AddNewlyCreatedDBObject(acBlkTblRec, True)
                    CreateGridLinesEndAnnotationBlock = acBlkTblRec.ObjectId
                    bExist = False

                Else
                    CreateGridLinesEndAnnotationBlock = acBlkTbl.Item("RDVGRIDANNOT")
                    bExist = True
                End If
                If bExist Then
                    tm.Abort()
                Else
                    tm.Commit()
                End If
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds a model-space table of every node with bExist set, listing row, column, easting,
    ''' northing and the three elevations. It returns the table's width, or 0 when there is no table
    ''' or appending fails.
    ''' </summary>
    Private Function DrawNodesTable(ByVal cSurfName As String, ByRef NodeList(,) As tGridNode, ByRef oPoint As Point3d, dScale As Double, ByRef _xdata As ResultBuffer) As Double

        '
        Dim dWidth As Double = 0         ' width of tables
        Dim iRow As Integer = 0          'Total Rows in NodeList array
        Dim iCol As Integer = 0          'Total Columns in NodeList array
        Dim iCnt As Integer
        Dim Tabl As Table                ' Table
        '
        Try

            ' NodeList is sized iRows+1 by iCols+1, so the loops below, which stop one short of
            ' these bounds, still cover nodes 0..iRows and 0..iCols.
            iRow = UBound(NodeList, 1)
            iCol = UBound(NodeList, 2)

        Catch ex As System.ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        iCnt = 0 'Count of points in table

        ' Upper bounds of zero on both axes give no table and a width of 0.
        If (iRow + iCol = 0) Then
            DrawNodesTable = dWidth
            Exit Function
        End If

        ' Counting first lets SetSize create exactly the needed number of rows.
        For i = 0 To iRow - 1
            For j = 0 To iCol - 1
                If NodeList(i, j).bExist Then iCnt += 1
            Next
        Next
        '
        Tabl = New Table()
        Tabl.Position = oPoint 'set Base Point
        Tabl.TableStyle = acd.db.Tablestyle
        ' Rows are a title, a header and one per existing node; there are seven columns.
        Tabl.SetSize(iCnt + 2, 7)
        Tabl.SetRowHeight(3.8 * dScale)
        Tabl.SetColumnWidth(20 * dScale)
        Tabl.XData = _xdata

        Tabl.Cells.Item(0, 0).TextHeight = 3 * dScale
        Tabl.Cells.Item(0, 0).TextString = "GRID POINTS TABLE: Volume Surface - " & cSurfName
        Tabl.Cells.Item(0, 0).Alignment = CellAlignment.MiddleCenter
        CellMargin(Tabl.Cells.Item(0, 0), dScale * 2, dScale * 1)
        '
        Tabl.Cells.Item(1, 0).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 0).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 0).TextString = "ROW"
        Tabl.Cells.Item(1, 1).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 1).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 1).TextString = "COLUMN"
        Tabl.Cells.Item(1, 2).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 2).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 2).TextString = "EASTING"
        Tabl.Cells.Item(1, 3).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 3).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 3).TextString = "NORTHING"
        Tabl.Cells.Item(1, 4).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 4).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 4).TextString = "EXISTING"
        Tabl.Cells.Item(1, 5).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 5).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 5).TextString = "DESIGN"
        Tabl.Cells.Item(1, 6).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 6).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 6).TextString = "DIFF"
        '
        CellMargin(Tabl.Cells.Item(1, 0), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 1), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 2), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 3), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 4), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 5), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 6), dScale * 1.5, dScale * 1)

        ' iCnt starts at 1 and is increased before use, so the first node goes in row 2, just
        ' under the header.
        iCnt = 1
        For i = 0 To iRow - 1
            For j = 0 To iCol - 1
                If NodeList(i, j).bExist Then
                    iCnt += 1
                    Tabl.Cells.Item(iCnt, 0).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 0).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 0).TextString = NodeList(i, j).cRow
                    Tabl.Cells.Item(iCnt, 1).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 1).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 1).TextString = NodeList(i, j).lCol.ToString
                    Tabl.Cells.Item(iCnt, 2).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 2).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 2).TextString = NodeList(i, j).po.X.ToString("0.00")
                    Tabl.Cells.Item(iCnt, 3).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 3).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 3).TextString = NodeList(i, j).po.Y.ToString("0.00")

                    Tabl.Cells.Item(iCnt, 4).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 4).Alignment = CellAlignment.MiddleCenter
                    ' Missing samples (-999) show as empty cells, not as numbers.
                    If NodeList(i, j).dBotZ <> -999.0# Then
                        Tabl.Cells.Item(iCnt, 4).TextString = NodeList(i, j).dBotZ.ToString("0.00")
                    Else
                        Tabl.Cells.Item(iCnt, 4).TextString = ""
                    End If

                    Tabl.Cells.Item(iCnt, 5).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 5).Alignment = CellAlignment.MiddleCenter
                    If NodeList(i, j).dTopz <> -999.0# Then
                        Tabl.Cells.Item(iCnt, 5).TextString = NodeList(i, j).dTopz.ToString("0.00")
                    Else
                        Tabl.Cells.Item(iCnt, 5).TextString = ""
                    End If

                    Tabl.Cells.Item(iCnt, 6).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 6).Alignment = CellAlignment.MiddleCenter
                    If NodeList(i, j).dDiff <> -999.0# Then
                        Tabl.Cells.Item(iCnt, 6).TextString = NodeList(i, j).dDiff.ToString("0.00")
                    Else
                        Tabl.Cells.Item(iCnt, 6).TextString = ""
                    End If
                    '
                    CellMargin(Tabl.Cells.Item(iCnt, 0), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 1), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 2), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 3), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 4), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 5), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 6), dScale * 1, dScale * 1)

                End If
            Next
        Next
        '
        Tabl.GenerateLayout()
        '
        Dim oTr As Transaction = Nothing
        Dim bCommit As Boolean = False
        ' acd.GetTransaction supplies oTr and bCommit. The Using block disposes the transaction
        ' and Commit runs only when bCommit is True; otherwise neither happens here.
        acd.GetTransaction(oTr, bCommit)
        Try
            Using If(bCommit, oTr, Nothing)
                Dim bt As BlockTable = oTr.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                Using btr As BlockTableRecord = oTr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr.AppendEntity(Tabl)
                    oTr.AddNewlyCreatedDBObject(Tabl, True)
                    ' This width is what CalcGrig uses to place the cells table beside this one.
                    dWidth = Tabl.GeometricExtents.MaxPoint.X - Tabl.GeometricExtents.MinPoint.X
                End Using
                If bCommit Then oTr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        '
        DrawNodesTable = dWidth
        '
    End Function

    ''' <summary>
    ''' Sets the cell's top and bottom margins to dVert and its left, right and horizontal margins
    ''' to dHor.
    ''' </summary>
    Private Sub CellMargin(ByRef oCell As Cell, dVert As Double, dHor As Double)
        oCell.Borders.Horizontal.Margin = dHor
        oCell.Borders.Top.Margin = dVert
        oCell.Borders.Bottom.Margin = dVert
        oCell.Borders.Left.Margin = dHor
        oCell.Borders.Right.Margin = dHor
    End Sub

    ''' <summary>
    ''' Builds a model-space table of every counted cell with its own cut and fill and the running
    ''' totals. It returns the table width, which CalcGrig does not use.
    ''' </summary>
    Private Function DrawGridTable(ByVal cSurfName As String, ByRef CellList(,) As tVolumeCell, ByRef oPoint As Point3d, dScale As Double, ByRef _xdata As ResultBuffer) As Double
        '
        Dim dWidth As Double = 0 ' width of tables
        Dim iRow As Integer = 0          'Total Rows in CellList array
        Dim iCol As Integer = 0          'Total Columns in CellList array
        Dim iCnt As Integer
        Dim Tabl As Table                ' Table
        '
        Try
            ' CellList's upper bounds equal iRows and iCols, so the loops below cover every cell.
            iRow = UBound(CellList, 1)
            iCol = UBound(CellList, 2)
        Catch ex As System.ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        iCnt = 0 'Count of cells in table

        If (iRow + iCol = 0) Then
            DrawGridTable = dWidth
            Exit Function
        End If
        For i = 0 To iRow - 1
            For j = 0 To iCol - 1
                If CellList(i, j).bExist Then iCnt += 1
            Next
        Next
        '
        Tabl = New Table()
        Tabl.Position = oPoint 'set Base Point
        Tabl.TableStyle = acd.db.Tablestyle
        ' Rows are a title, a group header, a column header and one per counted cell; there are
        ' six columns.
        Tabl.SetSize(iCnt + 3, 6)
        Tabl.SetRowHeight(3.8 * dScale)
        Tabl.SetColumnWidth(25 * dScale)
        Tabl.XData = _xdata

        Tabl.Cells.Item(0, 0).TextHeight = 3 * dScale
        Tabl.Cells.Item(0, 0).TextString = "GRID CELLS TABLE: Volume Surface - " & cSurfName
        Tabl.Cells.Item(0, 0).Alignment = CellAlignment.MiddleCenter
        CellMargin(Tabl.Cells.Item(0, 0), dScale * 3, dScale * 1)
        '
        Dim CellRange1 As CellRange
        Dim CellRange2 As CellRange
        Dim CellRange3 As CellRange

        ' Row 1 is merged into three pairs of columns, 0-1, 2-3 and 4-5, and each heading is
        ' written into the first cell of its pair.
        CellRange1 = CellRange.Create(Tabl, 1, 0, 1, 1)
        Tabl.MergeCells(CellRange1)

        CellRange2 = CellRange.Create(Tabl, 1, 2, 1, 3)
        Tabl.MergeCells(CellRange2)

        CellRange3 = CellRange.Create(Tabl, 1, 4, 1, 5)
        Tabl.MergeCells(CellRange3)


        Tabl.Cells.Item(1, 0).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 0).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 0).TextString = "-CELL ID-"
        '
        Tabl.Cells.Item(1, 2).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 2).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 2).TextString = "-INTERMEDIATE  VOLUMES-"
        '
        Tabl.Cells.Item(1, 4).TextHeight = 2 * dScale
        Tabl.Cells.Item(1, 4).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(1, 4).TextString = "--ACCUMULATIVE VOLUMES--"

        CellMargin(Tabl.Cells.Item(1, 0), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 2), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(1, 4), dScale * 1.5, dScale * 1)

        Tabl.Cells.Item(2, 0).TextHeight = 2 * dScale
        Tabl.Cells.Item(2, 0).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(2, 0).TextString = "ROW"
        Tabl.Cells.Item(2, 1).TextHeight = 2 * dScale
        Tabl.Cells.Item(2, 1).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(2, 1).TextString = "COLUMN"
        Tabl.Cells.Item(2, 2).TextHeight = 2 * dScale
        Tabl.Cells.Item(2, 2).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(2, 2).TextString = "---CUT---"
        Tabl.Cells.Item(2, 3).TextHeight = 2 * dScale
        Tabl.Cells.Item(2, 3).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(2, 3).TextString = "---FILL---"
        Tabl.Cells.Item(2, 4).TextHeight = 2 * dScale
        Tabl.Cells.Item(2, 4).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(2, 4).TextString = "---CUT---"
        Tabl.Cells.Item(2, 5).TextHeight = 2 * dScale
        Tabl.Cells.Item(2, 5).Alignment = CellAlignment.MiddleCenter
        Tabl.Cells.Item(2, 5).TextString = "---FILL---"

        CellMargin(Tabl.Cells.Item(2, 0), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(2, 1), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(2, 2), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(2, 3), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(2, 4), dScale * 1.5, dScale * 1)
        CellMargin(Tabl.Cells.Item(2, 5), dScale * 1.5, dScale * 1)

        ' iCnt starts at 2 and is increased before use, so the first cell goes in row 3.
        iCnt = 2
        ' Running totals build up row by row, column by column. Cuts of 5.00 then 3.00 show
        ' accumulative cuts of 5.00 and 8.00.
        Dim dCut As Double = 0
        Dim dFill As Double = 0

        For i = 0 To iRow - 1
            For j = 0 To iCol - 1
                If CellList(i, j).bExist Then
                    iCnt += 1
                    dCut += CellList(i, j).dCut
                    dFill += CellList(i, j).dFill
                    CellMargin(Tabl.Cells.Item(iCnt, 0), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 1), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 2), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 3), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 4), dScale * 1, dScale * 1)
                    CellMargin(Tabl.Cells.Item(iCnt, 5), dScale * 1, dScale * 1)

                    Tabl.Cells.Item(iCnt, 0).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 0).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 0).TextString = CellList(i, j).cRow
                    Tabl.Cells.Item(iCnt, 1).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 1).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 1).TextString = CellList(i, j).lCol.ToString
                    Tabl.Cells.Item(iCnt, 2).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 2).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 2).TextString = CellList(i, j).dCut.ToString("0.00")
                    Tabl.Cells.Item(iCnt, 3).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 3).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 3).TextString = CellList(i, j).dFill.ToString("0.00")
                    Tabl.Cells.Item(iCnt, 4).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 4).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 4).TextString = dCut.ToString("0.00")
                    Tabl.Cells.Item(iCnt, 5).TextHeight = 1.9 * dScale
                    Tabl.Cells.Item(iCnt, 5).Alignment = CellAlignment.MiddleCenter
                    Tabl.Cells.Item(iCnt, 5).TextString = dFill.ToString("0.00")
                End If
            Next
        Next
        '
        Tabl.GenerateLayout()
        '
        Dim oTr As Transaction = Nothing
        Dim bCommit As Boolean = False
        acd.GetTransaction(oTr, bCommit)
        Try
            Using If(bCommit, oTr, Nothing)
                Dim bt As BlockTable = oTr.GetObject(acApp.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                Using btr As BlockTableRecord = oTr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr.AppendEntity(Tabl)
                    oTr.AddNewlyCreatedDBObject(Tabl, True)
                    ' The width is 0 when appending fails with an AutoCAD exception.
                    dWidth = Tabl.GeometricExtents.MaxPoint.X - Tabl.GeometricExtents.MinPoint.X
                End Using
                If bCommit Then oTr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        '
        DrawGridTable = dWidth
        '
    End Function
End Class
