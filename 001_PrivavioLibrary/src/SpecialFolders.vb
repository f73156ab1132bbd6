''' <summary>
''' Windows folder paths. Each comes from Environment.GetFolderPath; where that gives "" the path is
''' built as Windows lays it out, from the variables windir, ProgramFiles, APPDATA, ProgramData,
''' PUBLIC and USERPROFILE.
''' </summary>
Public Class SpecialFolders

    Private Shared Function Folder(ByVal Special As Environment.SpecialFolder, ByVal Fallback As String) As String
        Dim path As String = Environment.GetFolderPath(Special)
        If path = "" Then path = Fallback
        Return path
    End Function

    Private Shared Function EnvOr(ByVal Name As String, ByVal Fallback As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(Name)
        If value = "" Then Return Fallback
        Return value.TrimEnd("\"c, "/"c)
    End Function

    Private ReadOnly Property UserProfile() As String
        Get
            Return EnvOr("USERPROFILE", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
        End Get
    End Property

    ''' <summary>
    ''' The roaming application data folder the Start Menu lives under.
    ''' </summary>
    Private ReadOnly Property UserAppData() As String
        Get
            Return EnvOr("APPDATA", UserProfile & "\AppData\Roaming")
        End Get
    End Property

    Private ReadOnly Property ProgramData() As String
        Get
            Return EnvOr("ProgramData", Windows.Substring(0, 3) & "ProgramData")
        End Get
    End Property

    ''' <summary>
    ''' Never empty: without windir or SystemRoot it is C:\Windows.
    ''' </summary>
    Public ReadOnly Property Windows() As String
        Get
            Return Folder(Environment.SpecialFolder.Windows, EnvOr("windir", EnvOr("SystemRoot", "C:\Windows")))
        End Get
    End Property

    Public ReadOnly Property WindowsSystem() As String
        Get
            Return Folder(Environment.SpecialFolder.System, Windows & "\System32")
        End Get
    End Property

    Public ReadOnly Property ProgramFiles() As String
        Get
            Return Folder(Environment.SpecialFolder.ProgramFiles, EnvOr("ProgramFiles", Windows.Substring(0, 3) & "Program Files"))
        End Get
    End Property

    Public ReadOnly Property ApplicationData() As String
        Get
            Return Folder(Environment.SpecialFolder.ApplicationData, UserAppData)
        End Get
    End Property

    Public ReadOnly Property Documents() As String
        Get
            Return Folder(Environment.SpecialFolder.MyDocuments, UserProfile & "\Documents")
        End Get
    End Property

    Public ReadOnly Property Desktop() As String
        Get
            Return Folder(Environment.SpecialFolder.DesktopDirectory, UserProfile & "\Desktop")
        End Get
    End Property

    Public ReadOnly Property CommonDesktop() As String
        Get
            Return Folder(Environment.SpecialFolder.CommonDesktopDirectory, EnvOr("PUBLIC", Windows.Substring(0, 3) & "Users\Public") & "\Desktop")
        End Get
    End Property

    Public ReadOnly Property StartMenu() As String
        Get
            Return Folder(Environment.SpecialFolder.StartMenu, UserAppData & "\Microsoft\Windows\Start Menu")
        End Get
    End Property

    Public ReadOnly Property StartMenuPrograms() As String
        Get
            Return Folder(Environment.SpecialFolder.Programs, StartMenu & "\Programs")
        End Get
    End Property

    Public ReadOnly Property StartUp() As String
        Get
            Return Folder(Environment.SpecialFolder.Startup, StartMenuPrograms & "\Startup")
        End Get
    End Property

    Public ReadOnly Property CommonStartMenu() As String
        Get
            Return Folder(Environment.SpecialFolder.CommonStartMenu, ProgramData & "\Microsoft\Windows\Start Menu")
        End Get
    End Property

    Public ReadOnly Property CommonStartMenuPrograms() As String
        Get
            Return Folder(Environment.SpecialFolder.CommonPrograms, CommonStartMenu & "\Programs")
        End Get
    End Property

    Public ReadOnly Property CommonStartUp() As String
        Get
            Return Folder(Environment.SpecialFolder.CommonStartup, CommonStartMenuPrograms & "\Startup")
        End Get
    End Property

End Class
