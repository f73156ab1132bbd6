' Stand-in for ResourceHelper.StringTable, the table the startup manager reads its hidden strings
' and checks from. It holds no hidden data and decodes nothing: a string comes back as the
' placeholder "{n}", and every check refuses (False).
Namespace ResourceHelper
Friend Class StringTable

    Public Shared Function GetString(ByVal n As Integer) As String
        Return "{" & n & "}"
    End Function

    Public Shared Function GetValue(ByVal n As Integer) As String
        Return GetString(n)
    End Function

    Public Shared Function GetFlag(ByVal n As Integer) As Boolean
        Return False
    End Function

    Public Shared Function ReturnValue(ByVal n As Integer) As Boolean
        Return GetFlag(n)
    End Function

End Class
End Namespace
