' Stand-in for EmbeddedAssemblyLoading.EmbeddedAssemblyLoader, the class the process explorer asks for
' its hidden strings and its guard. It holds no hidden data and decodes nothing: every string is the
' placeholder "{n}" for its number n, and the guard always refuses.
Namespace EmbeddedAssemblyLoading
    Friend Class EmbeddedAssemblyLoader

        Public Shared Function DecryptString(ByVal id As Integer) As String
            Return "{" & id & "}"
        End Function

        Public Shared Function DecryptAndValidate(ByVal id As Integer) As Boolean
            Return False
        End Function
    End Class
End Namespace
