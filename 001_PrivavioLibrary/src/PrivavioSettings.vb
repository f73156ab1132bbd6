''' <summary>
''' The program's settings, kept as registry values: per user under HKEY_CURRENT_USER, for all users
''' under HKEY_LOCAL_MACHINE, both at SettingsKey.
''' </summary>
Public Module PrivavioSettings

    ''' <summary>
    ''' Current and CurrentUser are the same: the user running the program.
    ''' </summary>
    Public Enum sUser
        Current
        GlobalUser
        CurrentUser
    End Enum

    Public Const SettingsKey As String = "Software\Privavio\Settings"

    Private SettingsReg As New PrivavioRegistry

    Private Function SettingsRoot(ByVal User As sUser) As PrivavioRegistry.ERegistryClassConstants
        If User = sUser.GlobalUser Then Return PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
        Return PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
    End Function

    ''' <summary>
    ''' The stored value, or Nothing when the setting was never written.
    ''' </summary>
    Public Function GetPrivavioSetting(ByVal User As sUser, ByVal Name As String) As Object
        Return SettingsReg.GetRegValue(SettingsRoot(User), SettingsKey, Name, Nothing)
    End Function

    ''' <summary>
    ''' The stored value as text, or "" when the setting was never written.
    ''' </summary>
    Public Function GetPrivavioSettingString(ByVal User As sUser, ByVal Name As String) As String
        Dim value As Object = GetPrivavioSetting(User, Name)
        If value Is Nothing Then Return ""
        Return CStr(value)
    End Function

    Public Sub SetPrivavioSetting(ByVal User As sUser, ByVal Name As String, ByVal Value As Object, ByVal ValueType As PrivavioRegistry.ERegistryValueTypes)
        SettingsReg.SetRegValue(SettingsRoot(User), SettingsKey, Name, Value, ValueType)
    End Sub

End Module
