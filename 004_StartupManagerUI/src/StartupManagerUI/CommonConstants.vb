Namespace StartupManagerUI
''' <summary>
''' Plain strings that EditSelectedItem uses to describe a startup-folder entry to the add/edit
''' dialog: the entry kinds, the markers read from a row's Name, and the registry key where
''' Windows keeps the startup folders ("Startup" for the user, "Common Startup" for all users).
''' </summary>
Friend Module CommonConstants
    Public Const COMMON_CONSTANT_PLAIN_HKCU As String = "HKCU"
    Public Const COMMON_CONSTANT_EXPAND_HKLM As String = "HKEY_LOCAL_MACHINE"
    Public Const COMMON_CONSTANT_COLON_PREFIX As String = ":"
    Public Const COMMON_CONSTANT_STARTUP_IDENT As String = "Startup"
    Public Const COMMON_CONSTANT_COMMON_PREFIX As String = "Common "
    Public Const COMMON_CONSTANT_USER_PREFIX As String = ""
    Public Const COMMON_CONSTANT_PLAIN_BACKSLASH As String = "\"
    Public Const COMMON_CONSTANT_PATH_STARTUP As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders"
End Module
End Namespace
