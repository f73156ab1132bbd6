Imports System.Text
Imports System.IO
Imports System.Net
Imports System.Windows.Forms

Public Class PrivavioINI

    ''' <summary>
    ''' The "A" aliases bind the ANSI entry points, so every String argument is marshalled as an
    ''' ANSI string. The StringBuilder receives the value that the call reads from the file.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal AppName As String, ByVal Keyname As String, ByVal keydefault As String, ByVal ReturnedString As StringBuilder, ByVal Size As Integer, ByVal FileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal Appname As String, _
    ByVal Keyname As String, ByVal keyvalue As String, ByVal FileName As String) As Integer
    Private Declare Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal AppName As String, ByVal KeyName As String, ByVal NDefault As Integer, ByVal FileName As String) As Integer
    ''' <summary>
    ''' This binds the same WritePrivateProfileString entry point again, but with Integer
    ''' parameters, so FlushWriting can pass zeros where the string version would pass strings.
    ''' Zeros arrive as null pointers, and the API treats three null arguments as a request to flush
    ''' its cached copy of the file.
    ''' </summary>
    Private Declare Function WritePrivateProfileString1 Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal Appname As Integer, _
    ByVal Keyname As Integer, ByVal keyvalue As Integer, ByVal FileName As String) As Integer

    Private m_File As String = "" 'INI file path ("" where none is set: Mono cannot pass a Nothing String to a Declare)


    ''' <summary>
    ''' This constructor binds the instance to one INI path. The parameterless constructor keeps
    ''' m_File as "" until INIFile or CreateIni sets it.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        m_File = Filename

    End Sub
    Public Sub New()

    End Sub

    ' Implement ReadOnly FileName Property
    Public ReadOnly Property FileName() As String
        Get
            Return m_File
        End Get
    End Property

    ''' <summary>
    ''' The function returns the value text, or "" when the key or section is absent, since the
    ''' default passed to the API is "". An empty value in the file also gives "".
    ''' </summary>
    Public Function [GetValue](ByVal Section As String, ByVal Key As String) As String
        Dim sizeRead As Integer
        ' The buffer holds 256 characters, so the API truncates longer values to fit and reports
        ' the shorter length.
        Dim b As New Text.StringBuilder(256)
        Dim sv As String = ""


        'get value using WinApi function call
        sizeRead = GetPrivateProfileString(Section, Key, sv, b, b.Capacity, m_File)


        'String found
        If sizeRead > 0 Then
            ' sizeRead counts characters copied without the terminating null. For a value "abc",
            ' sizeRead is 3, and Left keeps exactly "abc" from the buffer.
            Return Left(b.ToString, sizeRead)
        End If

        'String not found - return the empty string
        Return ""

    End Function
    ''' <summary>
    ''' GetPrivateProfileInt parses the stored text as a number and returns Default when the key is
    ''' missing.
    ''' </summary>
    Public Function [GetInteger](ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer) As Integer
        Return GetPrivateProfileInt(Section, Key, [Default], m_File)

    End Function
    Public Function [GetBoolean](ByVal Section As String, ByVal Key As String, ByVal [Default] As Boolean) As Boolean
        ' CInt(True) is -1 in Visual Basic, so a True default is passed as -1. Any nonzero stored
        ' number reads as True. For example, "1" written by WriteBoolean gives 1, and 1 <> 0 is
        ' True.
        Return GetPrivateProfileInt(Section, Key, CInt([Default]), m_File) <> 0

    End Function

    ''' <summary>
    ''' Each write is followed by FlushWriting, so the change is pushed to the file before the call
    ''' returns.
    ''' </summary>
    Public Sub [WriteString](ByVal Section As String, ByVal Key As String, ByVal Value As String)
        'Write String
        WritePrivateProfileString(Section, Key, Value, m_File)
        'flush INI file
        FlushWriting()
    End Sub
    ''' <summary>
    ''' The integer is stored as decimal text through WriteString. For example, -5 is written as
    ''' "-5", which GetInteger reads back as -5.
    ''' </summary>
    Public Sub [WriteInteger](ByVal Section As String, ByVal Key As String, ByVal Value As Integer)
        'Write Integer
        'int to string
        WriteString(Section, Key, CStr(Value))

        'flush INI file
        FlushWriting()
    End Sub
    ''' <summary>
    ''' True is stored as "1" and False as "0", not as CStr's "True"/"False", so GetBoolean can read
    ''' the value back through GetPrivateProfileInt.
    ''' </summary>
    Public Sub [WriteBoolean](ByVal Section As String, ByVal Key As String, ByVal Value As Boolean)
        'Write Boolean
        'bool to int
        WriteString(Section, Key, CStr(If(Value, 1, 0)))

        'flush INI file
        FlushWriting()
    End Sub

    Private Sub FlushWriting()
        'write to INI file - flush last changes in INI file
        'Write to INI
        WritePrivateProfileString1(0, 0, 0, m_File)
    End Sub

    ''' <summary>
    ''' This only records the path. Nothing is created on disk until a Write call makes the API
    ''' write there.
    ''' </summary>
    Public Sub CreateIni(ByRef strFile As String)

        m_File = strFile

    End Sub

    ''' <summary>
    ''' This reads and writes the same m_File field that FileName exposes. Changing it redirects all
    ''' later reads and writes on this instance.
    ''' </summary>
    Public Property INIFile() As String

        Get
            Return m_File
        End Get

        Set(ByVal value As String)
            m_File = value
        End Set

    End Property

