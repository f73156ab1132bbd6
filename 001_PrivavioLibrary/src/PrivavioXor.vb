''' <summary>
''' STAND-IN for the string decoder of PrivavioFiles. It holds no hidden data and decodes nothing:
''' GetString gives back the text it was given, unchanged.
''' </summary>
Public Class PrivavioXor

    Public Shared Function GetString(ByVal text As String) As String
        Return text
    End Function

End Class
