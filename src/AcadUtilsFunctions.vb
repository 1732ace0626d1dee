' Shared helpers for an AutoCAD and Civil 3D add-in. They create and query layers, text styles,
' registered application names and block definitions in the active drawing's database, fill
' WinForms lists with layer, block, profile and surface names, erase or select entities through
' selection filters, build polylines, points and tables in model space, and do plain geometry
' math. Most database helpers follow one transaction rule: reuse the top transaction when one is
' open, otherwise start their own, and only in that case dispose and commit it. This lets them run
' inside a caller's transaction or on their own. The polyline and point builders call layer
' creation before they choose their transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Civil.ApplicationServices

Imports Autodesk.Civil.DatabaseServices
Imports System.Windows.Forms
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

''' <summary>
''' Members are module-level, so the rest of the project can call them without qualification; most
''' of them work on the document that is active at the moment of the call.
''' </summary>
Module AcadUtilsFunctions
    Public bCancel As Boolean
    ''' <summary>
    ''' Native drawing call declared from the host executable; the # suffix types both point arrays
    ''' as Double, the % suffix types colour and highlight as Integer, and Auto chooses the string
    ''' marshalling.
    ''' </summary>
    Declare Auto Function acedGrDraw Lib "acad.exe" (ByVal fromPoint#(), ByVal toPoint#(), ByVal color%, ByVal hl%) As Integer
    Public Sub Redraw()
        ' Queues the active database's pending graphics changes for display without ending any
        ' transaction, so the screen can refresh while a caller's work is still open.
        Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.QueueForGraphicsFlush()
    End Sub
    ''' <summary>
    ''' Ensures a registered application name exists so xdata can be attached under it; a name
    ''' already in the table is skipped, so repeated calls change nothing.
    ''' </summary>
    Public Sub WriteRegApp(ByVal cname As String)
        Dim bNewTrans As Boolean = False
        Dim oTrans As Transaction = Nothing
        ' Reuse an open outer transaction when there is one; its owner commits or aborts it, so
        ' this method must not.
        If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
            oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
        Else
            oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            bNewTrans = True
        End If
        ' Using on Nothing disposes nothing, so only a transaction started here is disposed, and a
        ' borrowed one stays open for its owner.
        Using If(bNewTrans, oTrans, Nothing)
            Dim appTbl As RegAppTable = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.RegAppTableId, OpenMode.ForRead)
            If (Not appTbl.Has(cname)) Then
                ' The table was opened for read; it must be opened for write before Add, and it is
                ' returned to read right afterwards.
                appTbl.UpgradeOpen()
                Dim appTblRec As RegAppTableRecord = New RegAppTableRecord()
                appTblRec.Name = cname
                appTbl.Add(appTblRec)
                appTbl.DowngradeOpen()
                ' The record must be in the table before the transaction takes it over;
                ' registering it makes it commit or roll back together with the transaction.
                oTrans.AddNewlyCreatedDBObject(appTblRec, True)
            End If
            ' Commit only what this method started; if a borrowed outer transaction is aborted
            ' later, the new name is rolled back with it.
            If (bNewTrans) Then
                oTrans.Commit()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Regex built from a file-style wildcard pattern; the match is anchored to the whole string,
    ''' so a pattern must cover the entire name, not just part of it.
    ''' </summary>
    Public Class wildcard
        Inherits Regex
        ''' <summary>
        ''' The parameterless form matches every string, including an empty one.
        ''' </summary>
        Public Sub New()
            MyBase.New(WildcardToRegex("*"))
        End Sub
        Public Sub New(ByVal pattern As String)
            MyBase.New(WildcardToRegex(pattern))
        End Sub
        Public Sub New(ByVal pattern As String, ByVal options As RegexOptions)
            MyBase.New(WildcardToRegex(pattern), options)
        End Sub

        ''' <summary>
        ''' Regex.Escape turns * into \* and ? into \?, which are then swapped for .* and a single
        ''' dot, while every other special character stays literal; for example L?-* becomes
        ''' ^L.-.*$, which matches L1-WALL but not XL1-WALL.
        ''' </summary>
        Public Shared Function WildcardToRegex(ByVal pattern As String) As String
            Return "^" & Regex.Escape(pattern).Replace("\*", ".*").Replace("\?", ".") & "$"
        End Function
    End Class
    ''' <summary>
    ''' Degrees to radians with π computed as Atan(1)*4; 90 gives about 1.5708 and 180 gives π.
    ''' </summary>
    Public Function fGrad2Rrad(ByVal dGrad As Double) As Double
        Return dGrad * (Math.Atan(1) * 4) / 180
    End Function
    ''' <summary>
    ''' Radians times 180/π, the inverse of the function above, so π/2 gives 90.
    ''' </summary>
    Public Function fRad2Grad(ByVal dRad As Double) As Double
        Return dRad * 180 / (Math.Atan(1) * 4)
    End Function
    ''' <summary>
    ''' π from Atan(1)*4, since Atan(1) is π/4; the next three functions give π, 2π and π/2 from the
    ''' same value.
    ''' </summary>
    Public Function dPi_val() As Double
        Return Math.Atan(1) * 4
    End Function
    Public Function d1Pi_val() As Double
        Return Math.Atan(1) * 4
    End Function
    ''' <summary>
    ''' 2π, one full turn in radians.
    ''' </summary>
    Public Function d2Pi_val() As Double
        Return Math.Atan(1) * 8
    End Function
    ''' <summary>
    ''' π/2, a quarter turn.
    ''' </summary>
    Public Function d05Pi_val() As Double
        Return (Math.Atan(1) * 4) / 2
    End Function
    ''' <summary>
    ''' Creates layer sName as a clone of the layer record that entity oId lies on, so the new layer
    ''' inherits that layer's colour, linetype and other settings; it copies layer 0 only when the
    ''' opened entity is Nothing.
    ''' </summary>
    Public Function CreateLayer(ByVal sName As String, ByVal oId As ObjectId) As String
        Try
            Dim cLayerName = sName
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, oTrans, Nothing)
                ' Layer 0 is the source whenever the entity cannot supply one.
                Dim sLayerNameReff As String = "0"
                Dim oProf As Entity = oTrans.GetObject(oId, OpenMode.ForRead)
                If oProf IsNot Nothing Then
                    sLayerNameReff = oProf.Layer
                End If
                Dim pLayerTbl As LayerTable = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.LayerTableId, OpenMode.ForRead)
                If pLayerTbl IsNot Nothing Then
                    If Not pLayerTbl.Has(cLayerName) Then
                        ' The source layer is looked up by name, and the table indexer needs that
                        ' name to exist.
                        Dim pLayerTblRcdRef As LayerTableRecord = CType(oTrans.GetObject(pLayerTbl(sLayerNameReff), OpenMode.ForRead), LayerTableRecord)
                        If pLayerTblRcdRef IsNot Nothing Then
                            ' Clone gives a new record that is not yet in the database but carries
                            ' the source layer's properties; only its name changes before it is
                            ' added.
                            Dim pLayerTblRcd As LayerTableRecord = DirectCast(pLayerTblRcdRef.Clone(), LayerTableRecord)
                            pLayerTblRcd.Name = cLayerName
                            ' The table is opened for write only when a layer is actually added,
                            ' so an existing name leaves the table and that layer untouched.
                            pLayerTbl.UpgradeOpen()
                            pLayerTbl.Add(pLayerTblRcd)
                            oTrans.AddNewlyCreatedDBObject(pLayerTblRcd, True)
                        End If
                    End If
                End If
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
            ' sName is returned both when the layer was created and when it already existed; the
            ' catch below maps an AutoCAD runtime error to an empty string.
            Return sName
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Creates a plain layer sName with ACI colour iColor (7 by default) and the given frozen state
    ''' when no layer of that name exists; an existing layer keeps its colour and state, and the
    ''' name is returned either way, or an empty string after an AutoCAD runtime exception.
    ''' </summary>
    Public Function CreateLayer(ByVal sName As String, Optional ByVal iColor As Integer = 7, Optional ByVal isFrozen As Boolean = False) As String
        Try

            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, oTrans, Nothing)
                Dim LyrTbl As LayerTable
                LyrTbl = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.LayerTableId, OpenMode.ForRead)
                Dim cLayerName As String = sName
                Dim LyrTblRec As LayerTableRecord
                If Not LyrTbl.Has(cLayerName) Then
                    LyrTblRec = New LayerTableRecord
                    ' Colour index 1 is set before the record is added and then replaced by iColor
                    ' once the record is in the database, so with the default iColor the finished
                    ' layer has colour 7.
                    LyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                    LyrTblRec.Name = cLayerName
                    LyrTbl.UpgradeOpen()
                    LyrTbl.Add(LyrTblRec)
                    oTrans.AddNewlyCreatedDBObject(LyrTblRec, True)
                    LyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, iColor)
                    ' Passing True creates the layer already frozen.
                    LyrTblRec.IsFrozen = isFrozen
                End If

                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
            Return sName
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Reads the name of the current layer by opening the record that the database's Clayer id
    ''' points to; an AutoCAD runtime error yields an empty string.
    ''' </summary>
    Public Function GetCurrentLayer() As String
        Dim cLayerName As String = ""
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If

            Using If(bNewTrans, oTrans, Nothing)
                Dim nLayer As ObjectId
                nLayer = Application.DocumentManager.MdiActiveDocument.Database.Clayer
                ' Clayer holds only an id, so the record must be opened to read its name.
                cLayerName = CType(oTrans.GetObject(nLayer, OpenMode.ForRead), LayerTableRecord).Name
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ""
        End Try
        Return cLayerName
    End Function
    Public Function GetCurrentLayerID() As ObjectId
        ' The id is returned directly; no object is opened, so no transaction is needed.
        Return Application.DocumentManager.MdiActiveDocument.Database.Clayer
    End Function
    Public Function GetCurrentTestStyleID() As ObjectId
        ' Id of the database's current text style, read without opening the style.
        Return Application.DocumentManager.MdiActiveDocument.Database.Textstyle
    End Function
    ''' <summary>
    ''' Looks up a text style by name and returns its id, or ObjectId.Null when the table has no
    ''' such name or an AutoCAD runtime error occurs; test the result with IsNull before using it.
    ''' </summary>
    Public Function TextStyleID(ByVal sName As String) As ObjectId
        Dim nId As ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If

            Using If(bNewTrans, oTrans, Nothing)
                Dim pTextStyleTbl As TextStyleTable = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.TextStyleTableId, OpenMode.ForRead)
                ' Has is checked first because indexing the table with a missing name raises an
                ' error.
                If pTextStyleTbl.Has(sName) Then
                    nId = pTextStyleTbl(sName)
                End If
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
            Return nId
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return nId
        End Try
    End Function
    ''' <summary>
    ''' Refills a combo box with the names of all layers that match a wildcard filter, in layer
    ''' table order, and tries to keep the user's previous choice.
    ''' </summary>
    Public Sub FillLayersList(ByRef Combo As ComboBox, Optional ByVal Filter As String = "*")
        ' The text is captured before Clear, because clearing the items discards the current
        ' selection.
        Dim cPreviousSelection As String = Combo.Text
        Combo.Items.Clear()
        ' An AutoCAD runtime error ends the fill early and is swallowed, leaving the names already
        ' added.
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            ' The match ignores case, so a filter of c* lists both C-ROAD and c-road, and the
            ' default * lists every layer.
            Dim oWz As New wildcard(Filter, RegexOptions.IgnoreCase)
            Using If(bNewTrans, oTrans, Nothing)
                Dim mLyrTbl As LayerTable
                mLyrTbl = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.LayerTableId, OpenMode.ForRead)
                ' Enumerating the layer table yields ids, so each record is opened for read to get
                ' its name.
                For Each oObjId As ObjectId In mLyrTbl
                    Dim scmTblRecord As LayerTableRecord = oTrans.GetObject(oObjId, OpenMode.ForRead)
                    Dim cLayerName As String = scmTblRecord.Name
                    If oWz.IsMatch(cLayerName) Then
                        Combo.Items.Add(cLayerName)
                    End If
                Next
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        'if we have not selected then take the first one
        If Combo.Items.Count > 0 Then
            ' With no previous text the first layer is selected; previous text that is still
            ' listed, such as WALLS under filter W*, is reselected; otherwise nothing is selected.
            If cPreviousSelection = "" Then
                Combo.SelectedIndex = 0
            Else
                Dim iIndex As Integer = Combo.Items.IndexOf(cPreviousSelection)
                If iIndex >= 0 Then
                    Combo.SelectedIndex = iIndex
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists the names of the profiles of every Civil 3D alignment in the active Civil document,
    ''' alignment by alignment, and selects the first entry when there is one.
    ''' </summary>
    Public Sub FillProfileNamesCB(ByRef Combo As ComboBox)
        Combo.Items.Clear()
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, oTrans, Nothing)
                ' Names are not deduplicated, so two alignments that each have a profile with the
                ' same name give two identical entries.
                For Each idA As ObjectId In CivilApplication.ActiveDocument.GetAlignmentIds
                    For Each idProf As ObjectId In TryCast(oTrans.GetObject(idA, OpenMode.ForRead), Alignment).GetProfileIds
                        Dim cName As String = TryCast(oTrans.GetObject(idProf, OpenMode.ForRead), Profile).Name
                        Combo.Items.Add(cName)
                    Next
                Next
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        If Combo.Items.Count > 0 Then
            Combo.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Lists the names of the Civil 3D surfaces in the active Civil document and selects the first
    ''' one.
    ''' </summary>
    Public Sub FillSurfaceNamesCB(ByRef Combo As ComboBox)
        Combo.Items.Clear()
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, oTrans, Nothing)
                For Each idS As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                    Dim oSurface As Autodesk.Civil.DatabaseServices.Surface = TryCast(oTrans.GetObject(idS, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                    ' TryCast gives Nothing for an id that does not open as a Civil surface, and
                    ' such ids are skipped.
                    If oSurface IsNot Nothing Then
                        Dim cName As String = oSurface.Name
                        Combo.Items.Add(cName)
                    End If
                Next
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        If Combo.Items.Count > 0 Then
            Combo.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' ListBox version of the combo box fill: the same case-insensitive wildcard filter, but no
    ''' previous selection is kept, and the first match is selected whenever there is one.
    ''' </summary>
    Public Sub FillLayersList(ByRef Combo As ListBox, Optional ByVal Filter As String = "*")
        Combo.Items.Clear()
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Dim oWz As New wildcard(Filter, RegexOptions.IgnoreCase)
            Using If(bNewTrans, oTrans, Nothing)
                Dim mLyrTbl As LayerTable
                mLyrTbl = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.LayerTableId, OpenMode.ForRead)
                For Each oObjId As ObjectId In mLyrTbl
                    Dim scmTblRecord As LayerTableRecord = oTrans.GetObject(oObjId, OpenMode.ForRead)
                    Dim cLayerName As String = scmTblRecord.Name
                    If oWz.IsMatch(cLayerName) Then
                        Combo.Items.Add(cLayerName)
                    End If
                Next
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        If Combo.Items.Count > 0 Then
            Combo.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Fills a combo box with block definition names that match a case-insensitive wildcard and
    ''' selects the first.
    ''' </summary>
    Public Sub FillBlockList(ByRef Combo As ComboBox, Optional ByVal Filter As String = "*")
        Combo.Items.Clear()
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Dim oWz As New wildcard(Filter, RegexOptions.IgnoreCase)
            Using If(bNewTrans, oTrans, Nothing)
                Dim mBlkTbl As BlockTable
                mBlkTbl = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                For Each oObjId As ObjectId In mBlkTbl
                    Dim scmTblRecord As BlockTableRecord = oTrans.GetObject(oObjId, OpenMode.ForRead)
                    Dim cBlockName As String = scmTblRecord.Name
                    ' Names starting with * are skipped before the filter is applied, which drops
                    ' entries such as *Model_Space and anonymous blocks even when the filter is *.
                    If cBlockName.StartsWith("*") Then Continue For
                    If oWz.IsMatch(cBlockName) Then
                        Combo.Items.Add(cBlockName)
                    End If
                Next
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        If Combo.Items.Count > 0 Then
            Combo.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Point at the given distance and angle (radians, counter-clockwise from X) from basepoint in
    ''' the XY plane, keeping its Z; basepoint (10,5,2) with angle π/2 and distance 4 gives about
    ''' (10,9,2).
    ''' </summary>
    Public Function Polar_Point( _
        ByVal basepoint As Point3d, _
        ByVal angle As Double, _
        ByVal distance As Double) _
        As Point3d
        Return New Point3d( _
            basepoint.X + (distance * Math.Cos(angle)), _
            basepoint.Y + (distance * Math.Sin(angle)), _
            basepoint.Z)
    End Function
    ''' <summary>
    ''' Same as the Point3d form, with the base given as an array that needs at least three
    ''' elements, X, Y and Z.
    ''' </summary>
    Public Function Polar_Point( _
        ByRef basearr() As Double, _
        ByVal angle As Double, _
        ByVal distance As Double) _
        As Point3d
        Dim basepoint As New Point3d(basearr(0), basearr(1), basearr(2))
        Return New Point3d( _
            basepoint.X + (distance * Math.Cos(angle)), _
            basepoint.Y + (distance * Math.Sin(angle)), _
            basepoint.Z)
    End Function
    ''' <summary>
    ''' Shifts Z by dElev, so 5 added to Z 100 gives 105, while point_new_elevation below replaces Z
    ''' outright, so 5 gives 5.
    ''' </summary>
    Public Function point_Add_Elevation(ByVal basepoint As Point3d, ByVal dElev As Double) As Point3d
        Return New Point3d(basepoint.X, basepoint.Y, basepoint.Z + (dElev))
    End Function
    Public Function point_new_elevation(ByVal basepoint As Point3d, ByVal dElev As Double) As Point3d
        ' X and Y are kept; only Z is replaced.
        Return New Point3d(basepoint.X, basepoint.Y, dElev)
    End Function
    ''' <summary>
    ''' Direction of the vector from pt1 to pt2 in the world XY plane, in radians from 0 up to but
    ''' not including 2π; AngleOnPlane projects the vector onto the plane, so Z differences are
    ''' ignored.
    ''' </summary>
    Public Function AngleFromXaxis(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        ' The plane runs through the world origin with a Z normal, so angles are measured from
        ' world X regardless of any UCS.
        Dim UCSPlane As Plane = New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1))

        ' For pt1 (0,0,0) and pt2 (0,-3,0) the vector points down Y, and the result is 3π/2, not
        ' -π/2.
        Return (pt2 - pt1).AngleOnPlane(UCSPlane)
    End Function
    ''' <summary>
    ''' Array form of the above; both arrays need three elements.
    ''' </summary>
    Public Function AngleFromXaxis(ByRef pt1() As Double, _
        ByRef pt2() As Double) As Double

        Dim UCSPlane As Plane = New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1))
        Dim p1 As New Point3d(pt1(0), pt1(1), pt1(2))
        Dim p2 As New Point3d(pt2(0), pt2(1), pt2(2))
        Return (p2 - p1).AngleOnPlane(UCSPlane)
    End Function

    ''' <summary>
    ''' Horizontal distance with Z ignored; (1,1,50) to (4,5,0) gives 5.
    ''' </summary>
    Public Function Dst2D(ByVal p1 As Point3d, _
    ByVal p2 As Point3d) As Double
        Dim d As Double
        d = Math.Sqrt(Math.Pow((p1.X - p2.X), 2) + _
        Math.Pow((p1.Y - p2.Y), 2))
        Return d
    End Function
    ''' <summary>
    ''' Coordinate form of the 2D distance; the ByRef parameters are only read, so the caller's
    ''' variables do not change.
    ''' </summary>
    Public Function Dst2D _
  (ByRef dX1 As Double, ByRef dY1 As Double, _
  ByRef dX2 As Double, ByRef dY2 As Double) As Double
        'Returns the 2D distance between two points
        Dim d As Double
        d = Math.Sqrt(Math.Pow(dX1 - dX2, 2) + _
        Math.Pow(dY1 - dY2, 2))
        Return d
    End Function
    ''' <summary>
    ''' Same 2D formula as Dst2D, taking coordinate arguments.
    ''' </summary>
    Public Function Dst2P _
