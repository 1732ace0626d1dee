Namespace Global.Civil3DIL.CorridorElevation
''' <summary>
''' Start of SYVIREX_RoadElevations: shows the corridor elevations dialog, which does the work.
''' </summary>
Public Class CMD
    Public Shared Sub ExecuteCMD()
        Dim frmCorridorElevations As New Global.Civil3D_IL_Tools_2019.frmCorridorElevations
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmCorridorElevations)
    End Sub
End Class
End Namespace
