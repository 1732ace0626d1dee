' Reports on and annotates a Civil 3D grid volume surface picked in this form. On load the combo
' is filled with grid volume surfaces, and FillSurfaces lists the grid spacing, the orientation,
' the base and comparison surfaces and the surface's volumes. Command1 can first erase earlier
' annotation through DeleteByXData and then runs DrawVolGrid. DrawVolGrid fits a grid of cells
' over the surface extents and fills the CellList and NodeList arrays through DoCell and FillNode.
' It samples three surfaces at each node and sums each cell's cut and fill from two triangles
' using TriClean, CalcAreas, GetItemVolumes and CalcCutFill. It then draws grid lines, labelled
' end bubbles, node and cell blocks and two tables, each carrying the same RDVGRIDVOL xdata with
' the surface name, which is what DeleteByXData matches on.
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Friend Class frmVolumeSurface_GRID_Report

    Dim bAdv As Boolean

    ''' <summary>
    ''' One grid node, a corner shared by up to four cells, stored at NodeList(row, column). bExist
    ''' is set by FillNode the first time a neighbouring existing cell reaches this corner, and po
    ''' holds its world position. dTopz, dBotZ and dDiff hold the comparison, base and volume
    ''' surface elevations at the node, each -999 where that surface has none.
    ''' </summary>
    Private Structure tGridNode
        Dim bExist As Boolean
        Dim lRow As Integer
        Dim cRow As String
        Dim lCol As Integer
        Dim dX As Double
        Dim dY As Double
        Dim po As Point3d
        Dim dTopz As Double
        Dim dBotZ As Double
        Dim dDiff As Double
    End Structure

    ''' <summary>
    ''' One grid cell, stored at CellList(row, column); po is the cell centre in world coordinates.
    ''' bExist is true only when the volume surface has an elevation at that centre. dFill and dCut
    ''' start at 999 from DoCell; DrawVolGrid resets them to 0 for existing cells and adds the
    ''' triangle volumes, cut as a positive number.
    ''' </summary>
    Private Structure tVolumeCell
        Dim dX As Double
        Dim dY As Double
        Dim po As Point3d
        Dim bExist As Boolean
        Dim lRow As Integer
        Dim lCol As Integer
        Dim dFill As Double
        Dim dCut As Double
        Dim cRow As String
    End Structure

    ''' <summary>
    ''' Each new pick rebuilds the statistics list for that surface; an empty combo text, as when no
    ''' grid volume surface exists, changes nothing.
    ''' </summary>
    Private Sub comboGrid_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboGrid.SelectedIndexChanged
        If comboGrid.Text = "" Then Exit Sub
        FillSurfaces(comboGrid.Text)
    End Sub

    ''' <summary>
    ''' Runs the report in a fixed order: empty-selection check, optional erase of earlier
    ''' annotation, drawing, then closing the form, so each run starts from a freshly opened form.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If comboGrid.Text = "" Then
            MsgBox("Select GRID Volume Surface First", vbExclamation + vbOKOnly, "GRID Volume Report")
            comboGrid.Focus()
            Exit Sub
        End If

        ' With "Erase Previous Annotation" ticked, earlier annotation of this surface is erased
        ' before the new set is drawn, so a second run does not leave two copies.
        If chkErasePre.Checked Then DeleteByXData(comboGrid.Text)

        DrawVolGrid(comboGrid.Text)
        Me.Close()

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only grid volume surfaces are offered. Setting SelectedIndex to 0 raises
    ''' SelectedIndexChanged, which already calls FillSurfaces, and the call at the end runs it
    ''' again; FillSurfaces clears lststat first, so the second run replaces the first output
    ''' instead of adding to it.
    ''' </summary>
    Private Sub frmGridAnnot_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        comboGrid.Items.Clear()

        Civil3DApp.fFillSurfacesComboNEW(comboGrid, SurfaceType.GridVolume)

        If comboGrid.Items.Count > 0 Then comboGrid.SelectedIndex = 0
        ' With no grid volume surface in the drawing the combo stays empty and the statistics list
        ' is left untouched.
        If comboGrid.Text = "" Then Exit Sub

        FillSurfaces(comboGrid.Text)
    End Sub

    ''' <summary>
    ''' Fills lststat with the grid spacing and orientation, the base and comparison surface names
    ''' and the unadjusted cut, fill and net volumes of the surface named cname. Everything is read
    ''' inside one transaction that is aborted at the end, since nothing is changed.
    ''' </summary>
    Private Sub FillSurfaces(ByRef cname As String)

        Try

            Dim gradSurf As GridVolumeSurface


            Dim oVolProps As VolumeSurfaceProperties
            Dim oGridProps As GridSurfaceProperties

            Using tm As Transaction = acd.tm.StartTransaction
                gradSurf = Civil3DApp.fOpenSurface(cname, OpenMode.ForRead)
                oVolProps = gradSurf.GetVolumeProperties
                oGridProps = gradSurf.GetGridProperties
                ' Both related surfaces are opened through the same transaction only so that their
                ' names can be listed.
                Dim oSurfBase As Autodesk.Civil.DatabaseServices.Surface = tm.GetObject(oVolProps.BaseSurface, OpenMode.ForRead)
                Dim oSurfComp As Autodesk.Civil.DatabaseServices.Surface = tm.GetObject(oVolProps.ComparisonSurface, OpenMode.ForRead)

                lststat.Items.Clear()
                lststat.Items.Add("Grid X spacing = " & oGridProps.SpacingX.ToString("0.00"))
                lststat.Items.Add("Grid Y spacing = " & oGridProps.SpacingY.ToString("0.00"))
                ' The orientation is listed as stored, with two decimals; DrawVolGrid feeds the
                ' same value to Math.Cos and Math.Sin, so it is in radians.
                lststat.Items.Add("Grid Y angle = " & oGridProps.Orientation.ToString("0.00"))

                lststat.Items.Add("----------------------------")
                lststat.Items.Add("Base (Exist) Surface = " & oSurfBase.Name)
                lststat.Items.Add("Comparison (Design) Surface = " & oSurfComp.Name)
                lststat.Items.Add("Cut volume = " & oVolProps.UnadjustedCutVolume.ToString("0.00"))
                lststat.Items.Add("Fill volume = " & oVolProps.UnadjustedFillVolume.ToString("0.00"))
                lststat.Items.Add("Net volume = " & oVolProps.UnadjustedNetVolume.ToString("0.00"))

                ' Abort instead of Commit because the transaction only read objects.
                tm.Abort()
            End Using


        Catch ex As Autodesk.Civil.CivilException
            ' Civil 3D and AutoCAD errors, for instance a surface that cannot be opened, are
            ' reported in a message box; other exception types are not caught here.
            MsgBox(ex.Message, vbExclamation + vbOKOnly, "GRID Volume Report")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, vbExclamation + vbOKOnly, "GRID Volume Report")
        End Try

    End Sub

    ''' <summary>
    ''' Annotates the grid volume surface cname on its own grid: grid lines with row letters and
    ''' column numbers, a node block per node, a cut/fill block per cell and the two tables, all
    ''' on the annotation layer and tagged with RDVGRIDVOL xdata holding the surface name.
    ''' </summary>
    Private Sub DrawVolGrid(ByVal cname As String)

        ' If fOpenSurface returns Nothing, the routine ends before anything is created.
        Dim gradSurf As GridVolumeSurface = Civil3DApp.fOpenSurface(cname, OpenMode.ForRead)
        If gradSurf Is Nothing Then Exit Sub
        Dim oVolProps As VolumeSurfaceProperties = gradSurf.GetVolumeProperties
        Dim oGridProps As GridSurfaceProperties = gradSurf.GetGridProperties
        Dim oSurfBase As Autodesk.Civil.DatabaseServices.Surface = oVolProps.BaseSurface.GetObject(OpenMode.ForRead)
        Dim oSurfComp As Autodesk.Civil.DatabaseServices.Surface = oVolProps.ComparisonSurface.GetObject(OpenMode.ForRead)
        ' dAng, in radians, turns grid coordinates into world coordinates in DoCell and is also
        ' the rotation of every block inserted below.
        Dim dAng As Double = oGridProps.Orientation
        Dim dSX As Double = oGridProps.SpacingX
        Dim dSY As Double = oGridProps.SpacingY

        ' The surface extents turned back into the grid's own axes give the rows and columns.
        Dim oExt As Extents3d = gradSurf.GeometricExtents
        Dim dMinU As Double = Double.MaxValue, dMaxU As Double = Double.MinValue
        Dim dMinV As Double = Double.MaxValue, dMaxV As Double = Double.MinValue
        ' The four corners of the world-aligned extents box are rotated by -dAng into grid axes, u
        ' along grid X and v along grid Y. Their minima and maxima bound the rotated box, so the
        ' grid covers the whole surface at any orientation; with dAng 0 the values are the extents
        ' themselves.
        For Each oPo As Point3d In {oExt.MinPoint, oExt.MaxPoint, New Point3d(oExt.MinPoint.X, oExt.MaxPoint.Y, 0), New Point3d(oExt.MaxPoint.X, oExt.MinPoint.Y, 0)}
            Dim dU As Double = oPo.X * Math.Cos(dAng) + oPo.Y * Math.Sin(dAng)
            Dim dV As Double = -oPo.X * Math.Sin(dAng) + oPo.Y * Math.Cos(dAng)
            dMinU = Math.Min(dMinU, dU) : dMaxU = Math.Max(dMaxU, dU)
            dMinV = Math.Min(dMinV, dV) : dMaxV = Math.Max(dMaxV, dV)
        Next
        ' lU0 and lV0 are the grid indices of the first column and row. The small tolerance stops
        ' a bound lying exactly on a grid line from dropping one cell through rounding: dMinU 103
        ' with dSX 10 gives Floor(10.3) = 10, and dMinU 100 computed as 9.9999999 still floors to
        ' 10.
        Dim lU0 As Integer = Math.Floor(dMinU / dSX + 0.000001)
        Dim lV0 As Integer = Math.Floor(dMinV / dSY + 0.000001)
        ' The column count is the ceiling index of the maximum minus lU0. For dMaxU 147 and dSX
        ' 10, Ceiling(14.7) = 15, so lCols = 15 - 10 = 5 cells covering u from 100 to 150; the
        ' tolerance keeps a maximum exactly on a grid line from adding an empty column.
        Dim lCols As Integer = Math.Ceiling(dMaxU / dSX - 0.000001) - lU0
        Dim lRows As Integer = Math.Ceiling(dMaxV / dSY - 0.000001) - lV0
        ' Degenerate extents that give no cell in either direction end the run before any array is
        ' sized or anything is drawn.
        If lCols < 1 Or lRows < 1 Then Exit Sub

        ' NodeList has one row and one column more than CellList, and one more again so that the
        ' tables, which stop one short of the upper bound, list every node and cell.
        Dim CellList(lRows, lCols) As tVolumeCell
        ' Cell (i, j) has its corners at nodes (i, j), (i, j+1), (i+1, j+1) and (i+1, j); this is
        ' the order in which DoCell writes them and in which the volume loop reads them back.
        Dim NodeList(lRows + 1, lCols + 1) As tGridNode

        For i As Integer = 0 To lRows - 1
            For j As Integer = 0 To lCols - 1
                ' Lower-left corner of the cell in grid coordinates. The four corners passed on
                ' run counter-clockwise from it, and DoCell rotates them into world coordinates.
                Dim dX0 As Double = (lU0 + j) * dSX, dY0 As Double = (lV0 + i) * dSY
                DoCell(i, j, New Point3d(dX0, dY0, 0), New Point3d(dX0 + dSX, dY0, 0), New Point3d(dX0 + dSX, dY0 + dSY, 0), New Point3d(dX0, dY0 + dSY, 0), dAng, gradSurf, CellList, NodeList)
                ' The row letter is set for every cell, including those DoCell marked as not
                ' existing.
                CellList(i, j).cRow = Row2Letter(i)
            Next
        Next

        ' Elevations are sampled at every node in the range, and SurfZ gives -999 wherever a
        ' surface has no elevation, so missing data reaches the blocks and tables as that value. A
        ' node no existing cell touched keeps its default position and is skipped later because
        ' bExist is false.
        For i As Integer = 0 To lRows
            For j As Integer = 0 To lCols
                NodeList(i, j).cRow = Row2Letter(i)
                NodeList(i, j).dTopz = SurfZ(oSurfComp, NodeList(i, j).po)
                NodeList(i, j).dBotZ = SurfZ(oSurfBase, NodeList(i, j).po)
                ' dDiff is the volume surface's own elevation at the node. Its sign decides cut
                ' (below zero) or fill in GetItemVolumes.
                NodeList(i, j).dDiff = SurfZ(gradSurf, NodeList(i, j).po)
            Next
        Next

        ' Each cell is split into two triangles on its node differences; their volumes come from
        ' GetItemVolumes, cut being below zero.
        Dim oPar As TINVolRepParameters
        For i As Integer = 0 To lRows - 1
            For j As Integer = 0 To lCols - 1
                ' Cells with no elevation at their centre keep the 999 placeholders from DoCell;
                ' InsertCellBlock and DrawGridTable both skip them because bExist is false.
                If Not CellList(i, j).bExist Then Continue For
                Dim n1 As tGridNode = NodeList(i, j), n2 As tGridNode = NodeList(i, j + 1)
                Dim n3 As tGridNode = NodeList(i + 1, j + 1), n4 As tGridNode = NodeList(i + 1, j)
                ' Zeroing replaces the 999 placeholder before the sums, so a cell whose corners
                ' lack data ends with zero cut and fill.
                CellList(i, j).dFill = 0
                CellList(i, j).dCut = 0
                ' A -999 corner would otherwise enter the volume arithmetic as a real depth, so
                ' such cells keep zero volumes.
                If n1.dDiff = -999 Or n2.dDiff = -999 Or n3.dDiff = -999 Or n4.dDiff = -999 Then Continue For
                ' The cell is split along the n1 to n3 diagonal into (n1, n2, n3) and (n1, n3,
                ' n4), two triangles that together cover it exactly once.
                For Each oTri As tGridNode() In {New tGridNode() {n1, n2, n3}, New tGridNode() {n1, n3, n4}}
                    Dim oItem As TINVolTriang
                    ' A VB local declared inside a loop keeps its value from one pass to the next,
                    ' so the triangle record is zeroed before each use. Without this, areas and
                    ' volumes from the previous triangle would survive in fields that the next
                    ' calculation does not set.
                    TriClean(oItem)
                    oItem.dx1 = oTri(0).po.X : oItem.dy1 = oTri(0).po.Y : oItem.dZ1 = oTri(0).dDiff
                    oItem.dx2 = oTri(1).po.X : oItem.dy2 = oTri(1).po.Y : oItem.dZ2 = oTri(1).dDiff
                    oItem.dX3 = oTri(2).po.X : oItem.dY3 = oTri(2).po.Y : oItem.dZ3 = oTri(2).dDiff
                    ' CalcAreas has to run first: GetItemVolumes and CalcCutFill derive every
                    ' volume from dArea.
                    CalcAreas(oItem)
                    GetItemVolumes(oItem, oPar)
                    CellList(i, j).dFill += oItem.dFillVol
                    ' Cut volumes come back at or below zero, so their absolute values are added;
                    ' triangle cuts of -1.2 and -0.8 give a cell cut of 2.0.
                    CellList(i, j).dCut += Math.Abs(oItem.dCutVol)
                Next
            Next
        Next

        ' The annotation layer name comes from txtLayer through fGetTxtVal, with GridAnnotation as
        ' its second argument; the layer is created with colour 7.
        Dim cLayer As String = Module_UserInterfaseUtils.fGetTxtVal(txtLayer.Text, "GridAnnotation")
        AcadUtilsFunctions.CreateLayer(cLayer, 7, False)
        ' The application name has to be registered before any entity can carry xdata under it,
        ' which is why this comes before every insertion below.
        AcadUtilsFunctions.WriteRegApp("RDVGRIDVOL")
        ' The three block definitions are created or looked up in their own transactions before
        ' the drawing transaction starts; each returns ObjectId.Null if its creation fails.
        Dim bCellID As ObjectId = CreateCellBlock()
        Dim bNodeID As ObjectId = CreateDifferenceBlock()
        Dim bLineID As ObjectId = CreateGridLinesEndAnnotationBlock()
        ' A single buffer holding the application name and the surface name is assigned to every
        ' line, block and table drawn here. DeleteByXData compares its second value with the
        ' surface name to find this surface's annotation.
        Dim _xdata As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVGRIDVOL"), New TypedValue(DxfCode.ExtendedDataAsciiString, cname))

        Using tm As Transaction = acd.tm.StartTransaction
            Dim btbl As BlockTable = tm.GetObject(acd.db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tm.GetObject(btbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Each row line joins the first and last node of a node row. Passing the String from
            ' Row2Letter selects the InsertLineBlock overload that puts the row letter at both
            ' ends along the line.
            For i As Integer = 0 To lRows
                Dim pocol As New Point3dCollection({NodeList(i, 0).po, NodeList(i, lCols).po})
                DrawPline(tm, btr, pocol, cLayer, _xdata)
                InsertLineBlock(tm, btr, pocol, bLineID, dAng, Row2Letter(i), cLayer, _xdata)
            Next
            ' Each column line joins the bottom and top node of a column. Passing the Integer j
            ' selects the overload that puts the column number at both ends.
            For j As Integer = 0 To lCols
                Dim pocol As New Point3dCollection({NodeList(0, j).po, NodeList(lRows, j).po})
                DrawPline(tm, btr, pocol, cLayer, _xdata)
                InsertLineBlock(tm, btr, pocol, bLineID, dAng, j, cLayer, _xdata)
            Next
            ' Node blocks go on every node, then cell blocks on every cell; both insert routines
            ' return at once for entries whose bExist is false.
            For i As Integer = 0 To lRows
                For j As Integer = 0 To lCols
                    InsertGridBlock(tm, btr, NodeList(i, j), bNodeID, dAng, cLayer, _xdata)
                Next
            Next
            For i As Integer = 0 To lRows - 1
                For j As Integer = 0 To lCols - 1
                    InsertCellBlock(tm, btr, CellList(i, j), bCellID, dAng, cLayer, _xdata)
                Next
            Next
            ' The lines and blocks are committed together, so an exception before this point
            ' leaves none of them in the drawing.
            tm.Commit()
        End Using

        ' The tables stand to the right of the surface, side by side.
        Dim dScale As Double = Civil3DApp.g_Scale
        ' The first table is placed 20 drawing-scale units to the right of the surface's maximum
        ' X, with its top at the maximum Y.
        Dim oTablePo As New Point3d(oExt.MaxPoint.X + 20 * dScale, oExt.MaxPoint.Y, 0)
        Dim dWidth As Double = DrawNodesTable(cname, NodeList, oTablePo, dScale, _xdata)
        ' The cell table starts 10 scale units past the width returned for the node table, so the
        ' two tables stand side by side without overlapping.
        DrawGridTable(cname, CellList, New Point3d(oTablePo.X + dWidth + 10 * dScale, oTablePo.Y, 0), dScale, _xdata)

    End Sub

    ''' <summary>
    ''' Elevation of oSurf at oPo, or -999 where it has none.
    ''' </summary>
    Private Function SurfZ(ByVal oSurf As Autodesk.Civil.DatabaseServices.Surface, ByVal oPo As Point3d) As Double
        ' Any exception from FindElevationAtXY, such as a point outside the surface, is turned
        ' into -999. Callers test for that exact value.
        Try
            Return oSurf.FindElevationAtXY(oPo.X, oPo.Y)
        Catch ex As System.Exception
            Return -999
        End Try
    End Function

    ''' <summary>
    ''' Returns the RDVCELLVOLUME block, creating it the first time: an annotative definition with a
    ''' fill attribute on CellVolume_Fill and a cut attribute on CellVolume_Cut. If the block
    ''' already exists, its id is returned and the transaction is aborted, since nothing changed. An
    ''' AutoCAD exception leaves ObjectId.Null.
    ''' </summary>
    Private Function CreateCellBlock() As ObjectId

        CreateCellBlock = ObjectId.Null
        Dim bSkip As Boolean = False

        Try

            Using tm As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                'block table  ===========================================================================
                Dim btbl As BlockTable = tm.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                If Not btbl.Has("RDVCELLVOLUME") Then

                    ' The Standard text style is used when the drawing has it, otherwise the
                    ' current style.
                    Dim oTextStyle As ObjectId = AcadUtilsFunctions.TextStyleID(
                    "Standard")
                    If oTextStyle = ObjectId.Null Then oTextStyle = AcadUtilsFunctions.GetCurrentTestStyleID()


                    Dim oBTR As New BlockTableRecord
                    oBTR.Name = "RDVCELLVOLUME"
                    oBTR.Origin = New Point3d(0, 0, 0)
                    oBTR.Units = UnitsValue.Undefined
                    oBTR.Annotative = AnnotativeStates.True

                    ' The block table is opened for write only for the Add and then set back to
                    ' read.
                    btbl.UpgradeOpen()
                    btbl.Add(oBTR)
                    btbl.DowngradeOpen()

                    AcadUtilsFunctions.CreateLayer("CellVolume_Fill", 3, False)
                    AcadUtilsFunctions.CreateLayer("CellVolume_Cut", 1, False)

                    ' The fill text is anchored at (0, 1) with bottom alignment, so it sits just
                    ' above the insertion point; the cut text at (0, -1) with top alignment hangs
                    ' just below it. Both are scaled by g_Scale when inserted.
                    Dim oAttDefFILL As New AttributeDefinition(New Point3d(0, 1, 0), "", "FILLVOLUME", "Fill Volume", oTextStyle)
                    oAttDefFILL.Layer = "CellVolume_Fill"
                    oAttDefFILL.Height = 2.0
                    oAttDefFILL.VerticalMode = TextVerticalMode.TextBottom
                    oAttDefFILL.HorizontalMode = TextHorizontalMode.TextCenter
                    oAttDefFILL.AlignmentPoint = New Point3d(0, 1, 0)
                    oBTR.AppendEntity(oAttDefFILL)
                    tm.AddNewlyCreatedDBObject(oAttDefFILL, True)

                    Dim oAttDefCUT As New AttributeDefinition(New Point3d(0, -1, 0), "", "CUTVOLUME", "Cul Volume", oTextStyle)
                    oAttDefCUT.Layer = "CellVolume_Cut"
                    oAttDefCUT.Height = 2.0
                    oAttDefCUT.VerticalMode = TextVerticalMode.TextTop
                    oAttDefCUT.HorizontalMode = TextHorizontalMode.TextCenter
                    oAttDefCUT.AlignmentPoint = New Point3d(0, -1, 0)
                    oBTR.AppendEntity(oAttDefCUT)
                    tm.AddNewlyCreatedDBObject(oAttDefCUT, True)

                    ' The record is added to the block table before its entities and registered
                    ' with the transaction after them; the Commit below keeps all of it.
                    tm.AddNewlyCreatedDBObject(oBTR, True)

                    CreateCellBlock = oBTR.ObjectId


                    bSkip = False
                Else
                    CreateCellBlock = btbl("RDVCELLVOLUME")
                    bSkip = True
                End If

                'commit changes
                If bSkip Then
                    ' Abort when the block already existed, since this transaction changed
                    ' nothing.
                    tm.Abort()
                Else
                    tm.Commit()
                End If

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns the RDVGRIDPOINT block, creating it on first use with the same create-or-reuse and
    ''' abort rules as CreateCellBlock. It is a cross 10 units wide and 6 tall with four attributes
    ''' one unit off the centre, each on its own layer: point number upper left, design elevation
    ''' upper right, existing elevation lower right and difference lower left.
    ''' </summary>
    Private Function CreateDifferenceBlock() As ObjectId

        CreateDifferenceBlock = ObjectId.Null
        Dim bSkip As Boolean = False

        Try

            Using tm As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                'block table  ===========================================================================
                Dim btbl As BlockTable = tm.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                If Not btbl.Has("RDVGRIDPOINT") Then

                    Dim oTextStyle As ObjectId = AcadUtilsFunctions.TextStyleID(
                    "Standard")
                    If oTextStyle = ObjectId.Null Then oTextStyle = AcadUtilsFunctions.GetCurrentTestStyleID()


                    Dim oBTR As New BlockTableRecord
                    oBTR.Name = "RDVGRIDPOINT"
                    oBTR.Origin = New Point3d(0, 0, 0)
                    oBTR.Units = UnitsValue.Undefined
                    oBTR.Annotative = AnnotativeStates.True

                    btbl.UpgradeOpen()
                    btbl.Add(oBTR)
                    btbl.DowngradeOpen()

                    AcadUtilsFunctions.CreateLayer("GridNode", 7, False)

                    Dim oLineX As New Line(New Point3d(-5, 0, 0), New Point3d(5, 0, 0))
                    Dim oLineY As New Line(New Point3d(0, 3, 0), New Point3d(0, -3, 0))
                    ' Colour index 256 is ByLayer, so the cross takes the colour of layer
                    ' GridNode.
                    oLineX.ColorIndex = 256
                    oLineX.Layer = "GridNode"
                    oLineY.Layer = "GridNode"
                    oLineX.ColorIndex = 256
                    oLineY.ColorIndex = 256

                    oBTR.AppendEntity(oLineX)
                    oBTR.AppendEntity(oLineY)
                    tm.AddNewlyCreatedDBObject(oLineX, True)
                    tm.AddNewlyCreatedDBObject(oLineY, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeNumber", 6, False)

                    ' Right-aligned text left of the centre and left-aligned text right of it keep
                    ' the four values clear of the vertical cross line.
                    Dim oAttDef1 As New AttributeDefinition(New Point3d(-1, 1, 0), "", "POINTNUMB", "Point Number", oTextStyle)
                    oAttDef1.Layer = "GridNodeNumber"
                    oAttDef1.Height = 1.9
                    oAttDef1.VerticalMode = TextVerticalMode.TextBottom
                    oAttDef1.HorizontalMode = TextHorizontalMode.TextRight
                    oAttDef1.AlignmentPoint = New Point3d(-1, 1, 0)
                    oBTR.AppendEntity(oAttDef1)
                    tm.AddNewlyCreatedDBObject(oAttDef1, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeDesign", 1, False)

                    Dim oAttDef2 As New AttributeDefinition(New Point3d(1, 1, 0), "", "DESIGNELEV", "Design Elevation", oTextStyle)
                    oAttDef2.Layer = "GridNodeDesign"
                    oAttDef2.Height = 1.9
                    oAttDef2.VerticalMode = TextVerticalMode.TextBottom
                    oAttDef2.HorizontalMode = TextHorizontalMode.TextLeft
                    oAttDef2.AlignmentPoint = New Point3d(1, 1, 0)
                    oBTR.AppendEntity(oAttDef2)
                    tm.AddNewlyCreatedDBObject(oAttDef2, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeExist", 3, False)

                    Dim oAttDef5 As New AttributeDefinition(New Point3d(1, -1, 0), "", "EXISTELEV", "Exist Elevation", oTextStyle)
                    oAttDef5.Layer = "GridNodeExist"
                    oAttDef5.Height = 1.9
                    oAttDef5.VerticalMode = TextVerticalMode.TextTop
                    oAttDef5.HorizontalMode = TextHorizontalMode.TextLeft
                    oAttDef5.AlignmentPoint = New Point3d(1, -1, 0)
                    oBTR.AppendEntity(oAttDef5)
                    tm.AddNewlyCreatedDBObject(oAttDef5, True)

                    AcadUtilsFunctions.CreateLayer("GridNodeDifference", 7, False)

                    Dim oAttDef4 As New AttributeDefinition(New Point3d(-1, -1, 0), "", "DIFFERENCE", "Difference", oTextStyle)
                    oAttDef4.Layer = "GridNodeDifference"
                    oAttDef4.Height = 1.9
                    oAttDef4.VerticalMode = TextVerticalMode.TextTop
                    oAttDef4.HorizontalMode = TextHorizontalMode.TextRight
                    oAttDef4.AlignmentPoint = New Point3d(-1, -1, 0)
                    oBTR.AppendEntity(oAttDef4)
                    tm.AddNewlyCreatedDBObject(oAttDef4, True)


                    tm.AddNewlyCreatedDBObject(oBTR, True)

                    CreateDifferenceBlock = oBTR.ObjectId


                    bSkip = False
                Else
                    CreateDifferenceBlock = btbl("RDVGRIDPOINT")
                    bSkip = True
                End If

                'commit changes
                If bSkip Then
                    tm.Abort()
                Else
                    tm.Commit()
                End If

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns the RDVGRIDANNOT bubble block, creating it on first use: a circle of radius 2 with
    ''' the GRIDANNOT attribute centred in it. Both are on layer 0 with colour 0 (ByBlock), so each
    ''' bubble takes the layer and colour of the reference that uses it. The same create-or-reuse
    ''' and abort rules as the other block routines apply.
    ''' </summary>
    Public Function CreateGridLinesEndAnnotationBlock() As ObjectId

        CreateGridLinesEndAnnotationBlock = ObjectId.Null
        Dim bSkip As Boolean = False

        Try

            Using tm As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                'block table  ===========================================================================
                Dim btbl As BlockTable = tm.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                If Not btbl.Has("RDVGRIDANNOT") Then

                    Dim oTextStyle As ObjectId = AcadUtilsFunctions.TextStyleID(
                    "Standard")
                    If oTextStyle = ObjectId.Null Then oTextStyle = AcadUtilsFunctions.GetCurrentTestStyleID()


                    Dim oBTR As New BlockTableRecord
                    oBTR.Name = "RDVGRIDANNOT"
                    oBTR.Origin = New Point3d(0, 0, 0)
                    oBTR.Units = UnitsValue.Undefined
                    oBTR.Annotative = AnnotativeStates.True

                    btbl.UpgradeOpen()
                    btbl.Add(oBTR)
                    btbl.DowngradeOpen()

                    Dim oCircle As New Circle(Point3d.Origin, Vector3d.ZAxis, 2.0)
                    oCircle.ColorIndex = 0
                    oCircle.Layer = "0"
                    oBTR.AppendEntity(oCircle)
                    tm.AddNewlyCreatedDBObject(oCircle, True)

                    Dim oAttDefFILL As New AttributeDefinition(Point3d.Origin, "", "GRIDANNOT", "Grid Annot", oTextStyle)
                    oAttDefFILL.Layer = "0"
                    oAttDefFILL.ColorIndex = 0
                    oAttDefFILL.Height = 2.0
                    oAttDefFILL.VerticalMode = TextVerticalMode.TextVerticalMid
                    oAttDefFILL.HorizontalMode = TextHorizontalMode.TextMid
                    oAttDefFILL.AlignmentPoint = Point3d.Origin
                    oBTR.AppendEntity(oAttDefFILL)
                    tm.AddNewlyCreatedDBObject(oAttDefFILL, True)

                    tm.AddNewlyCreatedDBObject(oBTR, True)

                    CreateGridLinesEndAnnotationBlock = oBTR.ObjectId


                    bSkip = False
                Else
                    CreateGridLinesEndAnnotationBlock = btbl("RDVGRIDANNOT")
                    bSkip = True
                End If

                'commit changes
                If bSkip Then
                    tm.Abort()
                Else
                    tm.Commit()
                End If

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception


        End Try

    End Function

#Region "compute"

    ''' <summary>
    ''' Resets coordinates, point indices, areas and volumes of a triangle record. iDeterminant is
    ''' not reset here because GetItemVolumes sets it to 0 before use.
    ''' </summary>
    Friend Shared Sub TriClean(ByRef tri As TINVolTriang)
        tri.dx1 = 0
        tri.dy1 = 0
        tri.dZ1 = 0
        tri.lP1 = 0

        tri.dx2 = 0
        tri.dy2 = 0
        tri.dZ2 = 0
        tri.lP2 = 0

        tri.dX3 = 0
        tri.dY3 = 0
        tri.dZ3 = 0
        tri.lP3 = 0

        tri.dArea = 0
        tri.d3DArea = 0
        tri.dCutArea = 0
        tri.dFullArea = 0

        tri.dCutVol = 0
        tri.dFillVol = 0

    End Sub


    ''' <summary>
    ''' Turns a cell given in grid coordinates into world coordinates, decides whether it exists and
    ''' records it with its four corner nodes. Each corner is rotated by oBasicAngle, x' = x cos - y
    ''' sin and y' = x sin + y cos, which undoes the rotation DrawVolGrid applied to the extents. At
    ''' angle 0 a 10 by 10 cell from (100, 200) keeps its corners and gets its centre at (105, 205).
    ''' Only CellList and NodeList are changed.
    ''' </summary>
    Private Function DoCell(ByRef lUpInd As Integer, ByRef lRightInd As Integer, ByRef dcp1 As Point3d, ByRef dcp2 As Point3d, ByRef dcp3 As Point3d, ByRef dcp4 As Point3d, ByRef oBasicAngle As Double, ByRef oGSurf As GridVolumeSurface, ByRef CellList(,) As tVolumeCell, ByRef NodeList(,) As tGridNode)


        ' With Resume Next a failing elevation query does not stop the loop in DrawVolGrid; Err is
        ' read just after the call.
        On Error Resume Next

        Dim dpo1(2) As Double, dpo2(2) As Double, dpo3(2) As Double, dpo4(2) As Double, dcentr(2) As Double
        dpo1(0) = dcp1.X * Math.Cos(oBasicAngle) - dcp1.Y * Math.Sin(oBasicAngle)
        dpo1(1) = dcp1.X * Math.Sin(oBasicAngle) + dcp1.Y * Math.Cos(oBasicAngle)

        dpo2(0) = dcp2.X * Math.Cos(oBasicAngle) - dcp2.Y * Math.Sin(oBasicAngle)
        dpo2(1) = dcp2.X * Math.Sin(oBasicAngle) + dcp2.Y * Math.Cos(oBasicAngle)

        dpo3(0) = dcp3.X * Math.Cos(oBasicAngle) - dcp3.Y * Math.Sin(oBasicAngle)
        dpo3(1) = dcp3.X * Math.Sin(oBasicAngle) + dcp3.Y * Math.Cos(oBasicAngle)

        dpo4(0) = dcp4.X * Math.Cos(oBasicAngle) - dcp4.Y * Math.Sin(oBasicAngle)
        dpo4(1) = dcp4.X * Math.Sin(oBasicAngle) + dcp4.Y * Math.Cos(oBasicAngle)

        ' The cell centre is the mean of the four rotated corners.
        dcentr(0) = (dpo1(0) + dpo2(0) + dpo3(0) + dpo4(0)) * 0.25
        dcentr(1) = (dpo1(1) + dpo2(1) + dpo3(1) + dpo4(1)) * 0.25

        Dim dZ As Double = -999

        ' Existence is decided by the centre alone. Corners can still lie off the surface; they
        ' show up later as -999 in the node elevations, and DrawVolGrid then leaves the cell's
        ' volumes at zero.
        dZ = oGSurf.FindElevationAtXY(dcentr(0), dcentr(1))
        If Err.Number <> 0 Then
            Err.Clear()
            dZ = -999
        End If

        If dZ <> -999 Then

            CellList(lUpInd, lRightInd).bExist = True
            ' 999 only marks the volumes as not yet computed; DrawVolGrid sets them to zero for
            ' existing cells before adding the triangle volumes.
            CellList(lUpInd, lRightInd).dFill = 999
            CellList(lUpInd, lRightInd).dCut = 999
            CellList(lUpInd, lRightInd).lRow = lUpInd
            CellList(lUpInd, lRightInd).lCol = lRightInd
            CellList(lUpInd, lRightInd).dX = dcentr(0)
            CellList(lUpInd, lRightInd).dY = dcentr(1)
            CellList(lUpInd, lRightInd).po = New Point3d(dcentr(0), dcentr(1), 0)

            ' The corners are written in the same counter-clockwise order as dcp1 to dcp4.
            ' Adjacent cells share corners, and FillNode keeps the first position written for each
            ' node.
            FillNode(NodeList, lUpInd, lRightInd, dpo1)

            FillNode(NodeList, lUpInd, lRightInd + 1, dpo2)
            FillNode(NodeList, lUpInd + 1, lRightInd + 1, dpo3)
            FillNode(NodeList, lUpInd + 1, lRightInd, dpo4)


        Else

            ' A missing cell gets no position and does not touch its corner nodes; those nodes can
            ' still be filled by a neighbouring cell that exists.
            CellList(lUpInd, lRightInd).bExist = False
            CellList(lUpInd, lRightInd).dFill = 999
            CellList(lUpInd, lRightInd).dCut = 999
            CellList(lUpInd, lRightInd).lRow = lUpInd
            CellList(lUpInd, lRightInd).lCol = lRightInd

        End If

    End Function

    ''' <summary>
    ''' Marks a node as existing and stores its row, column and world position. Only the first call
    ''' for a node writes anything, and later calls from neighbouring cells return at once. Each
    ''' neighbour computes the shared corner from the same grid coordinates, so the first value
    ''' stands for all of them.
    ''' </summary>
    Private Sub FillNode(ByRef NodeList(,) As tGridNode, ByRef lUpInd As Integer, ByRef lRightInd As Integer, ByRef dpo() As Double)


        If NodeList(lUpInd, lRightInd).bExist Then Exit Sub

        NodeList(lUpInd, lRightInd).bExist = True
        NodeList(lUpInd, lRightInd).lCol = lRightInd
        NodeList(lUpInd, lRightInd).lRow = lUpInd
        NodeList(lUpInd, lRightInd).dX = dpo(0)
        NodeList(lUpInd, lRightInd).dY = dpo(1)
        NodeList(lUpInd, lRightInd).po = New Point3d(dpo(0), dpo(1), 0)

        Exit Sub


    End Sub

    ''' <summary>
    ''' Builds a row label: indices 0 to 25 map to A to Z through Chr(ir + 65). Above 25, 25 is
    ''' subtracted repeatedly and the number of subtractions is appended. Row 26 gives ir 1 and
    ''' count 1, so "B1"; row 51 gives ir 1 and count 2, so "B2".
    ''' </summary>
    Private Function Row2Letter(ByRef lRow As Integer) As String

        Dim ir As Integer = lRow
        Dim mutzero As Integer = 0
        While (ir > 25)
            ir -= 25
            mutzero += 1
        End While


        If mutzero <> 0 Then
            Row2Letter = Chr(ir + 65) & mutzero
        Else
            Row2Letter = Chr(ir + 65)
        End If

        Exit Function


    End Function


    ''' <summary>
    ''' Inserts one RDVGRIDPOINT reference at an existing node, rotated to the grid, scaled by
    ''' g_Scale and carrying the shared xdata. It then builds one attribute reference per attribute
    ''' definition and fills its text by tag. Nodes with bExist false get nothing.
    ''' </summary>
    Private Sub InsertGridBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef oNode As tGridNode, ByRef bID As ObjectId, ByVal dAng As Double, ByVal clayer As String, ByRef _xdata As ResultBuffer)

        Try

            Dim oPo As Point3d
            If oNode.bExist Then
                'got it
                oPo = oNode.po
            Else
                Exit Sub
            End If

            Dim oBRef As BlockReference

            oBRef = New BlockReference(oPo, bID)
            oBRef.Rotation = dAng
            oBRef.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
            oBRef.Layer = clayer
            oBRef.XData = _xdata

            btr.AppendEntity(oBRef)
            tm.AddNewlyCreatedDBObject(oBRef, True)


            'fill attributes
            Dim oBlkRec As BlockTableRecord
            ' A block reference made in code gets no attributes by itself, so each definition in
            ' the block record is copied into an attribute reference under the reference's
            ' transform.
            oBlkRec = oBRef.BlockTableRecord.GetObject(OpenMode.ForRead)

            For Each oBtrId As ObjectId In oBlkRec
                Dim oAttDef As AttributeDefinition
                If TypeOf oBtrId.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                    oAttDef = oBtrId.GetObject(OpenMode.ForRead)

                    Dim oAttRef As New AttributeReference
                    oAttRef.SetAttributeFromBlock(oAttDef, oBRef.BlockTransform)
                    oAttRef.Position = oAttDef.Position.TransformBy(oBRef.BlockTransform)

                    If oAttRef.Tag = "POINTNUMB" Then
                        ' The label is the row letter followed by the column number, for example
                        ' row 1, column 3 gives "B3".
                        oAttRef.TextString = oNode.cRow & oNode.lCol.ToString
                    ElseIf oAttRef.Tag = "DESIGNELEV" Then

                        ' -999 means the design surface has no elevation here, and the attribute
                        ' is left blank. Otherwise the value has two decimals and is put in
                        ' parentheses when chkDes is ticked: 12.3 gives "12.30", or "(12.30)".
                        If oNode.dTopz <> -999 Then
                            oAttRef.TextString = oNode.dTopz.ToString("0.00")
                            If chkDes.Checked Then

                                oAttRef.TextString = "(" & oAttRef.TextString & ")"

                            End If
                        Else
                            oAttRef.TextString = ""
                        End If

                    ElseIf oAttRef.Tag = "EXISTELEV" Then
                        ' The same rule applies with chkExist for the base surface elevation.
                        If oNode.dBotZ <> -999 Then
                            oAttRef.TextString = oNode.dBotZ.ToString("0.00")
                            If chkExist.Checked Then

                                oAttRef.TextString = "(" & oAttRef.TextString & ")"
                            End If
                        Else
                            oAttRef.TextString = ""
                        End If

                    ElseIf oAttRef.Tag = "DIFFERENCE" Then
                        ' The same rule applies with chkDiff for the volume surface value.
                        If oNode.dDiff <> -999 Then
                            oAttRef.TextString = oNode.dDiff.ToString("0.00")
                            If chkDiff.Checked Then
                                oAttRef.TextString = "(" & oAttRef.TextString & ")"
                            End If
                        Else
                            oAttRef.TextString = ""
                        End If
                    End If

                    ' The attribute joins the reference's collection and is registered with the
                    ' caller's transaction, so it is committed or dropped together with the block.
                    oBRef.AttributeCollection.AppendAttribute(oAttRef)
                    tm.AddNewlyCreatedDBObject(oAttRef, True)

                End If

            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Inserts one RDVCELLVOLUME reference at the centre of an existing cell, with the same
    ''' rotation, scale, layer and xdata as the node blocks. The fill and cut attributes get "F="
    ''' and "C=" before the two-decimal volume, so a fill of 3.5 reads "F=3.50". A -999 volume
    ''' prints as 0.00.
    ''' </summary>
    Private Sub InsertCellBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef oNode As tVolumeCell, ByRef bID As ObjectId, ByVal dAng As Double, ByVal clayer As String, ByRef _xdata As ResultBuffer)

        Try

            Dim oPo As Point3d
            If oNode.bExist Then
                'got it
                oPo = oNode.po
            Else
                Exit Sub
            End If

            Dim oBRef As BlockReference

            oBRef = New BlockReference(oPo, bID)
            oBRef.Rotation = dAng
            oBRef.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
            oBRef.Layer = clayer
            oBRef.XData = _xdata

            btr.AppendEntity(oBRef)
            tm.AddNewlyCreatedDBObject(oBRef, True)


            'fill attributes
            Dim oBlkRec As BlockTableRecord
            oBlkRec = oBRef.BlockTableRecord.GetObject(OpenMode.ForRead)

            For Each oBtrId As ObjectId In oBlkRec
                Dim oAttDef As AttributeDefinition
                If TypeOf oBtrId.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                    oAttDef = oBtrId.GetObject(OpenMode.ForRead)

                    Dim oAttRef As New AttributeReference
                    oAttRef.SetAttributeFromBlock(oAttDef, oBRef.BlockTransform)
                    oAttRef.Position = oAttDef.Position.TransformBy(oBRef.BlockTransform)

                    If oAttRef.Tag = "FILLVOLUME" Then
                        If oNode.dFill <> -999 Then
                            oAttRef.TextString = "F=" & oNode.dFill.ToString("0.00")
                        Else
                            oAttRef.TextString = "F=0.00"
                        End If

                    ElseIf oAttRef.Tag = "CUTVOLUME" Then
                        If oNode.dCut <> -999 Then
                            oAttRef.TextString = "C=" & oNode.dCut.ToString("0.00")
                        Else
                            oAttRef.TextString = "C=0.00"
                        End If

                    End If

                    oBRef.AttributeCollection.AppendAttribute(oAttRef)
                    tm.AddNewlyCreatedDBObject(oAttRef, True)

                End If

            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Erases each entity that carries RDVGRIDVOL xdata and whose stored surface name equals cName.
    ''' Annotation of other surfaces stays, since it shares the application name but not the name.
    ''' </summary>
    Private Sub DeleteByXData(ByRef cName As String)

        Try

            ' Create our selection filter
            Dim tvs(1) As TypedValue
            ' A type of "*" accepts any entity type; the application-name entry limits the
            ' selection to entities with RDVGRIDVOL xdata.
            tvs.SetValue(New TypedValue(DxfCode.Start, "*"), 0)
            tvs.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVGRIDVOL"), 1)
            Dim sf As New SelectionFilter((tvs))

            ' Get the selection set editor object
            Dim psr As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(sf)

            ' The status is not OK when nothing matches, and then there is nothing to erase.
            If psr.Status <> PromptStatus.OK Then Exit Sub

            ' Get the ObjectId array from the SelectionSet
            Dim ssobjs() As ObjectId = psr.Value.GetObjectIds()

            ' Start a new transaction
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Dim tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager = db.TransactionManager
            Using trans As Transaction = tm.StartTransaction

                For Each oid As ObjectId In ssobjs

                    Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity
                    ' The third argument lets already erased objects open as well.
                    ent = tm.GetObject(oid, OpenMode.ForWrite, True)

                    ' On entities drawn by DrawVolGrid, which carry only this application's xdata,
                    ' entry 0 is the application name and entry 1 the surface name written from
                    ' the shared buffer.
                    If ent.XData(1).value = cName Then

                        ent.Erase(True)
                    End If

                Next

                ' Commit the transaction
                trans.Commit()

            End Using

        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Uses Heron's formula twice: once on the plan side lengths for dArea, and once on the 3D
    ''' lengths using the node values as heights for d3DArea. For sides 3, 4 and 5, s = 6 and the
    ''' area is sqrt(6 x 3 x 2 x 1) = 6. The volume routines use only dArea.
    ''' </summary>
    Public Shared Sub CalcAreas(ByRef oItem As TINVolTriang)

        ' get volumes

        Dim d2DLineA As Double

        Dim dS As Double

        ' calculate 2D area
        d2DLineA = AcadUtilsFunctions.Dist2P(oItem.dx1, oItem.dy1, oItem.dx2, oItem.dy2)

        Dim d2DLineB As Double

        d2DLineB = AcadUtilsFunctions.Dist2P(oItem.dx2, oItem.dy2, oItem.dX3, oItem.dY3)

        Dim d2DLineC As Double

        d2DLineC = AcadUtilsFunctions.Dist2P(oItem.dX3, oItem.dY3, oItem.dx1, oItem.dy1)
        dS = (d2DLineA + d2DLineB + d2DLineC) * 0.5

        Dim dopp As Double

        ' For three points on a line the product is zero, and rounding can push it slightly below
        ' zero, where Math.Sqrt returns NaN.
        dopp = dS * (dS - d2DLineA) * (dS - d2DLineB) * (dS - d2DLineC)

        oItem.dArea = Math.Sqrt(dopp)

        Dim d3DLineA As Double

        d3DLineA = AcadUtilsFunctions.Dist3D(oItem.dx1, oItem.dy1, oItem.dZ1, oItem.dx2, oItem.dy2, oItem.dZ2)

        Dim d3DLineB As Double

        d3DLineB = AcadUtilsFunctions.Dist3D(oItem.dx2, oItem.dy2, oItem.dZ2, oItem.dX3, oItem.dY3, oItem.dZ3)

        Dim d3DLineC As Double

        d3DLineC = AcadUtilsFunctions.Dist3D(oItem.dX3, oItem.dY3, oItem.dZ3, oItem.dx1, oItem.dy1, oItem.dZ1)
        dS = (d3DLineA + d3DLineB + d3DLineC) * 0.5

        Dim dopp3D As Double

        dopp3D = dS * (dS - d3DLineA) * (dS - d3DLineB) * (dS - d3DLineC)

        oItem.d3DArea = Math.Sqrt(dopp3D)


    End Sub

    ''' <summary>
    ''' Finds which node values are below zero and fills oItem with cut and fill volumes, each
    ''' volume being plan area times mean height. Bit 1 is set for dZ1 &lt; 0, bit 2 for dZ2 &lt; 0
    ''' and bit 4 for dZ3 &lt; 0, so (-1, 2, 3) gives 1 and (-1, -2, 3) gives 3. Results go into
    ''' oItem; no return value is assigned.
    ''' </summary>
    Public Shared Function GetItemVolumes(ByRef oItem As TINVolTriang, ByRef oPar As TINVolRepParameters)

        On Error Resume Next

        oItem.iDeterminant = 0

        If oItem.dZ1 < 0 Then
            oItem.iDeterminant = oItem.iDeterminant + 1
        End If
        If oItem.dZ2 < 0 Then
            oItem.iDeterminant = oItem.iDeterminant + 2
        End If
        If oItem.dZ3 < 0 Then
            oItem.iDeterminant = oItem.iDeterminant + 4
        End If

        ' to avoid mistakes
        If oItem.iDeterminant = 1 And oItem.dZ2 = 0 And oItem.dZ3 = 0 Then oItem.iDeterminant = 7
        If oItem.iDeterminant = 2 And oItem.dZ1 = 0 And oItem.dZ3 = 0 Then oItem.iDeterminant = 7
        If oItem.iDeterminant = 4 And oItem.dZ1 = 0 And oItem.dZ2 = 0 Then oItem.iDeterminant = 7
        If oItem.iDeterminant = 3 And oItem.dZ3 = 0 Then oItem.iDeterminant = 7
        If oItem.iDeterminant = 6 And oItem.dZ1 = 0 Then oItem.iDeterminant = 7
        If oItem.iDeterminant = 5 And oItem.dZ2 = 0 Then oItem.iDeterminant = 7


        ' Cases 1, 2 and 4 have one negative node, and cases 3, 5 and 6 one non-negative node.
        ' Each passes the node whose sign differs from the other two, which CalcCutFill puts
        ' first; that is why cases 3 and 4 both pass 3.
        Select Case oItem.iDeterminant
            Case 0
                'all three nodes are filling
                oItem.dFillVol = oItem.dArea * ((oItem.dZ1 + oItem.dZ2 + oItem.dZ3) / 3)
                oItem.dFullArea = oItem.dArea
            Case 1
                ' only node1 is cuting, other nodes are filling
                CalcCutFill(oItem, 1)
            Case 2
                ' only node2 is cuting
                CalcCutFill(oItem, 2)
            Case 3
                ' node 3 filling, other cutting
                CalcCutFill(oItem, 3)
            Case 4
                ' only node3 cuting, other nodes filling
                CalcCutFill(oItem, 3)
            Case 5
                ' node 2 filling, other cutting
                CalcCutFill(oItem, 2)
            Case 6
                ' node 1 filling, other nodes cutting
                CalcCutFill(oItem, 1)
            Case 7
                ' all three nodes are cuting
                oItem.dCutVol = oItem.dArea * ((oItem.dZ1 + oItem.dZ2 + oItem.dZ3) / 3)
                oItem.dCutArea = oItem.dArea
        End Select

        ' Errors during the calculation are cleared here. Volumes already set stay, and the rest
        ' keep the zeros from TriClean.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Splits a triangle at the zero line, taking the node chosen by iInd, whose sign differs from
    ''' the other two, as the first. The other nodes follow in cyclic order, so the orientation is
    ''' kept. The zero point on each edge from the first node lies at side x abs(z1) / (abs(z1) +
    ''' abs(z_other)). The corner triangle and the remaining quadrilateral, split into two
    ''' triangles, get their own volumes.
    ''' </summary>
    Private Shared Sub CalcCutFill(ByRef oItem As TINVolTriang, ByRef iInd As Short)

        On Error Resume Next

        Dim oFirst(2) As Double
        Dim oSecond(2) As Double
        Dim oTrird(2) As Double
        Dim oFirstZCut(2) As Double
        Dim oSecondZCut(2) As Double


        Select Case iInd
            Case 1
                ' only node1 is cuting, other nodes are filling
                oFirst(0) = oItem.dx1
                oFirst(1) = oItem.dy1
                oFirst(2) = oItem.dZ1

                oSecond(0) = oItem.dx2
                oSecond(1) = oItem.dy2
                oSecond(2) = oItem.dZ2

                oTrird(0) = oItem.dX3
                oTrird(1) = oItem.dY3
                oTrird(2) = oItem.dZ3

            Case 2
                ' only node2 is cuting
                oFirst(0) = oItem.dx2
                oFirst(1) = oItem.dy2
                oFirst(2) = oItem.dZ2

                oSecond(0) = oItem.dX3
                oSecond(1) = oItem.dY3
                oSecond(2) = oItem.dZ3

                oTrird(0) = oItem.dx1
                oTrird(1) = oItem.dy1
                oTrird(2) = oItem.dZ1

            Case 3
                ' node 3 filling, other cutting
                oFirst(0) = oItem.dX3
                oFirst(1) = oItem.dY3
                oFirst(2) = oItem.dZ3

                oSecond(0) = oItem.dx1
                oSecond(1) = oItem.dy1
                oSecond(2) = oItem.dZ1

                oTrird(0) = oItem.dx2
                oTrird(1) = oItem.dy2
                oTrird(2) = oItem.dZ2
        End Select


        Dim dSide1 As Double                 'first side of triangle
        dSide1 = AcadUtilsFunctions.Dist2P(oFirst(0), oFirst(1), oSecond(0), oSecond(1))

        Dim dSide1large As Double           ' first side large because of cut
        Dim dSide2large As Double           ' second side large because of cut
        Dim dSide2 As Double                 'second side of triangle

        dSide2 = AcadUtilsFunctions.Dist2P(oFirst(0), oFirst(1), oTrird(0), oTrird(1))

        ' Each value is the height change per unit length along an edge whose ends lie on opposite
        ' sides of zero; dividing abs(z1) by it gives the distance to the zero point. For side 10,
        ' z1 = -2 and z2 = 3, the change is 5 / 10 = 0.5 and the zero point lies 2 / 0.5 = 4 from
        ' the first node.
        dSide1large = (Math.Abs(oFirst(2)) + Math.Abs(oSecond(2))) / dSide1
        dSide2large = (Math.Abs(oFirst(2)) + Math.Abs(oTrird(2))) / dSide2

        Dim dCutOff As Double
        Dim dCutOfffill As Double

        dCutOff = Math.Abs((oFirst(2))) / dSide1large
        dCutOfffill = Math.Abs((oFirst(2))) / dSide2large

        Dim dAng As Double
        dAng = d2DAngle(oFirst, oSecond)
        Err.Clear()
        Dim p1 As Object = Nothing
        ' Polar_Point steps from the first node along the edge angle by the crossing distance to
        ' give the zero point on that edge. If it fails, the split is abandoned and oItem keeps
        ' the zeros it was cleared to.
        p1 = Utility.Polar_Point(oFirst, (d2DAngle(oFirst, oSecond)), (dCutOff))
        If Err.Number <> 0 Then
            Err.Clear()
            Exit Sub
        End If

        Dim p2 As Object = Nothing
        p2 = Utility.Polar_Point(oFirst, (d2DAngle(oFirst, oTrird)), (dCutOfffill))
        If Err.Number <> 0 Then
            Err.Clear()
            Exit Sub
        End If

        oFirstZCut(0) = p1(0)
        oFirstZCut(1) = p1(1)
        ' Both crossing points lie at height zero, so they form the base of the corner wedge.
        oFirstZCut(2) = 0


        oSecondZCut(0) = p2(0)
        oSecondZCut(1) = p2(1)
        oSecondZCut(2) = 0


        Dim dAreaF1 As Double
        Dim dAreaF2 As Double
        Dim dAreaF3 As Double
        dAreaF1 = AcadUtilsFunctions.Dist2P(oFirst(0), oFirst(1), oFirstZCut(0), oFirstZCut(1))
        dAreaF2 = AcadUtilsFunctions.Dist2P(oFirstZCut(0), oFirstZCut(1), oSecondZCut(0), oSecondZCut(1))
        dAreaF3 = AcadUtilsFunctions.Dist2P(oSecondZCut(0), oSecondZCut(1), oFirst(0), oFirst(1))

        Dim sF As Double
        sF = (dAreaF1 + dAreaF2 + dAreaF3) * 0.5

        Dim dArea1 As Double
        ' Heron's formula gives the plan area of the corner triangle formed by the first node and
        ' the two crossing points.
        dArea1 = Math.Sqrt(sF * (sF - dAreaF1) * (sF - dAreaF2) * (sF - dAreaF3))

        Dim dVolTemp As Double
        ' The wedge volume is area x (z1 + 0 + 0) / 3, and its sign picks the branch below. For
        ' area 6 and z1 = -1.5 it is -3.
        dVolTemp = dArea1 * oFirst(2) / 3

        ' First node below zero: the corner wedge is the cut, and the quadrilateral from the
        ' crossings to the other two nodes is the fill.
        If dVolTemp < 0 Then

            Dim oT1 As TINVolTriang
            Dim oT2 As TINVolTriang

            oT1.dx1 = oFirstZCut(0)
            oT1.dy1 = oFirstZCut(1)
            oT1.dZ1 = 0
            oT1.dx2 = oSecondZCut(0)
            oT1.dy2 = oSecondZCut(1)
            oT1.dZ2 = 0
            oT1.dX3 = oSecond(0)
            oT1.dY3 = oSecond(1)
            oT1.dZ3 = oSecond(2)
            'eT area filling volume
            CalcAreas(oT1)
            ' First part of the quadrilateral, with heights 0, 0 and z2, so its volume is area x
            ' z2 / 3.
            oT1.dFillVol = oT1.dArea * (oSecond(2)) / 3

            oT2.dx1 = oSecondZCut(0)
            oT2.dy1 = oSecondZCut(1)
            oT2.dZ1 = 0
            oT2.dx2 = oSecond(0)
            oT2.dy2 = oSecond(1)
            oT2.dZ2 = oSecond(2)
            oT2.dX3 = oTrird(0)
            oT2.dY3 = oTrird(1)
            oT2.dZ3 = oTrird(2)
            'eT area filling volume
            CalcAreas(oT2)
            ' Second part: crossing 2, the second node and the third node, with heights 0, z2 and
            ' z3.
            oT2.dFillVol = oT2.dArea * (oSecond(2) + oTrird(2)) / 3

            oItem.dCutArea = dArea1
            oItem.dCutVol = dVolTemp
            oItem.dFullArea = oT1.dArea + oT2.dArea
            oItem.dFillVol = oT1.dFillVol + oT2.dFillVol


        Else
            ' estimation of calculation without cut

            Dim oT1 As TINVolTriang
            Dim oT2 As TINVolTriang

            oT1.dx1 = oFirstZCut(0)
            oT1.dy1 = oFirstZCut(1)
            oT1.dZ1 = 0
            oT1.dx2 = oSecondZCut(0)
            oT1.dy2 = oSecondZCut(1)
            oT1.dZ2 = 0
            oT1.dX3 = oSecond(0)
            oT1.dY3 = oSecond(1)
            oT1.dZ3 = oSecond(2)
            'eT area filling volume
            CalcAreas(oT1)
            oT1.dCutVol = oT1.dArea * (oSecond(2)) / 3

            oT2.dx1 = oSecondZCut(0)
            oT2.dy1 = oSecondZCut(1)
            oT2.dZ1 = 0
            oT2.dx2 = oSecond(0)
            oT2.dy2 = oSecond(1)
            oT2.dZ2 = oSecond(2)
            oT2.dX3 = oTrird(0)
            oT2.dY3 = oTrird(1)
            oT2.dZ3 = oTrird(2)
            'eT area filling volume
            CalcAreas(oT2)
            oT2.dFillVol = oT2.dArea * (oSecond(2) + oTrird(2)) / 3
            ''eT area filling volume
            CalcAreas(oT2)
            oT2.dCutVol = oT2.dArea * (oSecond(2) + oTrird(2)) / 3


            oItem.dFullArea = dArea1
            oItem.dFillVol = dVolTemp
            oItem.dCutArea = oT1.dArea + oT2.dArea
            ' The cut is the sum of the two quadrilateral parts, each at or below zero because the
            ' second and third nodes lie below zero here.
            oItem.dCutVol = oT1.dCutVol + oT2.dCutVol

        End If

    End Sub

    ''' <summary>
    ''' Draws a straight 2D polyline through pocol on clayer with the shared xdata, inside the
    ''' caller's transaction; an empty collection draws nothing.
    ''' </summary>
    Private Sub DrawPline(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef pocol As Point3dCollection, ByVal clayer As String, ByRef _xdata As ResultBuffer)

        Try

            If pocol.Count > 0 Then

                Dim nPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline2d(Poly2dType.SimplePoly,
                              pocol, 0, False, 0, 0, Nothing)
                nPoly.Layer = clayer
                nPoly.XData = _xdata
                btr.AppendEntity(nPoly)
                tm.AddNewlyCreatedDBObject(nPoly, True)

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Puts a RDVGRIDANNOT bubble with text cVal at each end of a row line, both rotated by dAng.
    ''' The start bubble goes 11 scale units back along dAng + pi and the end bubble 11 units on
    ''' along dAng. With g_Scale 1 and dAng 0, a line from (0, 0) to (50, 0) gets bubbles at (-11,
    ''' 0) and (61, 0).
    ''' </summary>
    Private Sub InsertLineBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef pocol As Point3dCollection, ByRef bID As ObjectId, ByVal dAng As Double, ByVal cVal As String, ByVal clayer As String, ByRef _xdata As ResultBuffer)

        Try

            If pocol.Count > 0 Then

                'begin
                Dim oPo As Point3d = pocol(0)
                Dim oPonew As Point3d = Utility.Polar_Point(oPo, (dAng + (Math.PI)), 11 * Civil3DApp.g_Scale)
                pocol(0) = oPo
                oPo = oPonew


                Dim oBRef As BlockReference

                oBRef = New BlockReference(oPo, bID)
                oBRef.Rotation = dAng
                oBRef.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                oBRef.Layer = clayer
                oBRef.XData = _xdata

                btr.AppendEntity(oBRef)
                tm.AddNewlyCreatedDBObject(oBRef, True)


                'fill attributes
                Dim oBlkRec As BlockTableRecord
                oBlkRec = oBRef.BlockTableRecord.GetObject(OpenMode.ForRead)

                Dim oBtrId As ObjectId
                For Each oBtrId In oBlkRec
                    Dim oAttDef As AttributeDefinition
                    If TypeOf oBtrId.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        oAttDef = oBtrId.GetObject(OpenMode.ForRead)

                        Dim oAttRef As New AttributeReference
                        oAttRef.SetAttributeFromBlock(oAttDef, oBRef.BlockTransform)
                        oAttRef.Position = oAttDef.Position.TransformBy(oBRef.BlockTransform)

                        If oAttRef.Tag = "GRIDANNOT" Then
                            oAttRef.TextString = cVal
                        End If

                        oBRef.AttributeCollection.AppendAttribute(oAttRef)
                        tm.AddNewlyCreatedDBObject(oAttRef, True)

                    End If

                Next
                'end
                oPo = pocol(pocol.Count - 1)
                ' The end bubble uses the last point of the line and steps forward along the grid
                ' direction.
                oPonew = Utility.Polar_Point(oPo, (dAng), 11 * Civil3DApp.g_Scale)
                pocol(pocol.Count - 1) = oPo
                oPo = oPonew

                oBRef = New BlockReference(oPo, bID)
                oBRef.Rotation = dAng
                oBRef.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                oBRef.Layer = clayer
                oBRef.XData = _xdata

                btr.AppendEntity(oBRef)
                tm.AddNewlyCreatedDBObject(oBRef, True)


                'fill attributes
                oBlkRec = oBRef.BlockTableRecord.GetObject(OpenMode.ForRead)

                For Each oBtrId In oBlkRec
                    Dim oAttDef As AttributeDefinition
                    If TypeOf oBtrId.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        oAttDef = oBtrId.GetObject(OpenMode.ForRead)

                        Dim oAttRef As New AttributeReference
                        oAttRef.SetAttributeFromBlock(oAttDef, oBRef.BlockTransform)
                        oAttRef.Position = oAttDef.Position.TransformBy(oBRef.BlockTransform)

                        If oAttRef.Tag = "GRIDANNOT" Then
                            oAttRef.TextString = cVal
                        End If

                        oBRef.AttributeCollection.AppendAttribute(oAttRef)
                        tm.AddNewlyCreatedDBObject(oAttRef, True)

                    End If

                Next


            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try


    End Sub
    ''' <summary>
    ''' Column version of the bubbles. Column lines run at right angles to dAng, so the bubbles go 6
    ''' scale units before the first node along dAng + 1.5 pi and after the last along dAng + 0.5
    ''' pi. With dAng 0 and g_Scale 1, a column from (10, 0) to (10, 40) gets bubbles at (10, -6)
    ''' and (10, 46).
    ''' </summary>
    Private Sub InsertLineBlock(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef pocol As Point3dCollection, ByRef bID As ObjectId, ByVal dAng As Double, ByVal iVal As Integer, ByVal clayer As String, ByRef _xdata As ResultBuffer)

        Try

            If pocol.Count > 0 Then

                'begin
                Dim oPo As Point3d = pocol(0)
                Dim oPonew As Point3d = Utility.Polar_Point(oPo, (dAng + (Math.PI * 1.5)), 6 * Civil3DApp.g_Scale)
                pocol(0) = oPo
                oPo = oPonew

                Dim oBRef As BlockReference

                oBRef = New BlockReference(oPo, bID)
                oBRef.Rotation = dAng
                oBRef.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                oBRef.Layer = clayer
                oBRef.XData = _xdata

                btr.AppendEntity(oBRef)
                tm.AddNewlyCreatedDBObject(oBRef, True)


                'fill attributes
                Dim oBlkRec As BlockTableRecord
                oBlkRec = oBRef.BlockTableRecord.GetObject(OpenMode.ForRead)

                Dim oBtrId As ObjectId
                For Each oBtrId In oBlkRec
                    Dim oAttDef As AttributeDefinition
                    If TypeOf oBtrId.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        oAttDef = oBtrId.GetObject(OpenMode.ForRead)

                        Dim oAttRef As New AttributeReference
                        oAttRef.SetAttributeFromBlock(oAttDef, oBRef.BlockTransform)
                        oAttRef.Position = oAttDef.Position.TransformBy(oBRef.BlockTransform)

                        If oAttRef.Tag = "GRIDANNOT" Then
                            ' The column number is written as plain integer text, e.g. 0 to lCols.
                            oAttRef.TextString = iVal.ToString
                        End If

                        oBRef.AttributeCollection.AppendAttribute(oAttRef)
                        tm.AddNewlyCreatedDBObject(oAttRef, True)

                    End If

                Next
                'end
                oPo = pocol(pocol.Count - 1)
                oPonew = Utility.Polar_Point(oPo, (dAng + (Math.PI * 0.5)), 6 * Civil3DApp.g_Scale)
                pocol(pocol.Count - 1) = oPo
                oPo = oPonew

                oBRef = New BlockReference(oPo, bID)
                oBRef.Rotation = dAng
                oBRef.ScaleFactors = New Scale3d(Civil3DApp.g_Scale, Civil3DApp.g_Scale, Civil3DApp.g_Scale)
                oBRef.Layer = clayer
                oBRef.XData = _xdata

                btr.AppendEntity(oBRef)
                tm.AddNewlyCreatedDBObject(oBRef, True)


                'fill attributes
                oBlkRec = oBRef.BlockTableRecord.GetObject(OpenMode.ForRead)

                For Each oBtrId In oBlkRec
                    Dim oAttDef As AttributeDefinition
                    If TypeOf oBtrId.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                        oAttDef = oBtrId.GetObject(OpenMode.ForRead)

                        Dim oAttRef As New AttributeReference
                        oAttRef.SetAttributeFromBlock(oAttDef, oBRef.BlockTransform)
                        oAttRef.Position = oAttDef.Position.TransformBy(oBRef.BlockTransform)

                        If oAttRef.Tag = "GRIDANNOT" Then
                            oAttRef.TextString = iVal.ToString
                        End If

                        oBRef.AttributeCollection.AppendAttribute(oAttRef)
                        tm.AddNewlyCreatedDBObject(oAttRef, True)

                    End If

                Next


            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Gives the direction from dp1 to dp2 as returned by Utility.AngleFromXAxis; CalcCutFill
    ''' passes it to Polar_Point to walk along a triangle edge.
    ''' </summary>
    Private Shared Function d2DAngle(ByRef dp1() As Double, ByRef dp2() As Double) As Double

        d2DAngle = Utility.AngleFromXAxis(dp1, dp2)

    End Function

#End Region


    ''' <summary>
    ''' Builds the node table with a title row, a header row and one row per existing node: row
    ''' letter, column, easting, northing, existing, design and difference, with -999 values left
    ''' blank. It returns the table's width, or 0 when the table is not added, so DrawVolGrid can
    ''' place the cell table beside it.
    ''' </summary>
    Private Function DrawNodesTable(ByVal cSurfName As String, ByRef NodeList(,) As tGridNode,
                                    ByRef oPoint As Point3d, ByVal dScale As Double, ByRef _xdata As ResultBuffer) As Double

        Dim dWidth As Double = 0

        'compute the amount of rows

        Dim lUpNodeNum As Integer = 0         ' number of nodes on up
        Dim lRightNodeNum As Integer = 0         'number of nodes on right



        Try
            ' For NodeList the upper bounds are lRows + 1 and lCols + 1; the loops below stop one
            ' short of them, at lRows and lCols.
            lUpNodeNum = UBound(NodeList, 1)
            lRightNodeNum = UBound(NodeList, 2)
        Catch ex As ArgumentException

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        Dim iMainI As Integer = 0
        Dim iColumnsNum As Integer = 6

        ' Both upper bounds at zero leave nothing to list, so no table is made and the width is 0.
        If (lUpNodeNum + lRightNodeNum) = 0 Then
            Return dWidth
        End If


        For i As Integer = 0 To lUpNodeNum - 1
            For j As Integer = 0 To lRightNodeNum - 1
                If NodeList(i, j).bExist Then
                    iMainI += 1
                End If
            Next
        Next

        ' Two extra rows hold the title and the headers; 12 existing nodes give a table of 14 rows
        ' and 7 columns.
        iMainI += 2

        'create table
        Dim oTable As New Autodesk.AutoCAD.DatabaseServices.Table
        oTable.Position = oPoint
        oTable.TableStyle = acd.db.Tablestyle
        oTable.SetSize((iMainI), (iColumnsNum + 1))
        oTable.SetRowHeight(3.8 * dScale)
        oTable.SetColumnWidth(20 * dScale)
        oTable.XData = _xdata

        oTable.Cells(0, 0).TextHeight = 3 * dScale  '3
        oTable.Cells(0, 0).TextString = "GRID POINTS TABLE: Volume Surface - " & cSurfName
        oTable.Cells(0, 0).Alignment = CellAlignment.MiddleCenter
        CellMargin(oTable.Cells(0, 0), dScale * 2, dScale * 1)

        oTable.Cells(1, 0).TextHeight = 2 * dScale '2
        oTable.Cells(1, 0).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 0).TextString = "ROW"
        oTable.Cells(1, 1).TextHeight = 2 * dScale '2
        oTable.Cells(1, 1).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 1).TextString = "COLUMN"
        oTable.Cells(1, 2).TextHeight = 2 * dScale '2
        oTable.Cells(1, 2).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 2).TextString = "EASTING"
        oTable.Cells(1, 3).TextHeight = 2 * dScale '2
        oTable.Cells(1, 3).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 3).TextString = "NORTHING"
        oTable.Cells(1, 4).TextHeight = 2 * dScale '2
        oTable.Cells(1, 4).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 4).TextString = "EXISTING"
        oTable.Cells(1, 5).TextHeight = 2 * dScale '2
        oTable.Cells(1, 5).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 5).TextString = "DESIGN"
        oTable.Cells(1, 6).TextHeight = 2 * dScale '2
        oTable.Cells(1, 6).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 6).TextString = "DIFF"


        CellMargin(oTable.Cells(1, 0), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 1), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 2), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 3), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 4), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 5), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 6), dScale * 1.5, dScale * 1)

        'start filling ========================================================================================
        Dim iRowNum As Integer = 1

        For i As Integer = 0 To lUpNodeNum - 1
            For j As Integer = 0 To lRightNodeNum - 1
                If NodeList(i, j).bExist Then

                    ' iRowNum starts at the header row, so the first node lands in row 2, and the
                    ' row count stays equal to the number of existing nodes plus two.
                    iRowNum += 1

                    oTable.Cells(iRowNum, 0).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 0).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 0).TextString = NodeList(i, j).cRow

                    oTable.Cells(iRowNum, 1).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 1).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 1).TextString = NodeList(i, j).lCol.ToString

                    oTable.Cells(iRowNum, 2).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 2).Alignment = CellAlignment.MiddleCenter
                    ' Easting and northing are the node's world X and Y after DoCell's rotation.
                    oTable.Cells(iRowNum, 2).TextString = NodeList(i, j).po.X.ToString("0.00")

                    oTable.Cells(iRowNum, 3).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 3).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 3).TextString = NodeList(i, j).po.Y.ToString("0.00")

                    oTable.Cells(iRowNum, 4).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 4).Alignment = CellAlignment.MiddleCenter
                    If NodeList(i, j).dBotZ <> -999 Then
                        oTable.Cells(iRowNum, 4).TextString = NodeList(i, j).dBotZ.ToString("0.00")
                    Else
                        oTable.Cells(iRowNum, 4).TextString = ""
                    End If

                    oTable.Cells(iRowNum, 5).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 5).Alignment = CellAlignment.MiddleCenter
                    If NodeList(i, j).dTopz <> -999 Then
                        oTable.Cells(iRowNum, 5).TextString = NodeList(i, j).dTopz.ToString("0.00")
                    Else
                        oTable.Cells(iRowNum, 5).TextString = ""
                    End If

                    oTable.Cells(iRowNum, 6).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 6).Alignment = CellAlignment.MiddleCenter
                    If NodeList(i, j).dDiff <> -999 Then
                        oTable.Cells(iRowNum, 6).TextString = NodeList(i, j).dDiff.ToString("0.00")
                    Else
                        oTable.Cells(iRowNum, 6).TextString = ""
                    End If

                    CellMargin(oTable.Cells(iRowNum, 0), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 1), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 2), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 3), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 4), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 5), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 6), dScale * 1, dScale * 1)

                End If
            Next
        Next

        'formating

        'To enforce the layout of the table, call GenerateLayout.
        oTable.GenerateLayout()

        Dim tm As Transaction = Nothing
        Dim bTransStarted As Boolean = False
        ' The Using disposes tm and the Commit runs only when bTransStarted is true; otherwise tm
        ' is left open for its owner.
        acd.GetTransaction(tm, bTransStarted)
        Try
            Using If(bTransStarted, tm, Nothing)
                ' Get block table
                Dim btbl As BlockTable = tm.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                ' Get model record
                Using btrModel As BlockTableRecord = tm.GetObject(btbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    'add table to drawing
                    btrModel.AppendEntity(oTable)
                    tm.AddNewlyCreatedDBObject(oTable, True)

                    ' The width is read from the table's extents after it is added and laid out;
                    ' if an AutoCAD error occurs first, 0 is returned.
                    dWidth = oTable.GeometricExtents.MaxPoint.X - oTable.GeometricExtents.MinPoint.X

                End Using
                If bTransStarted Then tm.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        Return dWidth

    End Function

    ''' <summary>
    ''' Sets the top and bottom margins to dVert and the left, right and horizontal margins to dHor.
    ''' </summary>
    Private Sub CellMargin(ByRef oCell As Cell, ByVal dVert As Double, ByVal dHor As Double)

        oCell.Borders.Horizontal.Margin = dHor
        oCell.Borders.Top.Margin = dVert
        oCell.Borders.Bottom.Margin = dVert
        oCell.Borders.Left.Margin = dHor
        oCell.Borders.Right.Margin = dHor

    End Sub

    ''' <summary>
    ''' Builds the cell table with a title, a merged group row, a header row and one row per
    ''' existing cell. Each cell row shows the row letter, the column, the cell's cut and fill, and
    ''' the running cut and fill totals up to that row. It returns the table's width as
    ''' DrawNodesTable does.
    ''' </summary>
    Private Function DrawGridTable(ByVal cSurfName As String, ByRef CellList(,) As tVolumeCell,
                                    ByRef oPoint As Point3d, ByVal dScale As Double, ByRef _xdata As ResultBuffer) As Double

        Dim dWidth As Double = 0

        'compute the amount of rows

        Dim lUpNodeNum As Integer = 0         ' number of nodes on up
        Dim lRightNodeNum As Integer = 0         'number of nodes on right


        Try
            ' For CellList the upper bounds are lRows and lCols, and the loops stop one short, at
            ' the last real cell.
            lUpNodeNum = UBound(CellList, 1)
            lRightNodeNum = UBound(CellList, 2)
        Catch ex As ArgumentException

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        Dim iMainI As Integer = 0
        Dim iColumnsNum As Integer = 5

        If (lUpNodeNum + lRightNodeNum) = 0 Then
            Return dWidth
        End If


        For i As Integer = 0 To lUpNodeNum - 1
            For j As Integer = 0 To lRightNodeNum - 1
                If CellList(i, j).bExist Then
                    iMainI += 1
                End If
            Next
        Next

        ' Three extra rows hold the title, the group headings and the column headings.
        iMainI += 3

        'create table
        Dim oTable As New Autodesk.AutoCAD.DatabaseServices.Table
        oTable.Position = oPoint
        oTable.TableStyle = acd.db.Tablestyle
        oTable.SetSize((iMainI), (iColumnsNum + 1))
        oTable.SetRowHeight(3.8 * dScale)
        oTable.SetColumnWidth(25 * dScale)
        oTable.XData = _xdata

        oTable.Cells(0, 0).TextHeight = 3 * dScale  '3
        oTable.Cells(0, 0).TextString = "GRID CELLS TABLE: Volume Surface - " & cSurfName
        oTable.Cells(0, 0).Alignment = CellAlignment.MiddleCenter
        CellMargin(oTable.Cells(0, 0), dScale * 3, dScale * 1)


        ' merge  row 1
        Dim oRangeTable0, oRangeTable1, oRangeTable2 As Autodesk.AutoCAD.DatabaseServices.CellRange
        ' Row 1 is merged in pairs: columns 0 and 1 for the cell id, 2 and 3 for the cell's own
        ' volumes, 4 and 5 for the running totals. The text is then set on the first cell of each
        ' merged range.
        oRangeTable0 = Autodesk.AutoCAD.DatabaseServices.CellRange.Create(oTable, 1, 0, 1, 1)
        oTable.MergeCells(oRangeTable0)
        oRangeTable1 = Autodesk.AutoCAD.DatabaseServices.CellRange.Create(oTable, 1, 2, 1, 3)
        oTable.MergeCells(oRangeTable1)
        oRangeTable2 = Autodesk.AutoCAD.DatabaseServices.CellRange.Create(oTable, 1, 4, 1, 5)
        oTable.MergeCells(oRangeTable2)

        oTable.Cells(1, 0).TextHeight = 2 * dScale '2
        oTable.Cells(1, 0).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 0).TextString = "-CELL ID-"
        oTable.Cells(1, 2).TextHeight = 2 * dScale '2
        oTable.Cells(1, 2).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 2).TextString = "-INTERMEDIATE  VOLUMES-"
        oTable.Cells(1, 4).TextHeight = 2 * dScale '2
        oTable.Cells(1, 4).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(1, 4).TextString = "--ACCUMULATIVE VOLUMES--"

        CellMargin(oTable.Cells(1, 0), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 2), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(1, 4), dScale * 1.5, dScale * 1)

        'end row1

        'merge rows
        oTable.Cells(2, 0).TextHeight = 2 * dScale '2
        oTable.Cells(2, 0).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(2, 0).TextString = "ROW"
        oTable.Cells(2, 1).TextHeight = 2 * dScale '2
        oTable.Cells(2, 1).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(2, 1).TextString = "COLUMN"
        oTable.Cells(2, 2).TextHeight = 2 * dScale '2
        oTable.Cells(2, 2).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(2, 2).TextString = "---CUT---"
        oTable.Cells(2, 3).TextHeight = 2 * dScale '2
        oTable.Cells(2, 3).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(2, 3).TextString = "---FILL---"
        oTable.Cells(2, 4).TextHeight = 2 * dScale '2
        oTable.Cells(2, 4).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(2, 4).TextString = "---CUT---"
        oTable.Cells(2, 5).TextHeight = 2 * dScale '2
        oTable.Cells(2, 5).Alignment = CellAlignment.MiddleCenter
        oTable.Cells(2, 5).TextString = "---FILL---"


        CellMargin(oTable.Cells(2, 0), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(2, 1), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(2, 2), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(2, 3), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(2, 4), dScale * 1.5, dScale * 1)
        CellMargin(oTable.Cells(2, 5), dScale * 1.5, dScale * 1)


        'start filling ========================================================================================
        Dim iRowNum As Integer = 2

        Dim dCutTotal As Double = 0
        Dim dFillTotal As Double = 0

        For i As Integer = 0 To lUpNodeNum - 1
            For j As Integer = 0 To lRightNodeNum - 1
                If CellList(i, j).bExist Then

                    iRowNum += 1

                    ' Totals build up in table order, row by row and left to right: cuts of 2.5
                    ' and then 1.0 show 2.5 and then 3.5 under the accumulative CUT. The last row
                    ' therefore holds the totals over all existing cells.
                    dCutTotal += CellList(i, j).dCut
                    dFillTotal += CellList(i, j).dFill

                    CellMargin(oTable.Cells(iRowNum, 0), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 1), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 2), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 3), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 4), dScale * 1, dScale * 1)
                    CellMargin(oTable.Cells(iRowNum, 5), dScale * 1, dScale * 1)

                    oTable.Cells(iRowNum, 0).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 0).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 0).TextString = CellList(i, j).cRow

                    oTable.Cells(iRowNum, 1).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 1).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 1).TextString = CellList(i, j).lCol.ToString

                    oTable.Cells(iRowNum, 2).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 2).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 2).TextString = CellList(i, j).dCut.ToString("0.00")


                    oTable.Cells(iRowNum, 3).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 3).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 3).TextString = CellList(i, j).dFill.ToString("0.00")


                    oTable.Cells(iRowNum, 4).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 4).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 4).TextString = dCutTotal.ToString("0.00")

                    oTable.Cells(iRowNum, 5).TextHeight = 1.9 * dScale
                    oTable.Cells(iRowNum, 5).Alignment = CellAlignment.MiddleCenter
                    oTable.Cells(iRowNum, 5).TextString = dFillTotal.ToString("0.00")

                End If
            Next
        Next

        'formating

        'To enforce the layout of the table, call GenerateLayout.
        oTable.GenerateLayout()

        Dim tm As Transaction = Nothing
        Dim bTransStarted As Boolean = False
        ' Transaction handling and width measurement follow the same rules as in DrawNodesTable.
        acd.GetTransaction(tm, bTransStarted)
        Try
            Using If(bTransStarted, tm, Nothing)
                ' Get block table
                Dim btbl As BlockTable = tm.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                ' Get model record
                Using btrModel As BlockTableRecord = tm.GetObject(btbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    'add table to drawing
                    btrModel.AppendEntity(oTable)
                    tm.AddNewlyCreatedDBObject(oTable, True)

                    dWidth = oTable.GeometricExtents.MaxPoint.X - oTable.GeometricExtents.MinPoint.X

                End Using
                If bTransStarted Then tm.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        Return dWidth

    End Function

End Class
