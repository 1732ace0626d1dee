Imports System.Runtime.InteropServices.Marshal


Public Class clPD5Dsec
    Public SecuritySeries As String = "" 'This defines the series of software that a program will be able to use to figure out which trial days are applicable'
    Public NumShareDays As Integer = 30 'Set the default Number of trial days'
    Private ProductName As String = "2015 Civil3D IL Tools" 'This defines the current product and version'
    Public DisplayMessages As Boolean = False 'enables or disables the display of messages if the security is not correct'

    Public Function CheckSecurity(prNum As Integer) As Object


        If OAS.MyCommands.CheckLic Then


            OAS.MyCommands.CleanLic()

            Return True
        Else

            OAS.MyCommands.CleanLic()
            Return False
        End If
    End Function

End Class
