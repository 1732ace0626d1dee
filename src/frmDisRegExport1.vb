''' <summary>
''' Collects export choices from checkboxes and exposes them through two public fields for the
''' caller to read after the form closes. OK builds sFilterString as a comma-separated list of
''' entity type names, using only the sub-options whose group checkbox (chkDoREG or chkDoDIS) is
''' ticked. Cancel sets isCancelled instead.
''' </summary>
Public Class frmDISREGEXPORT1


    Public isCancelled As Boolean = False
    Public sFilterString As String = ""

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmTmplate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Resources.LorriTo_Icon
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click_1(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        isCancelled = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        isCancelled = False
        ' Reset first, so a second OK click on the same form does not append to the previous list.
        sFilterString = ""


        If chkDoREG.Checked = True Then
            If chkACBLOCK.Checked = True Then
                sFilterString = sFilterString + ",INSERT"
            End If
            If chkACPOINT.Checked = True Then
                sFilterString = sFilterString + ",POINT"
            End If
            If chkCIVILPOINT.Checked = True Then
                sFilterString = sFilterString + ",AECC_COGO_POINT"
            End If
        End If
        If chkDoDIS.Checked = True Then
            If chk3DPOLY.Checked = True Then
                sFilterString = sFilterString + ",POLYLINE"
            End If
            If chk2DPOLY.Checked = True Then
                ' If both polyline boxes are ticked, POLYLINE appears twice, e.g.
                ' "POLYLINE,POLYLINE,LWPOLYLINE".
                sFilterString = sFilterString + ",POLYLINE,LWPOLYLINE"
            End If
        End If
        ' Every name is added with a leading comma, so Mid from position 2 removes it: ",POINT"
        ' becomes "POINT". With nothing ticked the string stays empty.
        If sFilterString.Length > 2 Then
            sFilterString = Mid(sFilterString, 2)
        End If
        Me.Close()
    End Sub
End Class
