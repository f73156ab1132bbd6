''' <summary>
''' Registry sections and the setting names the exclusion lists are kept under.
''' </summary>
Public Module PrivavioStrings

    ''' <summary>
    ''' HKEY_LOCAL_MACHINE key whose value names are the registry exceptions.
    ''' </summary>
    Public Const smartyregistrysectionexceptions As String = "Software\Privavio\RegistryExceptions"

    ''' <summary>
    ''' HKEY_LOCAL_MACHINE key whose value names are the file and folder exceptions.
    ''' </summary>
    Public Const smartyregistrysectionfileexceptions As String = "Software\Privavio\FileExceptions"

    ''' <summary>
    ''' Global setting that marks the default registry exceptions as written.
    ''' </summary>
    Public Const ExceptionsInitializedSetting As String = "ExceptionsInitialized"

    ''' <summary>
    ''' Global setting that marks the default file exceptions as written.
    ''' </summary>
    Public Const FileExceptionsInitializedSetting As String = "FileExceptionsInitialized"

End Module

''' <summary>
''' Prefix that turns a subkey name of HKEY_USERS into the full key name the exception lists use.
''' </summary>
Public Class RegistryConstants
    Public Const UserPrefix As String = "HKEY_USERS\"
End Class
