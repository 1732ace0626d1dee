' Lets the user choose a TIN surface and some drawing objects, then adds those objects to the
' surface as a hide or show boundary. Load fills the surface and layer lists, and cmdPickBase can
' set the surface name by picking in the drawing. Command1 checks the inputs, stores the remove
' flag and mid-ordinate in fields, and hides the form before calling fMake. fMake collects object
' IDs, either by manual selection or from the chosen layer, and passes them to Civil3DApp.AddBou
' inside a transaction.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices

Friend Class frmSurfaceBou
#Region " Private Variables "
    Dim bMakeBackup As Boolean
    Dim bMoveToFrozen As Boolean
    Dim bRemovePrevious As Boolean
    ''' <summary>
    ''' Mid-ordinate value set in Command1_Click from txtMidOrd and passed to AddBou.
    ''' </summary>
    Dim dMidOrd As Double
    Dim lPCount As Integer
    Dim bTranslated As Boolean
#End Region


    ''' <summary>
    ''' The form is hidden so the user can pick in the drawing. A cancelled pick or an error is
    ''' swallowed, and the form is shown again either way.
    ''' </summary>
    Private Sub cmdPickBase_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdPickBase.Click
        Me.Hide()

        Try
            Dim oSurfID As ObjectId = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Select Surface :").ObjectId
            Using trans As Transaction = acd.tm().StartTransaction()
                Dim oSurface As Autodesk.Civil.DatabaseServices.Surface = TryCast(trans.GetObject(oSurfID, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                ' Picking an entity that is not a Civil surface leaves the combo text unchanged.
                If oSurface IsNot Nothing Then
                    comboGround.Text = oSurface.Name
                End If
            End Using
        Catch ie As Autodesk.Civil.CivilException
        Catch es As System.Exception
        End Try
        Me.Show()

    End Sub

    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click

        Dim rc As Short
        If comboGround.Text = "" Then
            rc = MsgBox("Source Surface Name not specified !", MsgBoxStyle.Exclamation, "Missing Surfase Name")
            comboGround.Focus()
            Exit Sub
        End If

        ' The layer name is only required when boundaries are taken from a layer.
        If optLayer.Checked Then
            If ComboBouLayer.Text = "" Then
                rc = MsgBox("Boundary Objects Layer Name not specified !", MsgBoxStyle.Exclamation, "Missing Layer")
                ComboBouLayer.Focus()
                Exit Sub
            End If
        End If


        bRemovePrevious = fGetBoolVal((chkRemove.CheckState))
        dMidOrd = fGetRealVal(txtMidOrd.Text, 0.01)
        ' The form is hidden before fMake so its selection prompts can reach the drawing.
        Me.Hide()
        fMake()
        Me.Close()

    End Sub

    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub Form_Initialize_Renamed()
    End Sub

    Private Sub frmSurfaceBou_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        Me.Icon = My.Resources.LorriTo_Icon

        ' Errors are ignored so that a failure while listing surfaces still lets the layer list
        ' load.
        On Error Resume Next
        comboGround.Items.Clear()
        Civil3DApp.fFillSurfacesCombo(comboGround, Autodesk.Civil.SurfaceType.Tin)
        If comboGround.Items.Count > 0 Then
            comboGround.SelectedIndex = 0
        End If

        ComboBouLayer.Items.Clear()
        FillLayersList(ComboBouLayer, "*")

        Me.BringToFront()

    End Sub
    Private Sub fMake()
        On Error Resume Next
        Dim strObjectName As String, sBouLayer As String
        Dim strDescription As String = ""

        strObjectName = comboGround.Text
        sBouLayer = ComboBouLayer.Text


        Dim aBouIDs() As ObjectId = Nothing
        ' If neither selection option is checked, aBouIDs stays Nothing and no boundary is added.
        If optMan.Checked = True Then
            aBouIDs = CreateSelectionSet(vbCrLf & "\nSelect Boundary object", "*", "*")
        ElseIf optLayer.Checked Then
            ' "X" selects across the whole drawing, keeping only polylines and circles on
            ' sBouLayer. An empty result exits before the transaction starts.
            aBouIDs = CreateSelectionSet("X", "*POLYLINE,CIRCLE", sBouLayer)
            If aBouIDs.Length = 0 Then
                Dim i As Short
                i = MsgBox("Not found any object(s) on Boundary layer", MsgBoxStyle.Exclamation, "Missing Selection Set")
                Exit Sub
            End If
        End If

        Using tr As Transaction = acd.tm().StartTransaction()
            strObjectName = comboGround.Text

            If aBouIDs IsNot Nothing Then
                Dim aObjectIDs As ObjectIdCollection = New ObjectIdCollection()

                For Each oID As ObjectId In aBouIDs
                    aObjectIDs.Add(oID)
                Next

                ' The Hide default also applies when neither radio is checked.
                Dim oAction As Autodesk.Civil.SurfaceBoundaryType = Autodesk.Civil.SurfaceBoundaryType.Hide
                If optHide.Checked Then oAction = Autodesk.Civil.SurfaceBoundaryType.Hide
                If optShow.Checked Then oAction = Autodesk.Civil.SurfaceBoundaryType.Show

                Civil3DApp.AddBou(strObjectName, aObjectIDs, dMidOrd, oAction, bMakeBackup, bRemovePrevious, strDescription, True)
                ' Under On Error Resume Next, AddBou failures show up only through Err, so this
                ' check is what reports them.
                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Boundary not added")

            End If


            ' The transaction is committed even when nothing was added.
            tr.Commit()
        End Using
    End Sub
End Class