End Class

Public Module PrivavioLang


    ''' <summary>
    ''' This one shared instance serves every translation lookup. InitLanguageFile points it at the
    ''' chosen language file.
    ''' </summary>
    Public lang As New PrivavioINI
    Public currLang As String
    Public currTrans As String
    Public currFontChar As Short

    '28.07.2011
    Public GlobalLanguage As String

    Public naMessage As String
    Public listLanguages As New List(Of String)

    ''' <summary>
    ''' The body runs only when DecryptKeyBlock(128) returns True; otherwise every language field
    ''' keeps its previous value. The user setting read first is checked as a file path. If that
    ''' file exists, a second user setting supplies the language file. If not, a file under the
    ''' application folder is used.
    ''' </summary>
    Public Sub InitLanguageFile()
        If Licensing.LicenseManager.DecryptKeyBlock(128) Then

            Dim strFont As String
            Dim langSettings As String

            langSettings = CStr(PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.Current, Licensing.LicenseManager.DecryptString(22752)))

            If IO.File.Exists(langSettings) Then
                GlobalLanguage = CStr(PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.Current, Licensing.LicenseManager.DecryptString(22782)))
                lang.INIFile = GlobalLanguage
            Else
                GlobalLanguage = My.Application.Info.DirectoryPath & Licensing.LicenseManager.DecryptString(22812)
                lang.INIFile = GlobalLanguage
            End If

            ' currLang and the font text are both read from the newly selected language file. Each
            ' is "" if its key is missing.
            currLang = lang.GetValue(Licensing.LicenseManager.DecryptString(22868), Licensing.LicenseManager.DecryptString(22890))

            strFont = lang.GetValue(Licensing.LicenseManager.DecryptString(22910), Licensing.LicenseManager.DecryptString(22932))

            ' TryParse leaves currFontChar at 0 when the font text is empty or not a valid Short.
            Short.TryParse(strFont, currFontChar)
        End If

    End Sub

    Public Sub LoadFontChar(ByRef xf As Form, ByRef fontChar As Short)

    End Sub

End Module

Public Module PrivavioLog
    ''' <summary>
    ''' The exception is appended, never overwritten, to a log file as one timestamped entry. A
    ''' message box appears only while a debugger is attached.
    ''' </summary>
    Public Sub Handle(ByVal exc As System.Exception)
        Try

            Dim errorWriter As StreamWriter = New StreamWriter(Licensing.LicenseManager.DecryptString(22958), True)
            errorWriter.WriteLine(DateTime.Now.ToString() & Licensing.LicenseManager.DecryptString(22988) & exc.ToString())
            errorWriter.Flush()
            errorWriter.Close()
            If Debugger.IsAttached Then
                MessageBox.Show(exc.ToString())
            End If
        Catch ex As Exception

        End Try
    End Sub

