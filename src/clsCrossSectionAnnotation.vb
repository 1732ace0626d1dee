' Draws annotation bands on Civil 3D section views. DrawAnnotation walks the preselected objects
' in oSelSet. For each section view it erases that view's earlier annotation, finds the corridor
' baseline that applies an assembly at the sample line's station, and draws a top band above the
' highest "Top"-coded point and a datum band below the lowest "Datum"-coded point. Link points are
' gathered through add_point into an OffsetPoints array and bubble-sorted by offset before
' drawing. Every entity drawn carries xdata under "RDVSECELEV" holding the view's handle, which is
' what DeleteByXData matches on the next run. Sizes come from dScale and layer names from sLayer.
Imports System.Math
Imports System.Collections.Generic
Imports System.Data.SqlClient

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acDb = Autodesk.AutoCAD.DatabaseServices
Imports acGe = Autodesk.AutoCAD.Geometry
Imports acEd = Autodesk.AutoCAD.EditorInput

Partial Public Class clsCrossSectionAnnotation
	''' <summary>
	''' One kept link point: dx/dy/dZ are world coordinates from the baseline conversion, and dOff
	''' is the offset from the baseline (the Y of the station-offset-elevation point), used both for
	''' sorting and for placing labels in the view.
	''' </summary>
	Private Structure OffsetPoints
		Dim dx As Double
		Dim dy As Double
		Dim dZ As Double
		Dim dOff As Double

	End Structure
	''' <summary>
	''' Must be filled before DrawAnnotation is called; Nothing or an empty set makes it return 0
	''' without touching the drawing.
	''' </summary>
	Public oSelSet As SelectionSet = Nothing
	''' <summary>
	''' Multiplies every size in the bands: text height is 1.9 * dScale (380 at the default 200),
	''' tick half-size is dScale, and the band gaps added to elevations are multiples of it too,
	''' such as 15 * dScale = 3000.
	''' </summary>
	Public dScale As Double = 200.0
	''' <summary>
	''' Base layer name; the top band uses sLayer + "-TOP" and the datum band sLayer + "-DATUM".
	''' </summary>
	Public sLayer As String = "SECANNOT"

	Public sViewsSelected As New List(Of ObjectId)

	''' <summary>
	''' Returns how many section views were annotated. Objects that are not section views are
	''' skipped without being counted.
	''' </summary>
	Public Function DrawAnnotation() As Integer
		Dim iAnnotated As Integer = 0

		''
		If oSelSet Is Nothing Then Return 0
		If oSelSet.Count = 0 Then Return 0

		''
		Dim objTrans As Transaction = Nothing
		' bOriginaltrans governs both the Using block below and the final Commit, so when it is
		' False objTrans is neither disposed nor committed here.
		Dim bOriginaltrans As Boolean = False

		' The command runs in the session context, so the document is locked here while the labels are written.
		Using oLock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
		acd.GetTransaction(objTrans, bOriginaltrans)

		''
		Using If(bOriginaltrans, objTrans, Nothing)

			''modelspace
			Dim btSt As ObjectId = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId
			' Model space is looked up through the block table; every line, text and arrow
			' reference drawn below is appended to this record.
			Dim BTab As BlockTable = objTrans.GetObject(btSt, OpenMode.ForWrite)
			Using BTREc As BlockTableRecord = objTrans.GetObject(BTab(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

				''
				For Each oID In oSelSet.GetObjectIds
					' Each object is handled in its own Try, so an AutoCAD runtime error on one
					' view is reported and the loop goes on; other exception types are not caught
					' here.
					Try

						''check for section view
						Dim oSecViewDBO As Autodesk.AutoCAD.DatabaseServices.DBObject = objTrans.GetObject(oID, OpenMode.ForWrite)
						' Old annotation is erased before redrawing so repeated runs do not stack
						' copies. DeleteByXData uses its own transaction and matches on the handle
						' string.
						If TypeOf oSecViewDBO Is SectionView Then

							''delete previous annotation
							DeleteByXData(oSecViewDBO.Handle.ToString)

							''
							Dim oSecView As SectionView = oSecViewDBO

							''add new annotation
							AnnotateSection(oSecView, objTrans, BTREc)

							''
							iAnnotated += 1
						End If
					Catch ex As Autodesk.AutoCAD.Runtime.Exception
						MsgBox(ex.Message)
					End Try
				Next


			End Using

			''
			If bOriginaltrans Then objTrans.Commit()
		End Using
		End Using
		' Views that hit an exception before the increment are not counted.
		Return iAnnotated

	End Function


	''' <summary>
	''' Matches the station only by exact Double equality against the baseline's sorted stations. A
	''' sample line at 120.0 finds the assembly only if 120.0 itself is a corridor station;
	''' 120.0000001 returns Nothing.
	''' </summary>
	Private Function GetAssemblyByBaseLine(ByRef dStation As Double, ByRef oBl As Baseline) As AppliedAssembly
		Dim oAppli As AppliedAssembly = Nothing

		Dim dSta() = oBl.SortedStations()
		For Each d In dSta
			If d = dStation Then
				oAppli = oBl.GetAppliedAssemblyAtStation(d)
				Exit For
			End If

		Next

		''
		Return oAppli

	End Function

	''' <summary>
	''' Resolves the sample line that owns the view, its alignment and its station, then hands each
	''' of its section ids to WorkWithSection. Always returns True, whether or not anything was
	''' drawn.
	''' </summary>
	Private Function AnnotateSection(ByRef oSecView As SectionView, ByRef tm As Transaction, ByRef btr As BlockTableRecord) As Boolean
		''
		Dim oSasam As SampleLine = Nothing
		Dim oAppli As AppliedAssembly = Nothing
		Dim dStation As Double = 0.0

		' A view whose parent is not a sample line gets no annotation.
		oSasam = TryCast(tm.GetObject(oSecView.ParentEntityId, OpenMode.ForRead), SampleLine)
		If oSasam IsNot Nothing Then

			''
			Dim Al_ID As ObjectId = Nothing
			Dim cAlignment_name As String = ""

			' Returns ObjectId.Null and leaves cAlignment_name empty when no alignment owns the sample
			' line group.
			Al_ID = GetAlignmentIDBySLG_ID(oSasam.GroupId, cAlignment_name)

			''
			dStation = oSasam.Station

			''get sections there can be more of them
			Dim oSassecs As ObjectIdCollection = oSasam.GetSectionIds

			''
			For Each SectionID As ObjectId In oSassecs
				' oAppli is one variable shared across this loop. Once a call has found an
				' assembly and drawn the labels, the remaining section ids return at
				' WorkWithSection's first check.
				WorkWithSection(SectionID, tm, btr, dStation, Al_ID, oAppli, oSecView)

			Next

		End If

		Return True
	End Function

	''' <summary>
	''' Finds the corridor baseline on the sample line's alignment that applies an assembly at the
	''' sample line's station and draws the top and datum labels from it. oAppli is kept by the caller
	''' across the sample line's sections, so the labels are drawn once per view.
	''' </summary>
	Private Sub WorkWithSection(ByRef SectionID As ObjectId, ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef dStation As Double, ByRef Al_ID As ObjectId, ByRef oAppli As AppliedAssembly, ByRef oSecView As SectionView)
		If oAppli IsNot Nothing Then Return
		' Ids that do not open as a Section end the call before any corridor is searched.
		If TryCast(tm.GetObject(SectionID, OpenMode.ForRead), Section) Is Nothing Then Return

		' Corridors and baselines are searched in collection order; the first baseline on this
		' alignment with an assembly at the exact station is used, and the rest are ignored.
		For Each oCorrID As ObjectId In CivilApplication.ActiveDocument.CorridorCollection
			Dim oCorr As Corridor = tm.GetObject(oCorrID, OpenMode.ForRead)
			For Each oBl As Baseline In oCorr.Baselines
				If oBl.AlignmentId = Al_ID Then
					oAppli = GetAssemblyByBaseLine(dStation, oBl)
					If oAppli IsNot Nothing Then
						DrawTopLabels(oSecView, oBl, oAppli, tm, btr)
						DrawDatumLabels(oSecView, oBl, oAppli, tm, btr)
						Return
					End If
				End If
			Next
		Next
	End Sub

	''' <summary>
	''' Builds the top band from the points of links coded "Top". From the highest point upward it
	''' draws a dimension line with ticks, its distance texts, a row of vertical elevation labels,
	''' then grade texts with downhill arrows along the surface itself. Returns 0.0 when no Top
	''' point exists, otherwise 1.0.
	''' </summary>
	Private Function DrawTopLabels(ByRef oSecView As SectionView, ByRef oBline As Baseline, ByRef SubAss As AppliedAssembly, ByRef tm As Transaction, ByRef btr As BlockTableRecord) As Double
		''
		''generate base line
		Dim oBaseLine() As OffsetPoints = Nothing
		' Highest used index of oBaseLine; -1 means empty, and add_point raises it as it grows the
		' array.
		Dim iPointsSoFar As Integer = -1

		''create layer
		Dim sTopLayer As String = sLayer + "-TOP"
		AcadUtilsFunctions.CreateLayer(sTopLayer, 7, False)

		''
		Dim oRb As New ResultBuffer
		' The app name is registered before any xdata naming it is attached, since AutoCAD rejects
		' xdata for an unregistered app.
		AcadUtilsFunctions.WriteRegApp("RDVSECELEV")

		''Add elevation to results Extended Data buffer
		''code: number 1001 for ExtendedData, group codes (1000) for strings, (1004) for binary data.
		''Extended Data(xdata): the RegApp / AppID (regapp) name
		''Create a new result buffer, containing the Extended Data for the point.
		oRb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVSECELEV"))
		' The second xdata item is the view's handle string; DeleteByXData compares exactly this
		' value. The same buffer is assigned to every entity drawn below.
		oRb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oSecView.Handle.ToString))

		''look for top pave
		For il = 0 To SubAss.Links.Count - 1
			Dim oLink = SubAss.Links(il)
			If oLink IsNot Nothing Then
				If bPave(oLink, "Top") = True Then
					''
					Dim dAve As Double = 0
					For ip = 0 To oLink.CalculatedPoints.Count - 1
						dAve += oLink.CalculatedPoints.Item(ip).StationOffsetElevationToBaseline.Y
					Next
					' dAve is the mean offset of the link's points. With no points this is 0/0,
					' giving NaN, but the following loop then adds nothing.
					dAve /= oLink.CalculatedPoints.Count

					''generating baseline
					For ip = 0 To oLink.CalculatedPoints.Count - 1
						''get the point
						Dim oPt = oLink.CalculatedPoints.Item(ip).StationOffsetElevationToBaseline
						' The world point is computed from the unshifted offset; the nudge below
						' changes only the offset stored as dOff.
						Dim pt3dSecondary = oBline.StationOffsetElevationToXYZ(oPt)

						''
						If oPt.Y > dAve Then
							oPt = New Point3d(oPt.X, oPt.Y - 0.000001, oPt.Z)
						Else
							oPt = New Point3d(oPt.X, oPt.Y + 0.000001, oPt.Z)
						End If

						''
						add_point(pt3dSecondary, oPt, oBaseLine, iPointsSoFar)

					Next

				End If
			End If
		Next

		''
		If iPointsSoFar = -1 Then
			Return 0.0
		End If

		''
		Dim bSwapped As Boolean = False
		' Bubble sort into ascending dOff; the outer loop ends after a pass that makes no swap.
		' Everything after this relies on index order matching left-to-right order.
		Do Until bSwapped = True
			bSwapped = True
			For ip = 1 To iPointsSoFar
				If oBaseLine(ip).dOff < oBaseLine(ip - 1).dOff Then
					''SWAP
					Dim str_temp As OffsetPoints = oBaseLine(ip - 1)
					oBaseLine(ip - 1) = oBaseLine(ip)
					oBaseLine(ip) = str_temp
					bSwapped = False
				End If
			Next
		Loop

		''
		Dim dHigh As Double = -9999.0
		' The sentinels only work for elevations between -9999 and 9999; dLow is computed but not
		' used by the top band.
		Dim dLow As Double = 9999.0
		For ip = 0 To iPointsSoFar
			If dHigh < oBaseLine(ip).dZ Then dHigh = oBaseLine(ip).dZ
			If dLow > oBaseLine(ip).dZ Then dLow = oBaseLine(ip).dZ
		Next

		' dHigh is an elevation, not a drawing distance; at dScale 200 the band sits 3000
		' elevation units above the highest Top point, and FindXYAtOffsetAndElevation maps
		' offset/elevation pairs to drawing X/Y.
		dHigh = dHigh + (15 * dScale)

		''
		Dim dCadx As Double = 0.0
		Dim dCady As Double = 0.0

		oSecView.FindXYAtOffsetAndElevation(oBaseLine(0).dOff, dHigh, dCadx, dCady)

		''
		Dim pt1 As New Point2d(dCadx, dCady)

		''
		Dim pt2 As Point2d = Point2d.Origin

		''
		Dim pt3d As New Point3d(pt1.X - (1.0 * dScale), pt1.Y - (1.0 * dScale), 0)
		Dim pt3d_2 As New Point3d(pt1.X + (1.0 * dScale), pt1.Y + (1.0 * dScale), 0)
		' The 45-degree tick at the band's left end, dScale each way from its centre.
		Dim lineObj As Line = New Line(pt3d, pt3d_2)
		lineObj.Layer = sTopLayer
		lineObj.XData = oRb
		btr.AppendEntity(lineObj)
		tm.AddNewlyCreatedDBObject(lineObj, True)

		''plot elevations and distances
		Dim dDist As Double
		' For each consecutive pair more than 0.01 apart, draws the band segment and a tick at its
		' right end. Pairs that survived add_point with nearly equal offsets but different
		' elevations (a vertical step) get neither.
		For ip = 0 To iPointsSoFar - 1
			dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip + 1).dOff)

			''check > than 0.01 m
			If dDist > 0.01 Then

				''create distance
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dHigh, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip + 1).dOff, dHigh, dCadx, dCady)
				pt2 = New Point2d(dCadx, dCady)

				''insert line
				lineObj = New Line(New Point3d(pt1.X, pt1.Y, 0), New Point3d(pt2.X, pt2.Y, 0))
				lineObj.Layer = sTopLayer
				lineObj.XData = oRb
				btr.AppendEntity(lineObj)
				tm.AddNewlyCreatedDBObject(lineObj, True)

				''insert ticks
				pt3d = New Point3d(pt2.X - (1.0 * dScale), pt2.Y - (1.0 * dScale), 0)
				pt3d_2 = New Point3d(pt2.X + (1.0 * dScale), pt2.Y + (1.0 * dScale), 0)
				lineObj = New Line(pt3d, pt3d_2)
				lineObj.Layer = sTopLayer
				lineObj.XData = oRb
				btr.AppendEntity(lineObj)
				tm.AddNewlyCreatedDBObject(lineObj, True)
			End If


		Next


		''create distance
		Dim oText As DBText = Nothing
		Dim bRotate As Boolean = False
		' Distance texts sit centred over each drawn segment, dScale above it, with the same 0.01
		' gap rule as the segments.
		For ip = 0 To iPointsSoFar - 1
			dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip + 1).dOff)

			''check > than 0.01 m
			If dDist > 0.01 Then

				''
				Dim sLabel As String = dDist.ToString("0.00")

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dHigh, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip + 1).dOff, dHigh, dCadx, dCady)
				pt2 = New Point2d(dCadx, dCady)

				''find label position
				pt3d = New Point3d((pt1.X + pt2.X) * 0.5, pt1.Y + (1.0 * dScale), 0)

				''
				oText = New Autodesk.AutoCAD.DatabaseServices.DBText
				oText.TextString = dDist.ToString("0.00")
				oText.Position = pt3d
				oText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextMid
				oText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBottom
				oText.AlignmentPoint = pt3d
				oText.Layer = sTopLayer
				oText.Height = 1.9 * dScale
				oText.Rotation = 0.0
				oText.XData = oRb

				''check it doesnt overlap
				If oText.GeometricExtents.MaxPoint.X - oText.GeometricExtents.MinPoint.X > dDist Then
					pt3d = New Point3d((pt1.X + pt2.X) * 0.5, pt1.Y + (1.9 * dScale) + ((1.9 * dScale) * 0.5), 0)
					oText.Position = pt3d
					oText.AlignmentPoint = pt3d
					bRotate = True

				End If

				btr.AppendEntity(oText)
				tm.AddNewlyCreatedDBObject(oText, True)

			End If

		Next

		''
		If bRotate = True Then
			' The elevation row goes above the distance row: 1.5s + 5.7s = 7.2s higher when a
			' label was raised, otherwise 1.5s + 3.8s = 5.3s (1440 or 1060 at dScale 200).
			dHigh = dHigh + (1.5 * dScale) + (1.9 * 3 * dScale)

		Else
			dHigh = dHigh + (1.5 * dScale) + (1.9 * 2 * dScale)

		End If

		''right hand data
		' The right side is walked from the lowest index up, so its limit starts 100 units left of
		' the leftmost point.
		oSecView.FindXYAtOffsetAndElevation(oBaseLine(0).dOff, dHigh, dCadx, dCady)
		pt1 = New Point2d(dCadx, dCady)
		Dim dLastAltText As Double = -999999.0
		Dim dXlast As Double = pt1.X - 100
		' Right-side elevations (dOff >= 0) are placed left to right. A label whose gap to the
		' next point is under 1.9s moves 2.3s left, then it is pushed to at least 2.3s right of
		' the previous label when within 1.9s of it. On the last index dDist keeps its previous
		' value.
		For ip = 0 To iPointsSoFar
			''on the right side
			If oBaseLine(ip).dOff >= 0.0 Then

				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dHigh, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				If ip < iPointsSoFar Then dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip + 1).dOff)

				''
				Dim sLabel As String = oBaseLine(ip).dZ.ToString("0.00")

				''check if overlap
				If dDist < 1.9 * dScale Then
					''
					pt1 = pt1 + New Autodesk.AutoCAD.Geometry.Vector2d(-2.3 * dScale, 0)

				End If

				''within previous elevation
				If pt1.X - dXlast < 1.9 * dScale Then
					''
					pt1 = New Point2d(dXlast + (2.3 * dScale), pt1.Y)

				End If

				''
				oText = New Autodesk.AutoCAD.DatabaseServices.DBText
				oText.TextString = sLabel
				oText.Position = pt3d
				oText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
				oText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
				' With left/middle justification the alignment point fixes where the text sits;
				' the rotation of Atan(1)*2 = pi/2 makes it read upward.
				oText.AlignmentPoint = New Point3d(pt1.X, pt1.Y, 0)
				oText.Layer = sTopLayer
				oText.Height = 1.9 * dScale
				oText.Rotation = Math.Atan(1) * 2
				oText.XData = oRb
				btr.AppendEntity(oText)
				tm.AddNewlyCreatedDBObject(oText, True)

				''
				dXlast = pt1.X
				' Holds the X of the first right-side label, so the left pass below can keep its
				' labels clear of it.
				If dLastAltText = -999999.0 Then dLastAltText = dXlast

			End If

		Next

		''left hand data
		oSecView.FindXYAtOffsetAndElevation(oBaseLine(iPointsSoFar).dOff, dHigh, dCadx, dCady)
		pt1 = New Point2d(dCadx, dCady)

		Dim dXlast_2 As Double = pt1.X + 100
		' Without right-side labels, the left limit starts 100 units right of the rightmost point.
		If dLastAltText <> -999999.0 Then dXlast_2 = dLastAltText

		' A mirror of the right pass: it walks from the highest index down over negative offsets,
		' shifts a crowded label 2.3s right, and keeps each label at least 2.3s left of the
		' previous one.
		For ip = iPointsSoFar To 0 Step -1
			''on the left side
			If oBaseLine(ip).dOff < 0.0 Then

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dHigh, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				If ip > 0 Then dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip - 1).dOff)

				''
				Dim sLabel As String = oBaseLine(ip).dZ.ToString("0.00")

				''check if overlap
				If dDist < 1.9 * dScale Then
					pt1 = pt1 + New Autodesk.AutoCAD.Geometry.Vector2d(2.3 * dScale, 0)
				End If

				''within previous elevation
				If dXlast_2 - pt1.X < 1.9 * dScale Then
					pt1 = New Point2d(dXlast_2 - (2.3 * dScale), pt1.Y)
				End If

				''
				oText = New Autodesk.AutoCAD.DatabaseServices.DBText
				oText.TextString = sLabel
				oText.Position = pt3d
				oText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
				oText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
				oText.AlignmentPoint = New Point3d(pt1.X, pt1.Y, 0)
				oText.Layer = sTopLayer
				oText.Height = 1.9 * dScale
				oText.Rotation = Math.Atan(1) * 2
				oText.XData = oRb
				btr.AppendEntity(oText)
				tm.AddNewlyCreatedDBObject(oText, True)

				''
				dXlast_2 = pt1.X

			End If

		Next

		''gradients
		Dim oArrowtemplate As ObjectId = MakeArrowBlock()


		' A Null id from MakeArrowBlock skips all grade labels and arrows.
		If oArrowtemplate <> ObjectId.Null Then

			''
			Dim dGradientRise As Double
			Dim dGradientRun As Double
			' The grade for each consecutive pair is |rise/run| * 100. Pairs with |run| <= 0.01,
			' which includes a zero run that would give Infinity, and grades under 0.01% get no
			' label.
			For ip = 1 To iPointsSoFar
				''
				dGradientRun = oBaseLine(ip).dOff - oBaseLine(ip - 1).dOff
				dGradientRise = oBaseLine(ip).dZ - oBaseLine(ip - 1).dZ

				''
				Dim dGrad As Double

				''
				dGrad = Math.Abs(dGradientRise / dGradientRun) * 100.0


				If Math.Abs(dGradientRun) > 0.01 AndAlso dGrad >= 0.01 Then
					''
					Dim sGradientText As String

					''
					If dGrad <= 10.0 Then
						sGradientText = dGrad.ToString("0.00") + "%"
					Else
						Dim dGrad2 As Double
						Dim sGradText As String
						Dim iPos As Integer
						Dim sChar As String
						' From 10% to 100% the ratio is 1:(100/grade); above 100% it is
						' (grade/100):1. For example 33.33% gives "1:3", 66.67% gives "1:1.5" and
						' 300% gives "3:1".
						If dGrad <= 100.0 Then
							''invert
							dGrad2 = 100.0 / dGrad
						Else
							dGrad2 = dGrad * 0.01
						End If

						''
						sGradText = dGrad2.ToString("0.00")

						''
						For iPos = 1 To Len(sGradText)
							sChar = Mid(sGradText, Len(sGradText), 1)
							If sChar = "0" Then
								sGradText = Mid(sGradText, 1, Len(sGradText) - 1)

							ElseIf sChar = "." Or sChar = "," Then
								sGradText = Mid(sGradText, 1, Len(sGradText) - 1)
								Exit For

							Else
								Exit For

							End If
						Next

						''
						If dGrad <= 100.0 Then
							sGradientText = "1:" + sGradText
						Else
							sGradientText = sGradText + ":1"

						End If
					End If

					''
					oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip - 1).dOff, oBaseLine(ip - 1).dZ, dCadx, dCady)
					Dim pt0 As New Point2d(dCadx, dCady)
					oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, oBaseLine(ip).dZ, dCadx, dCady)
					Dim pt1_2 As New Point2d(dCadx, dCady)
					' dAngle points from the lower-offset point to the higher one, and dAngle2
					' points the opposite way.
					Dim dAngle As Double = Utility.AngleFromXAxis(pt0, pt1_2)
					Dim dAngle2 As Double = Utility.AngleFromXAxis(pt1_2, pt0)

					''insert label
					pt3d = New Point3d((pt0.X + pt1_2.X) * 0.5, ((pt0.Y + pt1_2.Y) * 0.5) + (1.9 * dScale), 0)
					oText = New Autodesk.AutoCAD.DatabaseServices.DBText
					oText.TextString = sGradientText
					oText.Position = pt3d
					oText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
					oText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBottom
					oText.AlignmentPoint = pt3d
					oText.Layer = sTopLayer
					oText.Height = 1.9 * dScale
					oText.Rotation = dAngle
					oText.XData = oRb
					btr.AppendEntity(oText)
					tm.AddNewlyCreatedDBObject(oText, True)

					''insert arrow
					If dGrad <= 10.0 Then
						pt3d = pt3d + New Autodesk.AutoCAD.Geometry.Vector3d(0, -1.9 * dScale * 0.5, 0)
						Dim oArrowBx As BlockReference = New BlockReference(pt3d, oArrowtemplate)
						oArrowBx.Rotation = 0.0
						oArrowBx.ScaleFactors = New Scale3d(dScale, dScale, dScale)
						oArrowBx.Layer = sTopLayer
						oArrowBx.XData = oRb
						If dGradientRise <= 0.0 Then
							oArrowBx.Rotation = dAngle
						Else
							oArrowBx.Rotation = dAngle2
						End If
						btr.AppendEntity(oArrowBx)
						tm.AddNewlyCreatedDBObject(oArrowBx, True)
					End If

				End If

			Next

		End If

		Return 1.0
	End Function
	''' <summary>
	''' Builds the datum band from the points of links coded "Datum". Below the lowest point it
	''' draws a row of vertical elevation labels, then, lower again, the distance texts, a dimension
	''' line and ticks. The point collection, sort and label rules match DrawTopLabels, and no
	''' grades are drawn.
	''' </summary>
	Private Sub DrawDatumLabels(ByRef oSecView As SectionView, ByRef oBline As Baseline, ByRef SubAss As AppliedAssembly, ByRef tm As Transaction, ByRef btr As BlockTableRecord)
		''
		''generate base line
		Dim oBaseLine() As OffsetPoints = Nothing
		Dim iPointsSoFar As Integer = -1

		''create layer
		Dim sTopLayer As String = sLayer + "-DATUM"
		AcadUtilsFunctions.CreateLayer(sTopLayer, 7, False)

		''
		Dim oText As DBText = Nothing

		''
		Dim oRb As New ResultBuffer
		AcadUtilsFunctions.WriteRegApp("RDVSECELEV")

		''Add elevation to results Extended Data buffer
		''code: number 1001 for ExtendedData, group codes (1000) for strings, (1004) for binary data.
		''Extended Data(xdata): the RegApp / AppID (regapp) name
		''Create a new result buffer, containing the Extended Data for the point.
		oRb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVSECELEV"))
		oRb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oSecView.Handle.ToString))


		''look for datum
		For il = 0 To SubAss.Links.Count - 1
			Dim oLink = SubAss.Links(il)
			If oLink IsNot Nothing Then
				If bPave(oLink, "Datum") = True Then
					''
					Dim dAve As Double = 0
					For ip = 0 To oLink.CalculatedPoints.Count - 1
						dAve += oLink.CalculatedPoints.Item(ip).StationOffsetElevationToBaseline.Y
					Next
					dAve /= oLink.CalculatedPoints.Count

					''generating baseline
					For ip = 0 To oLink.CalculatedPoints.Count - 1
						''get the point
						Dim oPt = oLink.CalculatedPoints.Item(ip).StationOffsetElevationToBaseline
						Dim pt3dSecondary = oBline.StationOffsetElevationToXYZ(oPt)

						''
						If oPt.Y > dAve Then
							oPt = New Point3d(oPt.X, oPt.Y - 0.000001, oPt.Z)
						Else
							oPt = New Point3d(oPt.X, oPt.Y + 0.000001, oPt.Z)
						End If

						''
						add_point(pt3dSecondary, oPt, oBaseLine, iPointsSoFar)

					Next

				End If
			End If
		Next

		''
		If iPointsSoFar = -1 Then
			Return
		End If

		''
		Dim bSwapped As Boolean = False
		Do Until bSwapped = True
			bSwapped = True
			For ip = 1 To iPointsSoFar
				If oBaseLine(ip).dOff < oBaseLine(ip - 1).dOff Then
					''SWAP
					Dim str_temp As OffsetPoints = oBaseLine(ip - 1)
					oBaseLine(ip - 1) = oBaseLine(ip)
					oBaseLine(ip) = str_temp
					bSwapped = False
				End If
			Next
		Loop

		''
		Dim dHigh As Double = -9999.0
		Dim dLow As Double = 9999.0
		For ip = 0 To iPointsSoFar
			If dHigh < oBaseLine(ip).dZ Then dHigh = oBaseLine(ip).dZ
			If dLow > oBaseLine(ip).dZ Then dLow = oBaseLine(ip).dZ
		Next

		''put arbitrary label
		Dim oTmpText As New Autodesk.AutoCAD.DatabaseServices.DBText
		oTmpText.TextString = "999.99"
		oTmpText.Position = New Point3d(0, 0, 0)
		oTmpText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
		oTmpText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
		oTmpText.AlignmentPoint = New Point3d(0, 0, 0)
		oTmpText.Height = 1.9 * dScale
		oTmpText.Rotation = 0.5 * Math.PI ''90.0
		Dim dPrime As Double = oTmpText.GeometricExtents.MaxPoint.Y - oTmpText.GeometricExtents.MinPoint.Y
		oTmpText.Dispose()
		oTmpText = Nothing

		''move the valuues one text height below the lowst point
		dLow = dLow - dPrime - (1.9 * dScale)

		''
		Dim dCadx As Double = 0.0
		Dim dCady As Double = 0.0

		''
		Dim pt1 As Point2d = Point2d.Origin

		''
		Dim pt2 As Point2d = Point2d.Origin

		''
		Dim pt3d As Point3d = Point3d.Origin
		Dim pt3d_2 As Point3d = Point3d.Origin
		Dim lineObj As acDb.Line = Nothing

		''right hand data
		Dim dDist As Double = 0.0
		oSecView.FindXYAtOffsetAndElevation(oBaseLine(0).dOff, dLow, dCadx, dCady)
		pt1 = New Point2d(dCadx, dCady)
		Dim dLastAltText As Double = -999999.0
		Dim dXlast As Double = pt1.X - 100
		' The same right-side placement as the top band, with dLow as the row elevation.
		For ip = 0 To iPointsSoFar
			''on the right side
			If oBaseLine(ip).dOff >= 0.0 Then

				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dLow, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				If ip < iPointsSoFar Then dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip + 1).dOff)

				''
				Dim sLabel As String = oBaseLine(ip).dZ.ToString("0.00")

				''find label position
				Dim ptLabel As New Point3d

				If dDist < 1.9 * dScale Then
					''
					pt1 = pt1 + New Autodesk.AutoCAD.Geometry.Vector2d(-2.3 * dScale, 0)

				End If

				''within previous elevation
				If pt1.X - dXlast < 1.9 * dScale Then
					pt1 = New Point2d(dXlast + (2.3 * dScale), pt1.Y)
				End If

				''
				oText = New Autodesk.AutoCAD.DatabaseServices.DBText
				oText.TextString = sLabel
				oText.Position = ptLabel
				oText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
				oText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
				oText.AlignmentPoint = New Point3d(pt1.X, pt1.Y, 0)
				oText.Layer = sTopLayer
				oText.Height = 1.9 * dScale
				oText.Rotation = Math.Atan(1) * 2
				oText.XData = oRb
				btr.AppendEntity(oText)
				tm.AddNewlyCreatedDBObject(oText, True)

				''
				dXlast = pt1.X
				If dLastAltText = -999999.0 Then dLastAltText = dXlast
			End If
		Next


		''left hand data
		oSecView.FindXYAtOffsetAndElevation(oBaseLine(iPointsSoFar).dOff, dLow, dCadx, dCady)
		pt1 = New Point2d(dCadx, dCady)

		Dim dXlast_2 As Double = pt1.X + 100
		If dLastAltText <> -999999.0 Then dXlast_2 = dLastAltText
		' The same left-side pass as the top band, starting from the first right-side label when
		' one exists.
		For ip = iPointsSoFar To 0 Step -1
			''on the left side
			If oBaseLine(ip).dOff < 0.0 Then

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dLow, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				If ip > 0 Then dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip - 1).dOff)

				''
				Dim sLabel As String = oBaseLine(ip).dZ.ToString("0.00")

				''find label position
				Dim ptLabel As New Point3d

				''check if overlap
				If dDist < 1.9 * dScale Then
					pt1 = pt1 + New Autodesk.AutoCAD.Geometry.Vector2d(2.3 * dScale, 0)

				End If

				''within previous elevation
				If dXlast_2 - pt1.X < 1.9 * dScale Then
					pt1 = New Point2d(dXlast_2 - (2.3 * dScale), pt1.Y)

				End If

				''
				oText = New Autodesk.AutoCAD.DatabaseServices.DBText
				oText.TextString = sLabel
				oText.Position = ptLabel
				oText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
				oText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
				oText.AlignmentPoint = New Point3d(pt1.X, pt1.Y, 0)
				oText.Layer = sTopLayer
				oText.Height = 1.9 * dScale
				oText.Rotation = Math.Atan(1) * 2
				oText.XData = oRb
				btr.AppendEntity(oText)
				tm.AddNewlyCreatedDBObject(oText, True)

				''
				dXlast_2 = pt1.X

			End If

		Next


		''lower line
		dLow = dLow - (1.5 * dScale) - (1.9 * 3 * dScale)

		''distance
		For ip = 0 To iPointsSoFar - 1
			dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip + 1).dOff)

			''check > than 0.01 m
			If dDist > 0.01 Then

				''
				Dim sLabel As String = dDist.ToString("0.00")

				''find label position
				Dim ptLabel As New Point3d

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dLow, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip + 1).dOff, dLow, dCadx, dCady)
				pt2 = New Point2d(dCadx, dCady)

				''
				ptLabel = New Point3d((pt1.X + pt2.X) * 0.5, pt1.Y + (1.0 * dScale), 0)

				''
				oText = New Autodesk.AutoCAD.DatabaseServices.DBText
				oText.TextString = dDist.ToString("0.00")
				oText.Position = ptLabel
				oText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextMid
				oText.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBottom
				oText.AlignmentPoint = ptLabel
				oText.Layer = sTopLayer
				oText.Height = 1.9 * dScale
				oText.Rotation = 0.0
				oText.XData = oRb

				''check it doesnt overlap
				If oText.GeometricExtents.MaxPoint.X - oText.GeometricExtents.MinPoint.X > dDist Then
					' A label wider than its distance is raised as in the top band, but nothing
					' records it here.
					ptLabel = New Point3d((pt1.X + pt2.X) * 0.5, pt1.Y + (1.9 * dScale) + ((1.9 * dScale) * 0.5), 0)
					oText.Position = ptLabel
					oText.AlignmentPoint = ptLabel
				End If

				''
				btr.AppendEntity(oText)
				tm.AddNewlyCreatedDBObject(oText, True)

			End If


		Next

		''insert line
		''
		oSecView.FindXYAtOffsetAndElevation(oBaseLine(0).dOff, dLow, dCadx, dCady)
		pt1 = New Point2d(dCadx, dCady)

		''
		pt2 = Point2d.Origin

		''
		pt3d = New Point3d(pt1.X - (1.0 * dScale), pt1.Y - (1.0 * dScale), 0)
		pt3d_2 = New Point3d(pt1.X + (1.0 * dScale), pt1.Y + (1.0 * dScale), 0)
		' The datum band's left-end tick, followed by the segments and right-end ticks for pairs
		' more than 0.01 apart.
		lineObj = New Line(pt3d, pt3d_2)
		lineObj.XData = oRb
		lineObj.Layer = sTopLayer
		btr.AppendEntity(lineObj)
		tm.AddNewlyCreatedDBObject(lineObj, True)

		''plot lower layer data
		For ip = 0 To iPointsSoFar - 1
			dDist = Abs(oBaseLine(ip).dOff - oBaseLine(ip + 1).dOff)

			''check > than 0.01 m
			If dDist > 0.01 Then

				''create distance
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip).dOff, dLow, dCadx, dCady)
				pt1 = New Point2d(dCadx, dCady)

				''
				oSecView.FindXYAtOffsetAndElevation(oBaseLine(ip + 1).dOff, dLow, dCadx, dCady)
				pt2 = New Point2d(dCadx, dCady)

				''insert line
				lineObj = New Line(New Point3d(pt1.X, pt1.Y, 0), New Point3d(pt2.X, pt2.Y, 0))
				lineObj.Layer = sTopLayer
				lineObj.XData = oRb
				btr.AppendEntity(lineObj)
				tm.AddNewlyCreatedDBObject(lineObj, True)

				''insert ticks
				pt3d = New Point3d(pt2.X - (1.0 * dScale), pt2.Y - (1.0 * dScale), 0)
				pt3d_2 = New Point3d(pt2.X + (1.0 * dScale), pt2.Y + (1.0 * dScale), 0)
				lineObj = New Line(pt3d, pt3d_2)
				lineObj.Layer = sTopLayer
				lineObj.XData = oRb
				btr.AppendEntity(lineObj)
				tm.AddNewlyCreatedDBObject(lineObj, True)

			End If
		Next

	End Sub
	''' <summary>
	''' The first call creates a one-element array. Later calls drop a point lying within 0.15
	''' offset and 0.01 elevation of any stored point; otherwise the array grows by one with ReDim
	''' Preserve and lPoints is raised. Against a stored point at offset 3.50, elevation 100.00, a
	''' point at 3.60/100.005 is dropped and 3.60/100.15 is kept.
	''' </summary>
	Private Sub add_point(ByRef WorldPoint As Point3d, ByRef SecPoint As Point3d, ByRef SecPoints() As OffsetPoints, ByRef lPoints As Integer)
		If lPoints = -1 Then
			lPoints = lPoints + 1
			ReDim SecPoints(0 To lPoints)
			SecPoints(lPoints).dx = WorldPoint.X
			SecPoints(lPoints).dy = WorldPoint.Y
			SecPoints(lPoints).dZ = WorldPoint.Z
			SecPoints(lPoints).dOff = SecPoint.Y
			Exit Sub
		End If

		''
		For ip = 0 To lPoints
			''offset and elevation are used to detect duplicates
			If Math.Abs(SecPoints(ip).dOff - SecPoint.Y) < 0.15 Then
				If Math.Abs(SecPoints(ip).dZ - WorldPoint.Z) < 0.01 Then
					Exit Sub
				End If
			End If
		Next

		''
		lPoints = lPoints + 1
		ReDim Preserve SecPoints(0 To lPoints)
		SecPoints(lPoints).dx = WorldPoint.X
		SecPoints(lPoints).dy = WorldPoint.Y
		SecPoints(lPoints).dZ = WorldPoint.Z
		SecPoints(lPoints).dOff = SecPoint.Y

	End Sub
	''' <summary>
	''' True when any corridor code on the link equals sCode, ignoring case; the comparison is exact
	''' otherwise, so "Top" does not match "TopCurb".
	''' </summary>
	Public Function bPave(ByRef oLink1 As Autodesk.Civil.DatabaseServices.CalculatedLink, ByVal sCode As String) As Boolean
		Dim bFound As Boolean = False
		For ii = 0 To oLink1.CorridorCodes.Count - 1
			If UCase(oLink1.CorridorCodes(ii)) = UCase(sCode) Then
				bFound = True
				Exit For
			End If
		Next

		Return bFound

	End Function
	''' <summary>
	''' Returns the first alignment, in the document's order, whose sample line group ids include
	''' SLG_ID, and sets the name out parameter. ObjectId.GetObject opens through the top
	''' transaction, so one must be active when this runs.
	''' </summary>
	Private Function GetAlignmentIDBySLG_ID(ByRef SLG_ID As ObjectId, ByRef cAlignment_name As String) As ObjectId

		''
		Dim oal_ID As ObjectId = ObjectId.Null
		Dim Al_ID As ObjectId = ObjectId.Null

		''
		Dim oCivDoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

		''
		For ial = 0 To oCivDoc.GetAlignmentIds.Count - 1
			Al_ID = oCivDoc.GetAlignmentIds().Item(ial)
			Dim oAlign As Alignment = TryCast(Al_ID.GetObject(OpenMode.ForRead), Alignment)

			''
			If oAlign IsNot Nothing Then
				If oAlign.GetSampleLineGroupIds.IndexOf(SLG_ID) >= 0 Then

					''
					oal_ID = Al_ID
					cAlignment_name = oAlign.Name
					Exit For
				End If
			End If
		Next


		''
		Return oal_ID

	End Function
	''' <summary>
	''' Returns the id of block "SYVIREXSecArrow", creating it in its own transaction the first time
	''' it is needed; any exception yields ObjectId.Null.
	''' </summary>
	Private Function MakeArrowBlock() As ObjectId
		Dim oID As ObjectId = ObjectId.Null

		Try

			''
			Using objTrans As Transaction = _
			Autodesk.AutoCAD.ApplicationServices.Core.Application.
			DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

				''open block table
				Dim blockTbl As BlockTable = objTrans.GetObject _
				(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, _
				Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)


				''
				Dim oBTReg As BlockTableRecord = New BlockTableRecord()

				''add block name
				oBTReg.Name = "SYVIREXSecArrow"

				''insertion at 0,0
				oBTReg.Origin = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)

				''add units
				oBTReg.Units = Autodesk.AutoCAD.DatabaseServices.UnitsValue.Undefined
				oBTReg.Annotative = AnnotativeStates.True

				''if not exists add block
				If blockTbl.Has("SYVIREXSecArrow") = False Then
					''so can write to block table
					blockTbl.UpgradeOpen()

					''Add block table record to block table
					blockTbl.Add(oBTReg)

					''downgrade block table to read
					blockTbl.DowngradeOpen()

					''
					Dim pt3dColl As Autodesk.AutoCAD.Geometry.Point3dCollection = _
					New Autodesk.AutoCAD.Geometry.Point3dCollection
					' An open polyline running from (-5,0) to the tip (5,0) and out to both head
					' barbs: a 10-unit arrow pointing along +X, scaled by dScale on insertion.
					pt3dColl.Add(New Point3d(-5, 0, 0))
					pt3dColl.Add(New Point3d(5, 0, 0))
					pt3dColl.Add(New Point3d(2.4789, 0.4445, 0))
					pt3dColl.Add(New Point3d(5, 0, 0))
					pt3dColl.Add(New Point3d(2.4789, -0.4445, 0))

					''
					Dim pline As Autodesk.AutoCAD.DatabaseServices.Polyline2d = _
					New Autodesk.AutoCAD.DatabaseServices.Polyline2d _
					(Autodesk.AutoCAD.DatabaseServices.Poly2dType.SimplePoly, pt3dColl, 0, False, 0, 0, Nothing)
					pline.Layer = "0"


					''
					oBTReg.AppendEntity(pline)

					''
					objTrans.AddNewlyCreatedDBObject(pline, True)

					''
					objTrans.AddNewlyCreatedDBObject(oBTReg, True)

					''
					oID = oBTReg.ObjectId
				Else
					oID = blockTbl("SYVIREXSecArrow")
				End If

				''
				objTrans.Commit()

			End Using

		Catch ex As Exception
			oID = ObjectId.Null
		End Try

		''
		Return oID
	End Function
	''' <summary>
	''' Selects every TEXT, INSERT and LINE carrying "RDVSECELEV" xdata and erases those whose
	''' second xdata item equals cHandle, removing only that view's annotation. Any non-OK selection
	''' status, including an empty result, returns quietly; exceptions are shown in a message box.
	''' </summary>
	Private Sub DeleteByXData(ByRef cHandle As String)

		''select TEXT,INSERT,LINE with given XDATA
		Try
			''
			Dim acType(1) As TypedValue
			acType.SetValue(New TypedValue(DxfCode.Start, "TEXT,INSERT,LINE"), 0)
			acType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVSECELEV"), 1)
			Dim acSelFtr As New SelectionFilter(acType)
			Dim PSR As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(acSelFtr)
			If PSR.Status <> PromptStatus.OK Then
				Exit Sub
			End If

			''
			Dim selSet As SelectionSet = PSR.Value

			''Get the transaction manager
			Dim acTransMgr As Autodesk.AutoCAD.ApplicationServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager

			''
			Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acTransMgr.StartTransaction()

				''Loop through each entity and erase the matching ones
				For Each sObjId As ObjectId In selSet.GetObjectIds()

					''
					Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = _
					acTransMgr.GetObject(sObjId, OpenMode.ForWrite, True)

					''if same handle
					If acEnt.XData(1).value = cHandle Then
						''Erase the entity
						acEnt.Erase(True)
					End If

				Next

				''
				acTrans.Commit()

			End Using


		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Sub
End Class
