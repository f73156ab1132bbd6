' Keeps the registry-key and file-path exception lists, plus fixed lists of critical folders and
' critical keys, in public module-level lists. InitExclusions fills them all. On first run each
' exception list is built from the defaults here, written under HKEY_LOCAL_MACHINE and marked done
' by a global setting; on later runs it is read back from those stored values. The Add and Remove
' methods update the registry and the matching list together. RegItemIsException,
' FileItemIsException, IsCriticalKey and IsCriticalFolder answer lookups, and only
' IsCriticalFolder fills its own list if it is still Nothing.
Imports DevComponents.DotNetBar
Imports System.Windows.Forms

Public Module PrivavioExclusions


    ''' <summary>
    ''' Registry exceptions; an entry may hold "*" wildcards that RegItemIsException expands. It
    ''' stays Nothing until InitRegExceptions runs.
    ''' </summary>
    Public listRegExceptions As List(Of String)
    ''' <summary>
    ''' One entry per subkey of HKEY_USERS, each prefixed with RegistryConstants.UserPrefix;
    ''' InitRegExceptions uses it to build per-user defaults.
    ''' </summary>
    Public listUserKeys As List(Of String)
    ''' <summary>
    ''' File exceptions, compared by a two-way prefix test in FileItemIsException. Entries are kept
    ''' as stored, including unexpanded %windir% and %ProgramFiles% tokens.
    ''' </summary>
    Public listFileExceptions As List(Of String)
    Public listCriticalFolders As List(Of String)
    Public listCriticalKeys As List(Of String)

    ''' <summary>
    ''' A single registry helper shared by every method in the module.
    ''' </summary>
    Private PrivavioReg As New PrivavioRegistry
    Private CoreFolders As New SpecialFolders


    ''' <summary>
    ''' InitUserKeys must run before InitRegExceptions, because the first-run defaults add per-user
    ''' entries built from listUserKeys. InitRegExceptions tests and sets ExceptionsInitializedSetting,
    ''' and InitFileExceptions FileExceptionsInitializedSetting, so each sees its own first-run state.
    ''' </summary>
    Public Sub InitExclusions()
        InitUserKeys()
        InitRegExceptions()
        InitFileExceptions()
        InitCriticalFolders()
        InitCriticalKeys()
    End Sub

    ''' <summary>
    ''' Deletes the stored value even when the list lacks it; List.Remove simply returns False in
    ''' that case. Removing one of the five fixed entries in InitRegExceptions only lasts until the
    ''' next InitRegExceptions, which adds them again.
    ''' </summary>
    Public Sub RemoveKeyFromRegistryExceptions(ByVal excString As String)
        PrivavioReg.DeleteValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionexceptions, excString)
        listRegExceptions.Remove(excString)
    End Sub

    Public Sub AddToRegistryExceptions(ByVal excString As String)
        ' Contains is case-sensitive, so the same key in different casing is written and listed a
        ' second time.
        If Not (listRegExceptions.Contains(excString)) Then
            Call PrivavioReg.SetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionexceptions, excString, "", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            listRegExceptions.Add(excString)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors RemoveKeyFromRegistryExceptions for the file exception section.
    ''' </summary>
    Public Sub RemovePathFromExceptions(ByVal excString As String)
        PrivavioReg.DeleteValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionfileexceptions, excString)
        listFileExceptions.Remove(excString)
    End Sub

    ''' <summary>
    ''' The value name is the exception text and the data is left empty, the same form the first-run
    ''' loop writes.
    ''' </summary>
    Public Sub AddToPathExceptions(ByVal excString As String)
        If Not (listFileExceptions.Contains(excString)) Then
            Call PrivavioReg.SetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionfileexceptions, excString, "", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            listFileExceptions.Add(excString)
        End If
    End Sub

    Private Sub InitFileExceptions()
        Dim excString, UserDocuments As String
        Dim arrExceptions() As String
        Dim exc As String
        ' A new list is made on each call, so in-memory entries not stored in the registry are
        ' lost on re-initialisation.
        listFileExceptions = New List(Of String)

        'Get file exceptions from registry
        If PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.GlobalUser, FileExceptionsInitializedSetting) Is Nothing Then
            'no file exceptions yet
            listFileExceptions.Add("%windir%\fonts\")
            listFileExceptions.Add("%windir%\java\")
            listFileExceptions.Add("%windir%\config\systemprofile\Templates\")
            listFileExceptions.Add("%windir%\msapps\")
            listFileExceptions.Add("%windir%\winhelp.pif")
            listFileExceptions.Add("%windir%\ntbtlog.txt")
            listFileExceptions.Add("%windir%\iis6.log")
            listFileExceptions.Add("%ProgramFiles%\Symantec\")

            UserDocuments = PrivavioFiles.GetPath(PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.GlobalUser, "MyDocumentsPath"), False)
            ' This path depends on the stored MyDocumentsPath setting as resolved by
            ' PrivavioFiles.GetPath.
            listFileExceptions.Add(UserDocuments & "\New Folder")   'this is encountered during IOM and should be ignored

            ' Runs only where this profile root exists, adding absolute paths for each folder
            ' under it, e.g. "C:\documents and settings\UserA" gives "C:\documents and
            ' settings\UserA\Recent".
            If System.IO.Directory.Exists("C:\documents and settings") Then

                For Each f As String In System.IO.Directory.GetDirectories("C:\documents and settings")
                    listFileExceptions.Add(f & "\Recent")
                    listFileExceptions.Add(f & "\Local Settings")
                    listFileExceptions.Add(f & "\Nethood")
                    listFileExceptions.Add(f & "\Templates")
                    listFileExceptions.Add(f & "\IETL")
                    listFileExceptions.Add(f & "\Local Settings\Temporary Internet Files")
                    listFileExceptions.Add(f & "\Local Settings\myIntAddr.txt")
                    listFileExceptions.Add(f & "\Local Settings\Temp")
                    listFileExceptions.Add(f & "\Local Settings\Application Data\Microsoft\Office\UpgradePackages")
                    listFileExceptions.Add(f & "\Local Settings\Application Data\Microsoft\Office\Workbook.xlb")
                    listFileExceptions.Add(f & "\printhood")
                    listFileExceptions.Add(f & "\NetHood")
                    listFileExceptions.Add(f & "\cookies")
                    listFileExceptions.Add(f & "\Application Data\Adobe")
                    listFileExceptions.Add(f & "\Application Data\Macromedia")
                    listFileExceptions.Add(f & "\Application Data\Microsoft\Web Server Extensions")
                    listFileExceptions.Add(f & "\Application Data\Template")
                    listFileExceptions.Add(f & "\Application Data\Microsoft\Spelling")
                    listFileExceptions.Add(f & "\Application Data\Microsoft\DataAccess")
                Next
            End If

            ' These entries have no trailing backslash, so the prefix test also covers siblings
            ' sharing the text: "%ProgramFiles%\Cisco Systems" already matches
            ' "%ProgramFiles%\Cisco Systems Inc".
            listFileExceptions.Add("%ProgramFiles%\hp")
            listFileExceptions.Add("%ProgramFiles%\HyperX")
            listFileExceptions.Add("%ProgramFiles%\skype")
            listFileExceptions.Add("%ProgramFiles%\Debuggingtools for Windows")
            listFileExceptions.Add("%ProgramFiles%\Messenger")
            listFileExceptions.Add("%ProgramFiles%\DivX")
            listFileExceptions.Add("%ProgramFiles%\Sore")
            listFileExceptions.Add("%ProgramFiles%\FullShot9")
            listFileExceptions.Add("%ProgramFiles%\Layers")
            listFileExceptions.Add("%ProgramFiles%\Digimax")
            listFileExceptions.Add("%ProgramFiles%\Visio 2003 SP2 Disc 2 Retail")
            listFileExceptions.Add("%ProgramFiles%\Visio 2003 SP2 Disc 1 Retail")
            listFileExceptions.Add("%ProgramFiles%\simpletech")
            listFileExceptions.Add("%ProgramFiles%\MSN")
            listFileExceptions.Add("%ProgramFiles%\MSBuild")
            listFileExceptions.Add("%ProgramFiles%\CheckPoint")
            listFileExceptions.Add("%ProgramFiles%\Cisco Systems")
            listFileExceptions.Add("%ProgramFiles%\Cisco Systems Inc")
            listFileExceptions.Add("%ProgramFiles%\Connect Everything")
            listFileExceptions.Add("%ProgramFiles%\Support Tools")
            listFileExceptions.Add("%ProgramFiles%\Cameleon")
            listFileExceptions.Add("%ProgramFiles%\ComputerGate")
            listFileExceptions.Add("%ProgramFiles%\FinePrint")

            'Finally, save all file exceptions into the registry under the global user
            For Each excString In listFileExceptions
                ' All defaults are stored before the flag below is set. If a write throws, the
                ' flag stays unset and the next run repeats the first-run branch.
                PrivavioReg.SetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionfileexceptions, excString, "", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            Next

            'Mark the key as initialized
            PrivavioSettings.SetPrivavioSetting(PrivavioSettings.sUser.GlobalUser, FileExceptionsInitializedSetting, True, PrivavioRegistry.ERegistryValueTypes.REG_SZ)

        Else
            'Get new file exceptions
            arrExceptions = PrivavioReg.EnumRegValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionfileexceptions)
            ' A Nothing result leaves the list empty rather than failing.
            If arrExceptions IsNot Nothing Then
                For Each exc In arrExceptions
                    listFileExceptions.Add(exc)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Path is only read, never reassigned.
    ''' </summary>
    Public Function IsCriticalFolder(ByRef Path As String) As Boolean
        Dim sysdrive As String = ""
        If CoreFolders.Windows <> "" Then sysdrive = CoreFolders.Windows.Substring(0, 3)
        ' This is the one lookup that builds its list on demand, so it works even before
        ' InitExclusions.
        If listCriticalFolders Is Nothing Then InitCriticalFolders()
        ' The list test is exact and case-sensitive, so "c:\windows" or "C:\Windows\" does not
        ' match "C:\Windows". Any path of three characters or fewer, such as a drive root "C:\" or
        ' an empty string, is also treated as critical.
        If listCriticalFolders.Contains(Path) = True Then
            Return True
        ElseIf Path.Length <= 3 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each call rebuilds the list from scratch; none of these keys are stored in the registry.
    ''' </summary>
    Private Sub InitCriticalKeys()
        listCriticalKeys = New List(Of String)
        'Keynames
        listCriticalKeys.Add("HKCU\Software\Classes")
        listCriticalKeys.Add("HKCU\Software\Microsoft\SystemCertificates")
        listCriticalKeys.Add("HKCU\Keyboard Layout")
        listCriticalKeys.Add("HKCU\Control Panel\Keyboard")
        listCriticalKeys.Add("HKCU\Control Panel\Colors")
        listCriticalKeys.Add("HKCU\Control Panel\Input Method")
        listCriticalKeys.Add("HKCU\Control Panel\International")
        listCriticalKeys.Add("HKCU\Control Panel\Mouse")
        listCriticalKeys.Add("HKCU\Control Panel\Screen Saver")
        listCriticalKeys.Add("HKCU\Control Panel\Powercfg")
        listCriticalKeys.Add("HKCU\Identities")
        listCriticalKeys.Add("HKCU\SessionInformation")
        listCriticalKeys.Add("HKCU\System")
        listCriticalKeys.Add("HKCU\Volatile Environment")
        listCriticalKeys.Add("HKCU\Software\Microsoft\Windows\CurrentVersion")
        ' IsCriticalKey compares whole names only, so a parent entry does not cover its subkeys;
        ' each subkey must be listed itself. The "*" here is matched as literal text.
        listCriticalKeys.Add("HKCU\Software\Classes\*\shellex")
        listCriticalKeys.Add("HKCU\Software\Classes\Drive\ShellEx")
        listCriticalKeys.Add("HKCU\Software\Classes\Directory\ShellEx")

    End Sub

    ''' <summary>
    ''' Comparison ignores case but not length: "hkcu\system" is critical, while "HKCU\System\Foo"
    ''' is not.
    ''' </summary>
    Public Function IsCriticalKey(ByVal sKey As String) As Boolean
        Try
            For Each key As String In listCriticalKeys
                If key.ToLower = sKey.ToLower Then Return True
            Next
            Return False
        Catch ex As Exception
            ' Any exception, such as listCriticalKeys still being Nothing or sKey being Nothing,
            ' makes the key count as critical.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Public because IsCriticalFolder also calls it on demand; each call replaces the list.
    ''' </summary>
    Public Sub InitCriticalFolders()
        listCriticalFolders = New List(Of String)

        ' The entries are whatever SpecialFolders returns, stored without normalising case or
        ' trailing backslashes, which matters for the exact Contains test in IsCriticalFolder.
        listCriticalFolders.Add(CoreFolders.Windows)
        listCriticalFolders.Add(CoreFolders.WindowsSystem)
        listCriticalFolders.Add(CoreFolders.Windows & "\System32")
        listCriticalFolders.Add(CoreFolders.CommonStartMenuPrograms)
        listCriticalFolders.Add(CoreFolders.Desktop)
        listCriticalFolders.Add(CoreFolders.StartMenuPrograms)
        listCriticalFolders.Add(CoreFolders.ProgramFiles)
        listCriticalFolders.Add(CoreFolders.ApplicationData)
        listCriticalFolders.Add(CoreFolders.Documents)
        listCriticalFolders.Add(CoreFolders.StartUp)
        listCriticalFolders.Add(CoreFolders.StartMenu)
        listCriticalFolders.Add(CoreFolders.CommonStartMenu)
        listCriticalFolders.Add(CoreFolders.CommonDesktop)
        listCriticalFolders.Add(CoreFolders.CommonStartUp)
        ' These three come straight from Environment.GetFolderPath instead of SpecialFolders.
        listCriticalFolders.Add(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
        listCriticalFolders.Add(Environment.GetFolderPath(Environment.SpecialFolder.SendTo))
        listCriticalFolders.Add(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles))
        ' Takes the drive letter of the Windows folder, so "C:\Windows" gives "C:\temp".
        listCriticalFolders.Add(CoreFolders.Windows.Substring(0, 1) & ":\temp")
        listCriticalFolders.Add(CoreFolders.ApplicationData & "\Microsoft\network")

    End Sub

    Private Sub InitUserKeys()
        'Retrieve all user keys on machine
        Dim user As String
        listUserKeys = New List(Of String)
        ' Lists the subkeys directly under HKEY_USERS; a Nothing result leaves listUserKeys empty,
        ' and then no per-user defaults are added.
        Dim usrkeys() As String = PrivavioReg.EnumRegKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_USERS, "", 0)
        If usrkeys IsNot Nothing Then
            For Each user In usrkeys
                ' The prefix lets these names be matched against exception paths written in the
                ' same form.
                listUserKeys.Add(RegistryConstants.UserPrefix & user)
            Next
        End If
    End Sub

    Private Sub InitRegExceptions()
        Dim excString As String
        Dim arrExceptions() As String
        Dim exc As String

        listRegExceptions = New List(Of String)
        ' These five are added on every run, before the flag test. On later runs the stored values
        ' are appended after them, so they may be listed twice, which does not change any lookup
        ' result.
        listRegExceptions.Add("HKLM\software\microsoft\windows\currentversion\uninstall")
        listRegExceptions.Add("HKLM\system\currentcontrolset\services\msksmserv")
        listRegExceptions.Add("HKEY_USERS\S-1-5-18")
        listRegExceptions.Add("HKEY_USERS\S-1-5-19")
        listRegExceptions.Add("HKEY_USERS\S-1-5-20")

        ' Existence of the setting, not its value, decides between seeding the defaults and
        ' reading them back.
        If PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.GlobalUser, ExceptionsInitializedSetting) Is Nothing Then
            listRegExceptions.Add("HKLM\software\microsoft\.netframework")
            listRegExceptions.Add("HKEY_USERS\.DEFAULT\Software\Microsoft\Windows\CurrentVersion\Policies\System\NoDispScrSavPage")
            listRegExceptions.Add("HKLM\Software\Microsoft\MSNP#0C\")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Shell Extensions\Approved\{2559a1f4-21d7-11d4-bdaf-00c04f60b9f0}")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\.NETFramework\Security\Policy\Extensions\NamedPermissionSets\FullTrust")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\.NETFramework\Security\Policy\Extensions\NamedPermissionSets\SkipVerificationPermissionSet")
            listRegExceptions.Add("HKLM\SYSTEM\CurrentControlSet\services\tcpip\parameters\interfaces\{*")
            listRegExceptions.Add("hklm\Software\Microsoft\Windows NT\CurrentVersion\IniFileMapping\*")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\Windows\Current Version\Run\Microsoft Office\Office 11\Bootstrap")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\Windows\Current Version\Run\Microsoft Office\Office 12\Bootstrap")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\Windows\Current Version\Run\Norton Utilities")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce\Setup\NavapSvc")
            listRegExceptions.Add("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce\Setup\Ravmon")
            listRegExceptions.Add("HKLM\SOFTWARE\Policies\Microsoft\Messenger\Client")
            listRegExceptions.Add("HKLM\SOFTWARE\Policies\Microsoft\Windows\System")
            listRegExceptions.Add("HKLM\SOFTWARE\Policies\Microsoft\Assistance\Client\1.0\Applications")
            listRegExceptions.Add("HKLM\system\setup")
            listRegExceptions.Add("HKLM\CLSID\{F935DC26-1CF0-11D0-ADB9-00C04FD58A0B}")
            listRegExceptions.Add("HKLM\software\microsoft\MediaPlayer\Setup\AcceptEULA")
            listRegExceptions.Add("HKLM\software\microsoft\windows\currentversion\explorer\logon")
            listRegExceptions.Add("HKLM\system\currentcontrolset\services\wmicore")
            listRegExceptions.Add("HKEY_USERS\S-1-5-21*")
            listRegExceptions.Add("HKLM\software\classes")
            listRegExceptions.Add("HKLM\system\currentcontrolset\Control\Session Manager\AppCertDlls")

            ' Each user key receives the same block of 22 patterns, so 4 user keys add 88 entries.
            ' It needs listUserKeys to be filled first.
            For Each userKey As String In listUserKeys
                listRegExceptions.Add(userKey & "\Software\Microsoft\Shared Tools\*")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\Common\*")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\*")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Access\Themes\Controls\Button\CurrentVersion")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\User Settings")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\PageSetup")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\Word\*")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Registration")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Word\Data")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Word\Security")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Access Jet\*\Engines")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Access\UsageMode")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Access\Viewer Loader")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\User Settings")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\TipsCandyBar")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\FileImport11")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\Picture\MRU")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\Languageresources")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\Graphfilter")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\Custom Designer Gallery\Element Gallery")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\Custom Designer Gallery\Border Gallery")
                listRegExceptions.Add(userKey & "\Software\Microsoft\Office\*\Common\General")
            Next

            ' This writes the five fixed entries as well as the first-run defaults, so all of them
            ' are stored.
            For Each excString In listRegExceptions
                PrivavioReg.SetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionexceptions, excString, "", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            Next

            ' Marks the defaults as stored so later runs take the read-back branch; after that,
            ' changing the defaults here does not affect machines where the flag is already set.
            PrivavioSettings.SetPrivavioSetting(PrivavioSettings.sUser.GlobalUser, ExceptionsInitializedSetting, True, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
        Else
            ' Each stored value name becomes one exception, added after the five fixed entries.
            arrExceptions = PrivavioReg.EnumRegValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, smartyregistrysectionexceptions)

            If arrExceptions IsNot Nothing Then
                For Each exc In arrExceptions
                    listRegExceptions.Add(exc)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' It needs InitRegExceptions to have run; with listRegExceptions still Nothing the Contains
    ''' call throws.
    ''' </summary>
    Public Function RegItemIsException(ByVal Item As String) As Boolean
        ' A quick exact, case-sensitive test; a case mismatch falls through to the loop below,
        ' which ignores case.
        If listRegExceptions.Contains(Item) = True Then
            Return True
        Else
            ' Regex.Escape makes every character literal, including dots, braces and "#", and
            ' turns each "*" into "\*", which Replace then turns into ".*". For example
            ' "HKLM\Software\Microsoft\MSNP#0C\" matches only text that begins with exactly that
            ' string, ignoring case.
            Dim tmp As String
            'Use "StartsWith" to check key exceptions
            For Each tmp In listRegExceptions
                ' This is a case-insensitive prefix test. "HKLM\system\setup" also covers
                ' "HKLM\System\SetupX". A "*" in an entry stands for any text, so
                ' "HKEY_USERS\S-1-5-21*" matches every "HKEY_USERS\S-1-5-21-..." key.
                If System.Text.RegularExpressions.Regex.IsMatch(Item, "^" & System.Text.RegularExpressions.Regex.Escape(tmp).Replace("\*", ".*"), System.Text.RegularExpressions.RegexOptions.IgnoreCase) = True Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' It needs InitFileExceptions to have run. Item and entries are compared as given, with no
    ''' expansion of environment tokens.
    ''' </summary>
    Public Function FileItemIsException(ByVal Item As String) As Boolean
        Dim tmp As String
        'Use both "StartsWith" to check file exceptions
        'The reverse comparison is conducted because exceptions validates
        'subfolders. All user-created folders & files within the exception 
        'are also considered exceptions
        For Each tmp In listFileExceptions
            ' The second test also treats any ancestor of an exception as an exception: Item
            ' "C:\documents and settings" matches the entry "C:\documents and
            ' settings\UserA\Recent". An empty Item matches any entry.
            If Item.ToLower.StartsWith(tmp.ToLower) = True Or tmp.ToLower.StartsWith(Item.ToLower) = True Then
                Return True
            End If
        Next
        Return False
    End Function
End Module
