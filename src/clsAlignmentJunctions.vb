' Marks where alignments cross in plan inside the profile views of the active Civil 3D drawing.
' DrawJunctions intersects every ordered pair of distinct alignments and hands the crossing points
' to CreateJunction. For each point, CreateJunction labels the second alignment's profile
' elevations through AddZlav, then calls AddFlag to draw an elevation span line and a named flag
' in the first alignment's profile views. All drawing goes into model space through the
' transaction supplied by acd.GetTransaction, which is committed here only when this code claimed
' it. AddTextStyle and CreateFlagBlock create the text style and the RDVFLAG block when they are
' missing and reuse them afterwards. Civil, argument and AutoCAD runtime exceptions are caught at
' most levels, so one failing alignment, profile or view does not stop the rest.
Option Explicit On
Option Infer Off

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Alignment = Autodesk.Civil.DatabaseServices.Alignment
Imports ProfileView = Autodesk.Civil.DatabaseServices.ProfileView

Public Class clsAlignmentJunctions

    '+ Allow more than 2 alignments to cross.

    Public Sub DrawJunctions()

        ' The loops below run over ordered pairs, so a crossing of A and B is handled twice, once
        ' as (A, B) and once as (B, A). With three alignments that makes six IntersectWith calls,
        ' and each crossing can be marked in the profile views of both alignments.
        Dim oId1 As ObjectId = ObjectId.Null
        Dim oId2 As ObjectId = ObjectId.Null
        '+ Req's tm and btr from <GetTransaction>, and will dispose tm and commit if claimed
        Dim tm As Transaction = Nothing

        Dim bClaimed As Boolean = False
        Try
            ' The call fills tm and reports through bClaimed whether this method owns it. A Using
            ' on Nothing disposes nothing, so a transaction owned by a caller stays open for that
            ' caller to finish.
            acd.GetTransaction(tm, bClaimed)
            Using If(bClaimed, tm, Nothing)
                ' Open Model Space
                Dim bt As BlockTable = tm.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)

                ' Clean Existing Junction Labels Layer
                Using btr As BlockTableRecord = tm.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' EraseByLayer is called on the junction layer before any new marks are drawn,
                    ' since every model-space entity created below is placed on C-ROAD-JUNCTION.
                    EraseByLayer("C-ROAD-JUNCTION", "*")

                    Dim oCDoc As CivilDocument = CivilApplication.ActiveDocument
                    ' The plane through the origin with a Z normal is the projection plane passed
                    ' to IntersectWith, so crossings are found in plan.
                    Dim oIntersectPlan As New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1))
                    Dim oAlign1, oAlign2 As Alignment

                    For i As Integer = 0 To oCDoc.GetAlignmentIds.Count - 1
                        oId1 = oCDoc.GetAlignmentIds(i)
                        If oId1 <> ObjectId.Null Then
                            oAlign1 = TryCast(oId1.GetObject(OpenMode.ForRead), Alignment)
                            If oAlign1 IsNot Nothing Then
                                For j As Integer = 0 To oCDoc.GetAlignmentIds.Count - 1
                                    oId2 = oCDoc.GetAlignmentIds(j)
                                    ' Skipping equal ids keeps an alignment from being intersected
                                    ' with itself.
                                    If oId1 <> oId2 Then
                                        oAlign2 = TryCast(oId2.GetObject(OpenMode.ForRead), Alignment)
                                        If oAlign2 IsNot Nothing Then
                                            Dim oPointCollection As New Point3dCollection
                                            ' The per-pair Try lets the loop go on to the next
                                            ' pair when one intersection or junction fails.
                                            Try
                                                ' OnBothOperands keeps only points that lie on both
                                                ' alignments as drawn, without extending either one;
                                                ' two alignments that cross twice yield two points.
                                                oAlign1.IntersectWith(oAlign2, Intersect.OnBothOperands, oIntersectPlan, oPointCollection, Nothing, Nothing)

                                                If oPointCollection.Count > 0 Then
                                                    CreateJunction(tm, btr, oAlign1, oAlign2, oPointCollection)
                                                End If
                                            Catch ex As Autodesk.Civil.CivilException
                                            Catch ex As ArgumentException
                                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                            End Try
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End Using
                ' The commit runs after the model space Using block closes. When the transaction
                ' belongs to a caller, committing is left to that caller.
                If bClaimed Then tm.Commit()
            End Using
        Catch ex As Autodesk.Civil.CivilException
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' For each crossing point, finds the station on both alignments. It then labels every profile
    ''' of the second alignment at its station in the first alignment's profile views. Once at least
    ''' one label succeeded, it adds a flag spanning the lowest to the highest elevation found.
    ''' </summary>
    Private Sub CreateJunction(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef oAlign1 As Alignment, ByRef oAlign2 As Alignment, ByRef points As Point3dCollection)
        Dim iCount As Integer = points.Count
        Dim i As Integer = 0
        Dim dAlign1sta, dAlign2sta, dObjElev2, dObjOffset2, dMinElev, dMaxElev As Double
        Dim ptTmp As Point3d

        dAlign1sta = 0
        dAlign2sta = 0
        dObjOffset2 = 0
        dObjElev2 = 0
        dMinElev = 0
        Try
            For i = 0 To iCount - 1
                ptTmp = points(i)
                ' The sentinels are reset for each point so the first elevation read replaces
                ' both: with profiles at 102.5 and 98.0, the span becomes 98.0 to 102.5.
                dMinElev = 9999999
                dMaxElev = -999
                ' Only the stations are used, and dObjOffset2 receives both offsets. The first
                ' station places marks horizontally in alignment 1's views; the second is used to
                ' read alignment 2's profiles.
                oAlign1.StationOffset(ptTmp.X, ptTmp.Y, dAlign1sta, dObjOffset2)
                oAlign2.StationOffset(ptTmp.X, ptTmp.Y, dAlign2sta, dObjOffset2)

                Dim iProfileCount As Integer = 0

                'Add objects for all profiles
                For Each objectId As ObjectId In oAlign2.GetProfileIds
                    Try
                        Dim oObjProfile As Autodesk.Civil.DatabaseServices.Profile
                        oObjProfile = TryCast(objectId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                        ' The -999 preset marks that no elevation was read. A failure in
                        ' ElevationAt is caught below and leaves that profile out of both the
                        ' labels and the span.
                        dObjElev2 = -999
                        dObjElev2 = oObjProfile.ElevationAt(dAlign2sta)
                        If dObjElev2 <> -999 Then
                            ' AddZlav returns 1 unless it caught an exception. The count is
                            ' therefore of profiles whose labelling did not fail, even when no
                            ' profile view covered the station.
                            iProfileCount = iProfileCount + AddZlav(tm, btr, oAlign1, dAlign1sta, dObjElev2, oObjProfile)
                            If dObjElev2 < dMinElev Then
                                dMinElev = dObjElev2
                            End If
                            If dObjElev2 > dMaxElev Then
                                dMaxElev = dObjElev2
                            End If
                        End If

                    Catch ex As Autodesk.Civil.CivilException
                    Catch ex As ArgumentException
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                Next

                ' No flag is drawn at a point where no profile was labelled, which also keeps the
                ' sentinel span values from reaching AddFlag.
                If iProfileCount > 0 Then
                    AddFlag(tm, btr, oAlign1, oAlign2, dAlign1sta, dMinElev, dMaxElev)
                End If
            Next
        Catch ex As Autodesk.Civil.CivilException
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a junction mark in every profile view of oAlign whose station range includes dl. The
    ''' mark is a T of two 5-unit horizontal arms and a 1-unit downward tick at the view point for
    ''' (dl, dElev), with the elevation text to the right and the profile name to the left. Returns
    ''' 1 when it finishes and 0 when an exception was caught.
    ''' </summary>
    Private Function AddZlav(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef oAlign As Alignment, ByRef dl As Double, ByRef dElev As Double, ByRef oProfile As Autodesk.Civil.DatabaseServices.Profile) As Integer
        Try
            Const dScale As Double = 5
            Const sCivilLayerName As String = "C-ROAD-JUNCTION"

            ' The layer is created before use because assigning Layer a name that is missing from
            ' the layer table raises an error.
            CreateLayer(sCivilLayerName, 1, False)

            Dim dX, dY As Double
            dX = 0
            dY = 0

            For Each proviewid As ObjectId In oAlign.GetProfileViewIds
                Dim oProView As ProfileView = TryCast(tm.GetObject(proviewid, OpenMode.ForRead), ProfileView)
                ' The range check includes both ends, so a station exactly at a view's start or
                ' end still gets marked.
                If dl >= oProView.StationStart And dl <= oProView.StationEnd Then
                    ' Converts the station and elevation to drawing X and Y for this view,
                    ' returned through dX and dY.
                    oProView.FindXYAtStationAndElevation(dl, dElev, dX, dY)

                    Dim ptCenter, ptTo As Point3d
                    Dim oLine As Line

                    ptCenter = New Point3d(dX, dY, 0)
                    ' The arm length dScale is in drawing units and is not multiplied by g_Scale,
                    ' unlike the text height below.
                    ptTo = New Point3d(dX + dScale, dY, 0)
                    oLine = New Line(ptCenter, ptTo)

                    oLine.Layer = sCivilLayerName
                    btr.AppendEntity(oLine)
                    tm.AddNewlyCreatedDBObject(oLine, True)


                    ptCenter = New Point3d(dX, dY, 0)
                    ptTo = New Point3d(dX - dScale, dY, 0)
                    oLine = New Line(ptCenter, ptTo)

                    oLine.Layer = sCivilLayerName
                    btr.AppendEntity(oLine)
                    tm.AddNewlyCreatedDBObject(oLine, True)

                    ptCenter = New Point3d(dX, dY, 0)
                    ptTo = New Point3d(dX, dY - 1, 0)
                    oLine = New Line(ptCenter, ptTo)

                    oLine.Layer = sCivilLayerName
                    btr.AppendEntity(oLine)
                    tm.AddNewlyCreatedDBObject(oLine, True)

                    ' This is called once per matching view; the style is added only when absent,
                    ' so repeat calls change nothing.
                    AddTextStyle()

                    Dim oTextStyleId As ObjectId = TextStyleID("Civil3dIL_simhebFont")

                    Dim eleText As New DBText
                    eleText.TextStyleId = oTextStyleId
                    ' Two decimals are shown, e.g. 102.456 appears as 102.46.
                    eleText.TextString = String.Format("{0:0.00}", dElev)

                    ' Left-bottom justification anchors the elevation text at the tip of the right
                    ' arm, raised by one g_Scale unit. With a non-default justification,
                    ' AlignmentPoint rather than Position fixes where the text sits.
                    Dim ptEleText As Point3d = New Point3d(dX + dScale, dY + 1 * Civil3DApp.g_Scale(), 0)
                    eleText.Position = ptEleText
                    eleText.Layer = sCivilLayerName
                    eleText.HorizontalMode = TextHorizontalMode.TextLeft
                    eleText.VerticalMode = TextVerticalMode.TextBottom
                    eleText.AlignmentPoint = ptEleText
                    eleText.Height = dScale * Civil3DApp.g_Scale()

                    btr.AppendEntity(eleText)
                    tm.AddNewlyCreatedDBObject(eleText, True)

                    Dim eleObj As New DBText
                    eleObj.TextStyleId = oTextStyleId
                    eleObj.TextString = oProfile.Name

                    ' Right justification makes the profile name end at the tip of the left arm,
                    ' mirroring the elevation text.
                    Dim ptObj As Point3d = New Point3d(dX - dScale, dY + 1 * Civil3DApp.g_Scale(), 0)
                    eleObj.Position = ptObj
                    eleObj.Layer = sCivilLayerName
                    eleObj.HorizontalMode = TextHorizontalMode.TextRight
                    eleObj.VerticalMode = TextVerticalMode.TextBottom
                    eleObj.AlignmentPoint = ptObj
                    eleObj.Height = dScale * Civil3DApp.g_Scale()

                    btr.AppendEntity(eleObj)
                    tm.AddNewlyCreatedDBObject(eleObj, True)
                End If
            Next
        Catch ex As Autodesk.Civil.CivilException
            ' Entities appended before the exception stay in the transaction; only the return
            ' value reports the failure.
            Return 0
        Catch ex As ArgumentException
            Return 0
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return 0
        End Try
        ' This is also returned when no profile view of oAlign covers dl and nothing was drawn.
        Return 1
    End Function

    ''' <summary>
    ''' Adds the Civil3dIL_simhebFont text style using SIMPHEB.shx when the text style table lacks
    ''' it, following the same claimed-transaction pattern as DrawJunctions. The table is opened for
    ''' write even when the style already exists.
    ''' </summary>
    Public Sub AddTextStyle()
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Transaction = Nothing

        Dim bClaimed As Boolean = False
        Try
            acd.GetTransaction(tm, bClaimed)
            Using If(bClaimed, tm, Nothing)
                Const sStyleName As String = "Civil3dIL_simhebFont"

                ' Open Text style table for write
                Dim pHebTextStyleTable As TextStyleTable = tm.GetObject(db.TextStyleTableId, OpenMode.ForWrite, False)

                If Not pHebTextStyleTable.Has(sStyleName) Then
                    Dim pHebTextStyleTableRecord As New TextStyleTableRecord

                    pHebTextStyleTableRecord.Name = sStyleName
                    pHebTextStyleTableRecord.FileName = "SIMPHEB.shx"
                    ' IsShapeFile False makes the record a text font style rather than a shape
                    ' style.
                    pHebTextStyleTableRecord.IsShapeFile = False
                    pHebTextStyleTableRecord.TextSize = 1
                    pHebTextStyleTableRecord.XScale = 1

                    'Add the new Text style
                    pHebTextStyleTable.Add(pHebTextStyleTableRecord)
                    ' The record is added to the table before AddNewlyCreatedDBObject, so it
                    ' already has its ObjectId when the transaction registers it.
                    tm.AddNewlyCreatedDBObject(pHebTextStyleTableRecord, True)
                End If

                ' We are done - commit make the changes 
                If bClaimed Then tm.Commit()
            End Using

        Catch ex As Autodesk.Civil.CivilException
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Creates a text style named Civil3d_IL_HEB_Style, or takes the one already there, and makes it
    ''' the current style. It returns the current style id.
    ''' </summary>
    Public Function HebFont() As ObjectId

        ' Uses its own transaction from StartTransaction rather than the shared acd one; when
        ' another transaction is active, this one nests inside it.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim tr As Transaction = db.TransactionManager.StartTransaction
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = doc.Editor

        Using tr
            'get the textstyle table from the db
            Dim tst As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForWrite, False)
            If tst.Has("Civil3d_IL_HEB_Style") Then
                ' For an existing style, it is made current and the transaction is committed
                ' before returning; the Using block still disposes tr on the early return.
                db.Textstyle = tst("Civil3d_IL_HEB_Style")
                tr.Commit()
                Return db.Textstyle
            End If

            'Create the new text style and set its properties
            Dim tsr As New TextStyleTableRecord

            'Give the text style table record its name
            tsr.Name = "Civil3d_IL_HEB_Style"

            'Add the new Text style
            tst.Add(tsr)
            tsr.FileName = "SIMPHEB.shx"
            tsr.Font = New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor("SIMPHEB", True, True, 0, 0)
            tr.AddNewlyCreatedDBObject(tsr, True)

            'Make it the current text style
            db.Textstyle = tsr.ObjectId

            'We are done - commit make the changes 
            tr.Commit()
        End Using

        ' Reached only on the create path, returning the new style's id, which was made current
        ' above.
        Return db.Textstyle
    End Function

    ''' <summary>
    ''' Returns the id of the RDVFLAG block definition, building it first when the block table lacks
    ''' it. The block is a red pole from the origin up to y 40, topped by a banner between y 30 and
    ''' y 40 with notched ends, plus a FlagReferenceName attribute at y 41. The insertion point is
    ''' the foot of the pole, so in AddFlag the pole stands on the top of the elevation span.
    ''' </summary>
    Private Function CreateFlagBlock() As ObjectId
        Dim dHeight As Double = 5
        Dim oObjIdFlag As ObjectId = ObjectId.Null
        Dim bAbort As Boolean = False
        '+ Color red
        Const FLAG_COLOR As Integer = 1
        Dim sCivilLayerName As String = "0"

        Try
            ' Started while the caller's transaction is active, this transaction nests within it,
            ' so the block definition persists only if the outer transaction also commits.
            Using tm As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tm.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                If Not bt.Has("RDVFLAG") Then
                    Dim oTextStyleId As ObjectId
                    AddTextStyle()
                    oTextStyleId = TextStyleID("Civil3dIL_simhebFont")

                    ' Falls back to the current text style when the named style cannot be found.
                    If oTextStyleId = ObjectId.Null Then
                        oTextStyleId = GetCurrentTestStyleID()
                    End If

                    Dim btrCommonBL As New BlockTableRecord
                    btrCommonBL.Name = "RDVFLAG"
                    btrCommonBL.Origin = New Point3d(0, 0, 0)
                    btrCommonBL.Units = UnitsValue.Undefined
                    btrCommonBL.Annotative = AnnotativeStates.True

                    ' The table is upgraded only for the Add and downgraded right after, since it
                    ' was opened for read.
                    bt.UpgradeOpen()
                    bt.Add(btrCommonBL)
                    bt.DowngradeOpen()

                    '+ Make sure the flag layer exists.
                    CreateLayer(sCivilLayerName, 7, False)

                    'Create flag 
                    Dim l1 As New Line(New Point3d(-10, 40, 0), New Point3d(10, 40, 0))
                    Dim l2 As New Line(New Point3d(-10, 30, 0), New Point3d(10, 30, 0))
                    Dim l3 As New Line(New Point3d(-5, 35, 0), New Point3d(-10, 30, 0))
                    Dim l4 As New Line(New Point3d(-5, 35, 0), New Point3d(-10, 40, 0))
                    Dim l5 As New Line(New Point3d(5, 35, 0), New Point3d(10, 30, 0))
                    Dim l6 As New Line(New Point3d(5, 35, 0), New Point3d(10, 40, 0))

                    ' The pole runs from the banner's top edge down to the block origin.
                    Dim l7 As New Line(New Point3d(0, 40, 0), New Point3d(0, 0, 0))
                    l7.ColorIndex = FLAG_COLOR
                    l7.Layer = sCivilLayerName

                    btrCommonBL.AppendEntity(l7)
                    tm.AddNewlyCreatedDBObject(l7, True)

                    l1.ColorIndex = FLAG_COLOR
                    l1.Layer = sCivilLayerName
                    btrCommonBL.AppendEntity(l1)
                    tm.AddNewlyCreatedDBObject(l1, True)

                    l2.ColorIndex = FLAG_COLOR
                    l2.Layer = sCivilLayerName
                    btrCommonBL.AppendEntity(l2)
                    tm.AddNewlyCreatedDBObject(l2, True)

                    l3.ColorIndex = FLAG_COLOR
                    l3.Layer = sCivilLayerName
                    btrCommonBL.AppendEntity(l3)
                    tm.AddNewlyCreatedDBObject(l3, True)

                    l4.ColorIndex = FLAG_COLOR
                    l4.Layer = sCivilLayerName
                    btrCommonBL.AppendEntity(l4)
                    tm.AddNewlyCreatedDBObject(l4, True)

                    l5.ColorIndex = FLAG_COLOR
                    l5.Layer = sCivilLayerName
                    btrCommonBL.AppendEntity(l5)
                    tm.AddNewlyCreatedDBObject(l5, True)

                    l6.ColorIndex = FLAG_COLOR
                    l6.Layer = sCivilLayerName
                    btrCommonBL.AppendEntity(l6)
                    tm.AddNewlyCreatedDBObject(l6, True)

                    ' Add the attribute for the reference name of the flag.
                    Dim pAttDef4 As AttributeDefinition = New AttributeDefinition(New Point3d(0, 41, 0), "", "FlagReferenceName",
                                                                                  "Flag Name", oTextStyleId)
                    ' The attribute sits just above the top edge, centred, with empty default text
                    ' that AddFlag fills through ApplyAttibutes. Its 5-unit height grows with the
                    ' reference's scale factors.
                    pAttDef4.Layer = sCivilLayerName
                    pAttDef4.Height = dHeight
                    pAttDef4.VerticalMode = TextVerticalMode.TextBottom
                    pAttDef4.HorizontalMode = TextHorizontalMode.TextCenter
                    pAttDef4.AlignmentPoint = New Point3d(0, 41, 0)

                    btrCommonBL.AppendEntity(pAttDef4)
                    tm.AddNewlyCreatedDBObject(pAttDef4, True)

                    'COMMITING BLOCK DEFINITION, NOT INSERTING IT!
                    tm.AddNewlyCreatedDBObject(btrCommonBL, True)
                    oObjIdFlag = btrCommonBL.ObjectId
                    bAbort = False
                Else
                    ' For an existing definition, its id is returned and the transaction is
                    ' aborted, since nothing was changed.
                    oObjIdFlag = bt.Item("RDVFLAG")

                    bAbort = True
                End If

                If bAbort = True Then
                    tm.Abort()
                Else
                    tm.Commit()
                End If

                ' Assigning the function name sets the result. If a runtime exception is caught
                ' before this line, the function ends with ObjectId.Null.
                CreateFlagBlock = oObjIdFlag
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function


    ''' <summary>
    ''' For each attribute definition in the block that bref references, appends a new attribute
    ''' reference placed by the reference's transform. Where the tag appears in listTags, it sets
    ''' the text to the value at the same index in listValues. AddFlag calls this after the
    ''' reference is appended to model space and added to the transaction.
    ''' </summary>
    Private Shared Sub ApplyAttibutes(ByRef db As Database, ByRef tr As Transaction, ByVal bref As BlockReference,
                                      ByVal listTags As List(Of String), ByVal listValues As List(Of String))

        Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

        For Each oId As ObjectId In btr
            Dim oent As Entity = DirectCast(tr.GetObject(oId, OpenMode.ForRead), Entity)
            If TypeOf oent Is AttributeDefinition Then
                Dim adef As AttributeDefinition = DirectCast(oent, AttributeDefinition)
                Dim aref As New AttributeReference()
                aref.SetAttributeFromBlock(adef, bref.BlockTransform)
                bref.AttributeCollection.AppendAttribute(aref)
                tr.AddNewlyCreatedDBObject(aref, True)

                If listTags.Contains(adef.Tag) Then
                    ' BinarySearch needs listTags in sorted order to find the right index, and
                    ' AddFlag's single-tag list meets that. The Contains check above ensures the
                    ' tag is present first.
                    Dim i As Integer = listTags.BinarySearch(adef.Tag)
                    If i >= 0 Then
                        aref.TextString = listValues(i)
                        ' Recomputes the attribute's placement after the text changes, which its
                        ' centre justification needs.
                        aref.AdjustAlignment(db)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Widens the elevation span with alignment 1's own profiles at station dL1. Then, in every
    ''' profile view of alignment 1 that covers that station, it draws a vertical line from the
    ''' lowest to the highest elevation and inserts the RDVFLAG block at the top, labelled with
    ''' alignment 2's name.
    ''' </summary>
    Private Sub AddFlag(ByRef tm As Transaction, ByRef btr As BlockTableRecord, ByRef oAlign1 As Alignment, ByRef oAlign2 As Alignment, ByRef dL1 As Double, dMinElev As Double, dMaxElev As Double)
        Try
            Const sCivilLayerName As String = "C-ROAD-JUNCTION"
            CreateLayer(sCivilLayerName, 1, False)

            Dim dX, dY As Double

            dX = 0
            dY = 0

            Dim dObjElev1 As Double = 0

            For Each objectId As ObjectId In oAlign1.GetProfileIds
                Try
                    Dim oObjProfile As Autodesk.Civil.DatabaseServices.Profile
                    oObjProfile = TryCast(objectId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                    ' Uses the same -999 read marker as CreateJunction; a profile that throws is
                    ' skipped and leaves the span unchanged.
                    dObjElev1 = -999
                    dObjElev1 = oObjProfile.ElevationAt(dL1)
                    If dObjElev1 <> -999 Then
                        If dObjElev1 < dMinElev Then dMinElev = dObjElev1
                        If dObjElev1 > dMaxElev Then dMaxElev = dObjElev1
                    End If

                Catch ex As Autodesk.Civil.CivilException
                Catch ex As ArgumentException
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next

            ' Puts the span in ascending order, reusing dObjElev1 as a temporary: min 105 and max
            ' 98 become 98 and 105.
            If dMaxElev < dMinElev Then
                dObjElev1 = dMaxElev
                dMaxElev = dMinElev
                dMinElev = dObjElev1
            End If

            For Each proviewid As ObjectId In oAlign1.GetProfileViewIds
                Dim sAlign2 As String = oAlign2.Name
                Dim oProView As ProfileView = TryCast(tm.GetObject(proviewid, OpenMode.ForRead), ProfileView)
                ' The station test includes both ends, as in AddZlav.
                If dL1 >= oProView.StationStart And dL1 <= oProView.StationEnd Then

                    oProView.FindXYAtStationAndElevation(dL1, dObjElev1, dX, dY)

                    Dim ptMin, ptMax As Point3d

                    ' Both ends take their X from dL1, so the line is vertical in the view.
                    oProView.FindXYAtStationAndElevation(dL1, dMinElev, dX, dY)
                    ptMin = New Point3d(dX, dY, 0)

                    oProView.FindXYAtStationAndElevation(dL1, dMaxElev, dX, dY)
                    ptMax = New Point3d(dX, dY, 0)

                    Dim oLine As Line = New Line(ptMin, ptMax)

                    oLine.Layer = sCivilLayerName
                    btr.AppendEntity(oLine)
                    tm.AddNewlyCreatedDBObject(oLine, True)

                    Dim pt10 As Point3d
                    oProView.FindXYAtStationAndElevation(dL1, dMaxElev, dX, dY)
                    pt10 = New Point3d(dX, dY, 0)

                    'Insert flag block
                    Dim FlagId As ObjectId = CreateFlagBlock()
                    Dim brefCB As New BlockReference(pt10, FlagId)
                    ' Set the scale factors
                    brefCB.ScaleFactors = New Scale3d(CDbl(Civil3DApp.g_Scale()), CDbl(Civil3DApp.g_Scale()), CDbl(Civil3DApp.g_Scale()))
                    '+ Put to the junction layer
                    brefCB.Layer = sCivilLayerName
                    btr.AppendEntity(brefCB)
                    tm.AddNewlyCreatedDBObject(brefCB, True)

                    Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
                    Dim db As Database = doc.Database
                    Dim ed As Autodesk.AutoCAD.EditorInput.Editor = doc.Editor
                    ' Fills the FlagReferenceName attribute with alignment 2's name, so the flag
                    ' in alignment 1's view names the crossing alignment.
                    ApplyAttibutes(db, tm, brefCB, New List(Of String)(New String() {"FlagReferenceName"}), New List(Of String)(New String() {sAlign2}))

                    ' Marks the reference's graphics as changed and queues a graphics flush so the
                    ' new flag is redrawn.
                    brefCB.RecordGraphicsModified(True)
                    tm.TransactionManager.QueueForGraphicsFlush()
                End If

            Next
        Catch ex As Autodesk.Civil.CivilException
        Catch ex As ArgumentException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

End Class
