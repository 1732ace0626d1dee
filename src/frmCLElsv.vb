' Lists every Civil 3D alignment and its profiles in a checkable tree, then writes elevation
' labels for the ticked profiles into model space. On OK, text size and layer are stored in
' fields, and Apply calls AnnotCL for each ticked profile. AnnotCL places one DBText per station
' step, offset from the alignment, showing the profile elevation there. Each label carries XData
' under RDVLSELEV holding its alignment name, so DeleteByXData can first remove the earlier labels
' of that alignment when chkErace is ticked.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Friend Class frmCLElsv
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Set in cmdOK_Click before Apply runs; AnnotCL uses it times g_Scale as both the text height
	''' and the offset from the alignment.
	''' </summary>
	Dim dTextSize As Double
	''' <summary>
	''' Set at the start of Apply and read by AnnotCL for every label it creates.
	''' </summary>
	Dim sLayer As String
	Dim xDataType(2) As Short
	Dim xData(2) As Object
	''' <summary>
	''' Re-entrancy guard: setting Checked inside AfterCheck raises AfterCheck again, and this flag
	''' makes those nested calls return at once.
	''' </summary>
	Dim bInside As Boolean

    Private Sub AxisTree_AfterCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles AxisTree.AfterCheck

        Dim Node As System.Windows.Forms.TreeNode = eventArgs.Node

        If bInside = True Then Exit Sub

        ' Ticking an alignment node copies its state to all of its profile nodes.
        If Node.Tag = "AXIS" Then
            bInside = True
            Dim CheckedNode As TreeNode = Node
            For Each CL As TreeNode In CheckedNode.Nodes
                CL.Checked = CheckedNode.Checked
            Next
        ElseIf Node.Tag = "LS" Then
            bInside = True
            ' A profile node makes its parent ticked if any sibling is ticked, and unticked
            ' otherwise.
            Dim CheckedNode As TreeNode = Node.Parent
            For Each CL As TreeNode In CheckedNode.Nodes
                If CL.Checked = True Then
                    CheckedNode.Checked = True
                    bInside = False
                    Exit Sub
                End If
            Next
            CheckedNode.Checked = False
        End If
        bInside = False

    End Sub

    Private Sub cmdCamcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCamcel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Try
            ' Check something is selected Or not
            Dim NbrCntTree As Integer = AxisTree.Nodes.Count
            ' Only profile nodes under AXIS nodes count as a selection; a ticked alignment alone
            ' is not enough.
            Dim bSelected As Boolean = False
            Dim ii As Integer
            For ii = 0 To NbrCntTree - 1
                Dim Nd1 As System.Windows.Forms.TreeNode = AxisTree.Nodes.Item(ii)
                If Nd1.Tag = "AXIS" Then
                    Dim Nd2 As System.Windows.Forms.TreeNode = Nd1
                    For Each Nd3 As System.Windows.Forms.TreeNode In Nd2.Nodes
                        If Nd3.Checked = True Then
                            bSelected = True
                        End If
                        Nd3 = Nd3.NextNode
                    Next
                End If
            Next

            If Not bSelected Then
                MsgBox("Axis and profile not selected", MsgBoxStyle.Critical, "Center Line Elevations")
                Exit Sub
            End If

            ' A text size from the text box is required, because AnnotCL derives both label height
            ' and offset from it.
            dTextSize = Module_UserInterfaseUtils.fGetRealVal(Me.txt_TextSize.Text, 2)
            Call Apply()
            Me.Close()

        Catch Exception As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    Private Sub Apply()

        Dim NbrCntTree As Integer = AxisTree.Nodes.Count
        Dim ii As Integer

        sLayer = Module_UserInterfaseUtils.fGetTxtVal(Me.ComboLayer.Text, "SEC-ELEV")

        Dim tm As Transaction = Nothing
        Dim bOwnTrans As Boolean = False
        ' GetTransaction returns either an open transaction or a new one; bOwnTrans tells whether
        ' this method started it and so must commit and dispose it.
        acd.GetTransaction(tm, bOwnTrans)

        ' Disposing Nothing is a no-op, so a borrowed transaction is left for its owner to end.
        Using If(bOwnTrans, tm, Nothing)

            Try

                ' Create Layer
                Call CreateLayer(sLayer, 7, False)
                Dim bt As BlockTable = CType(tm.GetObject(Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                Using btr As BlockTableRecord = CType(tm.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    ' Annotate each checked profile of each alignment
                    For ii = 0 To NbrCntTree - 1
                        Dim Nd1 As System.Windows.Forms.TreeNode = AxisTree.Nodes.Item(ii)
                        If Nd1.Tag = "AXIS" Then
                            If Nd1.Tag = "AXIS" Then
                                Dim Nd2 As System.Windows.Forms.TreeNode = Nd1
                                Dim Ax As String = Nd2.Text
                                ' The earlier labels of an alignment with a ticked profile are erased once, before its profiles are labelled.
                                If chkErace.Checked And Nd2.Nodes.Cast(Of TreeNode)().Any(Function(n) n.Checked) Then Call DeleteByXData(Ax)
                                For Each Nd3 As System.Windows.Forms.TreeNode In Nd2.Nodes
                                    If Nd3.Checked Then
                                        Dim ProfName As String = Nd3.Text
                                        Call AnnotCL(tm, btr, Ax, ProfName)
                                    End If
                                Next
                            End If
                        End If
                    Next
                End Using
			Catch Exception As Autodesk.Civil.CivilException
            Catch Exception As Autodesk.AutoCAD.Runtime.Exception
            End Try

            ' Commit runs even after a caught exception, so labels already added before the
            ' failure are kept.
            If bOwnTrans Then tm.Commit()

        End Using

    End Sub
	
	Private Sub frmCLElsv_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        Me.Icon = My.Resources.LorriTo_Icon
		bInside = False

        Dim tm As Transaction = Nothing
        Dim bOwnTrans As Boolean = False
        acd.GetTransaction(tm, bOwnTrans)

	    ' The tree is filled from read-only access, so the owned transaction is aborted rather
	    ' than committed.
	    Using If(bOwnTrans, tm, Nothing)

	        Try

                Dim oDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim oNode As System.Windows.Forms.TreeNode
                For ii As Integer = 0 To oDoc.GetAlignmentIds.Count - 1
                    Dim oAxId As ObjectId = oDoc.GetAlignmentIds.Item(ii)
                    If oAxId = ObjectId.Null Then GoTo NextAlignment
                    Dim oAlignment As Autodesk.Civil.DatabaseServices.Alignment = TryCast(oAxId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    If oAlignment Is Nothing Then GoTo NextAlignment
                    ' Keys join name and handle so that two objects sharing a name still get
                    ' distinct nodes.
                    oNode = Me.AxisTree.Nodes.Add(oAlignment.Name & oAlignment.Handle.ToString, oAlignment.Name)
                    oNode.Tag = "AXIS"
                    oNode.Expand()
                    For Each oProfId In oAlignment.GetProfileIds
                        Dim oLSId As ObjectId = oProfId
                        Dim oProfile As Autodesk.Civil.DatabaseServices.Profile = TryCast(oLSId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                        oNode.Nodes.Add(oProfile.Name & oProfile.Handle.ToString, oProfile.Name).Tag = "LS"
                    Next
                    oNode.Expand()
NextAlignment:
                Next

			Catch Exception As Autodesk.Civil.CivilException
			Catch Exception As Autodesk.AutoCAD.Runtime.Exception
            End Try

            If bOwnTrans Then tm.Abort()

        End Using

    End Sub

	Private Sub AnnotCL(ByRef tm As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByRef cAxName As String, ByRef cLSName As String)

		Dim oAlignment As Autodesk.Civil.DatabaseServices.Alignment = Nothing
		Dim oProfile As Autodesk.Civil.DatabaseServices.Profile = Nothing
		Dim rb As New ResultBuffer()
        ' Registers the application name before it is used in the XData; the same ResultBuffer is
        ' then attached to every label of this alignment.
        WriteRegApp("RDVLSELEV")
        Call rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVLSELEV"))
		Call rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, cAxName))


        ' Create an Alignment
        oAlignment = Civil3DApp.fReadAlignment(cAxName, OpenMode.ForRead)
        ' Alignment and profile are looked up again by their names as shown in the tree.
        If oAlignment Is Nothing Then Exit Sub

        oProfile = Civil3DApp.fReadProfile(oAlignment, cLSName, OpenMode.ForRead)
        If oProfile Is Nothing Then Exit Sub

		
		Dim dIncrement As Double = oAlignment.StationIndexIncrement
		' A zero increment would stop the station loop from advancing, so 20 is used instead.
		If dIncrement =0 Then dIncrement = 20
		
		Dim dStationStart As Double
		Dim dStationEnd As Double = oAlignment.EndingStation
        ' These two loops find the largest multiple of the increment not above StartingStation.
        ' Example: start 35, increment 20: the first loop goes 0, 20, 40, the second goes back to
        ' 20. A start of -5 gives -20.
        dStationStart = 0.0#
        While dStationStart <= oAlignment.StartingStation
            dStationStart += dIncrement
        End While
        While dStationStart > oAlignment.StartingStation
            dStationStart -= dIncrement
        End While


        Dim dStation As Double
		Dim dElev As Double
		Dim dAzm As Double
		Dim dPx As Double
		Dim dPy As Double
		' The same value serves as text height and as the offset passed to PointLocation, so
		' labels sit one text height to the side of the alignment.
		Dim PntToStation As Double = dTextSize * Civil3DApp.g_Scale()
        For dStation = dStationStart To dStationEnd Step dIncrement
            Try
                ' PointLocation returns the offset point's coordinates and the bearing there
                ' through its ByRef arguments.
                oAlignment.PointLocation(dStation, PntToStation, 0.01, dPx, dPy, dAzm)
            Catch Exception As Autodesk.Civil.CivilException
            Catch Exception As Autodesk.AutoCAD.Runtime.Exception
                GoTo NextStation
            End Try

            ' -999 marks a station without elevation; if ElevationAt throws, the value stays -999
            ' and the check below skips the station.
            dElev = -999
            Try
                dElev = oProfile.ElevationAt(dStation)
            Catch Exception As Autodesk.Civil.CivilException
            Catch Exception As Autodesk.AutoCAD.Runtime.Exception
            Catch Exception As System.Exception
                GoTo NextStation
            End Try
            If dElev = -999 Then GoTo NextStation
			' Math.Atan(1) is π/4, so this adds π when the angle lies between π/2 and 3π/2.
			' Example: 2.0 rad becomes about 5.14 rad, keeping the text from reading upside down.
			dAzm = AngleFromBearing(dAzm)
			
			If dAzm > Math.Atan(1) * 2 And dAzm < Math.Atan(1) * 6 Then dAzm = dAzm + Math.Atan(1) * 4
			Dim locCLEL As New Autodesk.AutoCAD.Geometry.Point3d(dPx, dPy, dElev)
			
			Dim dbTxt As New Autodesk.AutoCAD.DatabaseServices.DBText
			
			dbTxt.TextString = dElev.ToString("0.00")
			dbTxt.Height = PntToStation
			dbTxt.Rotation = dAzm
			dbTxt.Layer = sLayer
			dbTxt.Position = locCLEL
			' With middle/base justification, AutoCAD places the text by AlignmentPoint, so it is
			' set to the same point as Position.
			dbTxt.HorizontalMode = TextHorizontalMode.TextMid
			dbTxt.VerticalMode = TextVerticalMode.TextBase
			dbTxt.AlignmentPoint = locCLEL
			
			dbTxt.XData = rb
			Call btr.AppendEntity(dbTxt)
			Call tm.AddNewlyCreatedDBObject(dbTxt, True)
NextStation:
        Next

	End Sub
	
	Private Sub DeleteByXData(ByRef cName As String)
		
		Try
			Dim typedValue(1) As TypedValue
			' Selects all TEXT entities carrying XData under RDVLSELEV in the drawing, whatever
			' alignment they belong to.
			typedValue(0) = New TypedValue(DxfCode.Start, "TEXT")
			typedValue(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "RDVLSELEV")
			
			Dim filter As New SelectionFilter(typedValue)
			Dim rs As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)
			' Status is not OK when nothing matches, and then nothing is erased.
			If rs.Status <> PromptStatus.OK Then Exit Sub
			
			Dim idAllEntities() As ObjectId = rs.Value.GetObjectIds()
			
			Dim tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager = CType(Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager, Autodesk.AutoCAD.ApplicationServices.TransactionManager)
			
			Using t As Transaction = tm.StartTransaction
				
				For Each objId As ObjectId In idAllEntities
					' A separate transaction is started here; the True argument also lets already
					' erased objects be opened.
					Dim unEntity As Autodesk.AutoCAD.DatabaseServices.Entity = tm.GetObject(objId, OpenMode.ForWrite, True)
					
					' Element 0 of the XData is the application name, so element 1 is the
					' alignment name written by AnnotCL; only labels of that alignment are erased.
					If unEntity.XData(1).value = cName Then
						unEntity.Erase(True)
					End If
				Next 
				t.Commit()
			End Using
		Catch ex As System.Exception
		End Try 
	End Sub
End Class
