' Summarises a caller-supplied set of drawing objects, grouped by kind and layer, and lets the
' user tick which groups to keep. The caller passes the ObjectIds in through SelectedObjects
' before the form loads. Load then builds ListItems through FillList and shows one checked
' ListView row per entry, in key order. On OK, each row is matched back to its entry by position:
' unchecked entries get InUse cleared, and checked ones are tallied into iRegCount or iDisCount.
' The caller then reads isCancelled, the two counts and, through ExportSelectedItems, the grouped
' list.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices

Public Class frmDISREGEXPORT2

    Dim cDialogPath As String
    ''' <summary>
    ''' Set to True by Cancel or by an error during OK, and to False only after OK finishes its
    ''' loop.
    ''' </summary>
    Public isCancelled As Boolean
    ''' <summary>
    ''' Counts of checked rows whose output type begins with "REG" (iRegCount) and of all other
    ''' checked rows (iDisCount); both are reset and filled only by cmdOK_Click.
    ''' </summary>
    Public iRegCount As Integer, iDisCount As Integer
    ''' <summary>
    ''' Must be assigned through SelectedObjects before the form loads, because FillList walks this
    ''' array inside the Load handler.
    ''' </summary>
    Dim ObjectIds() As ObjectId
    ''' <summary>
    ''' SortedList keeps its keys ordered, so rows are added to the ListView in key order, and
    ''' cmdOK_Click can pair row i with Keys(i).
    ''' </summary>
    Dim ListItems As SortedList(Of String, SelectedObjectItem)
    Sub SelectedObjects(ByRef oList() As ObjectId)
        ObjectIds = oList
    End Sub
    ''' <summary>
    ''' Assigns the form's own list object to ResItems, so the InUse flags written by cmdOK_Click
    ''' are visible to the caller; before Load has run, it hands back Nothing.
    ''' </summary>
    Sub ExportSelectedItems(ByRef ResItems As SortedList(Of String, SelectedObjectItem))
        ResItems = ListItems
    End Sub


    Private Sub lblUnused_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub frmTmplate_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Icon = My.Resources.LorriTo_Icon
        ' A fresh list is created on every load, so groups from an earlier showing of the form do
        ' not carry over.
        ListItems = New SortedList(Of String, SelectedObjectItem)

        ListView1.Columns.Clear()
        ListView1.Items.Clear()
        ' Each of the seven columns gets a seventh of the control width. For example, a width of
        ' 500 gives 71.43, which CInt rounds to 71.
        Dim iwid As Integer = CInt(ListView1.Width / 7)
        ListView1.View = View.Details
        ListView1.Columns.Add("Type", iwid, HorizontalAlignment.Right)
        ListView1.Columns.Add("Output Type", iwid, HorizontalAlignment.Right)
        ListView1.Columns.Add("Name", iwid, HorizontalAlignment.Right)
        ListView1.Columns.Add("Layer", iwid, HorizontalAlignment.Left)
        ListView1.Columns.Add("Count", iwid, HorizontalAlignment.Right)
        ListView1.Columns.Add("Min. Elev.", iwid, HorizontalAlignment.Right)
        ListView1.Columns.Add("Max. Elev.", iwid, HorizontalAlignment.Right)
        ' FillList has to run before the loop below, because it is what fills ListItems.
        FillList()
        Dim iCt As Integer = 0
        For Each Item As KeyValuePair(Of String, SelectedObjectItem) In ListItems

            ' Rows are appended in the SortedList's key order; cmdOK_Click depends on row
            ' positions staying aligned with that order.
            Dim liTem As ListViewItem = ListView1.Items.Add(Item.Value.oType)
            liTem.SubItems.Add(Item.Value.oOutputType)
            liTem.SubItems.Add(Item.Value.oName)
            liTem.SubItems.Add(Item.Value.oLayer)
            liTem.SubItems.Add(Item.Value.iCount.ToString)
            liTem.SubItems.Add(Item.Value.dMinElev.ToString("0.000"))
            liTem.SubItems.Add(Item.Value.dMaxElev.ToString("0.000"))
            ' Every group starts checked, so the user only unticks what they want excluded.
            liTem.Checked = True
            iCt += 1
            ' iCt is incremented before the test, so the 2nd, 4th and later even rows get the
            ' light grey band.
            If iCt Mod 2 = 0 Then
                liTem.BackColor = Color.FromArgb(240, 240, 240)
            End If
            ' A row whose min or max elevation is exactly zero is coloured red. This check comes
            ' after the banding, so it overrides the grey.
            If Item.Value.dMinElev = 0 Or Item.Value.dMaxElev = 0 Then
                liTem.BackColor = Color.FromArgb(255, 125, 125)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads each selected object and folds it into a ListItems entry keyed by kind and layer (and
    ''' block name for inserts). Each entry keeps a count and the lowest and highest Z seen. Object
    ''' types not matched by any branch are ignored.
    ''' </summary>
    Private Sub FillList()

        Dim sKey As String
        ' Opens a transaction on the active document's database. Objects are only opened for read,
        ' so the Commit at the end just ends the transaction.
        Using Tr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            For Each Item As ObjectId In ObjectIds
                Dim Obj As DBObject = Tr.GetObject(Item, OpenMode.ForRead)
                If TypeOf (Obj) Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                    Try
                        Dim BRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = TryCast(Obj, Autodesk.AutoCAD.DatabaseServices.BlockReference)
                        If BRef IsNot Nothing Then
                            ' For example, a block "TREE" on layer "VEG" gives the key
                            ' "BLOCK_TREE_VEG", so inserts of the same block on different layers
                            ' form separate groups.
                            sKey = "BLOCK_" & BRef.Name & "_" & BRef.Layer
                            Dim oList As New SelectedObjectItem
                            ' Block and point branches leave oOutputType unset, so their "Output
                            ' Type" cell shows whatever SelectedObjectItem starts with.
                            oList.oType = "INSERT"
                            oList.oName = BRef.Name
                            oList.oLayer = BRef.Layer
                            oList.iCount = 1
                            oList.dMinElev = BRef.Position.Z
                            oList.dMaxElev = BRef.Position.Z
                            ' First hit adds the new entry; later hits bump the count and widen
                            ' the range. For example, inserts at Z 12.0 then 10.5 leave count 2,
                            ' min 10.5 and max 12.0.
                            Dim kIdx As Integer = ListItems.IndexOfKey(sKey)
                            If kIdx = -1 Then
                                ListItems.Add(sKey, oList)
                            Else
                                ListItems.Values(kIdx).iCount += 1
                                If ListItems.Values(kIdx).dMinElev > BRef.Position.Z Then ListItems.Values(kIdx).dMinElev = BRef.Position.Z
                                If ListItems.Values(kIdx).dMaxElev < BRef.Position.Z Then ListItems.Values(kIdx).dMaxElev = BRef.Position.Z
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                ElseIf TypeOf (Obj) Is Autodesk.AutoCAD.DatabaseServices.DBPoint Then
                    Try
                        Dim Dpt As Autodesk.AutoCAD.DatabaseServices.DBPoint = TryCast(Obj, Autodesk.AutoCAD.DatabaseServices.DBPoint)
                        If Dpt IsNot Nothing Then
                            ' DBPoint and CogoPoint build the same "POINT__" plus layer key, so
                            ' both kinds on one layer merge into one row. Its type text comes from
                            ' whichever was met first.
                            sKey = "POINT__" & Dpt.Layer
                            Dim oList As New SelectedObjectItem
                            oList.oType = "POINT"
                            oList.oName = ""
                            oList.oLayer = Dpt.Layer
                            oList.iCount = 1
                            oList.dMinElev = Dpt.Position.Z
                            oList.dMaxElev = Dpt.Position.Z
                            Dim kIdx As Integer = ListItems.IndexOfKey(sKey)
                            If kIdx = -1 Then
                                ListItems.Add(sKey, oList)
                            Else
                                ListItems.Values(kIdx).iCount += 1
                                If ListItems.Values(kIdx).dMinElev > Dpt.Position.Z Then ListItems.Values(kIdx).dMinElev = Dpt.Position.Z
                                If ListItems.Values(kIdx).dMaxElev < Dpt.Position.Z Then ListItems.Values(kIdx).dMaxElev = Dpt.Position.Z
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf TypeOf (Obj) Is Autodesk.Civil.DatabaseServices.CogoPoint Then
                    Try
                        Dim Cpt As Autodesk.Civil.DatabaseServices.CogoPoint = TryCast(Obj, Autodesk.Civil.DatabaseServices.CogoPoint)
                        If Cpt IsNot Nothing Then
                            sKey = "POINT__" & Cpt.Layer
                            Dim oList As New SelectedObjectItem
                            oList.oType = "Civil POINT"
                            oList.oName = ""
                            oList.oLayer = Cpt.Layer
                            oList.iCount = 1
                            ' CogoPoint elevation comes from Location rather than Position.
                            oList.dMinElev = Cpt.Location.Z
                            oList.dMaxElev = Cpt.Location.Z
                            Dim kIdx As Integer = ListItems.IndexOfKey(sKey)
                            If kIdx = -1 Then
                                ListItems.Add(sKey, oList)
                            Else
                                ListItems.Values(kIdx).iCount += 1
                                If ListItems.Values(kIdx).dMinElev > Cpt.Location.Z Then ListItems.Values(kIdx).dMinElev = Cpt.Location.Z
                                If ListItems.Values(kIdx).dMaxElev < Cpt.Location.Z Then ListItems.Values(kIdx).dMaxElev = Cpt.Location.Z
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf TypeOf (Obj) Is Autodesk.AutoCAD.DatabaseServices.Polyline3d Then
                    Try
                        Dim PL3D As Autodesk.AutoCAD.DatabaseServices.Polyline3d = TryCast(Obj, Autodesk.AutoCAD.DatabaseServices.Polyline3d)
                        If PL3D IsNot Nothing Then
                            ' Polylines use the Z of their bounding box, so a single polyline can
                            ' already have different min and max values.
                            Dim ext As Autodesk.AutoCAD.DatabaseServices.Extents3d = PL3D.GeometricExtents
                            Dim oList As New SelectedObjectItem
                            sKey = "3D Polyline__" & PL3D.Layer
                            oList.oType = "3D Polyline"
                            oList.oOutputType = "DIS (3D Breakline)"
                            oList.oName = ""
                            oList.oLayer = PL3D.Layer
                            oList.iCount = 1
                            oList.dMinElev = ext.MinPoint.Z
                            oList.dMaxElev = ext.MaxPoint.Z
                            Dim kIdx As Integer = ListItems.IndexOfKey(sKey)
                            If kIdx = -1 Then
                                ListItems.Add(sKey, oList)
                            Else
                                ListItems.Values(kIdx).iCount += 1
                                If ListItems.Values(kIdx).dMinElev > ext.MinPoint.Z Then ListItems.Values(kIdx).dMinElev = ext.MinPoint.Z
                                ' A merged group's range runs from the lowest extents minimum to
                                ' the highest extents maximum across all its polylines.
                                If ListItems.Values(kIdx).dMaxElev < ext.MaxPoint.Z Then ListItems.Values(kIdx).dMaxElev = ext.MaxPoint.Z
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf TypeOf (Obj) Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
                    Try
                        Dim PL2D As Autodesk.AutoCAD.DatabaseServices.Polyline2d = TryCast(Obj, Autodesk.AutoCAD.DatabaseServices.Polyline2d)
                        If PL2D IsNot Nothing Then
                            Dim ext As Autodesk.AutoCAD.DatabaseServices.Extents3d = PL2D.GeometricExtents
                            Dim oList As New SelectedObjectItem
                            ' Polyline2d and the lightweight Polyline below build the same key and
                            ' type text, so both kinds on one layer share a single "2D Polyline"
                            ' row.
                            sKey = "2D Polyline__" & PL2D.Layer
                            oList.oType = "2D Polyline"
                            oList.oOutputType = "DIS (2D Breakline)"
                            oList.oName = ""
                            oList.oLayer = PL2D.Layer
                            oList.iCount = 1
                            oList.dMinElev = ext.MinPoint.Z
                            oList.dMaxElev = ext.MaxPoint.Z
                            Dim kIdx As Integer = ListItems.IndexOfKey(sKey)
                            If kIdx = -1 Then
                                ListItems.Add(sKey, oList)
                            Else
                                ListItems.Values(kIdx).iCount += 1
                                If ListItems.Values(kIdx).dMinElev > ext.MinPoint.Z Then ListItems.Values(kIdx).dMinElev = ext.MinPoint.Z
                                If ListItems.Values(kIdx).dMaxElev < ext.MaxPoint.Z Then ListItems.Values(kIdx).dMaxElev = ext.MaxPoint.Z
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf TypeOf (Obj) Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                    Try

                        Dim PL2D As Autodesk.AutoCAD.DatabaseServices.Polyline = TryCast(Obj, Autodesk.AutoCAD.DatabaseServices.Polyline)
                        If PL2D IsNot Nothing Then
                            Dim ext As Autodesk.AutoCAD.DatabaseServices.Extents3d = PL2D.GeometricExtents
                            Dim oList As New SelectedObjectItem
                            sKey = "2D Polyline__" & PL2D.Layer
                            oList.oType = "2D Polyline"
                            oList.oOutputType = "DIS (2D Breakline)"
                            oList.oName = ""
                            oList.oLayer = PL2D.Layer
                            oList.iCount = 1
                            oList.dMinElev = ext.MinPoint.Z
                            oList.dMaxElev = ext.MaxPoint.Z
                            Dim kIdx As Integer = ListItems.IndexOfKey(sKey)
                            If kIdx = -1 Then
                                ListItems.Add(sKey, oList)
                            Else
                                ListItems.Values(kIdx).iCount += 1
                                If ListItems.Values(kIdx).dMinElev > ext.MinPoint.Z Then ListItems.Values(kIdx).dMinElev = ext.MinPoint.Z
                                If ListItems.Values(kIdx).dMaxElev < ext.MaxPoint.Z Then ListItems.Values(kIdx).dMaxElev = ext.MaxPoint.Z
                            End If
                        End If
                    Catch ex As Exception

                    End Try


                End If

            Next
            Tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Cancel only flags the result and closes; ListItems and the counts are left as they were.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        isCancelled = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        iRegCount = 0
        iDisCount = 0
        Try

            ' Row i is assumed to be the entry at Keys(i). This holds only while the ListView
            ' keeps the order in which Load added the rows.
            For i As Integer = 0 To ListView1.Items.Count - 1
                Dim kItem As ListViewItem = ListView1.Items(i)
                Dim sKey As String = ListItems.Keys(i)
                If Not kItem.Checked Then
                    ' Unchecked groups are marked as not in use rather than removed, so the
                    ' exported list still holds every group.
                    ListItems(sKey).InUse = False
                Else
                    ' Mid is 1-based, so this tests the first three characters. The polyline
                    ' output types start with "DIS", and anything else not beginning with "REG"
                    ' also counts toward iDisCount.
                    If Mid(ListItems(sKey).oOutputType, 1, 3) = "REG" Then
                        iRegCount += 1
                    Else
                        iDisCount += 1
                    End If
                End If
            Next
        Catch ex As Exception
            ' On any error the form reports it, then closes as cancelled. Counts and InUse flags
            ' may be only partly updated at that point.
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
            isCancelled = True
            Me.Close()
            Exit Sub
        End Try
        ' Reached only when every row was processed without an exception.
        isCancelled = False
        Me.Close()
    End Sub
End Class
