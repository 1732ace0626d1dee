' Turns picked polylines into Civil 3D alignments named AX plus a number. Command3 lets the user
' pick polylines in the drawing and stores their ids in objSelSet. With the layer option set,
' SelectObj instead builds the set from the layer typed in the combo box. Command1 makes sure a
' set exists, then fmake creates one alignment per id, using the drawing's default alignment style
' and label set, and closes the form.
Option Strict Off
Option Explicit On
Friend Class frmConvertAxis
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Shared by Command3, SelectObj and fmake; stays Nothing until a selection succeeds.
	''' </summary>
	Private objSelSet() As Autodesk.AutoCAD.DatabaseServices.ObjectId
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Try
			If objSelSet Is Nothing Then
				Call SelectObj()
			End If
			
			' When the set is still Nothing, the null-propagating comparison gives Nothing, which
			' If treats as false, so no second prompt is made here.
			If objSelSet?.Length = 0 Then
				Call SelectObj()
			End If
			' A set that is still Nothing makes this test Nothing too, so the message branch runs.
			If Err.Number = 0 And objSelSet?.Length > 0 Then
				Call fmake()
				Me.Close()
			Else
				MsgBox("Select Object(s) first", vbExclamation + vbOKOnly, "Missing selection set")
				Exit Sub
			End If
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		Catch ex As System.Exception
			MsgBox(ex.Message, vbExclamation + vbOKOnly, Me.Text)
		End Try
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		' The form is hidden so the user can pick in the drawing, and it is shown again even when
		' the selection throws, since the catch is empty.
		Me.Hide()
		Try
			objSelSet = AcadUtilsFunctions.CreateSelectionSet(vbCrLf & "\nSelect Polylines to convertion :", "*polyline", "*")
			' A Nothing set is shown as a count of 0.
			Me.lblSelected.Text = If(objSelSet?.Length, 0).ToString
			' Picking by hand switches the form to the manual option.
			Me.Optlayer.Checked = False
			Me.optman.Checked = True
			
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			
		End Try
		Me.Show()
	End Sub
	
	Private Sub frmConvertAxis_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Icon = My.Resources.LorriTo_Icon
		Me.ComboSourseLayer.Items.Clear()
		Call AcadUtilsFunctions.FillLayersList(Me.ComboSourseLayer, "*")	
	End Sub
	''' <summary>
	''' Keeps the layer box and the manual pick button mutually exclusive.
	''' </summary>
	Private Sub CheckOptions() Handles Optlayer.CheckedChanged, optman.CheckedChanged
		If Me.Optlayer.Checked = True Then
			Me.ComboSourseLayer.Enabled = True
			Me.Command3.Enabled = False
		ElseIf Me.optman.Checked = True Then 
			Me.ComboSourseLayer.Enabled = False
			Me.ComboSourseLayer.Text = ""
			Me.Command3.Enabled = True
		End If
	End Sub
	Private Sub SelectObj()
		Dim sLayer As String
		Try
			If Me.optman.Checked = False Then 
				sLayer = Me.ComboSourseLayer.Text
				' An empty layer name becomes the wildcard, so polylines on every layer are
				' gathered.
				If sLayer = "" Then sLayer = "*"
				objSelSet = AcadUtilsFunctions.CreateSelectionSet("X", "*polyline", sLayer) 
			Else
				objSelSet = AcadUtilsFunctions.CreateSelectionSet(vbCrLf & "\nSelect Polylines to convertion :", "*polyline", "*") 
			End If
			
		Catch ex As System.Exception
			
		End Try
	End Sub
	
	Private Sub fmake()
		
		Dim opts As New Autodesk.Civil.DatabaseServices.PolylineOptions
		Try
			Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
			Dim Direct As Boolean = False
			'Get Tramsaction
			acd.GetTransaction(tr, Direct)
			Dim iAxisNumber As Integer = 1
			
			Using If(Direct, tr, Nothing)
				
				Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
				acBlkTbl = tr.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
				
				'Open model space
				Using acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = tr.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
					Dim alignNames As Generic.List(Of String) = New Generic.List(Of String)
					' Existing alignment names are loaded so new AX names never clash with them.
					Call Civil3DApp.ListAlignments(alignNames)
					Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
					Dim alignmentSettings As Autodesk.Civil.Settings.SettingsAlignment = civDoc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsAlignment)
					Dim alignStyleId As String = alignmentSettings.StyleSettings.AlignmentStyle.Value
					Dim alignLabelSetId As String = alignmentSettings.StyleSettings.AlignmentLabelSet.Value
					For i As Integer = 0 To objSelSet.Count - 1
						' Skip names already used in the drawing, e.g. with AX1 and AX2 taken the
						' next alignment is AX3; iAxisNumber is never reset, so probing resumes from the
						' last number used.
						Do While alignNames.Contains("AX" & iAxisNumber.ToString)
							iAxisNumber = iAxisNumber + 1
						Loop
						Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = objSelSet(i)
						' The same options object is reused, with each field overwritten for every
						' polyline.
						opts.AddCurvesBetweenTangents = Me.optCurves.Checked
						opts.EraseExistingEntities = Me.optErase.Checked
						opts.PlineId = objId
						Try
							Autodesk.Civil.DatabaseServices.Alignment.Create(civDoc, opts, "AX" & iAxisNumber.ToString, "", "0", alignStyleId, alignLabelSetId)
							' Record the new name so later polylines in this run do not probe it
							' again; a failed Create leaves iAxisNumber unchanged, so the next polyline
							' tries the same name.
							alignNames.Add("AX" & iAxisNumber.ToString)
							iAxisNumber = iAxisNumber + 1
						Catch ex As Autodesk.AutoCAD.Runtime.Exception
							
						End Try
					Next
					
				End Using
				'finish transaction if it is Own
				If Direct = True Then tr.Commit()
			End Using
		Catch ex As Autodesk.Civil.CivilException
			
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			
		End Try
		
	End Sub
End Class
