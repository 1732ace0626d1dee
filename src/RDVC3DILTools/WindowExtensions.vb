Imports System
Imports System.Windows

Namespace RDVC3DILTools
Module WindowExtensions
    ''' <summary>
    ''' Positions the Form 50,50 from upper left of the Autodesk.AutoCAD.ApplicationServices.Core.Application Main Window
    ''' </summary>
    ''' <param name="value">The Form to be repositioned</param>
    ''' <remarks>Usage: SetFormPosition(Me)</remarks>
    Public Sub SetFormPosition(value As Windows.Forms.Form)
        ' The same offset is added to X and Y, so the form's top-left corner sits 50 units right
        ' of and below the main window's top-left corner.
        Dim offsetFromControlEnvelope As Double = 50
        Dim mainWindowLocation As New Point
        mainWindowLocation = Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.DeviceIndependentLocation
        Dim size = Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.DeviceIndependentSize
        ' CInt rounds to the nearest whole number, and exact halves go to the even number.
        value.Left = CInt(mainWindowLocation.X + offsetFromControlEnvelope)
        value.Top = CInt(mainWindowLocation.Y + offsetFromControlEnvelope)
    End Sub
End Module
End Namespace
