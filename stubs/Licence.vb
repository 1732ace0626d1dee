' Stand-in for the licence service that clPD5Dsec asks (OAS.MyCommands). It always refuses:
' there is no licence to be had here, and nothing in this project grants one.
Namespace OAS
    Public Class MyCommands
        Public Shared Function CheckLic() As Boolean
            Return False
        End Function
        Public Shared Sub CleanLic()
        End Sub
    End Class
End Namespace
