' Draws a coordinate frame around a paper-space viewport: an outer rectangle offset from the
' viewport edge, grid lines at round model coordinates clipped to the viewport, ticks with split
' coordinate labels where each grid line meets the frame, and optional cross markers and a north
' arrow. PaperSpaceCoordGrid is the entry point; it first erases what an earlier run drew for the
' same viewport, found through the RDVVPGRID extended data that every new entity carries. It then
' maps the viewport outline into model space with ps2ms, draws the frame, and passes the model
' outline to ModelSpaceCoordGrid. ModelSpaceCoordGrid walks interval multiples in model
' coordinates and maps each clipped line back to paper with ms2ps. The fields vpXmin to vpYmax,
' FrameSize, _xdata and OutPline are set by PaperSpaceCoordGrid and CreateOuterLIne and read
' later, so those steps must run in that order.
Imports System.Collections.Generic
Imports System.Linq

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class clsViewPortCoordsFrame
    ''' <summary>
    ''' Viewport to frame; PaperSpaceCoordGrid does nothing while it is Nothing. Its handle string
    ''' is the key in the extended data that ties the drawn entities to this viewport.
    ''' </summary>
    Public oVp As Autodesk.AutoCAD.DatabaseServices.Viewport = Nothing
    ''' <summary>
    ''' Set by the caller as a paper spacing and replaced in place by the model spacing when
    ''' PaperSpaceCoordGrid runs.
    ''' </summary>
    Public dInterval As Double = 100.0   ' milimeter in grid layout space
    ''' <summary>
    ''' When False the grid lines are still computed and used for labels and marker crossings, but
    ''' they are not added to the drawing.
    ''' </summary>
    Public bDrawLines As Boolean = False
    ''' <summary>
    ''' Places a VPCGRID cross at every crossing of a horizontal and a vertical grid line.
    ''' </summary>
    Public bDrawSymbols As Boolean = False
    ''' <summary>
    ''' Places one VPCNORTH block near the top-right corner of the viewport.
    ''' </summary>
    Public bDrawNortz As Boolean = False
    ''' <summary>
    ''' Label height in paper units; PaperSpaceCoordGrid also sets FrameSize to five times this
    ''' value, and the labels sit a quarter of it away from their tick line.
    ''' </summary>
    Public dTextSize As Double = 2.0
    ''' <summary>
    ''' Paper-space extents of the viewport, stored by PaperSpaceCoordGrid and read by
    ''' CreateOuterLIne and by the north arrow placement.
    ''' </summary>
    Private vpXmin As Double
    Private vpYmin As Double
    Private vpXMax As Double
    Private vpYmax As Double
    ''' <summary>
    ''' Gap between the viewport edge and the outer frame; it is overwritten from dTextSize before
    ''' use, so the 10 here holds only until the first run.
    ''' </summary>
    Private FrameSize As Double = 10.0
    '' set the layer to do the stuff on
    Private cGridLayer As String = "1203"
    Private cFrameLayer As String = "1203"
    Private cCoordLayer As String = "1203"
    ''' <summary>
    ''' Outer frame made by CreateOuterLIne; AnnotateStartEndOfLine intersects its ticks with it, so
    ''' it must exist before any labels are made.
    ''' </summary>
    Private OutPline As Polyline2d = Nothing
    ''' <summary>
    ''' Extended data given to every created entity: the RDVVPGRID application name, then the
    ''' viewport handle that DeleteByXData compares on later runs.
    ''' </summary>
    Private _xdata As New ResultBuffer()

    ''' <summary>
    ''' Erases every entity whose RDVVPGRID extended data holds the given viewport handle, so
    ''' rerunning for one viewport replaces its entities and leaves frames drawn for other viewports
    ''' in place.
    ''' </summary>
    Private Sub DeleteByXData(ByRef cHandle As String)
        ' Exceptions are caught below without being reported, and the caller goes on to draw in
        ' either case.
        Try

            Dim xtypedarray(1) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            ' Any entity type, narrowed to those that carry extended data registered under
            ' RDVVPGRID.
            xtypedarray(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "*")
            xtypedarray(1) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "RDVVPGRID")
            Dim acSlctrfilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(xtypedarray)
            Dim SSPrompt As PromptSelectionResult

            SSPrompt = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(acSlctrfilter)
            ' No match means there is nothing to delete.
            If SSPrompt.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            Dim ss As SelectionSet = SSPrompt.Value

            Dim aidArray As ObjectId() = ss.GetObjectIds()
            Dim tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager

            Using acTrans As Transaction = tm.StartTransaction()
                Dim ent As Entity
                For Each aid As ObjectId In aidArray
                    ent = tm.GetObject(aid, OpenMode.ForWrite, True)
                    ' Item 0 is the application name and item 1 the handle string added in
                    ' PaperSpaceCoordGrid, so only this viewport's entities match.
                    If ent.XData.AsArray(1).Value = cHandle Then
                        ent.Erase(True)
                    End If
                Next
                'Commit the changes
                acTrans.Commit()
            End Using


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole frame for oVp: deletes the previous one, registers the application name,
    ''' rebuilds _xdata, ensures the layers, then draws the frame and grid in one transaction.
    ''' </summary>
    Public Sub PaperSpaceCoordGrid()
        If oVp Is Nothing Then
            Exit Sub
        End If

        ' Deletion commits in its own transaction before the drawing transaction starts, so the
        ' old entities are gone before new ones with the same tag are added.
        DeleteByXData(oVp.Handle.ToString)
        AcadUtilsFunctions.WriteRegApp("RDVVPGRID")
        ' A fresh buffer on each run, so the handle in it always matches the current viewport.
        _xdata = New ResultBuffer()
        _xdata.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVVPGRID"))
        _xdata.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oVp.Handle.ToString))


        ' get the localised layer for paperSpace coord frame
        FrameSize = dTextSize * 5
        ' All three layer names hold the same value, so these calls ensure a single layer with
        ' colour 7.
        AcadUtilsFunctions.CreateLayer(cFrameLayer, 7, False)
        AcadUtilsFunctions.CreateLayer(cGridLayer, 7, False)
        AcadUtilsFunctions.CreateLayer(cCoordLayer, 7, False)

        ' Converts paper spacing to model units; e.g. 100 at a CustomScale of 0.002 becomes 50000.
        ' The field is overwritten, so each call divides whatever value it holds at that moment.
        dInterval = dInterval / oVp.CustomScale


        Using acTrans As Transaction = acd.tm().StartTransaction()

            Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
            acBlkTbl = acTrans.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
            Using acBlkTblRec

                ' The viewport's extents are paper coordinates; the four corners built from them
                ' form its rectangle.
                Dim lowerLeft As Point3d = oVp.GeometricExtents.MinPoint
                Dim upperRight As Point3d = oVp.GeometricExtents.MaxPoint
                Dim lowerRight As New Point3d(upperRight.X, lowerLeft.Y, 0)
                Dim upperLeft As New Point3d(lowerLeft.X, upperRight.Y, 0)


                ' set the globals for outline creation
                vpXmin = lowerLeft.X
                vpXMax = upperRight.X
                vpYmin = lowerLeft.Y
                vpYmax = upperRight.Y

                ' Corners mapped into model space with ps2ms, so with a twisted view the outline
                ' becomes a rotated rectangle in model coordinates.
                Dim v2dPoints As New Point3dCollection()

                v2dPoints.Add(lowerLeft.TransformBy(ps2ms(oVp)))
                v2dPoints.Add(lowerRight.TransformBy(ps2ms(oVp)))
                v2dPoints.Add(upperRight.TransformBy(ps2ms(oVp)))
                v2dPoints.Add(upperLeft.TransformBy(ps2ms(oVp)))
                ' Closed outline used only as the clipping boundary for the grid; it is appended
                ' to model space and erased again before the commit, so it does not remain in the
                ' drawing.
                Dim modelPline As New Polyline2d(Poly2dType.SimplePoly, v2dPoints, 0, True, 0, 0, Nothing)
                acBlkTblRec.AppendEntity(modelPline)
                acTrans.AddNewlyCreatedDBObject(modelPline, True)

                ' The frame must exist before the grid, because the labels intersect their ticks
                ' with OutPline.
                CreateOuterLIne(acTrans)

                ' The Boolean result is not checked; False only means that no vertical grid line
                ' fits, and the frame stays.
                ModelSpaceCoordGrid(acTrans, modelPline)

                modelPline.Erase()

            End Using

            acTrans.Commit()

        End Using

    End Sub


    ''' <summary>
    ''' Adds a closed rectangle to paper space, FrameSize outside the viewport extents on every
    ''' side; e.g. extents 0..200 by 0..100 with FrameSize 10 give corners (-10,-10) and (210,110).
    ''' </summary>
    Private Sub CreateOuterLIne(ByRef tm As Transaction)
        Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
        acBlkTbl = tm.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        Dim acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
        acBlkTblRec = tm.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.PaperSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
        Using acBlkTblRec

            Dim v2dPoints As New Point3dCollection()

            v2dPoints.Add(New Point3d(vpXmin - FrameSize, vpYmin - FrameSize, 0))
            v2dPoints.Add(New Point3d(vpXMax + FrameSize, vpYmin - FrameSize, 0))
            v2dPoints.Add(New Point3d(vpXMax + FrameSize, vpYmax + FrameSize, 0))
            v2dPoints.Add(New Point3d(vpXmin - FrameSize, vpYmax + FrameSize, 0))

            Dim acPline As New Polyline2d(Poly2dType.SimplePoly, v2dPoints, 0, True, 0, 0, Nothing)

            acPline.Layer = cFrameLayer
            acPline.XData = _xdata

            acBlkTblRec.AppendEntity(acPline)
            tm.AddNewlyCreatedDBObject(acPline, True)
            ' Kept for AnnotateStartEndOfLine, which clips its ticks against this frame.
            OutPline = acPline
        End Using
    End Sub

    ''' <summary>
    ''' Walks the multiples of dInterval across the model extents of lwp, clips each grid line to
    ''' lwp and maps it to paper, then draws labels and, by flag, lines, markers and the north arrow
    ''' there. Returns False when even the first vertical line lies beyond the right extent.
    ''' </summary>
    Private Function ModelSpaceCoordGrid(ByRef tm As Transaction, ByRef lwp As Polyline2d) As Boolean


        ' now do all the transaction stuff
        CreateGridBlock()
        ' This call and the CreateGridBlock call above make sure the block definitions exist, each
        ' in its own nested transaction; their ids are fetched again further down.
        CreateNorthBlock()

        Dim lowerLeft As New Point3d()
        Dim upperRight As New Point3d()
        Dim dCoord As Double
        ' Axis-aligned model extents of the outline; with a twisted view they are larger than the
        ' outline, so some probe lines miss it and the intersection count check drops them.
        lowerLeft = lwp.GeometricExtents.MinPoint
        upperRight = lwp.GeometricExtents.MaxPoint

        ' RoundUpToInterval gives the distance to the next multiple strictly above, so this sum is
        ' the first vertical grid coordinate; e.g. X 1234 with interval 100 gives 1234 + 66 =
        ' 1300.
        If lowerLeft.X + RoundUpToInterval(lowerLeft.X, dInterval) > upperRight.X Then
            Return False
        End If

        Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
        acBlkTbl = tm.GetObject( _
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, _
                OpenMode.ForRead)
        Dim acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
        acBlkTblRec = tm.GetObject( _
            acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.PaperSpace), _
            Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)

        ' Every clipped paper line is kept here, whether drawn or not, for the marker crossings
        ' later.
        Dim blineListV As New List(Of Autodesk.AutoCAD.DatabaseServices.Line)
        Dim blineListH As New List(Of Autodesk.AutoCAD.DatabaseServices.Line)
        ' Rotation for the markers and the north arrow; it stays 0 if no grid line crosses the
        ' outline.
        Dim brot As Double = 0.0

        Dim px As Point3d
        Dim py As Point3d
        ' The loop bounds are fixed at entry; the loop visits each multiple of the interval from
        ' the first one up to the right extent.
        For dCoord = lowerLeft.X + RoundUpToInterval(lowerLeft.X, dInterval) To upperRight.X Step dInterval

            ' The probe overshoots the extents by 1000 model units, so it spans the outline from
            ' bottom to top.
            px = New Point3d(dCoord, lowerLeft.Y - 1000, 0)
            py = New Point3d(dCoord, upperRight.Y + 1000, 0)

            Dim myLine As New Autodesk.AutoCAD.DatabaseServices.Line(px, py)
            Dim intersectionPoints As Autodesk.AutoCAD.Geometry.Point3dCollection = New _
                Autodesk.AutoCAD.Geometry.Point3dCollection

            myLine.IntersectWith(lwp, _
            Autodesk.AutoCAD.DatabaseServices.Intersect.ExtendBoth, _
            intersectionPoints, _
            Nothing, Nothing)
            ' A probe that only touches a corner gives fewer than two points and is skipped.
            If intersectionPoints.Count > 1 Then
                Dim angf As Double = 0.0
                Dim p1f As Point3d
                Dim p2f As Point3d
                ' Orders the ends so p1f is the lower model point; with no twist the paper angle
                ' is then 90 degrees, and brot becomes 180 degrees.
                If intersectionPoints(0).Y < intersectionPoints(1).Y Then
                    p1f = intersectionPoints(0).TransformBy(ms2ps(oVp))
                    p2f = intersectionPoints(1).TransformBy(ms2ps(oVp))
                Else
                    p1f = intersectionPoints(1).TransformBy(ms2ps(oVp))
                    p2f = intersectionPoints(0).TransformBy(ms2ps(oVp))
                End If
                angf = AcadUtilsFunctions.AngleFromXaxis(p1f, p2f)

                ' Marker rotation is the grid line's paper angle plus 90°, the same as a horizontal
                ' line's angle, so symbols and the north arrow follow the viewport twist.
                brot = angf + (90 * (Math.PI / 180))

                ' Replaces the probe with the clipped segment in paper coordinates.
                myLine = New Autodesk.AutoCAD.DatabaseServices.Line(p1f, p2f)
                myLine.Layer = cGridLayer

                blineListV.Add(myLine)

                If bDrawLines = True Then
                    myLine.XData = _xdata
                    acBlkTblRec.AppendEntity(myLine)
                    tm.AddNewlyCreatedDBObject(myLine, True)
                End If

                ' Labels both ends with the model X value.
                AnnotateStartEndOfLine(tm, acBlkTblRec, p1f, p2f, angf, dCoord, True)
                AnnotateStartEndOfLine(tm, acBlkTblRec, p1f, p2f, angf, dCoord, False)
            End If
        Next

        ' Same walk over Y multiples, producing horizontal lines.
        For dCoord = lowerLeft.Y + RoundUpToInterval(lowerLeft.Y, dInterval) To upperRight.Y Step dInterval

            px = New Point3d(lowerLeft.X - 1000, dCoord, 0)
            py = New Point3d(upperRight.X + 1000, dCoord, 0)

            Dim myPLine As New Autodesk.AutoCAD.DatabaseServices.Line(px, py)
            Dim intersectionPoints As Autodesk.AutoCAD.Geometry.Point3dCollection = New _
                Autodesk.AutoCAD.Geometry.Point3dCollection

            myPLine.IntersectWith(lwp, _
            Autodesk.AutoCAD.DatabaseServices.Intersect.ExtendBoth, _
            intersectionPoints, _
            Nothing, Nothing)
            If intersectionPoints.Count > 1 Then
                Dim angf As Double = 0.0
                Dim p1f As Point3d
                Dim p2f As Point3d
                ' Here p1f is the end with the larger model X, so with no twist the paper angle is
                ' 180 degrees, the same as the brot of the vertical pass.
                If intersectionPoints(0).X > intersectionPoints(1).X Then
                    p1f = intersectionPoints(0).TransformBy(ms2ps(oVp))
                    p2f = intersectionPoints(1).TransformBy(ms2ps(oVp))
                Else
                    p1f = intersectionPoints(1).TransformBy(ms2ps(oVp))
                    p2f = intersectionPoints(0).TransformBy(ms2ps(oVp))
                End If

                angf = AcadUtilsFunctions.AngleFromXaxis(p1f, p2f)
                ' brot keeps the angle of the last line handled. That is a horizontal line
                ' whenever one exists, otherwise the last vertical one turned by 90°.
                brot = angf


                myPLine = New Autodesk.AutoCAD.DatabaseServices.Line(p1f, p2f)
                myPLine.Layer = cGridLayer


                blineListH.Add(myPLine)


                If bDrawLines = True Then
                    myPLine.XData = _xdata
                    acBlkTblRec.AppendEntity(myPLine)
                    tm.AddNewlyCreatedDBObject(myPLine, True)
                End If

                ' Labels both ends with the model Y value.
                AnnotateStartEndOfLine(tm, acBlkTblRec, p1f, p2f, angf, dCoord, True)
                AnnotateStartEndOfLine(tm, acBlkTblRec, p1f, p2f, angf, dCoord, False)
            End If
        Next

        ' Every horizontal line is tested against every vertical line, so n horizontal and m
        ' vertical lines yield up to n times m markers, all at the rotation brot.
        If bDrawSymbols = True Then
            Dim gridid As ObjectId = CreateGridBlock()
            If gridid <> ObjectId.Null Then
                For Each xLine As Autodesk.AutoCAD.DatabaseServices.Line In blineListH ' loop the vertical lines create intersection marker
                    For Each yline As Autodesk.AutoCAD.DatabaseServices.Line In blineListV '
                        Dim ptList As New Point3dCollection
                        ' OnBothOperands counts only crossings that lie within both segments.
                        yline.IntersectWith(xLine, Intersect.OnBothOperands, ptList, Nothing, Nothing)
                        If ptList.Count > 0 Then

                            For Each pt In ptList
                                Dim pt1 As Point3d = pt
                                Dim blockRefX As New BlockReference(pt1, gridid)
                                blockRefX.Rotation = brot
                                blockRefX.ScaleFactors = New Scale3d(1, 1, 1)
                                blockRefX.Layer = cGridLayer
                                blockRefX.XData = _xdata
                                acBlkTblRec.AppendEntity(blockRefX)
                                tm.AddNewlyCreatedDBObject(blockRefX, True)
                            Next
                        End If
                    Next
                Next
            End If
        End If

        If bDrawNortz = True Then
            Dim northid As ObjectId = CreateNorthBlock()
            If northid <> ObjectId.Null Then
                ' The arrow sits 50 paper units in from the top-right viewport corner, whatever
                ' dTextSize is.
                Dim ptNorthX As New Point3d(vpXMax - 50, vpYmax - 50, 0)
                Dim blockRefX As New BlockReference(ptNorthX, northid)
                ' Adding 180 degrees to brot gives a full turn for an untwisted view, so the
                ' block's +Y tip points up the sheet; with a twist it turns with the grid.
                blockRefX.Rotation = brot + Math.PI
                blockRefX.ScaleFactors = New Scale3d(1, 1, 1)
                blockRefX.Layer = cGridLayer
                blockRefX.XData = _xdata
                acBlkTblRec.AppendEntity(blockRefX)
                tm.AddNewlyCreatedDBObject(blockRefX, True)
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Draws a tick from one end of a paper grid line outward to the outer frame, and two labels
    ''' centred on that tick: the thousands part of the coordinate on one side and the remainder on
    ''' the other.
    ''' </summary>
    Private Sub AnnotateStartEndOfLine(ByRef tm As Transaction, ByVal btr As BlockTableRecord, _
        ByVal po1 As Point3d, ByVal po2 As Point3d, ByVal dAngle As Double, ByVal Coord As Double, ByVal bStart As Boolean)


        ' Only AutoCAD runtime exceptions are caught; this end may then be left partly or wholly
        ' unlabelled while the other ends are still processed.
        Try
            Dim cTextUpper As String = ""
            Dim cTextLower As String = ""

            cTextUpper = FormatUpperString(Coord)
            cTextLower = FormatLowerString(Coord)

            Dim ptOut As Point3d = Point3d.Origin

            ' From the start the probe runs 1000 paper units backwards along the line, and from
            ' the end 1000 units forwards.
            If bStart = True Then
                'get a point out from start of line
                ptOut = AcadUtilsFunctions.Polar_Point(po1, dAngle + Math.PI, 1000)
            Else
                'get a point out from end of line
                ptOut = AcadUtilsFunctions.Polar_Point(po2, dAngle, 1000)
            End If

            Dim ptCol As New Autodesk.AutoCAD.Geometry.Point3dCollection
            Dim myLine As Autodesk.AutoCAD.DatabaseServices.Line = Nothing
            If bStart = True Then
                myLine = New Autodesk.AutoCAD.DatabaseServices.Line(po1, ptOut)
            Else
                myLine = New Autodesk.AutoCAD.DatabaseServices.Line(po2, ptOut)
            End If

            ' With OnBothOperands only a real crossing of the frame counts.
            myLine.IntersectWith(OutPline, Intersect.OnBothOperands, ptCol, Nothing, Nothing)
            ' Without a crossing this end gets neither tick nor labels.
            If ptCol.Count > 0 Then

                ' The first crossing is taken as the frame point; the tick runs from the grid line
                ' end to it.
                ptOut = ptCol(0)
                Dim objCenterPt As Point3d = Point3d.Origin
                If bStart = True Then
                    myLine = New Autodesk.AutoCAD.DatabaseServices.Line(po1, ptOut)
                    ' The labels are anchored at the tick midpoint; e.g. a perpendicular tick with
                    ' dTextSize 2 is 10 long, so the labels centre 5 units outside the viewport
                    ' edge.
                    objCenterPt = po1 + (po1.GetVectorTo(ptOut) * 0.5)
                Else
                    myLine = New Autodesk.AutoCAD.DatabaseServices.Line(po2, ptOut)
                    objCenterPt = po2 + (po2.GetVectorTo(ptOut) * 0.5)
                End If

                myLine.Layer = cFrameLayer
                myLine.XData = _xdata
                btr.AppendEntity(myLine)
                tm.AddNewlyCreatedDBObject(myLine, True)

                ' Shift of a quarter text height at right angles to the line; the upper text takes
                ' it and the lower text its inverse, leaving half a text height between them
                ' across the tick.
                Dim dispMtx As Matrix3d = Matrix3d.Displacement(objCenterPt.GetVectorTo _
                    (AcadUtilsFunctions.Polar_Point(objCenterPt, dAngle + (-90 * (Math.PI / 180)), dTextSize * 0.25)))

                ' Upper Text
                Dim acDBText As New DBText()
                acDBText.TextString = cTextUpper
                acDBText.Height = dTextSize
                acDBText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBase
                acDBText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acDBText.Position = objCenterPt            ' set the position to the label feature
                acDBText.AlignmentPoint = objCenterPt      ' set the position to the label feature
                ' Turned half a turn from the line, so the text runs along the tick and its up
                ' direction equals the shift direction.
                acDBText.Rotation = dAngle + Math.PI

                acDBText.Layer = cFrameLayer
                acDBText.TransformBy(dispMtx)
                acDBText.XData = _xdata
                btr.AppendEntity(acDBText)
                tm.AddNewlyCreatedDBObject(acDBText, True)

                ' Lower Text
                acDBText = New DBText()
                acDBText.TextString = cTextLower
                acDBText.Height = dTextSize
                ' Top-aligned, so after the opposite shift it hangs on the other side of the tick.
                acDBText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextTop
                acDBText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                acDBText.Position = objCenterPt            ' set the position to the label feature
                acDBText.AlignmentPoint = objCenterPt      ' set the position to the label feature
                acDBText.Rotation = dAngle + Math.PI

                acDBText.TransformBy(dispMtx.Inverse())
                acDBText.Layer = cFrameLayer
                acDBText.XData = _xdata
                btr.AppendEntity(acDBText)
                tm.AddNewlyCreatedDBObject(acDBText, True)

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the matrix that maps model points seen through pVp to paper points, from the view
    ''' direction, target, centre, twist and view height, plus lens length when perspective is on.
    ''' </summary>
    Shared Function ms2ps(ByRef pVp As Viewport) As Matrix3d

        ' Calculate the ratio between paper space and
        ' model space
        '
        ' Viewport data
        Dim vdir As Vector3d = pVp.ViewDirection
        Dim ptvCen As New Point3d(pVp.ViewCenter.X, _
        pVp.ViewCenter.Y, 0.0)
        Dim ptvTarg As Point3d = pVp.ViewTarget
        Dim ptvCPt As Point3d = pVp.CenterPoint
        Dim dvAngle As Double = -(pVp.TwistAngle)
        Dim dvViewHeight As Double = pVp.ViewHeight
        Dim dvVpHeight As Double = pVp.Height
        Dim dvVpWidth As Double = pVp.Width
        ' Model units per paper unit; e.g. a viewport 200 high that shows a view 2000 high gives
        ' 10.
        Dim vMscaleFac As Double = dvViewHeight / dvVpHeight
        Dim dvLensLength As Double = pVp.LensLength
        ' We need to form a coordinate system (WCS) based
        ' on the view direction

        ' The z axis is the normalized view direction
        Dim z_axis As Vector3d = vdir.GetNormal

        ' We form the new up vector by taking the cross
        ' product of the WCS Z axis and the view direction
        Dim v_up As Vector3d = Vector3d.ZAxis.CrossProduct(vdir)

        ' This works unless we are in plan view
        Dim x_axis As Vector3d
        Dim y_axis As Vector3d
        ' A view direction parallel to WCS Z gives a zero cross product, so the axes are taken
        ' straight from WCS, mirrored in X and Z when looking from below.
        If Not v_up.IsZeroLength Then
            'set x to vup
            x_axis = v_up.GetNormal

            ' And the unit Y vector is the cross between Z
            ' and X
            y_axis = z_axis.CrossProduct(x_axis)
        Else
            ' if it is zerolength then view direction is in wcs z
            ' we now set x to wcsx * -1
            If z_axis.Z < 0 Then
                x_axis = Vector3d.XAxis * -1.0
                y_axis = Vector3d.YAxis
                z_axis = Vector3d.ZAxis * -1.0
            Else
                x_axis = Vector3d.XAxis
                y_axis = Vector3d.YAxis
                z_axis = Vector3d.ZAxis
            End If
        End If
        ' Translate the view center to the origin
        Dim mtx_vcentr_center As Matrix3d = Matrix3d.Displacement(Point3d.Origin - ptvCPt)

        ' Scale the difference between the view height
        ' and the active viewport height in case they are different
        mtx_vcentr_center = mtx_vcentr_center * _
        Matrix3d.Scaling(vMscaleFac, ptvCPt)

        ' now we have the displacement for the simple view
        ' transform

        Dim mtx_viewport_disp As Matrix3d = _
        Matrix3d.Displacement(ptvCen - Point3d.Origin)


        ' If the view is aligned in it's view direction
        ' WCS then
        ' The transformation matrix from MSPC to PSPC
        ' for this viewport
        mtx_viewport_disp = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis,
            Vector3d.YAxis, Vector3d.ZAxis, Point3d.Origin, x_axis, y_axis, z_axis) * _
            mtx_viewport_disp

        ' Undo the translation to the view target
        ' (model space view center)
        mtx_viewport_disp = Matrix3d.Displacement(ptvTarg - Point3d.Origin) * mtx_viewport_disp

        ' Twist the view
        mtx_viewport_disp = Matrix3d.Rotation(dvAngle, z_axis, ptvTarg) * mtx_viewport_disp

        ' Perspective

        ' FIND VIEW TARGET IN VIEWPORT DC COORD SYS
        'VIEWING TRANSFORMATION MATRIX
        Dim Tvw As Matrix3d = Matrix3d.Identity()

        ' For a parallel view Tvw stays the identity; with perspective a projective matrix is
        ' built from the view direction length and a distance derived from the lens length.
        If pVp.PerspectiveOn Then

            '  Distance from Front Clipping plane to camera/viewpoint
            '  cp = location of front clipping plane = distance to viewpoint - front clipping
            Dim dvRatio As Double = dvVpWidth / dvVpHeight

            Dim sn As Double = dvViewHeight * dvLensLength * Math.Sqrt(1 + dvRatio * dvRatio) * 0.023809523809523808

            Dim VideLen As Double = vdir.Length
            Dim cp As Double = VideLen - sn

            Dim pers() As Double = {1, 0, 0, 0,
                       0, 1, 0, 0,
                       0, 0, (sn - cp) / sn, cp * (VideLen - sn) / sn,
                       0, 0, -1 / sn, VideLen / sn}

            Tvw = New Matrix3d(pers)
        End If

        ' mtx_viewport_disp maps view coordinates into model space, so its inverse takes model
        ' points into the view; the perspective step and the inverted centre and scale matrix then
        ' place them on the sheet.
        Return mtx_vcentr_center.Inverse() * Tvw * mtx_viewport_disp.Inverse()

    End Function

    ''' <summary>
    ''' Inverse of ms2ps, mapping paper points inside the viewport into model space; used here for
    ''' the viewport corners.
    ''' </summary>
    Shared Function ps2ms(ByRef pVp As Viewport) As Matrix3d

        Return ms2ps(pVp).Inverse()

    End Function
    ''' <summary>
    ''' Fractional part of dvalue over Interval, times Interval; e.g. 1234 and 100 give 34.
    ''' </summary>
    Private Function RoundDownToInterval(ByRef dvalue As Object, ByRef Interval As Short) As Double
        Return CDbl(dvalue / Interval - Int(dvalue / Interval)) * Interval
    End Function

    ''' <summary>
    ''' Rounds to a whole unit and keeps the thousands, padded to three digits; e.g. 123456.7 rounds
    ''' to 123457 and gives "123".
    ''' </summary>
    Private Function FormatUpperString(ByRef lvalue As Double) As String
        Dim dvalue As Integer = Int(Math.Round(lvalue) / 1000)
        Return dvalue.ToString("000")
    End Function

    ''' <summary>
    ''' Remainder below one thousand of the same rounded value, e.g. 123457 gives "457"; with
    ''' FormatUpperString it splits one coordinate into two stacked labels.
    ''' </summary>
    Private Function FormatLowerString(ByRef lvalue As Double) As String
        Dim dvalue As Integer = Int(Math.Round(lvalue) / 1000)
        Dim rvalue As Integer = Math.Round(lvalue) - (dvalue * 1000)
        Return rvalue.ToString("000")
    End Function

    ''' <summary>
    ''' Distance from dvalue up to the next multiple of Interval, a full interval when dvalue
    ''' already is one; VB Int floors, so -50 with 100 gives 50, which reaches 0.
    ''' </summary>
    Private Function RoundUpToInterval(ByRef dvalue As Object, ByRef Interval As Double) As Double
        Return CDbl(Int(dvalue / Interval) + 1 - (dvalue / Interval)) * Interval
    End Function

    ''' <summary>
    ''' Returns the id of the VPCGRID block definition, creating it on first use as a cross of two
    ''' 10-unit lines centred on the origin; returns ObjectId.Null on any exception.
    ''' </summary>
    Private Function CreateGridBlock() As ObjectId


        CreateGridBlock = ObjectId.Null

        Try
            Using acTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = acTrans.GetObject( _
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, _
                    Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                ' Prepare new block.
                Dim newBtr As New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                newBtr.Name = "VPCGRID"
                newBtr.Origin = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)
                newBtr.Units = Autodesk.AutoCAD.DatabaseServices.UnitsValue.Undefined
                ' The definition is annotative; the references are inserted at scale 1.
                newBtr.Annotative = AnnotativeStates.True

                ' An existing definition is reused as it is, so changes to the geometry below
                ' reach only drawings that do not yet have the block.
                If acBlkTbl.Has("VPCGRID") = False Then
                    ' Add the new block to the block table.
                    acBlkTbl.UpgradeOpen()
                    acBlkTbl.Add(newBtr)
                    acBlkTbl.DowngradeOpen()

                    Dim xline As New Line(New Point3d(-5, 0, 0), New Point3d(5, 0, 0))
                    Dim yLine As New Line(New Point3d(0, -5, 0), New Point3d(0, +5, 0))
                    xline.Layer = 0
                    yLine.Layer = 0

                    xline.ColorIndex = 0 ' so that it takes the owner entities color
                    yLine.ColorIndex = 0 '

                    newBtr.AppendEntity(xline)
                    acTrans.AddNewlyCreatedDBObject(xline, True)
                    newBtr.AppendEntity(yLine)
                    acTrans.AddNewlyCreatedDBObject(yLine, True)
                    acTrans.AddNewlyCreatedDBObject(newBtr, True)
                    CreateGridBlock = newBtr.ObjectId
                Else
                    CreateGridBlock = acBlkTbl("VPCGRID")
                End If
                acTrans.Commit()
            End Using
        Catch ex As Exception

            CreateGridBlock = ObjectId.Null
        End Try
        Return CreateGridBlock
    End Function

    ''' <summary>
    ''' Returns the id of the VPCNORTH block definition, creating it on first use as an arrow along
    ''' +Y with its tip at (0,25), drawn with lines on the left half and a filled three-point solid
    ''' on the right; returns ObjectId.Null on any exception.
    ''' </summary>
    Private Function CreateNorthBlock() As Autodesk.AutoCAD.DatabaseServices.ObjectId


        CreateNorthBlock = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

        Try
            Using acTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                acBlkTbl = acTrans.GetObject( _
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, _
                    Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                ' Prepare new block.
                Dim newBtr As New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                newBtr.Name = "VPCNORTH"
                newBtr.Origin = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)
                newBtr.Units = Autodesk.AutoCAD.DatabaseServices.UnitsValue.Undefined
                newBtr.Annotative = AnnotativeStates.True

                If acBlkTbl.Has("VPCNORTH") = False Then
                    ' Add the new block to the block table.
                    acBlkTbl.UpgradeOpen()
                    acBlkTbl.Add(newBtr)
                    acBlkTbl.DowngradeOpen()

                    Dim yLine As New Line(New Point3d(0, -15, 0), New Point3d(-6, -25, 0))
                    yLine.Layer = 0
                    yLine.ColorIndex = 0 ' so that it takes the owner entities color
                    newBtr.AppendEntity(yLine)
                    acTrans.AddNewlyCreatedDBObject(yLine, True)

                    yLine = New Line(New Point3d(-6, -25, 0), New Point3d(0, 25, 0))
                    yLine.Layer = 0
                    yLine.ColorIndex = 0 ' so that it takes the owner entities color
                    newBtr.AppendEntity(yLine)
                    acTrans.AddNewlyCreatedDBObject(yLine, True)
                    yLine = New Line(New Point3d(-6, -25, 0), New Point3d(0, 25, 0))
                    yLine.Layer = 0
                    yLine.ColorIndex = 0 ' so that it takes the owner entities color
                    newBtr.AppendEntity(yLine)
                    acTrans.AddNewlyCreatedDBObject(yLine, True)

                    Dim solid As New Solid(New Point3d(0, 25, 0), New Point3d(0, -15, 0), New Point3d(6, -25, 0))
                    solid.Layer = 0
                    solid.ColorIndex = 0 ' so that it takes the owner entities color
                    newBtr.AppendEntity(solid)
                    acTrans.AddNewlyCreatedDBObject(solid, True)

                    acTrans.AddNewlyCreatedDBObject(newBtr, True)
                    CreateNorthBlock = newBtr.ObjectId
                Else
                    CreateNorthBlock = acBlkTbl("VPCNORTH")
                End If
                acTrans.Commit()
            End Using
        Catch ex As Exception

            CreateNorthBlock = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        End Try
        Return CreateNorthBlock
    End Function

End Class
