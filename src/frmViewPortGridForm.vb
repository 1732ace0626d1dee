' Collects a grid interval, a text size and drawing choices, then hides itself and asks the user
' to pick a paper space viewport in the active drawing. The chosen viewport and settings go to
' clsViewPortCoordsFrame, whose PaperSpaceCoordGrid call does the drawing. All of this runs in
' Apply, which Command1 triggers, inside a transaction obtained from acd. The exit button sets ex
' and closes the form. The two grid checkbox handlers call each other, so after either box changes
' exactly one of symbols or lines is checked.
Option Strict Off
Option Explicit On

Imports System.Math
#If DEBUG Then
Imports System.Diagnostics
#End If

Imports System.Windows.Forms
Imports System.Reflection
Imports System.Drawing

Friend Class frmViewPortGridForm
    Inherits System.Windows.Forms.Form

#Region "Class Variables"
    '** The following string contains the current complete
    'dialog path of the Sheet dialog currently being worked on.
    Dim cDialogPath As String

    '** The following boolean keeps track of whether the user hit
    'the exit button during the last module run.
    Dim ex As Boolean
#End Region

#Region "Click Events"

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click

        ' Set before closing so the exit choice is recorded on the form's state.
        ex = True

        Me.Close()

    End Sub

    Private Sub cmdGridBlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGridBlock.Click
    End Sub

    Private Sub cmdNorthBlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNorthBlock.Click
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Apply()
    End Sub

    Private Sub Apply()
        ' Errors never stop this routine: each failing statement is skipped and execution carries
        ' on, so the form still reaches Me.Close.
        On Error Resume Next

        Dim dInterval, dTextSize As Double

        ' Both values are read from the text boxes before the form hides; 100 is passed with the
        ' interval text and 2.5 with the size text.
        dInterval = Module_UserInterfaseUtils.fGetRealVal((txtInterval.Text), 100)
        dTextSize = Module_UserInterfaseUtils.fGetRealVal((txtSize.Text), 2.5)

        ' Hide the topmost form
        Me.Hide()

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = _
                Autodesk.AutoCAD.ApplicationServices. _
                    Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & "Select Paper Sapace Viewport")
        Dim per As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        per = ed.GetEntity(peo)

        Dim AcadMinimalTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Dim boolTrans As Boolean

        boolTrans = False

        ' boolTrans is reset to False first because this call sets the transaction and the flag
        ' that the Using block and the commit test read below.
        acd.GetTransaction(AcadMinimalTrans, boolTrans)

        ' Using accepts Nothing, so the transaction is disposed at End Using only when boolTrans
        ' is True.
        Using If(boolTrans, AcadMinimalTrans, Nothing)

            If per.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Dim oVp As Autodesk.AutoCAD.DatabaseServices.Viewport
                ' TryCast gives Nothing instead of throwing when the picked entity is not a
                ' Viewport.
                oVp = TryCast(AcadMinimalTrans.GetObject( _
                        per.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead),  _
                                Autodesk.AutoCAD.DatabaseServices.Viewport)
                If oVp Is Nothing Then ed.WriteMessage(vbCrLf & "The selected object is not a viewport.")

                Dim clsViewPortCoordsFrame_Renamed As New clsViewPortCoordsFrame
                clsViewPortCoordsFrame_Renamed.oVp = oVp
                clsViewPortCoordsFrame_Renamed.dInterval = dInterval
                clsViewPortCoordsFrame_Renamed.bDrawSymbols = ChkGridSym.Checked
                clsViewPortCoordsFrame_Renamed.bDrawLines = ChkGridLines.Checked
                clsViewPortCoordsFrame_Renamed.bDrawNortz = ChkNorth.Checked
                clsViewPortCoordsFrame_Renamed.dTextSize = dTextSize

                ' Clearing "Draw Viewport Grid" overrides both the symbol and line choices.
                ' bDrawNortz follows its own box either way.
                If chkDrawGrid.Checked = False Then
                    clsViewPortCoordsFrame_Renamed.bDrawSymbols = False
                    clsViewPortCoordsFrame_Renamed.bDrawLines = False
                End If

                clsViewPortCoordsFrame_Renamed.PaperSpaceCoordGrid()

            End If

            ' Commit must happen before End Using disposes the transaction.
            If boolTrans = True Then
                AcadMinimalTrans.Commit()
            End If

        End Using

        ' The form was hidden before the pick, so closing here ends it whether or not a viewport
        ' was chosen.
        Me.Close()

    End Sub

    Private Sub VpGridForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        '** This subroutine is run whenever a form is loaded.

        Me.Icon = My.Resources.TeamCAD_Icon
        ' Resets the Visual Basic Err object so no earlier error number is carried into later
        ' checks.
        Err.Clear()

    End Sub

    Private Sub Form_Terminate_Renamed()

        '** This procedure is run whenever the form
        '** is terminated.

        Me.Close()

    End Sub

    Private Sub VpGridForm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub ChkGridSym_CheckedChanged( _
          ByVal sender As System.Object, _
          ByVal e As System.EventArgs _
          ) Handles ChkGridSym.CheckedChanged

        ' Checking symbols unchecks lines; the lines handler then sees an unchecked box and sets
        ' symbols to True, which is already True, so the chain stops.
        If ChkGridSym.Checked Then
            ChkGridLines.Checked = False
        Else
            ChkGridLines.Checked = True
        End If

    End Sub

    Private Sub ChkGridLines_CheckedChanged( _
          ByVal sender As System.Object, _
          ByVal e As System.EventArgs _
          ) Handles ChkGridLines.CheckedChanged

        ' Mirror of the symbols handler: unchecking lines forces symbols on, and checking lines
        ' forces symbols off.
        If ChkGridLines.Checked Then
            ChkGridSym.Checked = False
        Else
            ChkGridSym.Checked = True
        End If
    End Sub

#End Region

End Class
