Imports Microsoft.Win32

''' <summary>
''' Reads and writes registry values and keys through Microsoft.Win32.Registry.
''' </summary>
Public Class PrivavioRegistry

    Public Enum ERegistryClassConstants
        HKEY_CURRENT_USER
        HKEY_LOCAL_MACHINE
        HKEY_USERS
    End Enum

    ''' <summary>
    ''' REG_SZ and String both write a string value.
    ''' </summary>
    Public Enum ERegistryValueTypes
        REG_SZ
        REG_DWORD
        [String]
    End Enum

    Private Function RootKey(ByVal Root As ERegistryClassConstants) As RegistryKey
        Select Case Root
            Case ERegistryClassConstants.HKEY_LOCAL_MACHINE
                Return Registry.LocalMachine
            Case ERegistryClassConstants.HKEY_USERS
                Return Registry.Users
            Case Else
                Return Registry.CurrentUser
        End Select
    End Function

    ''' <summary>
    ''' An empty key opens the root itself. A missing key gives Nothing.
    ''' </summary>
    Private Function OpenKey(ByVal Root As ERegistryClassConstants, ByVal Key As String, ByVal Writable As Boolean) As RegistryKey
        If Key Is Nothing OrElse Key.Trim("\"c) = "" Then Return RootKey(Root)
        Return RootKey(Root).OpenSubKey(Key.Trim("\"c), Writable)
    End Function

    Public Sub DeleteValue(ByVal Root As ERegistryClassConstants, ByVal Key As String, ByVal ValueName As String)
        Try
            Using rk As RegistryKey = OpenKey(Root, Key, True)
                If rk IsNot Nothing Then rk.DeleteValue(ValueName, False)
            End Using
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the key when it is missing. REG_DWORD stores the value as an Integer, the other
    ''' types as its string form.
    ''' </summary>
    Public Sub SetRegValue(ByVal Root As ERegistryClassConstants, ByVal Key As String, ByVal ValueName As String, ByVal Value As Object, ByVal ValueType As ERegistryValueTypes)
        Try
            Using rk As RegistryKey = RootKey(Root).CreateSubKey(Key.Trim("\"c))
                If ValueType = ERegistryValueTypes.REG_DWORD Then
                    rk.SetValue(ValueName, CInt(Value), RegistryValueKind.DWord)
                Else
                    rk.SetValue(ValueName, CStr(Value), RegistryValueKind.String)
                End If
            End Using
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the value's data, or Default when the key or value is missing.
    ''' </summary>
    Public Function GetRegValue(ByVal Root As ERegistryClassConstants, ByVal Key As String, ByVal ValueName As String, Optional ByVal [Default] As Object = Nothing) As Object
        Try
            Using rk As RegistryKey = OpenKey(Root, Key, False)
                If rk Is Nothing Then Return [Default]
                Return rk.GetValue(ValueName, [Default])
            End Using
        Catch ex As Exception
            Return [Default]
        End Try
    End Function

    ''' <summary>
    ''' The value names under the key, or Nothing when the key is missing or holds no values.
    ''' </summary>
    Public Function EnumRegValues(ByVal Root As ERegistryClassConstants, ByVal Key As String) As String()
        Return EnumNames(Root, Key, Function(rk) rk.GetValueNames())
    End Function

    ''' <summary>
    ''' The subkey names under the key, or Nothing when the key is missing or has no subkeys.
    ''' </summary>
    Public Function EnumRegKeys(ByVal Root As ERegistryClassConstants, ByVal Key As String, ByVal Index As Integer) As String()
        Return EnumNames(Root, Key, Function(rk) rk.GetSubKeyNames())
    End Function

    Private Function EnumNames(ByVal Root As ERegistryClassConstants, ByVal Key As String, ByVal names As Func(Of RegistryKey, String())) As String()
        Try
            Using rk As RegistryKey = OpenKey(Root, Key, False)
                If rk Is Nothing Then Return Nothing
                Dim found() As String = names(rk)
                If found.Length = 0 Then Return Nothing
                Return found
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Cuts the text at its first NUL character.
    ''' </summary>
    Public Function TrimNull(ByVal Text As String) As String
        If Text Is Nothing Then Return ""
        Dim pos As Integer = Text.IndexOf(ControlChars.NullChar)
        If pos >= 0 Then Return Text.Substring(0, pos)
        Return Text
    End Function

    ''' <summary>
    ''' Deletes the key with all its subkeys; a missing key is left alone.
    ''' </summary>
    Public Sub DeleteKeys(ByVal Root As ERegistryClassConstants, ByVal Key As String)
        Try
            RootKey(Root).DeleteSubKeyTree(Key.Trim("\"c), False)
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Public Sub DeleteKey(ByVal Root As ERegistryClassConstants, ByVal Key As String)
        DeleteKeys(Root, Key)
    End Sub

End Class
