' Static helpers that work on the active Civil 3D drawing. They find surfaces, alignments,
' profiles and point groups by case-insensitive name. They fill WinForms lists with the names of
' drawing objects, build a TIN surface from files, add boundaries, create COGO points, switch the
' drawing to metric units, and change display settings on every marker, shape or link style. Most
' methods share one transaction pattern: reuse the database's top transaction if one is open,
' otherwise start one and own it. Only an owned transaction is committed (writes and lookups) or
' aborted (read-only listings). The lookup functions open objects through whatever transaction is
' on top, so callers that edit the result, such as fCreateSurfaceFromRegDisBou and AddBou, call
' them inside their own transaction.
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports System.Windows.Forms
Public Class Civil3DApp

    ''' <summary>
    ''' Returns the drawing scale from the document's unit-zone settings, typed as Object so callers
    ''' get it late-bound; MetricScale writes the same property.
    ''' </summary>
    Public Shared Function g_Scale() As Object
        g_Scale = CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.DrawingScale
    End Function

    ''' <summary>
    ''' This Function opens surface named surfaceName
    ''' </summary>
    ''' <param name="surfaceName"></param>
    ''' <param name="oMode"></param>
    Public Shared Function fOpenSurface(ByVal surfaceName As String, Optional ByVal oMode As OpenMode = OpenMode.ForRead) As Autodesk.Civil.DatabaseServices.Surface

        ' The result stays Nothing when no surface name matches, or when an AutoCAD runtime
        ' exception is raised and swallowed below.
        fOpenSurface = Nothing

        Dim surfId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        ' True only when this call started the transaction itself, so only then may it end it; a
        ' borrowed top transaction belongs to the caller.
        Dim IsOuterTransaction As Boolean = False

        Try
            ' Reusing the open top transaction means a surface opened ForWrite here is still open
            ' and editable when the function returns into the caller's transaction.
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            ' A VB Using on Nothing skips Dispose, so an owned transaction is disposed at End
            ' Using while a borrowed one is left to its owner.
            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                ' Walks the surface ids by index, reading GetSurfaceIds afresh on each pass.
                For n As Integer = 0 To acCivDoc.GetSurfaceIds.Count - 1 Step 1

                    surfId = acCivDoc.GetSurfaceIds.Item(n)
                    ' Null ids are skipped rather than opened.
                    If surfId <> ObjectId.Null Then
                        ' GetObject opens through the current top transaction, using the mode the
                        ' caller asked for (ForRead by default, ForWrite when the caller will
                        ' erase or edit).
                        Dim dbObject As DBObject = surfId.GetObject(oMode)
                        Dim oSurf As Autodesk.Civil.DatabaseServices.Surface = TryCast(dbObject, Autodesk.Civil.DatabaseServices.Surface)
                        ' The comparison is case-insensitive through UCase, so "eg" finds a
                        ' surface named "EG". The first match wins and the loop stops, so only one
                        ' of several same-named surfaces is ever returned.
                        If (UCase(oSurf.Name.ToString) = UCase(surfaceName)) Then
                            fOpenSurface = oSurf
                            Exit For
                        End If
                    End If

                Next

                ' Committing ends the owned transaction; a borrowed one is left running.
                If IsOuterTransaction = True Then CurTrans.Commit()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Counts the surface ids held by the active Civil document, without opening any of them.
    ''' </summary>
    Public Shared Function NumberOfSurfases() As Integer

        NumberOfSurfases = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetSurfaceIds.Count

    End Function

    ''' <summary>
    ''' Lists the names of the surfaces of type oType (-1 = every type) in combo and selects the
    ''' first; with none, the combo's text is emptied.
    ''' </summary>
    Public Shared Sub fFillSurfacesCombo(ByRef combo As ComboBox, ByVal oType As SurfaceType)

        ' The NEW variant clears and refills the list; this wrapper only adds the selection step.
        fFillSurfacesComboNEW(combo, oType)
        ' Selecting index 0 of an empty list would throw, so with no items the text is cleared
        ' instead.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0 Else combo.Text = ""

    End Sub

    ''' <summary>
    ''' Lists the names of the surfaces of type oType (-1 = every type) in combo; nothing is
    ''' selected.
    ''' </summary>
    Public Shared Sub fFillSurfacesComboNEW(ByRef combo As ComboBox, ByVal oType As SurfaceType)

        ' Clearing first means the list holds only this call's names, however often it is called.
        combo.Items.Clear()
        ' Always starts its own transaction, nested under any open one, and never commits it.
        Using CurTrans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            For Each surfId As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                ' Ids that do not open as a Civil surface are skipped.
                Dim oSurf As Autodesk.Civil.DatabaseServices.Surface = TryCast(CurTrans.GetObject(surfId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                If oSurf Is Nothing Then Continue For
                ' Tin is the default class, so any surface that is not one of the three types
                ' tested below is listed under Tin.
                Dim sType As SurfaceType = SurfaceType.Tin
                ' Volume types are tested before GridSurface. A GridVolumeSurface is therefore
                ' classed as GridVolume and never appears when oType is Grid.
                If TypeOf oSurf Is TinVolumeSurface Then
                    sType = SurfaceType.TinVolume
                ElseIf TypeOf oSurf Is GridVolumeSurface Then
                    sType = SurfaceType.GridVolume
                ElseIf TypeOf oSurf Is GridSurface Then
                    sType = SurfaceType.Grid
                End If
                ' Passing -1 lists every surface. Any other value lists only the matching class;
                ' for example, Grid lists grid surfaces but no grid volume surfaces.
                If oType = -1 Or oType = sType Then combo.Items.Add(oSurf.Name)
            Next
            ' Only reads were made, so the transaction is aborted.
            CurTrans.Abort()
        End Using

    End Sub

    ''' <summary>
    ''' Builds, or rebuilds, a TIN surface named SurfaceName. Any surface of that name is erased
    ''' first. The new TIN gets the document's default surface style, an optional maximum triangle
    ''' length, description, point file, breakline file and one data-clip boundary. It is then
    ''' rebuilt and optionally zoomed to. BOU_ID is passed ByRef but only read.
    ''' </summary>
    Public Shared Sub fCreateSurfaceFromRegDisBou(ByVal SurfaceName As String, ByVal cRegFile As String, ByVal cDISFile As String, ByRef BOU_ID As ObjectId, ByVal dTriLen As Double, ByVal bzoom As Boolean, Optional ByVal Descr As String = "")

        'Create a TinSurface object in the Model Space
        Dim acTrans As Transaction = Nothing
        ' Records whether this call owns the transaction, and so whether it must commit it.
        Dim Is_Outer_Trans As Boolean = False

        ' The transaction is chosen before the Try, so a failure in getting it is not caught by
        ' the handler below.
        If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then

            acTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Is_Outer_Trans = False

        Else

            acTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Is_Outer_Trans = True

        End If

        Try

            ' Disposes the transaction at the end only when this call started it.
            Using If(Is_Outer_Trans, acTrans, Nothing)

                Dim acBlkTbl As BlockTable
                ' The block table is opened only to reach the Model Space record, which is opened
                ' ForWrite below.
                acBlkTbl = DirectCast(acTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, _
                                                     OpenMode.ForRead), BlockTable)

                ' Open the Block table record Model space for write

                Using acBlkTblRec As BlockTableRecord = CType(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Try
                        Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                        ' Looks up the point file format by its display name "PENZ (space
                        ' delimited)". It is kept as Object and handed unchanged to AddPointFile.
                        Dim objPointFilePntFrmt As Object = PointFileFormatCollection.GetPointFileFormats(HostApplicationServices.WorkingDatabase)("PENZ (space delimited)")
                        ' Runs inside this transaction, so a same-named surface comes back open
                        ' ForWrite and can be erased.
                        Dim acSurface As Autodesk.Civil.DatabaseServices.Surface = fOpenSurface(SurfaceName, OpenMode.ForWrite)
                        If (Not (acSurface Is Nothing)) Then

                            ' The erase is part of this transaction, so if the owning transaction
                            ' is aborted instead of committed, the old surface is restored.
                            acSurface.Erase() 'usunięcie powierzchni

                        End If

                        ' Create the TIN surface
                        Dim acSurfStl As Autodesk.Civil.Settings.SettingsSurface = CivilApplication.ActiveDocument.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsSurface)()
                        ' The style id is looked up by the name of the surface style set in the
                        ' document's surface settings.
                        Dim surfaceStyleID As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles(acSurfStl.Styles.Surface.Value.ToString)
                        Dim acSurf As Autodesk.Civil.DatabaseServices.TinSurface = Nothing
                        ' Creates the TIN in the working database under SurfaceName and returns
                        ' its id; the object itself is opened on the next line.
                        Dim acSurfId As ObjectId = TinSurface.Create(HostApplicationServices.WorkingDatabase, SurfaceName)
                        ' Opened ForWrite so style, build options, description and definitions can
                        ' be set.
                        acSurf = TryCast(acSurfId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.TinSurface)
                        acSurf.StyleId = surfaceStyleID

                        ' A zero or negative length leaves the build options as they were. For
                        ' example, 50 turns on the limit and drops triangles with edges longer
                        ' than 50 drawing units.
                        If dTriLen > 0 Then
                            acSurf.BuildOptions.UseMaximumTriangleLength = True
                            acSurf.BuildOptions.MaximumTriangleLength = dTriLen
                        End If

                        acSurf.Description = Descr

                        ' An empty path skips adding point data, so a surface can be created from
                        ' breaklines alone.
                        If Not cRegFile = "" Then
                            acSurf.PointFilesDefinition.AddPointFile(cRegFile, objPointFilePntFrmt)
                        End If

                        ' Breaklines are read from the file at cDISFile; an empty string skips
                        ' this step.
                        If Not cDISFile = "" Then
                            acSurf.BreaklinesDefinition.AddBreaklinesFromFile(cDISFile)
                        End If

                        ' A null id means no boundary is added and the surface is not clipped.
                        If (BOU_ID <> ObjectId.Null) Then

                            Dim nids As New ObjectIdCollection
                            nids.Add(BOU_ID)
                            ' The boundary is added as DataClip, with a mid-ordinate distance of
                            ' 0.01 for approximating curved segments, and with the non-destructive
                            ' breakline flag set to True.
                            acSurf.BoundariesDefinition.AddBoundaries(nids, 0.01, Autodesk.Civil.SurfaceBoundaryType.DataClip, True)

                        End If

                        ' One rebuild after all definitions are in place builds the triangulation
                        ' from points, breaklines and boundary together.
                        acSurf.Rebuild()

                        ' The extents are read only after the rebuild, so they reflect the
                        ' finished surface.
                        If bzoom Then
                            Dim neks As Extents3d = acSurf.GeometricExtents
                            Dim k As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)
                            acd.Zoom(neks.MinPoint, neks.MaxPoint, k, 1)
                        End If

                    Catch ex As CivilException
                        ' Civil errors are shown in a message box. Execution then continues, so an
                        ' owned transaction is still committed below with whatever steps had
                        ' already succeeded.
                        MsgBox(ex.Message)

                    End Try
                End Using

                ' Only a transaction this call started is committed; a borrowed one is committed
                ' or aborted by its owner.
                If Is_Outer_Trans = True Then
                    acTrans.Commit()
                End If

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds the objects in oobColl as boundaries of type itype to the surface named SurfName. When
    ''' asked, it first appends a copy of the surface as a backup and removes existing boundaries of
    ''' the same type. With bTwoTypes it also removes Show boundaries. The surface is rebuilt after
    ''' removal and again after the addition. oobColl is passed ByRef but is not replaced.
    ''' </summary>
    Public Shared Sub AddBou(ByVal SurfName As String,
                             ByRef oobColl As ObjectIdCollection,
                             ByVal dMidOrd As Double,
                             ByVal itype As Autodesk.Civil.SurfaceBoundaryType,
                             ByVal bCreatBackup As Boolean,
                             ByVal bRemoveExisting As Boolean,
                             ByVal sFrozenLayer As String,
                             ByVal bTwoTypes As Boolean)

        ' Passing Nothing for oobColl makes the whole call do nothing.
        If (oobColl IsNot Nothing AndAlso oobColl.Count >= 0) Then

            Try

                Dim acTrans As Transaction = Nothing
                Dim Is_Outer_Trans As Boolean = False

                ' The same borrow-or-start rule as the other helpers; Is_Outer_Trans decides
                ' whether this call commits.
                If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then

                    acTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                    Is_Outer_Trans = False

                Else

                    acTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    Is_Outer_Trans = True

                End If

                ' The owned transaction is disposed at End Using; a borrowed one is left open.
                Using If(Is_Outer_Trans, acTrans, Nothing)

                    Dim acBlkTbl As BlockTable
                    acBlkTbl = DirectCast(acTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId,
                                                            OpenMode.ForRead), BlockTable)

                    ' Open the Block table record Model space for write
                    Using acBlkTblRec As BlockTableRecord = CType(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                        ' fOpenSurface finds this transaction as the top one, so the surface stays
                        ' open and writable here.
                        Dim acSurface As Autodesk.Civil.DatabaseServices.Surface = fOpenSurface(SurfName, OpenMode.ForWrite)
                        ' Exit Sub inside Using still disposes an owned transaction without
                        ' committing it. Nothing has been changed at that point.
                        If acSurface Is Nothing Then MsgBox("Surface " & SurfName & " not found") : Exit Sub

                        If (bCreatBackup) Then

                            Try

                                ' The backup is a clone of the surface being edited, so it keeps
                                ' the state from before the boundary changes.
                                Dim acSurfClone As Autodesk.Civil.DatabaseServices.Surface = DirectCast(acSurface.Clone(), Autodesk.Civil.DatabaseServices.Surface)
                                ' The copy gets the suffix "(bak)"; for example, "EG" gives
                                ' "EG(bak)".
                                acSurfClone.Name = acSurface.Name + "(bak)"
                                ' The clone must be appended to Model Space and registered with
                                ' the transaction before it becomes part of the drawing.
                                Dim idsurfclon As ObjectId = acBlkTblRec.AppendEntity(acSurfClone)
                                acTrans.AddNewlyCreatedDBObject(acSurfClone, True)
                                Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = idsurfclon.GetObject(OpenMode.ForRead)
                                ' An empty sFrozenLayer leaves the copy on the layer it was cloned
                                ' with.
                                If Not sFrozenLayer = "" Then acEnt.Layer = sFrozenLayer

                            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                            End Try

                        End If

                        Try

                            ' Makes sure the surface is open for write before its boundary
                            ' definition is edited.
                            acSurface.UpgradeOpen()

                            If (bRemoveExisting) Then

                                ' nrem counts removals from both loops, so a single rebuild below
                                ' covers them all.
                                Dim nrem As Integer = 0

                                ' bTwoTypes adds Show boundaries to the removal, besides those of
                                ' itype.
                                If (bTwoTypes) Then

                                    ' Walks backwards so RemoveAt does not shift items not yet
                                    ' visited. With [Show, Outer, Show], removal at index 2 and
                                    ' then index 0 leaves [Outer].
                                    For nn As Integer = acSurface.BoundariesDefinition.Count - 1 To 0 Step -1

                                        If (acSurface.BoundariesDefinition(nn).BoundaryType = Autodesk.Civil.SurfaceBoundaryType.Show) Then

                                            acSurface.BoundariesDefinition.RemoveAt(nn)
                                            nrem = nrem + 1

                                        End If

                                    Next

                                End If

                                'delete all desired boundaries
                                For nn As Integer = acSurface.BoundariesDefinition.Count - 1 To 0 Step -1

                                    ' Only boundaries of the type being added are removed; other
                                    ' types stay.
                                    If (acSurface.BoundariesDefinition(nn).BoundaryType = itype) Then

                                        acSurface.BoundariesDefinition.RemoveAt(nn)
                                        nrem = nrem + 1

                                    End If

                                Next

                                ' Rebuilds only if something was removed, so the new boundaries
                                ' are added to an up-to-date surface.
                                If (nrem > 0) Then acSurface.Rebuild()

                            End If

                            ' midOrdinatedistance
                            acSurface.BoundariesDefinition.AddBoundaries(oobColl, dMidOrd, itype, True)
                            ' A second rebuild applies the added boundaries.
                            acSurface.Rebuild()
                            acSurface.Dispose()

                        Catch ex As SurfaceException
                            ' Surface errors from removing, adding or rebuilding are shown, and an
                            ' owned transaction is still committed afterwards.
                            MsgBox(ex.Message)
                        End Try

                    End Using

                    ' Commits only when this call owns the transaction.
                    If Is_Outer_Trans = True Then acTrans.Commit()

                End Using


            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Returns the alignment whose name equals Name, ignoring case, opened with oMode through the
    ''' top transaction. The loop has no Exit For, so when several alignments share a name, the last
    ''' one in id order is returned.
    ''' </summary>
    Public Shared Function fReadAlignment(ByVal Name As String, Optional ByVal oMode As OpenMode = OpenMode.ForRead) As Alignment

        ' Stays Nothing when no name matches or an AutoCAD runtime exception is swallowed.
        fReadAlignment = Nothing

        Dim alnId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                ' GetAlignmentIds is read again on every pass, as fOpenSurface does with surfaces.
                For n As Integer = 0 To acCivDoc.GetAlignmentIds.Count - 1 Step 1

                    alnId = acCivDoc.GetAlignmentIds.Item(n)

                    If alnId <> ObjectId.Null Then

                        Dim dbObject As DBObject = alnId.GetObject(oMode)
                        Dim oAli As Alignment = TryCast(dbObject, Alignment)

                        ' The comparison ignores case, so "main" matches "MAIN".
                        If Not oAli Is Nothing And UCase(oAli.Name) = UCase(Name) Then
                            fReadAlignment = oAli
                        End If

                    End If

                Next

                ' Commits only an owned transaction.
                If IsOuterTransaction = True Then CurTrans.Commit()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function


    ''' <summary>
    ''' Searches the profiles of an alignment the caller already holds. The name match ignores case,
    ''' and the last match wins because the loop runs to the end. oAli is passed ByRef but is not
    ''' reassigned.
    ''' </summary>
    Public Shared Function fReadProfile(ByRef oAli As Alignment,
                                        ByVal Name As String,
                                        Optional ByVal oMode As OpenMode = OpenMode.ForRead) As Profile

        fReadProfile = Nothing

        Dim proId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                ' Profile ids come from the alignment object, so only profiles of that alignment
                ' are searched.
                For n As Integer = 0 To oAli.GetProfileIds.Count - 1 Step 1

                    proId = oAli.GetProfileIds.Item(n)

                    If proId <> ObjectId.Null Then

                        Dim dbObject As DBObject = proId.GetObject(oMode)
                        Dim oPrf As Profile = TryCast(dbObject, Profile)

                        If Not oPrf Is Nothing Then

                            ' Profiles that fail to open as Profile are skipped above, so only
                            ' real profiles are compared by name.
                            If UCase(oPrf.Name) = UCase(Name) Then
                                fReadProfile = oPrf
                            End If

                        End If

                    End If

                Next

                ' Commits only when this call started the transaction.
                If IsOuterTransaction = True Then CurTrans.Commit()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Same search as the overload above, but the alignment is given by name. Unlike that overload,
    ''' it swallows every Exception type, not only AutoCAD runtime ones.
    ''' </summary>
    Public Shared Function fReadProfile(ByVal cAli As String,
                                        ByVal Name As String,
                                        Optional ByVal oMode As OpenMode = OpenMode.ForRead) As Profile

        fReadProfile = Nothing

        Dim proId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)


                ' fReadAlignment runs while this transaction is on top, so the alignment it
                ' returns stays open here. Nothing is returned when no alignment has that name,
                ' and the profile search is then skipped.
                Dim oAli As Alignment = fReadAlignment(cAli, OpenMode.ForRead)

                If oAli IsNot Nothing Then

                    For n As Integer = 0 To oAli.GetProfileIds.Count - 1 Step 1

                        proId = oAli.GetProfileIds.Item(n)

                        If proId <> ObjectId.Null Then

                            Dim dbObject As DBObject = proId.GetObject(oMode)
                            Dim oPrf As Profile = TryCast(dbObject, Profile)

                            If Not oPrf Is Nothing Then

                                If UCase(oPrf.Name) = UCase(Name) Then
                                    ' Without an Exit For, a later profile with the same name
                                    ' replaces an earlier match.
                                    fReadProfile = oPrf
                                End If

                            End If
                        End If

                    Next

                End If

                ' Commits only an owned transaction.
                If IsOuterTransaction = True Then CurTrans.Commit()

            End Using

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Lists the name of every point group in the active document in combo, in collection order,
    ''' and selects the first.
    ''' </summary>
    Public Shared Sub fListPointGroupsCombo(ByVal combo As ComboBox)

        ' Cleared first so repeated calls do not pile up names.
        combo.Items.Clear()
        Dim pgId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                ' Point groups are read by index; ids that are null, or that do not open as a
                ' PointGroup, are skipped.
                For n As Integer = 0 To acCivDoc.PointGroups.Count - 1 Step 1

                    pgId = acCivDoc.PointGroups.Item(n)
                    If pgId <> ObjectId.Null Then

                        Dim dbObject As DBObject = pgId.GetObject(OpenMode.ForRead)
                        Dim oPntGr As PointGroup = TryCast(dbObject, PointGroup)
                        If Not oPntGr Is Nothing Then
                            combo.Items.Add(oPntGr.Name)
                        End If

                    End If

                Next

                ' Nothing was written, so an owned transaction is aborted rather than committed.
                If IsOuterTransaction = True Then CurTrans.Abort()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' Runs after the Try, so it also runs after a swallowed exception, selecting whatever
        ' names were added before it.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Appends the name of every alignment in the document to alst, in id order. The list is not
    ''' cleared, so names from earlier calls or entries stay, and repeated calls add duplicates.
    ''' </summary>
    Public Shared Sub ListAlignments(ByRef alst As List(Of String))

        Dim prId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For n As Integer = 0 To acCivDoc.GetAlignmentIds.Count - 1 Step 1

                    prId = acCivDoc.GetAlignmentIds.Item(n)

                    If prId <> ObjectId.Null Then

                        Dim dbObject As DBObject = prId.GetObject(OpenMode.ForRead)
                        Dim oAli As Alignment = TryCast(dbObject, Alignment)
                        If Not oAli Is Nothing Then
                            alst.Add(oAli.Name)
                        End If

                    End If

                Next

                ' Read-only work, so an owned transaction is aborted.
                If IsOuterTransaction = True Then CurTrans.Abort()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills a ComboBox with every alignment name in the document and selects the first one.
    ''' </summary>
    Public Shared Sub fAlignmentComboList(ByRef combo As ComboBox)

        combo.Items.Clear()
        Dim prId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For n As Integer = 0 To acCivDoc.GetAlignmentIds.Count - 1 Step 1
                    prId = acCivDoc.GetAlignmentIds.Item(n)
                    If prId <> ObjectId.Null Then
                        Dim dbObject As DBObject = prId.GetObject(OpenMode.ForRead)
                        Dim oAli As Alignment = TryCast(dbObject, Alignment)
                        If Not oAli Is Nothing Then combo.Items.Add(oAli.Name)
                    End If
                Next

                ' Aborted, not committed, because only reads were made.
                If IsOuterTransaction = True Then CurTrans.Abort()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' Selection happens only when at least one name was added, since index 0 of an empty list
        ' would throw.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' ListBox version of the alignment lister; it behaves the same as the ComboBox overload.
    ''' </summary>
    Public Shared Sub fAlignmentComboList(ByRef combo As ListBox)

        combo.Items.Clear()
        Dim prId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For n As Integer = 0 To acCivDoc.GetAlignmentIds.Count - 1 Step 1

                    prId = acCivDoc.GetAlignmentIds.Item(n)

                    If prId <> ObjectId.Null Then

                        Dim dbObject As DBObject = prId.GetObject(OpenMode.ForRead)
                        Dim oAli As Alignment = TryCast(dbObject, Alignment)
                        If Not oAli Is Nothing Then
                            combo.Items.Add(oAli.Name)
                        End If

                    End If

                Next

                ' Only an owned transaction is aborted.
                If IsOuterTransaction = True Then CurTrans.Abort()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' Selects the first name when the list is not empty.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' CheckedListBox version: every alignment name is added already checked.
    ''' </summary>
    Public Shared Sub fAlignmentComboList(ByRef combo As CheckedListBox)

        combo.Items.Clear()
        Dim prId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For n As Integer = 0 To acCivDoc.GetAlignmentIds.Count - 1 Step 1

                    prId = acCivDoc.GetAlignmentIds.Item(n)

                    If prId <> ObjectId.Null Then

                        Dim dbObject As DBObject = prId.GetObject(OpenMode.ForRead)
                        Dim oAli As Alignment = TryCast(dbObject, Alignment)
                        If Not oAli Is Nothing Then
                            ' Items.Add returns the new item's index, which is then used to tick
                            ' that same item.
                            Dim ind As Integer = combo.Items.Add(oAli.Name)
                            combo.SetItemChecked(ind, True)
                        End If

                    End If

                Next

                ' Aborting discards nothing, since the loop only reads.
                If IsOuterTransaction = True Then CurTrans.Abort()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' Runs even after a swallowed exception, selecting the first name added.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Lists the names of all profiles of the alignment named sAliName, matched ignoring case, and
    ''' selects the first. If several alignments match that name, the profiles of each are added in
    ''' turn. Every Exception type is swallowed.
    ''' </summary>
    Public Shared Sub fProfilesComboList(ByVal sAliName As String, ByRef combo As ComboBox)

        combo.Items.Clear()
        Dim prId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False


        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For n As Integer = 0 To acCivDoc.GetAlignmentIds.Count - 1 Step 1

                    prId = acCivDoc.GetAlignmentIds.Item(n)

                    If prId <> ObjectId.Null Then
                        Dim dbObject As DBObject = prId.GetObject(OpenMode.ForRead)
                        Dim oAli As Alignment = TryCast(dbObject, Alignment)

                        If Not oAli Is Nothing Then
                            ' Profiles of all other alignments are ignored.
                            If UCase(oAli.Name) = UCase(sAliName) Then
                                'dodanie wszystkich profili
                                For Each profId As ObjectId In oAli.GetProfileIds
                                    Dim ols As ObjectId
                                    ols = profId
                                    ' Profiles are opened ForRead through the top transaction,
                                    ' just long enough to read their names.
                                    Dim prof As Profile = TryCast(ols.GetObject(OpenMode.ForRead), Profile)
                                    combo.Items.Add(prof.Name)
                                Next

                            End If
                        End If

                    End If

                Next

                ' Only an owned transaction is aborted; this call makes no changes.
                If IsOuterTransaction = True Then CurTrans.Abort()
            End Using

        Catch ex As Exception
        End Try

        ' Runs even after a swallowed exception, selecting the first profile found.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' ListBox version of the profile lister, with the same matching and selection rules.
    ''' </summary>
    Public Shared Sub fProfilesComboList(ByVal sAliName As String, ByRef combo As ListBox)

        combo.Items.Clear()
        Dim prId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For n As Integer = 0 To acCivDoc.GetAlignmentIds.Count - 1 Step 1

                    prId = acCivDoc.GetAlignmentIds.Item(n)

                    If prId <> ObjectId.Null Then
                        Dim dbObject As DBObject = prId.GetObject(OpenMode.ForRead)
                        Dim oAli As Alignment = TryCast(dbObject, Alignment)

                        If Not oAli Is Nothing Then
                            If UCase(oAli.Name) = UCase(sAliName) Then
                                'dodanie wszystkich profili
                                For Each profId As ObjectId In oAli.GetProfileIds
                                    Dim ols As ObjectId
                                    ols = profId
                                    Dim prof As Profile = TryCast(ols.GetObject(OpenMode.ForRead), Profile)
                                    combo.Items.Add(prof.Name)
                                Next

                            End If
                        End If

                    End If

                Next

                ' Read-only, so an owned transaction is aborted.
                If IsOuterTransaction = True Then CurTrans.Abort()
            End Using

        Catch ex As Exception
        End Try

        ' Selects the first profile when any were found.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Returns the drawing unit type from the document's unit-zone settings, the value MetricScale
    ''' sets to Metric.
    ''' </summary>
    Public Shared Function Units() As Autodesk.Civil.Settings.DrawingUnitType

        Units = CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits

    End Function

    ''' <summary>
    ''' Switches the drawing's units to metric and sets the ambient units for area, coordinates,
    ''' dimensions, distance, elevation, station, grid coordinates and volume. It also sets the
    ''' elevation precision, the lat/long format and the drawing scale. Civil and AutoCAD runtime
    ''' errors are swallowed, so a failure part way leaves the earlier settings in place.
    ''' </summary>
    Public Shared Sub MetricScale(Optional ByVal dscale As Double = 500.0)

        Try
            ' No transaction is used; the settings are written straight through the document's
            ' settings objects.
            CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = Autodesk.Civil.Settings.DrawingUnitType.Metric
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Area.Unit.Value =
Autodesk.Civil.AreaUnitType.SquareMeter
            'm²
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Coordinate.Unit.Value =
Autodesk.Civil.LinearUnitType.Meter
            'metre
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Dimension.Unit.Value =
Autodesk.Civil.LinearUnitType.Meter
            'metre
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Distance.Unit.Value =
Autodesk.Civil.LinearUnitType.Meter
            'metre
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Elevation.Unit.Value =
Autodesk.Civil.LinearUnitType.Meter
            'metre
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Elevation.Precision.Value =
2
            ' Elevations are shown with 2 decimal places, set on the line above.
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.LatLong.Format.Value =
Autodesk.Civil.AngleFormatType.DegreesMinutesSecondsDashes
            '28° 57 ′ 30 ″ N
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Station.Unit.Value =
Autodesk.Civil.LinearUnitType.Meter
            'metre
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.GridCoordinate.Unit.Value =
Autodesk.Civil.LinearUnitType.Meter
            'metre
            CivilApplication.ActiveDocument.Settings.DrawingSettings.AmbientSettings.Volume.Unit.Value =
Autodesk.Civil.VolumeUnitType.CubicMeter
            'cubic metre
            CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.DrawingScale = dscale * 0.001

        Catch ex As CivilException

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills a ListBox with the names of all corridors in the document and selects the first.
    ''' Unlike most listers here, AutoCAD runtime errors are shown in a message box.
    ''' </summary>
    Public Shared Sub fFillCorridorComboList(ByRef combo As ListBox)

        combo.Items.Clear()
        Dim objId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                ' The corridor collection is kept in a variable so it can be disposed once the
                ' names are read.
                Dim objids As CorridorCollection = acCivDoc.CorridorCollection
                For n As Integer = 0 To objids.Count - 1 Step 1
                    objId = objids.Item(n)
                    If objId <> ObjectId.Null Then
                        Dim acCorr As Corridor = TryCast(objId.GetObject(OpenMode.ForRead), Corridor)
                        If Not acCorr Is Nothing Then combo.Items.Add(acCorr.Name)
                    End If
                Next
                objids.Dispose()
                acCivDoc.Dispose()
                ' Read-only, so an owned transaction is aborted.
                If IsOuterTransaction = True Then CurTrans.Abort()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        End Try

        ' Runs even after an error message, selecting the first corridor name added.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Collects the distinct link codes used by every subassembly in the document, in first-seen
    ''' order, and lists them in combo. For example, links coded [Top, Datum] and [Top, Pave] give
    ''' Top, Datum, Pave. InvalidOperationException and AutoCAD runtime errors are swallowed.
    ''' </summary>
    Public Shared Sub fCorridorLinksCodes(ByRef combo As ComboBox)

        combo.Items.Clear()
        Dim objId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False
        ' List.Contains compares strings with case, so "Top" and "TOP" are kept as two entries.
        Dim listaUniq As New System.Collections.Generic.List(Of String)

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim objids As SubassemblyCollection = acCivDoc.SubassemblyCollection
                If (objids IsNot Nothing) Then

                    ' The loop reuses the objId declared above rather than a new variable.
                    For Each objId In objids

                        If (objId <> ObjectId.Null) Then
                            ' Each subassembly is opened ForRead through the current transaction
                            ' to reach its links.
                            Dim acPart As Subassembly = TryCast(CurTrans.GetObject(objId, OpenMode.ForRead), Subassembly)
                            Dim lcol As LinkCollection = acPart.Links
                            For Each alink As Link In lcol
                                'check codes
                                Dim ccodes As CodeCollection = alink.Codes
                                For Each codename As String In ccodes
                                    ' Linear Contains check keeps each code once, at the position
                                    ' where it was first seen.
                                    If Not listaUniq.Contains(codename) Then listaUniq.Add(codename)
                                Next
                                ccodes.Dispose()
                                alink.Dispose()
                            Next
                            lcol.Dispose()
                            acPart.Dispose()
                        End If

                    Next

                    Dim nwart As String
                    'itteration needed
                    For Each nwart In listaUniq
                        ' Codes are added only after all subassemblies are read, so the list order
                        ' is the order of first appearance.
                        combo.Items.Add(nwart)
                    Next

                End If
                objids.Dispose()
                acCivDoc.Dispose()
                ' Only read, so an owned transaction is aborted.
                If IsOuterTransaction = True Then CurTrans.Abort()

            End Using

        Catch ex As InvalidOperationException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' Selects the first code when any were found.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' CheckedListBox version of the link-code collector. It uses the same dedupe, and ticks only
    ''' the code "TOP".
    ''' </summary>
    Public Shared Sub fCorridorLinksCodes(ByRef combo As CheckedListBox)

        combo.Items.Clear()
        Dim objId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False
        Dim listaUniq As New System.Collections.Generic.List(Of String)

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim objids As SubassemblyCollection = acCivDoc.SubassemblyCollection
                If (objids IsNot Nothing) Then

                    For Each objId In objids

                        If (objId <> ObjectId.Null) Then
                            Dim acPart As Subassembly = TryCast(CurTrans.GetObject(objId, OpenMode.ForRead), Subassembly)
                            Dim lcol As LinkCollection = acPart.Links
                            For Each alink As Link In lcol
                                'check codes
                                Dim ccodes As CodeCollection = alink.Codes
                                For Each codename As String In ccodes
                                    ' Deduplication is case-sensitive here too, unlike the
                                    ' case-insensitive test used for ticking.
                                    If Not listaUniq.Contains(codename) Then listaUniq.Add(codename)
                                Next
                                ccodes.Dispose()
                                alink.Dispose()
                            Next
                            lcol.Dispose()
                            acPart.Dispose()
                        End If

                    Next

                    For Each nwart As String In listaUniq
                        Dim ind As Integer = combo.Items.Add(nwart)
                        ' The test ignores case, so "Top" and "top" are both ticked. Every other
                        ' code is left unchecked.
                        If (UCase(nwart) = "TOP") Then combo.SetItemChecked(ind, True)
                    Next

                End If
                objids.Dispose()
                acCivDoc.Dispose()
                ' Aborted because nothing was changed.
                If IsOuterTransaction = True Then CurTrans.Abort()

            End Using

        Catch ex As InvalidOperationException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' Runs even when an exception was swallowed, selecting the first code listed.
        If combo.Items.Count > 0 Then combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Lists each distinct subassembly name in a CheckedListBox, all ticked. With bFull False, the
    ''' "-RIGHT" or "-LEFT" part and everything after it are cut off, so left and right copies of
    ''' the same part share one entry. AutoCAD runtime errors are shown; InvalidOperationException
    ''' is swallowed.
    ''' </summary>
    Public Shared Sub fSubAssembliesNames(ByRef combo As CheckedListBox, Optional ByVal bFull As Boolean = True)

        combo.Items.Clear()
        Dim objId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False
        Dim listaUniq As New System.Collections.Generic.List(Of String)

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim objids As SubassemblyCollection = Nothing
                objids = acCivDoc.SubassemblyCollection
                If (objids IsNot Nothing) Then

                    For Each objId In objids

                        If (objId <> ObjectId.Null) Then

                            ' Opened ForRead only to read the name.
                            Dim acPart As Subassembly = CurTrans.GetObject(objId, OpenMode.ForRead)
                            Dim sname As String = acPart.Name

                            If Not bFull Then

                                Dim ipos As Integer = 0
                                ' InStr is 1-based and returns 0 when the text is absent. Matching
                                ' on the upper-cased name makes the suffix test ignore case.
                                ipos = InStr(UCase(sname), "-RIGHT")
                                ' "-LEFT" is looked for only when "-RIGHT" is absent.
                                If ipos = 0 Then ipos = InStr(UCase(sname), "-LEFT")

                                ' Keeps the text before the suffix. For "Lane-Right", InStr gives
                                ' 5 and Mid keeps "Lane"; "Lane-Left" also becomes "Lane" and is
                                ' then dropped as a duplicate. Text after the suffix is lost too,
                                ' so "Lane-Right2" also becomes "Lane".
                                If ipos > 0 Then sname = Mid(sname, 1, ipos - 1)

                            End If

                            ' The case-sensitive Contains keeps the first spelling of each name.
                            If Not listaUniq.Contains(sname) Then listaUniq.Add(sname)

                            acPart.Dispose()

                        End If

                    Next

                End If
                objids.Dispose()
                acCivDoc.Dispose()
                ' Read-only, so an owned transaction is aborted.
                If IsOuterTransaction = True Then CurTrans.Abort()
            End Using

            ' Names are added after the Using block ends and are all checked. No item is selected,
            ' unlike the other listers.
            For Each nwart As String In listaUniq
                Dim ind As Integer = combo.Items.Add(nwart)
                combo.SetItemChecked(ind, True)
            Next

        Catch ex As InvalidOperationException
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' AutoCAD runtime errors are shown to the user; the names gathered before the error
            ' are not added.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' function return number of objects created
    ''' </summary>
    ''' <param name="Points"></param>
    ''' <param name="cLayer"></param>
    Public Shared Function C3DPointsFromPointsCollection(ByRef Points As Point3dCollection, Optional ByVal cLayer As String = "") As Integer

        ' The count is incremented after each successful Add, so it equals the number of Add calls
        ' that returned.
        C3DPointsFromPointsCollection = 0
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        ' The transaction is picked before the Try, so errors in getting it propagate to the
        ' caller.
        If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
            CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            IsOuterTransaction = False
        Else
            CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            IsOuterTransaction = True
        End If

        Try
            ' Disposes the transaction at the end only when this call started it.
            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                ' Each Point3d becomes one COGO point. The True argument takes the point number
                ' from the document's next-number setting.
                For Each point As Point3d In Points
                    Dim oidd As ObjectId = acCivDoc.CogoPoints.Add(point, True)
                    'set layer
                    C3DPointsFromPointsCollection += 1
                    ' With an empty cLayer the point is not reopened and keeps the layer it was
                    ' created on.
                    If Not cLayer = "" Then
                        ' The new point is opened ForWrite through this transaction so its layer
                        ' can be changed.
                        Dim cPoint As CogoPoint = DirectCast(CurTrans.GetObject(oidd, OpenMode.ForWrite), CogoPoint)
                        cPoint.Layer = cLayer
                    End If
                Next

                ' Commits only when this call owns the transaction; otherwise the caller's commit
                ' keeps the points.
                If IsOuterTransaction = True Then CurTrans.Commit()

            End Using

        Catch ex As CivilException

        End Try

    End Function

    ''' <summary>
    ''' Like the overload above, but it also sets the marker and label rotation of the point at
    ''' index n from Angles(n). Angles must therefore hold at least Points.Count values. A shorter
    ''' list raises an exception that the CivilException handler does not catch.
    ''' </summary>
    Public Shared Function C3DPointsFromPointsCollection(ByVal Points As Point3dCollection, ByRef Angles As List(Of Double), Optional ByVal cLayer As String = "") As Integer

        ' Returns the number of points whose Add call returned.
        C3DPointsFromPointsCollection = 0
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
            CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            IsOuterTransaction = False
        Else
            CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            IsOuterTransaction = True
        End If

        Try
            Using If(IsOuterTransaction, CurTrans, Nothing)
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                ' Indexed loop so the same n reads the point and its matching angle.
                For n As Integer = 0 To Points.Count - 1 Step 1
                    Dim point As Point3d = Points(n)
                    Dim oidd As ObjectId = acCivDoc.CogoPoints.Add(point, True)
                    'set layer
                    C3DPointsFromPointsCollection += 1
                    ' Always opened ForWrite here, because the rotations are set on every point.
                    Dim cPoint As CogoPoint = DirectCast(CurTrans.GetObject(oidd, OpenMode.ForWrite), CogoPoint)
                    cPoint.MarkerRotation = Angles(n)
                    ' Marker and label get the same angle, so they stay aligned.
                    cPoint.LabelRotation = Angles(n)

                    ' An empty cLayer leaves the layer the point was created on.
                    If Not cLayer = "" Then
                        cPoint.Layer = cLayer
                    End If

                Next

                ' Only an owned transaction is committed.
                If IsOuterTransaction = True Then CurTrans.Commit()


            End Using

        Catch ex As CivilException

        End Try

    End Function

    ''' <summary>
    ''' Opens the point group named Name with oMode through the top transaction. The lookup uses the
    ''' collection's name indexer instead of a loop. The result stays Nothing when the id is null,
    ''' when the object is not a PointGroup, or when an AutoCAD runtime exception is swallowed.
    ''' </summary>
    Public Shared Function ReadPointsGroup(ByVal Name As String, Optional ByVal oMode As OpenMode = OpenMode.ForRead) As Autodesk.Civil.DatabaseServices.PointGroup

        ReadPointsGroup = Nothing

        Dim pgId As ObjectId = ObjectId.Null
        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If
            Using If(IsOuterTransaction, CurTrans, Nothing)
                pgId = CivilApplication.ActiveDocument.PointGroups.Item(Name)

                ' A null id is not opened, and the result stays Nothing.
                If pgId <> ObjectId.Null Then

                    Dim dbObject As DBObject = pgId.GetObject(oMode)
                    Dim oPntGr As PointGroup = TryCast(dbObject, PointGroup)

                    If Not oPntGr Is Nothing Then
                        ReadPointsGroup = oPntGr
                    End If

                End If

                ' Commits only an owned transaction.
                If IsOuterTransaction = True Then CurTrans.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Shows or hides the marker in all four display views (model, plan, profile, section) of every
    ''' marker style in the drawing, not only the styles used by assemblies.
    ''' </summary>
    Public Shared Sub AssemblieMarkerShow(ByVal bVisible As Boolean)

        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try
            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                For Each oid As ObjectId In acCivDoc.Styles.MarkerStyles

                    Dim acMarkerSty As Autodesk.Civil.DatabaseServices.Styles.MarkerStyle = Nothing
                    ' Each style is opened ForWrite so its display settings can be changed; ids
                    ' that are not marker styles are skipped.
                    acMarkerSty = TryCast(CurTrans.GetObject(oid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Styles.MarkerStyle)
                    If (Not acMarkerSty Is Nothing) Then

                        acMarkerSty.GetMarkerDisplayStyleModel().Visible = bVisible
                        acMarkerSty.GetMarkerDisplayStylePlan().Visible = bVisible
                        acMarkerSty.GetMarkerDisplayStyleProfile().Visible = bVisible
                        acMarkerSty.GetMarkerDisplayStyleSection().Visible = bVisible

                    End If
                Next

                ' The visibility changes are kept only when this call commits an owned
                ' transaction, or when the caller commits its own.
                If IsOuterTransaction = True Then CurTrans.Commit()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows or hides the Boundary component in the plan, model, profile and section display of
    ''' every shape style in the drawing.
    ''' </summary>
    Public Shared Sub SubAssemblieFillShow(ByVal bVisible As Boolean)

        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False
        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For Each oid As ObjectId In acCivDoc.Styles.ShapeStyles

                    Dim acShapeSty As Autodesk.Civil.DatabaseServices.Styles.ShapeStyle = Nothing
                    ' Opened ForWrite; ids that do not cast to ShapeStyle are skipped.
                    acShapeSty = TryCast(CurTrans.GetObject(oid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Styles.ShapeStyle)

                    If Not acShapeSty Is Nothing Then
                        ' Only the Boundary component type is changed; other shape components keep
                        ' their visibility.
                        acShapeSty.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.ShapeDisplayStyleType.Boundary).Visible = bVisible
                        acShapeSty.GetDisplayStyleModel(Autodesk.Civil.DatabaseServices.Styles.ShapeDisplayStyleType.Boundary).Visible = bVisible
                        acShapeSty.GetDisplayStyleProfile(Autodesk.Civil.DatabaseServices.Styles.ShapeDisplayStyleType.Boundary).Visible = bVisible
                        acShapeSty.GetDisplayStyleSection(Autodesk.Civil.DatabaseServices.Styles.ShapeDisplayStyleType.Boundary).Visible = bVisible
                    End If

                Next

                ' Commits only when this call owns the transaction.
                If IsOuterTransaction = True Then CurTrans.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets one AutoCAD Color Index on the model, plan and section display of every link style in
    ''' the drawing; the profile display is not touched. The default 256 is ByLayer.
    ''' </summary>
    Public Shared Sub SetSubAssemblieLinkColor(Optional ByVal iColor As Integer = 256)

        Dim CurTrans As Transaction = Nothing
        Dim IsOuterTransaction As Boolean = False

        Try

            If Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing Then
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                CurTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                IsOuterTransaction = True
            End If

            Using If(IsOuterTransaction, CurTrans, Nothing)

                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument

                For Each oid As ObjectId In acCivDoc.Styles.LinkStyles

                    Dim acBasicLinkSty As Autodesk.Civil.DatabaseServices.Styles.LinkStyle = Nothing
                    ' Each link style is opened ForWrite; ids that do not cast to LinkStyle are
                    ' skipped.
                    acBasicLinkSty = TryCast(CurTrans.GetObject(oid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Styles.LinkStyle)
                    If (Not acBasicLinkSty Is Nothing) Then

                        ' CShort narrows the index. A value outside the Short range raises an
                        ' OverflowException that the AutoCAD runtime handler does not catch.
                        acBasicLinkSty.GetDisplayStyleModel().Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(
Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(iColor))
                        acBasicLinkSty.GetDisplayStylePlan().Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(
Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(iColor))
                        acBasicLinkSty.GetDisplayStyleSection().Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(
Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(iColor))

                    End If

                Next

                ' Commits only an owned transaction, so within a caller's transaction the colours
                ' take effect with the caller's commit.
                If IsOuterTransaction = True Then CurTrans.Commit()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

End Class
