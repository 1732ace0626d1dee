Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Reports the cut and fill of every triangle of a TIN volume surface in the drawing: the
''' triangles with their cut/fill texts, the points with their elevation differences, and the
''' totals. Each triangle's areas and volumes come from frmVolumeSurface_GRID_Report's TriClean,
''' CalcAreas and GetItemVolumes, with cut below zero.
''' </summary>
Partial Friend Class frmVolumeSurface_TRIANGLE_Report

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Report_in_work is set True only around the DrawTriangles call in cmdOK_Click.
        Report_in_work = False
    End Sub

    ''' <summary>
    ''' The combo is emptied, then filled with the drawing's TIN volume surfaces. If that leaves a
    ''' name in its text, that surface's statistics are shown without waiting for a selection.
    ''' </summary>
    Private Sub frmVolumeSurface_TRIANGLE_Report_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.comboTinVol.Items.Clear()
        Civil3DApp.fFillSurfacesCombo(Me.comboTinVol, Autodesk.Civil.SurfaceType.TinVolume)
        If (comboTinVol.Text <> "") Then FillSurfaces(comboTinVol.Text)
    End Sub

    Private Sub comboTinVol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboTinVol.SelectedIndexChanged
        If (comboTinVol.Text <> "") Then FillSurfaces(comboTinVol.Text)
    End Sub

    ''' <summary>
    ''' The list is cleared only after both surfaces have opened. A Civil or AutoCAD runtime error
    ''' while opening them leaves the previous lines in place and shows nothing. An error after that
    ''' leaves the list partly filled.
    ''' </summary>
    Private Sub FillSurfaces(ByVal cname As String)
        Try
            Dim SurveyTin As Autodesk.Civil.DatabaseServices.TinVolumeSurface = Civil3DApp.fOpenSurface(cname, OpenMode.ForRead)
            Dim volprop As Autodesk.Civil.DatabaseServices.VolumeSurfaceProperties = SurveyTin.GetVolumeProperties()
            Dim surfBase As Autodesk.Civil.DatabaseServices.Surface = volprop.BaseSurface.GetObject(OpenMode.ForRead)
            Dim surfComp As Autodesk.Civil.DatabaseServices.Surface = volprop.ComparisonSurface.GetObject(OpenMode.ForRead)
            Me.StatList.Items.Clear()
            Me.StatList.Items.Add("Base Surface = " & surfBase.Name)
            Me.StatList.Items.Add("Comparison Surface = " & surfComp.Name)
            ' These are the unadjusted volumes, so no cut or fill factors are applied.
            Me.StatList.Items.Add("Cut Volume = " & volprop.UnadjustedCutVolume.ToString("0.00"))
            Me.StatList.Items.Add("Fill Volume = " & volprop.UnadjustedFillVolume.ToString("0.00"))
            Me.StatList.Items.Add("Net Volume = " & volprop.UnadjustedNetVolume.ToString("0.00"))
            Me.StatList.Items.Add("Number of Triangles = " & SurveyTin.GetTinProperties.NumberOfTriangles.ToString)
        Catch ex As Autodesk.Civil.CivilException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' A surface must be chosen first. The layer names TINVolumeTriangles and TINVolumePoints and
    ''' text heights of 1.0 are passed to fGetTxtVal and fGetRealVal as defaults.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If comboTinVol.Text = "" Then
            MsgBox("Select TIN Volume Surface First", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "TIN Volume Report")
            comboTinVol.Focus()
            Exit Sub
        End If

        Dim oPar As TINVolRepParameters
        oPar.cVolName = comboTinVol.Text
        oPar.bDrawTriang = chkTriang.Checked
        oPar.bDrawPoints = chkPoints.Checked
        oPar.cTriLayer = Module_UserInterfaseUtils.fGetTxtVal(txtTriLayer.Text, "TINVolumeTriangles")
        oPar.cPoLayer = Module_UserInterfaseUtils.fGetTxtVal(txtPoLayer.Text, "TINVolumePoints")
        oPar.bPrefix = chkPrefix.Checked
        oPar.bPreErase = chkErase.Checked
        oPar.dTH = Module_UserInterfaseUtils.fGetRealVal(txtTH.Text, 1.0#)
        oPar.dPH = Module_UserInterfaseUtils.fGetRealVal(txtPH.Text, 1.0#)

        ' The prefix is added after the defaults are chosen, so it applies to them too. For
        ' example, surface V1 with triangle layer TINVolumeTriangles gives V1-TINVolumeTriangles.
        If oPar.bPrefix Then
            oPar.cTriLayer = oPar.cVolName & "-" & oPar.cTriLayer
            oPar.cPoLayer = oPar.cVolName & "-" & oPar.cPoLayer
        End If
        ' Erasing comes before drawing, so only earlier reports of this surface are removed.
        ' Matching is by the surface name in the xdata, not by layer.
        If oPar.bPreErase Then DeleteByXData(oPar.cVolName)

        Report_in_work = True
        DrawTriangles(oPar)
        Report_in_work = False
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Erases every entity carrying RDVTINTRIVOL xdata whose surface name is cName.
    ''' </summary>
    Private Sub DeleteByXData(ByVal cName As String)
        ' Any entity kind (start code *) carrying RDVTINTRIVOL xdata passes this filter.
        Dim values(1) As TypedValue
        values(0) = New TypedValue(DxfCode.Start, "*")
        values(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVTINTRIVOL")
        Dim res As PromptSelectionResult = acApp.DocumentManager.MdiActiveDocument.Editor.SelectAll(New SelectionFilter(values))
        If res.Status <> PromptStatus.OK Then Exit Sub
        Using tm As Transaction = acd.tm.StartTransaction()
            For Each acID As ObjectId In res.Value.GetObjectIds()
                ' Item 1 of the xdata, the one after the application name, holds the surface name
                ' that DrawTriangles wrote. Only reports of cName are erased.
                Dim acEnt As Entity = tm.GetObject(acID, OpenMode.ForWrite, True)
                If acEnt.XData(1).Value = cName Then acEnt.Erase(True)
            Next
            tm.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Works out each triangle's cut and fill and draws what oPar asks for, then the totals below
    ''' the surface; the totals are also written to the command line.
    ''' </summary>
    Private Sub DrawTriangles(ByRef oPar As TINVolRepParameters)
        ' When fOpenSurface gives Nothing, nothing is drawn and no totals are written.
        Dim oVolSurf As Autodesk.Civil.DatabaseServices.TinVolumeSurface = Civil3DApp.fOpenSurface(oPar.cVolName, OpenMode.ForRead)
        If oVolSurf Is Nothing Then Exit Sub
        Dim oVerts As Autodesk.Civil.DatabaseServices.TinSurfaceVertexCollection = oVolSurf.Vertices
        Dim TriList As New List(Of TINVolTriang)
        Dim dCutTotal As Double = 0, dFillTotal As Double = 0

        ' In this first pass, each triangle's coordinates, vertex numbers, areas and volumes are
        ' gathered in TriList and summed. Drawing follows afterwards in one transaction.
        For Each oTr As Autodesk.Civil.DatabaseServices.TinSurfaceTriangle In oVolSurf.GetTriangles(False)
            Dim oItem As TINVolTriang
            frmVolumeSurface_GRID_Report.TriClean(oItem)
            oItem.dx1 = oTr.Vertex1.Location.X : oItem.dy1 = oTr.Vertex1.Location.Y : oItem.dZ1 = oTr.Vertex1.Location.Z
            oItem.dx2 = oTr.Vertex2.Location.X : oItem.dy2 = oTr.Vertex2.Location.Y : oItem.dZ2 = oTr.Vertex2.Location.Z
            oItem.dX3 = oTr.Vertex3.Location.X : oItem.dY3 = oTr.Vertex3.Location.Y : oItem.dZ3 = oTr.Vertex3.Location.Z
            ' Vertex numbers are 1-based positions in the surface's vertex collection. The first
            ' vertex gives 1, and a vertex that IndexOf cannot find gives 0.
            oItem.lP1 = oVerts.IndexOf(oTr.Vertex1) + 1
            oItem.lP2 = oVerts.IndexOf(oTr.Vertex2) + 1
            oItem.lP3 = oVerts.IndexOf(oTr.Vertex3) + 1
            ' CalcAreas runs on the coordinates just set, before GetItemVolumes, which also
            ' receives oPar.
            frmVolumeSurface_GRID_Report.CalcAreas(oItem)
            frmVolumeSurface_GRID_Report.GetItemVolumes(oItem, oPar)
            ' The size of the cut is added. For example, dCutVol -12.5 and dFillVol 3 add 12.5 to
            ' cut and 3 to fill, and NET (fill minus cut) is then -9.5.
            dCutTotal += Math.Abs(oItem.dCutVol)
            dFillTotal += oItem.dFillVol
            TriList.Add(oItem)
        Next

        ' The triangle layer is always made, because the totals are written on it even when
        ' triangles are not drawn. The point layer is made only when points are drawn.
        AcadUtilsFunctions.CreateLayer(oPar.cTriLayer, 7, False)
        If oPar.bDrawPoints Then AcadUtilsFunctions.CreateLayer(oPar.cPoLayer, 3, False)
        ' The application name must be registered in the drawing before any entity is given xdata
        ' under it.
        AcadUtilsFunctions.WriteRegApp("RDVTINTRIVOL")
        ' Every entity of this report gets the same two items, the application name and the
        ' surface name. DeleteByXData reads these back on a later run.
        Dim _xdata As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVTINTRIVOL"), New TypedValue(DxfCode.ExtendedDataAsciiString, oPar.cVolName))

        Using tm As Transaction = acd.tm.StartTransaction()
            Dim btbl As BlockTable = tm.GetObject(acd.db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tm.GetObject(btbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            For Each oItem As TINVolTriang In TriList
                If oPar.bDrawTriang Then
                    ' The corners are placed at Z 0, so the drawing lies flat whatever the
                    ' surface's elevations.
                    Dim pocol As New Point3dCollection({New Point3d(oItem.dx1, oItem.dy1, 0), New Point3d(oItem.dx2, oItem.dy2, 0), New Point3d(oItem.dX3, oItem.dY3, 0)})
                    Dim oPoly As New Polyline2d(Poly2dType.SimplePoly, pocol, 0, True, 0, 0, Nothing)
                    oPoly.Layer = oPar.cTriLayer
                    oPoly.XData = _xdata
                    btr.AppendEntity(oPoly)
                    tm.AddNewlyCreatedDBObject(oPoly, True)
                    ' Cut above and fill below the triangle's centroid.
                    Dim dCX As Double = (oItem.dx1 + oItem.dx2 + oItem.dX3) / 3
                    Dim dCY As Double = (oItem.dy1 + oItem.dy2 + oItem.dY3) / 3
                    ' Both labels are centred on the centroid's X, 0.6 text heights above and
                    ' below it. With dTH 1, their middles are 1.2 apart, leaving 0.2 between texts
                    ' of height 1.
                    AddText(tm, btr, New Point3d(dCX, dCY + oPar.dTH * 0.6, 0), "C=" & Math.Abs(oItem.dCutVol).ToString("0.00"), oPar.dTH, oPar.cTriLayer, _xdata)
                    AddText(tm, btr, New Point3d(dCX, dCY - oPar.dTH * 0.6, 0), "F=" & oItem.dFillVol.ToString("0.00"), oPar.dTH, oPar.cTriLayer, _xdata)
                End If
            Next

            If oPar.bDrawPoints Then
                ' Every vertex is labelled with its Z, whether or not triangles are drawn. On a
                ' volume surface, Z is the difference between the two compared surfaces.
                For Each oV As Autodesk.Civil.DatabaseServices.TinSurfaceVertex In oVerts
                    Dim oPoint As New DBPoint(New Point3d(oV.Location.X, oV.Location.Y, 0))
                    oPoint.Layer = oPar.cPoLayer
                    oPoint.XData = _xdata
                    btr.AppendEntity(oPoint)
                    tm.AddNewlyCreatedDBObject(oPoint, True)
                    AddText(tm, btr, New Point3d(oV.Location.X, oV.Location.Y + oPar.dPH * 0.6, 0), oV.Location.Z.ToString("0.00"), oPar.dPH, oPar.cPoLayer, _xdata)
                Next
            End If

            ' Totals under the surface's lower left corner.
            Dim oExt As Extents3d = oVolSurf.GeometricExtents
            ' Lines are 1.6 text heights apart and centred on the extents' left edge. With dTH 1
            ' they sit 1.6, 3.2, 4.8 and 6.4 below the surface's lowest Y.
            Dim dLine As Double = oPar.dTH * 1.6
            AddText(tm, btr, New Point3d(oExt.MinPoint.X, oExt.MinPoint.Y - dLine, 0), "TIN VOLUME: " & oPar.cVolName, oPar.dTH, oPar.cTriLayer, _xdata)
            AddText(tm, btr, New Point3d(oExt.MinPoint.X, oExt.MinPoint.Y - dLine * 2, 0), "TOTAL CUT = " & dCutTotal.ToString("0.00"), oPar.dTH, oPar.cTriLayer, _xdata)
            AddText(tm, btr, New Point3d(oExt.MinPoint.X, oExt.MinPoint.Y - dLine * 3, 0), "TOTAL FILL = " & dFillTotal.ToString("0.00"), oPar.dTH, oPar.cTriLayer, _xdata)
            AddText(tm, btr, New Point3d(oExt.MinPoint.X, oExt.MinPoint.Y - dLine * 4, 0), "NET = " & (dFillTotal - dCutTotal).ToString("0.00"), oPar.dTH, oPar.cTriLayer, _xdata)
            tm.Commit()
        End Using

        acd.ed.WriteMessage(vbCrLf & "Triangles: " & TriList.Count & "  Cut = " & dCutTotal.ToString("0.00") & "  Fill = " & dFillTotal.ToString("0.00") & "  Net = " & (dFillTotal - dCutTotal).ToString("0.00") & vbCrLf)
    End Sub

    ''' <summary>
    ''' The text is middle-centred, which makes AlignmentPoint the point it is placed by. Position
    ''' gets the same point so the two agree.
    ''' </summary>
    Private Sub AddText(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByVal oPo As Point3d, ByVal cText As String, ByVal dHeight As Double, ByVal cLayer As String, ByRef _xdata As ResultBuffer)
        Dim oText As New DBText
        oText.TextString = cText
        oText.Height = dHeight
        oText.HorizontalMode = TextHorizontalMode.TextCenter
        oText.VerticalMode = TextVerticalMode.TextVerticalMid
        oText.Position = oPo
        oText.AlignmentPoint = oPo
        oText.Layer = cLayer
        oText.XData = _xdata
        btr.AppendEntity(oText)
        tm.AddNewlyCreatedDBObject(oText, True)
    End Sub

End Class
