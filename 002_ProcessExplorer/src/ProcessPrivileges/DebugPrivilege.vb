Namespace ProcessPrivileges
Module DebugPrivilege

    Private Const SE_PRIVILEGE_ENABLED As Integer = 2
    Private Const TOKEN_QUERY As Integer = 8
    Private Const TOKEN_ADJUST_PRIVILEGES As Integer = 32
    Private Const SE_DEBUG_NAME As String = "SeDebugPrivilege"

#Region "Structures"
    ''' <summary>
    ''' LowPart comes first to match the native 64-bit LUID layout.
    ''' </summary>
    Structure Luid
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure 'LUID

    ''' <summary>
    ''' Field order mirrors the native TOKEN_PRIVILEGES with one privilege entry held inline, so
    ''' PrivilegeCount must stay 1.
    ''' </summary>
    Structure TokenPrivileges
        Dim PrivilegeCount As Integer
        Dim Privilege As Luid
        Dim Attributes As Integer
    End Structure 'TOKEN_PRIVILEGES

#End Region


#Region "Win32 Declarations"
    Private Declare Function OpenProcessToken Lib "advapi32.dll" Alias "OpenProcessToken" (ByVal processHandle As IntPtr, ByVal desiredAccess As Integer, ByRef tokenHandle As IntPtr) As Boolean
    ''' <summary>
    ''' The ANSI entry point matches the default string marshalling of Declare.
    ''' </summary>
    Private Declare Function LookupPrivilegeValue Lib "advapi32.dll" Alias "LookupPrivilegeValueA" (ByVal systemName As String, ByVal privilegeName As String, ByRef privilegeLuid As Luid) As Boolean
    Private Declare Function AdjustTokenPrivileges Lib "advapi32.dll" Alias "AdjustTokenPrivileges" (ByVal tokenHandle As IntPtr, ByVal disableAllPrivileges As Boolean, ByRef newState As TokenPrivileges, ByVal bufferLength As Integer, ByRef previousState As TokenPrivileges, ByRef returnLength As Integer) As Boolean
    Private Declare Function CloseHandle Lib "kernel32.dll" Alias "CloseHandle" (ByVal handle As Integer) As Integer
#End Region


    ''' <summary>
    ''' Returns True only when the adjust call reports success; any failed step or exception gives
    ''' False, and exceptions are logged.
    ''' </summary>
    Public Function EnableDebugPrivilege() As Boolean
        ' // Local Variables
        Dim debugLuid As Luid
        Dim previousPrivileges As TokenPrivileges
        Dim returnLength As Integer
        Try
            Dim newPrivileges As TokenPrivileges
            Dim processHandle As IntPtr
            Dim tokenHandle As IntPtr

            ' //System Code

            processHandle = System.Diagnostics.Process.GetCurrentProcess.Handle

            ' /*Ok here we call the API to open our processes access token. Done like this
            '/*so only the correct level of access is granted.
            tokenHandle = IntPtr.Zero
            ' Only adjust and query rights are requested (32 Or 8 = 40), enough to change
            ' privileges and nothing more.
            If OpenProcessToken(processHandle, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, tokenHandle) = False Then
                ' "Can’t open process token process."
                Return False
            End If

            ' //Get the LUID for the SE_DEBUG_NAME privilege. 
            If LookupPrivilegeValue(vbNullString, SE_DEBUG_NAME, debugLuid) = False Then
                ' //Can’t get LUID for Debug Privilege.
                CloseHandle(tokenHandle)
                Return False
            End If


            ' //Ok now we set up the API call.
            newPrivileges.PrivilegeCount = 1
            newPrivileges.Privilege = debugLuid
            newPrivileges.Attributes = SE_PRIVILEGE_ENABLED

            'Alter our security token.
            Dim result As Boolean = AdjustTokenPrivileges(tokenHandle, False, newPrivileges, System.Runtime.InteropServices.Marshal.SizeOf(previousPrivileges), previousPrivileges, returnLength)

            'Ok close the handle to our access token and return the result.
            CloseHandle(tokenHandle)
            Return result

        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' An unauthenticated user is never reported as administrator; errors are logged and give
    ''' False.
    ''' </summary>
    Public Function IsAdministrator() As Boolean
        Try
            'Use My.User to check the current user's role

            If (My.User.IsAuthenticated AndAlso My.User.IsInRole(Microsoft.VisualBasic.ApplicationServices.BuiltInRole.Administrator)) Then
                Return True
            End If
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try

        Return False

    End Function

End Module
End Namespace