End Module
Public Class PrivavioNet
    Public Shared strVer As String
    Public Shared strNowVer As String
    ''' <summary>
    ''' Reg and MainIni are shared by all the update methods. IsUpdate repoints MainIni at the
    ''' downloaded file on every call.
    ''' </summary>
    Private Shared Reg As New PrivavioRegistry
    Public Shared strTip As String
    Shared MainIni As New PrivavioINI
    Private Shared strValue As String
    Public Shared updServer As String
    Public Shared DownloadPath As String
    Public Shared updType As String
    Public Shared updFileSize As String
    Public Shared updFileSizeL As Short
    Public Shared iError As Boolean
    Public Shared strError As String
    Public Shared IsUpdUpgr As Boolean
    Public Shared NoUpd As Boolean
    Public Shared AUUpdate As Boolean

    Public Shared update_ver As String = ""

    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Const SW_NORMAL As Short = 1

    ''' <summary>
    ''' On a positive result, this records the offered version, which IsUpdate stored in strVer,
    ''' into update_ver.
    ''' </summary>
    Public Shared Function UpdateAvailable() As Boolean
        If DoINeedUpdate() Then
            update_ver = strVer
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The link is handed to ShellExecute with a zero window handle. The wait cursor is reset to
    ''' the default after the call, and any exception goes to Handle.
    ''' </summary>
    Public Shared Sub ExecuteLink(ByVal sLinkTo As String)
        Dim nError As Integer
        Dim lResult As Integer
        Try

            Dim oldCursor As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor

            nError = 0
            lResult = ShellExecute(nError, Licensing.LicenseManager.DecryptString(22996), sLinkTo, "", "", SW_NORMAL)

            If lResult >= 0 And lResult <= 0 Then

                Cursor.Current = Cursors.Default
            End If
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The update server address comes from HKEY_LOCAL_MACHINE, with a built-in fallback when the
    ''' value is empty. The descriptor file is downloaded into the application folder and read as an
    ''' INI file. A marker value in that file makes the function delete the file, set NoUpd and
    ''' return False. Any exception, including a failed download, is logged and the function returns
    ''' False.
    ''' </summary>
    Public Shared Function IsUpdate() As Boolean
        Try

            strValue = CStr(Reg.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, Licensing.LicenseManager.DecryptString(23008), Licensing.LicenseManager.DecryptString(23066), Nothing))
            If strValue = "" Then
                strValue = Licensing.LicenseManager.DecryptString(23090)
            End If
            updServer = strValue

            ' If the checked path exists in the application folder, a file there is removed before
            ' the download writes its own file.
            If File.Exists(My.Application.Info.DirectoryPath & Licensing.LicenseManager.DecryptString(23182)) Then
                Kill(My.Application.Info.DirectoryPath & Licensing.LicenseManager.DecryptString(23220))
            End If
            DownloadFile(strValue, My.Application.Info.DirectoryPath & Licensing.LicenseManager.DecryptString(23258), Nothing, Nothing)
            MainIni.INIFile = My.Application.Info.DirectoryPath & Licensing.LicenseManager.DecryptString(23296)

            If Reg.TrimNull(MainIni.GetValue(Licensing.LicenseManager.DecryptString(23334), Licensing.LicenseManager.DecryptString(23346))) = Licensing.LicenseManager.DecryptString(23366) Then
                Kill(My.Application.Info.DirectoryPath & Licensing.LicenseManager.DecryptString(23372))
                NoUpd = True
                Return False
            End If

            ' The offered version comes from the downloaded file, while strNowVer comes from the
            ' registry. DoINeedUpdate compares these two values.
            strVer = Reg.TrimNull(MainIni.GetValue(Licensing.LicenseManager.DecryptString(23410), Licensing.LicenseManager.DecryptString(23422)))
            strNowVer = CStr(Reg.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, Licensing.LicenseManager.DecryptString(23440), Licensing.LicenseManager.DecryptString(23498), Nothing))
            strTip = Reg.TrimNull(MainIni.GetValue(Licensing.LicenseManager.DecryptString(23514), Licensing.LicenseManager.DecryptString(23526)))
            DownloadPath = Reg.TrimNull(MainIni.GetValue(Licensing.LicenseManager.DecryptString(23538), Licensing.LicenseManager.DecryptString(23550)))
            updType = Reg.TrimNull(MainIni.GetValue((Licensing.LicenseManager.DecryptString(23570)), (Licensing.LicenseManager.DecryptString(23582))))
            updFileSize = Reg.TrimNull(MainIni.GetValue((Licensing.LicenseManager.DecryptString(23606)), Licensing.LicenseManager.DecryptString(23618)))
            ' IsUpdUpgr and AUUpdate are only ever set to True here. A later call whose file lacks
            ' the marker leaves a previous True in place.
            If Reg.TrimNull(MainIni.GetValue((Licensing.LicenseManager.DecryptString(23638)), (Licensing.LicenseManager.DecryptString(23650)))) = (Licensing.LicenseManager.DecryptString(23674)) Then IsUpdUpgr = True
            If Reg.TrimNull(MainIni.GetValue((Licensing.LicenseManager.DecryptString(23680)), (Licensing.LicenseManager.DecryptString(23692)))) = (Licensing.LicenseManager.DecryptString(23712)) Then AUUpdate = True
            Return True
        Catch ex As Exception
            Handle(ex)
        Finally

        End Try
        Return False

    End Function
    ''' <summary>
    ''' Credentials are attached only when both username and pwd are supplied. Download errors from
    ''' WebClient propagate to the caller.
    ''' </summary>
    Public Shared Sub DownloadFile(ByVal uri As String, ByVal destFile As String, Optional ByVal username As String = Nothing, Optional ByVal pwd As String = Nothing)

        Dim client As WebClient = New WebClient
        If username IsNot Nothing AndAlso pwd IsNot Nothing Then
            client.Credentials = New NetworkCredential(username, pwd)
        End If

        client.DownloadFile(uri, destFile)
    End Sub

    ''' <summary>
    ''' Each part of the version string is padded on the left to five digits and the parts are
    ''' concatenated. For example, the parts 1, 2 and 10 give "000010000200010". On an exception,
    ''' the function returns "".
    ''' </summary>
    Private Shared Function VersRemovePoint(ByRef strVersion As String) As String
        Try
            Dim strArr() As String = Split(strVersion, Licensing.LicenseManager.DecryptString(23718))
            Dim strG As String = ""
            For i As Short = 0 To UBound(strArr)
                ' Each part takes five digits (a version part is at most 65535), so two joined
                ' versions compare part by part as text.
                strG += strArr(i).Trim.PadLeft(5, "0"c)
            Next
            Return strG
        Catch ex As Exception
            Handle(ex)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' IsUpdate must succeed first, because it fills strVer and strNowVer. The function returns
    ''' False if either version is empty.
    ''' </summary>
    Public Shared Function DoINeedUpdate() As Boolean
        Try
            Dim CurVer As String = ""
            Dim UpdVer As String = ""
            If IsUpdate() Then
                If strNowVer = "" Or strVer = "" Then Return False
                CurVer = VersRemovePoint(strNowVer)
                ' Padding the shorter string with zeros on the right acts like adding zero parts,
                ' so the lengths match for the ordinal comparison. For example, an installed
                ' version with parts 1, 2 becomes "000010000200000", against "000010000200001" for
                ' an update with parts 1, 2, 1. The update string compares greater, so the
                ' function returns True.
                UpdVer = VersRemovePoint(strVer).PadRight(CurVer.Length, "0"c)
                CurVer = CurVer.PadRight(UpdVer.Length, "0"c)
                If String.CompareOrdinal(UpdVer, CurVer) > 0 Then
                    'UPDATE IMA VISE VERZIJE NEGO STO JE CISTA INSTALACIJA
                    Return True
                End If
            End If

        Catch ex As Exception
            Handle(ex)

        End Try
        Return False

    End Function

    Public Shared Function IsConnected() As Boolean
        Try
            ' The ping waits at most 1000 ms. A timeout returns False, and an exception such as a
            ' failed name lookup is logged before the function also returns False.
            If My.Computer.Network.Ping(Licensing.LicenseManager.DecryptString(23724), 1000) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Handle(ex)
        End Try
        Return False
    End Function
End Class
