''' <summary>
''' 64-bit state shared by the program: whether the system is 64-bit, and whether the program
''' works on the 64-bit registry view (x64BitMode).
''' </summary>
Public Class Privavio64bit

    Public Shared x64BitMode As Boolean

    Public Shared Function Is64BitSystem() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function

    ''' <summary>
    ''' File-system redirection of System32 exists only for 32-bit programs on 64-bit Windows; here
    ''' there is none to switch, so this changes nothing.
    ''' </summary>
    Public Shared Sub Disable64Redirection(ByVal Disable As Boolean)
    End Sub

End Class
