Namespace Licensing

    ''' <summary>
    ''' STAND-IN for the licence manager, which decodes the library's hidden strings and checks its
    ''' key blocks. It holds no hidden data and decodes nothing: DecryptString(n) gives the
    ''' placeholder "{n}", and every DecryptKeyBlock(n) guard refuses (False).
    ''' </summary>
    Public Class LicenseManager

        Public Shared Function DecryptString(ByVal id As Integer) As String
            Return "{" & id & "}"
        End Function

        Public Shared Function DecryptKeyBlock(ByVal id As Integer) As Boolean
            Return False
        End Function

    End Class

End Namespace