(ByRef dX1 As Double, ByRef dY1 As Double, _
ByRef dX2 As Double, ByRef dY2 As Double) As Double
        'Returns the 2D distance between two points
        Dim d As Double
        d = Math.Sqrt(Math.Pow((dX1 - dX2), 2) + _
        Math.Pow((dY1 - dY2), 2))
        Return d
    End Function
    ''' <summary>
    ''' True 3D distance; (0,0,0) to (1,2,2) gives 3.
    ''' </summary>
    Public Function Dst3D(ByVal p1 As Point3d, _
   ByVal p2 As Point3d) As Double
        Dim d As Double
        d = Math.Sqrt(Math.Pow((p1.X - p2.X), 2) + _
        Math.Pow((p1.Y - p2.Y), 2) + _
        Math.Pow((p1.Z - p2.Z), 2))
        Return d
    End Function
    ''' <summary>
    ''' Coordinate form of Dst3D; all six values are only read.
    ''' </summary>
    Public Function Dst3D _
        (ByRef dX1 As Double, ByRef dY1 As Double, ByRef dZ1 As Double, _
        ByRef dX2 As Double, ByRef dY2 As Double, ByRef dZ2 As Double) As Double
        'Returns the 3D distance between two points
        Dim d As Double
        d = Math.Sqrt(Math.Pow(dX1 - dX2, 2) + _
        Math.Pow(dY1 - dY2, 2) + _
        Math.Pow(dZ1 - dZ2, 2))
        Return d
    End Function
    ''' <summary>
    ''' Erases every block reference named cBlock on layer layername anywhere in the drawing,
    ''' without prompting the user.
    ''' </summary>
    Public Sub EraseBlockByLayer(ByRef cBlock As String, ByRef layername As String)
        Try
            ' An AutoCAD selection filter combines listed entries with AND unless they are grouped
            ' otherwise, so both the name and the layer must match.
            Dim args(1) As TypedValue
            args(0) = New TypedValue(DxfCode.BlockName, cBlock)
            args(1) = New TypedValue(DxfCode.LayerName, layername)
            Dim filter As New SelectionFilter(args)
            ' SelectAll searches the whole drawing without a prompt; any status other than OK,
            ' such as when nothing matches, leaves the drawing as it was.
            Dim pres As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)
            If pres.Status = PromptStatus.OK Then
                Dim ids() As ObjectId = pres.Value.GetObjectIds
                ' A fresh transaction is always started here, and it becomes a nested one when a
                ' caller's transaction is already open.
                Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    For Each id As ObjectId In ids
                        Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite, False)
                        If ent IsNot Nothing Then
                            ent.Erase(True)
                        End If
                    Next
                    ' The commit comes only after the loop; an exception earlier is swallowed by
                    ' the empty catch, and the transaction is then disposed without commit, so
                    ' either all matches are erased or none.
                    tr.Commit()
                End Using
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Erases every entity of type cEntType (the DXF entity name, * for any) on layer layername
    ''' across the drawing; as in EraseBlockByLayer, a failure is swallowed and rolls back the whole
    ''' batch.
    ''' </summary>
    Public Sub EraseByLayer(ByRef layername As String, Optional ByVal cEntType As String = "*")
        Try
            Dim args(1) As TypedValue
            ' DxfCode.Start filters on the entity type name, such as LINE or INSERT, and accepts
            ' wildcards.
            args(0) = New TypedValue(DxfCode.Start, cEntType)
            args(1) = New TypedValue(DxfCode.LayerName, layername)
            Dim filter As New SelectionFilter(args)
            Dim pres As PromptSelectionResult = _
                Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)
            If pres.Status = PromptStatus.OK Then
                Dim ids() As ObjectId = pres.Value.GetObjectIds
                Dim tr As Autodesk.AutoCAD.ApplicationServices.TransactionManager
                tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
                Using trans As Transaction = tr.StartTransaction()
                    For Each id As ObjectId In ids
                        ' The object is opened through the transaction manager, which works on the
                        ' top transaction, here the one just started; openErased True also lets
                        ' erased ids be opened.
                        Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite, True)
                        ent.Erase(True)
                    Next
                    trans.Commit()
                End Using

            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Erases every entity of the given type that carries extended data registered under xDataName,
    ''' on any layer.
    ''' </summary>
    Public Sub EraseByXData_Name(ByRef xDataName As String, Optional ByVal cEntType As String = "*")
        Dim args(1) As TypedValue
        ' The conditions are combined with AND whatever their index, so the order in which the
        ' entries are filled does not matter.
        args(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, xDataName)
        args(0) = New TypedValue(DxfCode.Start, cEntType)
        Dim filter As New SelectionFilter(args)
        Dim pres As PromptSelectionResult = _
            Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)
        ' SelectAll runs outside the Try, so an error while selecting reaches the caller, while
        ' errors during erasing are swallowed.
        If pres.Status = PromptStatus.OK Then
            Dim ids() As ObjectId = pres.Value.GetObjectIds
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim tr As Transaction = Nothing
            Dim bNewTrans As Boolean = False
            Try
                ' The transaction and the flag come back through acd.GetTransaction's arguments;
                ' as elsewhere, only a transaction flagged as new is disposed and committed here.
                acd.GetTransaction(tr, bNewTrans)
                Using If(bNewTrans, tr, Nothing)
                    For Each oId As ObjectId In ids
                        Dim ent As Entity = tr.GetObject(oId, OpenMode.ForWrite, True)
                        ent.Erase(True)
                    Next
                    If bNewTrans Then
                        tr.Commit()
                    End If
                End Using
            Catch ex As Autodesk.Civil.CivilException
            Catch ex1 As ArgumentException
            Catch ex2 As Autodesk.AutoCAD.Runtime.Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Adds a text style with a fixed name that uses the SIMPHEB.shx font file, with a fixed height
    ''' of 1 and a width factor of 1, unless a style with that name already exists.
    ''' </summary>
    Public Sub AddTextStyle()
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tr As Transaction = Nothing
        Dim bNewTrans As Boolean = False
        Try
            acd.GetTransaction(tr, bNewTrans)
            Using If(bNewTrans, tr, Nothing)
                Dim cTextStyleName As String = "Civil3dIL_simhebFont"
                ' The table is opened for write from the start, even when the style exists, so no
                ' UpgradeOpen is needed before Add.
                Dim mTextStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForWrite, False)
                If Not mTextStyleTbl.Has(cTextStyleName) Then
                    Dim oRecord As New TextStyleTableRecord
                    oRecord.Name = cTextStyleName
                    oRecord.FileName = "SIMPHEB.shx"
                    ' IsShapeFile False marks the record as a text style rather than a shape-file
                    ' entry.
                    oRecord.IsShapeFile = False
                    oRecord.TextSize = 1
                    oRecord.XScale = 1

                    mTextStyleTbl.Add(oRecord)
                    ' The record is added to the table before the transaction takes it over, since
                    ' it must be in the database first.
                    tr.AddNewlyCreatedDBObject(oRecord, True)
                End If
                If bNewTrans Then
                    tr.Commit()
                End If
            End Using
        Catch ex As Autodesk.Civil.CivilException
        Catch ex1 As ArgumentException
        Catch ex2 As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the handle of oId as a hexadecimal string; it opens the object through the
    ''' transaction manager, which needs an open transaction.
    ''' </summary>
    Public Function IdToHandle(ByVal oId As ObjectId) As String
        Dim txthandle As String = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.GetObject(oId, OpenMode.ForRead).Handle.ToString
        Return txthandle
    End Function
    ''' <summary>
    ''' Turns a hexadecimal handle string back into an id in the active database; 1A3, for example,
    ''' is parsed as 419. When a step fails, such as on text that is not hexadecimal, On Error
    ''' Resume Next lets the function end with its default result, ObjectId.Null.
    ''' </summary>
    Public Function HandleToId(ByVal sHandle As String) As ObjectId
        On Error Resume Next
        Dim objHandle As _
        Handle = New Handle(Convert.ToInt64(sHandle, 16))

        ' False means no id is created for a handle that the database does not hold.
        HandleToId = _
        Application.DocumentManager.MdiActiveDocument.Database() _
        .GetObjectId(False, objHandle, 0)

    End Function
    ''' <summary>
    ''' Erases one entity, either in the caller's top transaction, which that caller commits later,
    ''' or in its own transaction, which it commits; AutoCAD runtime errors are swallowed.
    ''' </summary>
    Public Sub fErase_Entity(ByVal oId As ObjectId)
        Try
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim ent As Entity = Nothing
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                ent = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction.GetObject(oId, OpenMode.ForWrite)
                If ent IsNot Nothing Then
                    ent.Erase(True)
                End If
            Else
                Using oTrans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    ent = oTrans.GetObject(oId, OpenMode.ForWrite)
                    If ent IsNot Nothing Then
                        ent.Erase(True)
                    End If
                    oTrans.Commit()
                End Using
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Public Function CreateSelectionSet2(ByVal cMessage As String, Optional ByVal ObjName As String = "*", Optional ByVal ClayName As String = "*") As ObjectId()
        Try
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, oTrans, Nothing)
                Dim mLyrTbl As LayerTable
                mLyrTbl = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.LayerTableId, OpenMode.ForRead)
                For Each oObjId As ObjectId In mLyrTbl
                    Dim mLayer As LayerTableRecord = oTrans.GetObject(oObjId, OpenMode.ForRead)
                    Dim cLayer As String = mLayer.Name

                Next
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Collects matching ids from every xref attached in model space by running CreateSelectionSet
    ''' against each xref database and joining the results; the result is Nothing when no xref gave
    ''' any ids.
    ''' </summary>
    Public Function CreateSelectionSetXref(ByVal cMessage As String, Optional ByVal ObjName As String = "*", Optional ByVal ClayName As String = "*") As ObjectId()
        Dim oRes As ObjectId() = Nothing
        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim bNewTrans As Boolean = False
            Dim oTrans As Transaction
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                bNewTrans = False
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, oTrans, Nothing)
                Dim bt As BlockTable
                bt = oTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                ' Only references placed directly in model space are examined; xrefs nested in
                ' other blocks or placed in layouts are not reached.
                btr = oTrans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForRead)

                For Each objId As ObjectId In btr
                    Dim objBlkRef As BlockReference =
                        TryCast(oTrans.GetObject(objId, OpenMode.ForRead),
                                BlockReference)
                    If Not objBlkRef Is Nothing Then
                        ' Check to see if it is an external ref
                        Dim bTblRec As BlockTableRecord =
                            oTrans.GetObject(objBlkRef.BlockTableRecord, OpenMode.ForRead)
                        If bTblRec.IsFromExternalReference Then
                            ' With False, an unresolved xref gives Nothing and is skipped.
                            Dim extDb As Database = bTblRec.GetXrefDatabase(False)
                            If Not extDb Is Nothing Then
                                ' The working database is switched only around the call and
                                ' restored at once; CreateSelectionSet swallows its own exceptions
                                ' and returns Nothing, so the restore line is reached after any
                                ' failure inside it.
                                HostApplicationServices.WorkingDatabase = extDb
                                Dim ids As ObjectId() = CreateSelectionSet(cMessage, ObjName, ClayName)
                                HostApplicationServices.WorkingDatabase = db
                                ' The first batch starts from an empty array and later batches are
                                ' appended; an xref inserted twice is scanned twice, so its ids
                                ' appear twice.
                                If ids IsNot Nothing Then oRes = If(oRes, New ObjectId() {}).Concat(ids).ToArray()

                            End If
                        End If
                    End If
                Next
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return oRes

    End Function

    ''' <summary>
    ''' Returns ids of entities that match an entity type pattern and a layer pattern, both * by
    ''' default; a message of X, in any case, selects all matches without prompting, while any other
    ''' text is shown as the prompt for an interactive selection.
    ''' </summary>
    Public Function CreateSelectionSet(ByVal cMessage As String, Optional ByVal ObjName As String = "*", Optional ByVal ClayName As String = "*") As ObjectId()
        Try
            Dim args(1) As TypedValue
            args(0) = New TypedValue(DxfCode.Start, ObjName)
            args(1) = New TypedValue(DxfCode.LayerName, ClayName)
            Dim filter As New SelectionFilter(args)
            Dim options As New PromptSelectionOptions
            options.MessageForAdding = cMessage
            ' AllowDuplicates lets the same object be picked more than once during the prompt.
            options.AllowDuplicates = True
            Dim edProvider As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim pres As PromptSelectionResult

            If UCase(cMessage) = "X" Then
                pres = edProvider.SelectAll(filter)
            Else
                pres = edProvider.GetSelection(options, filter)
            End If

            ' Cancel, an empty selection and any exception all give Nothing, so callers must test
            ' for Nothing rather than for an empty array.
            If pres.Status = PromptStatus.OK Then
                Return pres.Value.GetObjectIds
            Else
            End If
        Catch ex As System.Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Block-reference form of CreateSelectionSet: the filter adds entity type INSERT and a block
    ''' name pattern, so only references to matching definitions on matching layers are returned.
    ''' </summary>
    Public Function CreateSelectionSet_blocks(ByVal cMessage As String, Optional ByVal BlockName As String = "*", Optional ByVal ClayName As String = "*") As ObjectId()
        Try
            Dim args(2) As TypedValue
            args(0) = New TypedValue(DxfCode.Start, "INSERT")
            args(1) = New TypedValue(DxfCode.BlockName, BlockName)
            args(2) = New TypedValue(DxfCode.LayerName, ClayName)
            Dim filter As New SelectionFilter(args)
            Dim options As New PromptSelectionOptions
            options.MessageForAdding = cMessage
            options.AllowDuplicates = True
            Dim edProvider As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim pres As PromptSelectionResult

            If UCase(cMessage) = "X" Then
                pres = edProvider.SelectAll(filter)
            Else
                pres = edProvider.GetSelection(options, filter)
            End If

            If pres.Status = PromptStatus.OK Then
                Return pres.Value.GetObjectIds
            Else
            End If
        Catch ex As System.Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Ensures a block definition exists in the active drawing and returns its name. cPath may be a
    ''' block name already defined, a full drawing path, or a bare name found through the support
    ''' search; Blocks\Valve.dwg gives a block named Valve.
    ''' </summary>
    Public Function InsertBlockInDrawing(ByVal cPath As String) As String
        Dim cBlockName As String = cPath
        Try
            Dim oTrans As Transaction
            Dim bNewTrans As Boolean = False
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                oTrans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, oTrans, Nothing)
                Dim bt As BlockTable = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                ' A name that is already defined is returned unchanged, and no file is read.
                If Not bt.Has(cBlockName) Then
                    Dim cSourceFileName As String = ""
                    ' An existing file path takes precedence, and its file name without extension
                    ' becomes the block name.
                    If File.Exists(cBlockName) Then
                        cSourceFileName = cBlockName
                        cBlockName = Path.GetFileNameWithoutExtension(cSourceFileName)
                    Else
                        cBlockName = Path.GetFileNameWithoutExtension(cPath)
                        If Not String.IsNullOrEmpty(cBlockName) Then
                            ' Otherwise the name plus .dwg is searched for in AutoCAD's search
                            ' paths; a failed search that raises an AutoCAD exception ends in the
                            ' catch and an empty result.
                            cSourceFileName = HostApplicationServices.Current.FindFile(cBlockName & ".dwg", Application.DocumentManager.MdiActiveDocument.Database, FindFileHint.Default)
                        End If
                    End If
                    If Not String.IsNullOrEmpty(cSourceFileName) Then
                        bt.UpgradeOpen()
                        ' The drawing is read into a side database with no document,
                        ' Database.Insert copies it in as a block definition named cBlockName, and
                        ' the side database is disposed at the end of the Using.
                        Using sourceDb As Database = New Database(False, True)
                            sourceDb.ReadDwgFile(cSourceFileName, FileOpenMode.OpenForReadAndReadShare, False, Nothing)
                            Application.DocumentManager.MdiActiveDocument.Database.Insert(cBlockName, sourceDb, False)
                        End Using
                    End If
                End If
                If bNewTrans Then
                    oTrans.Commit()
                End If
            End Using
            ' The derived name is returned even when no source file was found, so a non-empty
            ' result alone does not show that the block now exists.
            Return cBlockName
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Builds a 3D polyline in model space through the given points, simple or cubic-spline, open
    ''' or closed, optionally on a layer, and returns its id or ObjectId.Null.
    ''' </summary>
    Public Function CreatePolylineFromPoints _
(ByVal points As Point3dCollection, _
Optional ByVal bClosed As Boolean = False, Optional ByVal cLayer As String = "", Optional ByVal bSpline As Boolean = False) As ObjectId
        Dim idAppendedEntity As ObjectId = ObjectId.Null
        ' With no points no entity is made, and Null is returned before any transaction is
        ' touched.
        If points.Count = 0 Then
            Return idAppendedEntity
        End If
        If cLayer <> "" Then
            ' The layer is created before the transaction is chosen: CPATH, in any case, gets
            ' colour 1 and any other name colour 7, while an existing layer keeps its own colour.
            If UCase(cLayer) = "CPATH" Then
                cLayer = CreateLayer(cLayer, 1, False)
            Else
                cLayer = CreateLayer(cLayer, 7, False)
            End If
        End If
        Dim tr As Transaction = Nothing
        Dim bNewTrans As Boolean = False
        If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
            tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
        Else
            tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            bNewTrans = True
        End If
        Using If(bNewTrans, tr, Nothing)
            'Open BlockTable for read  
            Try
                Dim bt As BlockTable = tr.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                'Open BlockTableRecord for write           
                Using btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim pline As Polyline3d = Nothing
                    ' SimplePoly joins the points with straight segments; CubicSplinePoly fits a
                    ' cubic spline to them.
                    If Not bSpline Then
                        pline = New Polyline3d(Poly3dType.SimplePoly, points, bClosed)
                    Else
                        pline = New Polyline3d(Poly3dType.CubicSplinePoly, points, bClosed)
                    End If
                    ' CreateLayer returns an empty string when it fails, and the polyline then
                    ' gets no explicit layer.
                    If cLayer <> "" Then
                        pline.Layer = cLayer
                    End If
                    'Append the Polyline3d object to the model space and the transaction            
                    idAppendedEntity = btr.AppendEntity(pline)
                    ' The polyline is registered with the transaction right after it is appended,
                    ' so it commits or rolls back along with it.
                    tr.AddNewlyCreatedDBObject(pline, True)
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ' An AutoCAD error inside the block is swallowed and an owned transaction is still
            ' committed; the id stays Null if the error came before AppendEntity.
            If bNewTrans Then
                tr.Commit()
            End If
        End Using
        Return idAppendedEntity
    End Function

    ''' <summary>
    ''' 2D form of the function above, building a Polyline2d with the same layer rules; errors
    ''' inside are not caught here and reach the caller.
    ''' </summary>
    Public Function CreatePolyline2DFromPoints _
(ByVal points As Point3dCollection, _
Optional ByVal bClosed As Boolean = False, Optional ByVal cLayer As String = "", Optional ByVal bSpline As Boolean = False) As ObjectId
        Dim idAppendedEntity As ObjectId = ObjectId.Null
        If points.Count = 0 Then
            Return idAppendedEntity
        End If
        If cLayer <> "" Then
            If UCase(cLayer) = "CPATH" Then
                cLayer = CreateLayer(cLayer, 1, False)
            Else
                cLayer = CreateLayer(cLayer, 7, False)
            End If
        End If
        Dim tr As Transaction = Nothing
        Dim bNewTrans As Boolean = False
        If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
            tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
        Else
            tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            bNewTrans = True
        End If
        Using If(bNewTrans, tr, Nothing)
            'Open BlockTable for read  
            Dim bt As BlockTable = tr.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
            'Open BlockTableRecord for write           
            Using btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pline As Polyline2d = Nothing
                If Not bSpline Then
                    ' The arguments after the points are elevation 0, the closed flag, start width
                    ' 0, end width 0 and no bulge collection.
                    pline = New Polyline2d(Poly2dType.SimplePoly, points, 0, bClosed, 0, 0, Nothing)
                Else
                    pline = New Polyline2d(Poly2dType.CubicSplinePoly, points, 0, bClosed, 0, 0, Nothing)
                End If
                If cLayer <> "" Then
                    pline.Layer = cLayer
                End If
                'Append the Polyline2d object to the model space and the transaction            
                idAppendedEntity = btr.AppendEntity(pline)
                tr.AddNewlyCreatedDBObject(pline, True)
            End Using
            If bNewTrans Then
                tr.Commit()
            End If
        End Using
        Return idAppendedEntity
    End Function
    ''' <summary>
    ''' Adds one DBPoint per point to model space and returns the count minus one: three points give
    ''' 2, and -1 means either no points or a failure before the first point was added.
    ''' </summary>
    Public Function CreatePointsByPointsCollection( _
        ByVal points As Point3dCollection, Optional ByVal cLayer As String = "") As Integer
        Dim idAppendedEntity As ObjectId = ObjectId.Null
        If points.Count = 0 Then
            Return -1
        End If
        If cLayer <> "" Then
            If UCase(cLayer) = "CPATH" Then
                cLayer = CreateLayer(cLayer, 1, False)
            Else
                cLayer = CreateLayer(cLayer, 7, False)
            End If
        End If
        Dim tr As Transaction = Nothing
        Dim bNewTrans As Boolean = False
        Dim iRes As Integer = -1
        Try
            If (Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction IsNot Nothing) Then
                tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
            Else
                tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                bNewTrans = True
            End If
            Using If(bNewTrans, tr, Nothing)

                'Open BlockTable for read  
                Dim bt As BlockTable = tr.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                'Open BlockTableRecord for write           
                Using btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    For Each pt As Point3d In points
                        Dim oPoint As New DBPoint(pt)
                        If cLayer <> "" Then oPoint.Layer = cLayer
                        btr.AppendEntity(oPoint)
                        tr.AddNewlyCreatedDBObject(oPoint, True)
                        ' iRes starts at -1, so after n points it holds n-1.
                        iRes += 1
                    Next
                End Using
                If bNewTrans Then
                    tr.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return iRes
    End Function

    ''' <summary>
    ''' Returns 2π minus (dBea minus π/2), that is 5π/2 minus dBea, without wrapping: 0 gives 5π/2,
    ''' π/2 gives 2π and π gives 3π/2.
    ''' </summary>
    Public Function AngleFromBearing(ByRef dBea) As Double
        'get bearing angle and convert it to horizontal angle
        Return (Math.Atan(1) * 8) - (dBea - (Math.Atan(1) * 2))
    End Function
    ''' <summary>
    ''' Creates an AutoCAD table in model space at oPoint that mirrors a DataGridView: row 0 holds
    ''' the title, row 1 the column headers, and rows 2 onward the cell texts, all centred, with
    ''' sizes scaled by dScale.
    ''' </summary>
    Public Sub CreateAcadTableByDataGridView(ByRef oDataGridvew As DataGridView, ByRef oPoint As Point3d, ByVal dScale As Double, Optional ByVal cTitle As String = "")
        Dim oTable As New Autodesk.AutoCAD.DatabaseServices.Table()
        With oTable
            .Position = oPoint
            .TableStyle = acd.db().Tablestyle
            ' Two extra rows hold the title and the headers, so a grid with 5 rows and 3 columns
            ' gives a 7 by 3 table.
            .SetSize(oDataGridvew.RowCount + 2, oDataGridvew.ColumnCount)
            ' All sizes are multiples of dScale; with dScale 100, rows are 380 units high, columns
            ' 2000 wide, and title, header and body text 300, 200 and 190.
            .SetRowHeight(3.8 * dScale)
            .SetColumnWidth(20 * dScale)
            .Cells(0, 0).TextHeight = 3 * dScale
            .Cells(0, 0).TextString = cTitle
            .Cells(0, 0).Alignment = CellAlignment.MiddleCenter
            For iCol As Integer = 0 To oDataGridvew.ColumnCount - 1
                .Cells(1, iCol).TextHeight = dScale * 2
                .Cells(1, iCol).TextString = oDataGridvew.Columns(iCol).HeaderText
                .Cells(1, iCol).Alignment = CellAlignment.MiddleCenter
            Next
            For iR As Integer = 0 To oDataGridvew.RowCount - 1
                Dim oRow As DataGridViewRow = oDataGridvew.Rows(iR)

                For iCol As Integer = 0 To oDataGridvew.ColumnCount - 1
                    .Cells(iR + 2, iCol).TextHeight = 1.9 * dScale
                    ' A Nothing cell value becomes an empty string, which covers the blank new row
                    ' that a grid counts in RowCount when it allows adding rows.
                    .Cells(iR + 2, iCol).TextString = If(oRow.Cells(iCol).Value, "").ToString
                    .Cells(iR + 2, iCol).Alignment = CellAlignment.MiddleCenter
                Next
            Next
            ' The layout is generated while the table is still outside the database, before it is
            ' appended below.
            .GenerateLayout()
        End With
        Dim oTrans As Transaction = Nothing
        Dim bNewTrans As Boolean = False
        ' The table is fully built before any transaction is obtained; only appending it needs
        ' one.
        acd.GetTransaction(oTrans, bNewTrans)
        Try
            Using If(bNewTrans, oTrans, Nothing)

                Dim bt As BlockTable = oTrans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead)
                Using btr As BlockTableRecord = oTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr.AppendEntity(oTable)
                    oTrans.AddNewlyCreatedDBObject(oTable, True)
                End Using

                ' AutoCAD runtime errors while appending are swallowed, and an owned transaction
                ' then ends without commit, so the table is not added.
                If bNewTrans Then oTrans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same computation as Dst2D: horizontal distance with Z ignored.
    ''' </summary>
    Public Function Dist2D(ByVal p1 As Point3d, _
    ByVal p2 As Point3d) As Double
        Dim d As Double
        d = Math.Sqrt(Math.Pow((p1.X - p2.X), 2) + _
        Math.Pow((p1.Y - p2.Y), 2))
        Return d
    End Function
    ''' <summary>
    ''' Coordinate form of Dist2D; the values are only read.
    ''' </summary>
    Public Function Dist2D _
  (ByRef dX1 As Double, ByRef dY1 As Double, _
  ByRef dX2 As Double, ByRef dY2 As Double) As Double
        'Returns the 2D distance between two points
        Dim d As Double
        d = Math.Sqrt(Math.Pow(dX1 - dX2, 2) + _
        Math.Pow(dY1 - dY2, 2))
        Return d
    End Function
    ''' <summary>
    ''' Same 2D formula with coordinate arguments; (0,0) to (6,8) gives 10.
    ''' </summary>
    Public Function Dist2P _
    (ByRef dX1 As Double, ByRef dY1 As Double, _
    ByRef dX2 As Double, ByRef dY2 As Double) As Double
        'Returns the 2D distance between two points
        Dim d As Double
        d = Math.Sqrt(Math.Pow((dX1 - dX2), 2) + _
        Math.Pow((dY1 - dY2), 2))
        Return d
    End Function
    ''' <summary>
    ''' 3D distance; (1,1,1) to (3,3,2) gives 3.
    ''' </summary>
    Public Function Dist3D(ByVal p1 As Point3d, _
   ByVal p2 As Point3d) As Double
        Dim d As Double
        d = Math.Sqrt(Math.Pow((p1.X - p2.X), 2) + _
        Math.Pow((p1.Y - p2.Y), 2) + _
        Math.Pow((p1.Z - p2.Z), 2))
        Return d
    End Function
    ''' <summary>
    ''' Coordinate form of Dist3D; the ByRef arguments are read but never written.
    ''' </summary>
    Public Function Dist3D _
     (ByRef dX1 As Double, ByRef dY1 As Double, ByRef dZ1 As Double, _
     ByRef dX2 As Double, ByRef dY2 As Double, ByRef dZ2 As Double) As Double
        'Returns the 3D distance between two points
        Dim d As Double
        d = Math.Sqrt(Math.Pow(dX1 - dX2, 2) + _
        Math.Pow(dY1 - dY2, 2) + _
        Math.Pow(dZ1 - dZ2, 2))
        Return d
    End Function
End Module
