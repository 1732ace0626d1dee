' Stand-in for the licence service that clPD5Dsec asks (OAS.MyCommands). It always refuses:
' there is no licence to be had here, and nothing in this project grants one. It sits under the
' plug-in's root namespace, where clPD5Dsec finds OAS without an import, so that the command
' class's own alias OAS (for the host's application services) does not clash with it.
Namespace Civil3D_IL_Tools_2019.OAS
    Public Class MyCommands
        Public Shared Function CheckLic() As Boolean
            Return False
        End Function
        Public Shared Sub CleanLic()
        End Sub
    End Class
End Namespace
