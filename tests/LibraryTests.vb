Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports PrivavioLibrary
Imports Xunit

''' <summary>The library (001) and secure delete (003): their jobs, then their rules and error paths.</summary>
Public Class LibraryTests
    Implements IDisposable

    ''' <summary>
    ''' A new folder under the temp path for each test instance; the GUID in "N" form (32 hex
    ''' digits, no dashes) keeps repeated or parallel runs from sharing files, and Dispose deletes
    ''' it with all its contents.
    ''' </summary>
    Private ReadOnly Tmp As String = Path.Combine(Path.GetTempPath(), "libtest_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Taken before the constructor changes the working directory, so Dispose can put it back after
    ''' each test.
    ''' </summary>
    Private ReadOnly OldDir As String = Directory.GetCurrentDirectory()
    Private ReadOnly Reg As New PrivavioRegistry
    ''' <summary>
    ''' Short names for the two registry roots; ClearSettings and the registry tests choose between
    ''' them.
    ''' </summary>
    Private Const HKCU = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
    Private Const HKLM = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
    ''' <summary>
    ''' Scratch key for the registry tests; Dispose deletes it under both roots, so a test that
    ''' fails midway leaves nothing behind.
    ''' </summary>
    Private Const TestKey As String = "Software\PrivavioLibraryTests"

    Public Sub New()
        Directory.CreateDirectory(Tmp)
        Directory.SetCurrentDirectory(Tmp) ' PrivavioLog writes to a relative file name
        ' bStopRemove is Shared and outlives a test: Files_RemoveFileAndFolder_PlainAndShredded
        ' sets it through StopRemove, so it is cleared here and again in Dispose to keep one
        ' test's stop request from making another test's removals refuse.
        PrivavioFiles.bStopRemove = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The working directory leaves Tmp before Tmp is deleted, because Windows will not delete
        ' a folder that a process is using as its current directory.
        Directory.SetCurrentDirectory(OldDir)
        PrivavioFiles.bStopRemove = False
        Reg.DeleteKeys(HKCU, TestKey)
        Reg.DeleteKeys(HKLM, TestKey)
        Directory.Delete(Tmp, True)
    End Sub

    ''' <summary>
    ''' Creates any missing parent folders and fills the file with size bytes of 0xAB. That pattern
    ''' is not zero, so the shred test can tell overwritten data from the original. Returns the full
    ''' path.
    ''' </summary>
    Private Function MakeFile(ByVal rel As String, ByVal size As Integer) As String
        Dim p As String = Path.Combine(Tmp, rel)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllBytes(p, Enumerable.Repeat(CByte(&HAB), size).ToArray())
        Return p
    End Function

    Private Shared Sub ClearSettings(ByVal user As PrivavioSettings.sUser, ParamArray names() As String)
        ' GlobalUser settings are under HKLM; every other sUser value maps to HKCU.
        Dim root = If(user = PrivavioSettings.sUser.GlobalUser, HKLM, HKCU)
        For Each n In names
            ' A new PrivavioRegistry is made for each call because this method is Shared and
            ' cannot reach the instance field Reg.
            Call New PrivavioRegistry().DeleteValue(root, PrivavioSettings.SettingsKey, n)
        Next
    End Sub

    ' ---- PrivavioINI ----
    <Fact>
    Public Sub Ini_WritesAndReadsBack_MissingKeyIsEmpty()
        ' The INI file lives in Tmp, so Dispose removes it along with the folder.
        Dim ini As New PrivavioINI(Path.Combine(Tmp, "test.ini"))
        ini.WriteString("Main", "Name", "Privavio")
        ini.WriteInteger("Main", "Count", 42)
        ini.WriteBoolean("Main", "On", True)
        Assert.Equal("Privavio", ini.GetValue("Main", "Name"))
        Assert.Equal(42, ini.GetInteger("Main", "Count", 0))
        Assert.True(ini.GetBoolean("Main", "On", False))
        Assert.Contains("On=1", File.ReadAllText(ini.FileName))             ' not -1, which Windows reads back as 0
        ' A key that was never written reads back as an empty string, not Nothing.
        Assert.Equal("", ini.GetValue("Main", "Missing"))
        Assert.Contains("Name=Privavio", File.ReadAllText(ini.FileName))
    End Sub

    ' ---- PrivavioLog.Handle ----
    <Fact>
    Public Sub LogHandle_WritesDatedLine()
        ' PrivavioLog writes to a relative file name, and the constructor made Tmp the working
        ' directory, so the log file lands there.
        PrivavioLog.Handle(New InvalidOperationException("boom"))
        Dim text As String = File.ReadAllText(Path.Combine(Tmp, "{22958}")) ' its name is a hidden string
        ' Only the first 8 characters of the current date-time text are compared, so the check
        ' still holds if the seconds change between writing and reading. Under a "dd.MM.yyyy
        ' HH:mm:ss" format those characters would be "dd.MM.yy".
        Assert.StartsWith(DateTime.Now.ToString().Substring(0, 8), text)
        ' After its fixed prefix, the line carries the exception as Exception.ToString begins it:
        ' the type name, a colon and the message.
        Assert.Contains("{22988}System.InvalidOperationException: boom", text)
    End Sub

    ' ---- PrivavioFormStyles ----
    <Fact>
    Public Sub FormStyles_LoadSaveFontStyle()
        ' Every value the test may write, so the Finally block clears them whether or not the
        ' asserts pass. Each name is the form or font name, an underscore and the setting.
        Dim names = {"LibTestForm_FormWidth", "LibTestForm_FormHeight", "LibTestForm_FormLocationX", "LibTestForm_FormLocationY", "LibTestForm_FormState",
                     "LibTestFont_FontFamily", "LibTestFont_FontSize", "LibTestFont_FontStyle", "LibTestFont_FontCharSet", "Style", "Tint"}
        ' cur is the current-user choice; sz is the string value type used for all the form
        ' values.
        Dim cur = PrivavioSettings.sUser.Current, sz = PrivavioRegistry.ERegistryValueTypes.REG_SZ
        Try
            ' The stored bounds, 640x480 at (12, 34), differ from the form's own 300x200, so the
            ' assert below shows that LoadFormState applied them.
            SetPrivavioSetting(cur, "LibTestForm_FormWidth", "640", sz)
            SetPrivavioSetting(cur, "LibTestForm_FormHeight", "480", sz)
            SetPrivavioSetting(cur, "LibTestForm_FormLocationX", "12", sz)
            SetPrivavioSetting(cur, "LibTestForm_FormLocationY", "34", sz)
            Using f As New Form With {.Name = "LibTestForm", .Width = 300, .Height = 200}
                PrivavioFormStyles.LoadFormState(f)
                Assert.Equal(New Rectangle(12, 34, 640, 480), f.Bounds)
                ' Manual is needed for WinForms to keep the loaded Location when the form is
                ' shown; with any other start position it would place the form itself.
                Assert.Equal(FormStartPosition.Manual, f.StartPosition)
                ' SaveFormState and LoadColumnSizes stop at their refused guard: nothing stored or applied.
                f.Width = 700
                PrivavioFormStyles.SaveFormState(f)
                ' The width still reads 640, as stored earlier, not the form's new 700.
                Assert.Equal("640", PrivavioSettings.GetPrivavioSettingString(cur, "LibTestForm_FormWidth"))
                Assert.Equal("", PrivavioSettings.GetPrivavioSettingString(cur, "LibTestForm_FormState"))
                Dim lv As New ListView With {.Name = "lv"}
                lv.Columns.Add("a", 50)
                f.Controls.Add(lv)
                ' A column's setting name runs the form name, the ListView name and "_ColumnSize_"
                ' with the column index together: "LibTestForm" & "lv" & "_ColumnSize_0".
                SetPrivavioSetting(cur, "LibTestFormlv_ColumnSize_0", "120", sz)
                PrivavioFormStyles.LoadColumnSizes(f)
                ' 50 is the width given when the column was added, so the stored 120 was not used.
                Assert.Equal(50, lv.Columns(0).Width)
            End Using
            PrivavioFormStyles.SaveFont(New Font("DejaVu Sans", 11, FontStyle.Bold), "LibTestFont")
            ' The style is stored under its FontStyle name, so Bold reads back as "Bold".
            Assert.Equal("Bold", PrivavioSettings.GetPrivavioSettingString(cur, "LibTestFont_FontStyle"))
            Dim fnt As Font = PrivavioFormStyles.LoadFont("LibTestFont")
            ' Size and style survive the round trip through the registry.
            Assert.Equal(11.0F, fnt.Size)
            Assert.Equal(FontStyle.Bold, fnt.Style)
            SetPrivavioSetting(cur, "Style", "Office2007Blue", sz)
            ' The tint is stored as a DWORD holding the ARGB integer of Color.Red.
            SetPrivavioSetting(cur, "Tint", Color.Red.ToArgb(), PrivavioRegistry.ERegistryValueTypes.REG_DWORD)
            ' With Nothing as its container, the StyleManager is not added to any container.
            Dim sm As New DevComponents.DotNetBar.StyleManager(Nothing)
            PrivavioFormStyles.LoadStyle(sm)
            Assert.Equal(DevComponents.DotNetBar.eStyle.Office2007Blue, sm.ManagerStyle)
            ' ColorTint is Shared, so it is read from the type rather than from sm. Both sides go
            ' through ToArgb because Color equality also compares whether a color is a named one,
            ' and Color.Red would not equal a color rebuilt from the same ARGB value.
            Assert.Equal(Color.Red.ToArgb(), DevComponents.DotNetBar.StyleManager.ColorTint.ToArgb())
        Finally
            ClearSettings(cur, names)
            ' The column value is cleared on its own because it is not in names.
            ClearSettings(cur, "LibTestFormlv_ColumnSize_0")
        End Try
    End Sub

    <Fact>
    Public Sub FormStyles_LoadFont_DefaultsAndSingleStyleNamesOnly()
        Try
            ' "Bold, Italic" is what FontStyle.ToString gives for Bold Or Italic. LoadFont does
            ' not accept it and falls back to Regular, and with no size stored it uses 8.
            SetPrivavioSetting(PrivavioSettings.sUser.Current, "LibTestFont2_FontStyle", "Bold, Italic", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            Dim fnt As Font = PrivavioFormStyles.LoadFont("LibTestFont2")
            Assert.Equal(8.0F, fnt.Size)
            Assert.Equal(FontStyle.Regular, fnt.Style)
        Finally
            ClearSettings(PrivavioSettings.sUser.Current, "LibTestFont2_FontStyle")
        End Try
    End Sub

    ' ---- PrivavioExclusions ----
    Private Sub ResetExclusions()
        ' Deletes both exception keys and both initialized flags, so the next InitExclusions sees
        ' a first run and writes its defaults again. Each exclusion test calls this before it
        ' starts and again in Finally.
        Reg.DeleteKeys(HKLM, smartyregistrysectionexceptions)
        Reg.DeleteKeys(HKLM, smartyregistrysectionfileexceptions)
        ClearSettings(PrivavioSettings.sUser.GlobalUser, ExceptionsInitializedSetting, FileExceptionsInitializedSetting)
    End Sub

    <Fact>
    Public Sub Exclusions_FirstRunDefaults_AddRemovePersist()
        ResetExclusions()
        Try
            PrivavioExclusions.InitExclusions()
            ' After the first run, the initialized flag exists under GlobalUser.
            Assert.NotNull(PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.GlobalUser, ExceptionsInitializedSetting))
            Assert.Contains("HKLM\system\setup", Reg.EnumRegValues(HKLM, smartyregistrysectionexceptions))
            ' The file defaults are written and loaded on the first run too.
            Assert.Contains("%windir%\fonts\", Reg.EnumRegValues(HKLM, smartyregistrysectionfileexceptions))
            Assert.Contains("%windir%\fonts\", listFileExceptions)
            ' next run: read back from the registry
            Reg.DeleteValue(HKLM, smartyregistrysectionexceptions, "HKLM\software\classes")
            ' The default deleted just before stays absent after this second run: the defaults are
            ' not written again once the flag is set, and the lists are loaded from what the
            ' registry holds.
            PrivavioExclusions.InitExclusions()
            Assert.Contains("HKLM\system\setup", listRegExceptions)
            Assert.DoesNotContain("HKLM\software\classes", listRegExceptions)
            Assert.Contains("%windir%\fonts\", listFileExceptions)

            AddToRegistryExceptions("HKCU\Software\LibTest")
            AddToPathExceptions("/lib/test/path")
            ' InitExclusions runs again so the lists are reloaded from the registry before the
            ' checks.
            PrivavioExclusions.InitExclusions()
            ' A key below an excluded key is excluded too, so the "\Sub" key matches.
            Assert.True(RegItemIsException("HKCU\Software\LibTest\Sub"))
            Assert.True(FileItemIsException("/lib/test/path/file.txt"))
            RemoveKeyFromRegistryExceptions("HKCU\Software\LibTest")
            RemovePathFromExceptions("/lib/test/path")
            ' After the entries are removed and the lists reloaded, neither item matches any more.
            PrivavioExclusions.InitExclusions()
            Assert.False(RegItemIsException("HKCU\Software\LibTest\Sub"))
            Assert.False(FileItemIsException("/lib/test/path/file.txt"))
        Finally
            ResetExclusions()
        End Try
    End Sub

    <Fact>
    Public Sub Exclusions_MatchingRules()
        ResetExclusions()
        Try
            ' Starts from the defaults, so the rules are checked against known entries plus the
            ' path added next.
            PrivavioExclusions.InitExclusions()
            AddToPathExceptions("/data/a/b")
            Assert.True(RegItemIsException("HKLM\System\SetupX"))           ' case-insensitive prefix
            Assert.True(RegItemIsException("HKEY_USERS\S-1-5-21-123"))      ' "*" stands for any text
            Assert.False(RegItemIsException("HKEY_USERS\S-1-5-22"))
            Assert.True(FileItemIsException("/DATA/a/b/x.txt"))             ' item below an entry
            Assert.True(FileItemIsException("/data/a"))                     ' parent of an entry
            Assert.False(FileItemIsException("/data/c"))
            ' IsCriticalKey compares the whole key while ignoring case: the key itself matches,
            ' but a subkey of it does not.
            Assert.True(IsCriticalKey("hkcu\software\classes"))
            Assert.False(IsCriticalKey("HKCU\Software\Classes\X"))
            Dim spec As New SpecialFolders
            ' spec.Windows comes from windir, as SpecialFolders_FallBackToWindowsLayout shows.
            Assert.True(IsCriticalFolder(spec.Windows))
            Assert.False(IsCriticalFolder(spec.Windows.ToUpper))              ' exact and case-sensitive
            Assert.True(IsCriticalFolder("C:\"))                            ' 3 characters or less
        Finally
            ResetExclusions()
        End Try
    End Sub

    ' ---- PrivavioFiles ----
    <Fact>
    Public Sub Files_SizesAndFormatByteSize()
        Dim pf As New PrivavioFiles
        Dim f1 = MakeFile("d/a.bin", 100)
        MakeFile("d/sub/b.bin", 250)
        ' A single file's size is its byte count.
        Assert.Equal(100L, pf.GetSizeOf(f1))
        ' The folder walk's wildcard is a hidden string, so FindFirstFile matches nothing and the sum is 0.
        Assert.Equal(0L, pf.GetSizeOf(Path.Combine(Tmp, "d")))
        ' A missing path gives 0 rather than an exception.
        Assert.Equal(0L, pf.GetSizeOf(Path.Combine(Tmp, "missing")))
        Assert.Equal(CByte(0), pf.SizeOf(Path.Combine(Tmp, "d")))        ' its mask is hidden too
        ' The unit labels come from the language INI (none here) and the separators are hidden strings.
        Assert.Equal("KQ==WQ==", pf.FormatByteSize(0))
        Assert.Equal("500WA==Wg==", pf.FormatByteSize(500))
        ' Units step by 1024 and only whole units are shown: 1500 / 1024 is about 1.46, so 1500
        ' bytes shows as 1 of the next unit up. Likewise 5242880 = 5 × 1024 × 1024 shows as 5.
        Assert.Equal("1Wg==WA==", pf.FormatByteSize(1500))
        Assert.Equal("5WQ==WA==", pf.FormatByteSize(5242880))
        Assert.Equal("2Wg==WA==", pf.FormatByteSize(2L * 1024 * 1024 * 1024))
        ' The optional second argument ends the result, as the trailing "x" shows.
        Assert.Equal("3WA==x", pf.FormatByteSize(3L * 1024 * 1024 * 1024 * 1024, "x"))
        Assert.Equal("abc", pf.FormatByteSize("abc"))                      ' error: the input comes back
    End Sub

    <Fact>
    Public Sub Files_NamesFoldersAndCheckString()
        Dim pf As New PrivavioFiles
        Assert.Equal("file.txt", pf.GetFileName("/data/dir/file.txt"))
        ' Passing True drops the extension.
        Assert.Equal("file", pf.GetFileName("/data/dir/file.txt", True))
        ' The separator set is a hidden string ("XC8=" as characters X, C, 8, =).
        Assert.Equal("C", pf.FolderFromFileName("C:\dir\file.txt"))
        Assert.Equal("", pf.FolderFromFileName("/data/dir/file.txt"))
        ' The split marker is hidden, so the path after its first three characters is one segment.
        Assert.Equal("a\b\c", PrivavioFiles.GetFolderName("C:\a\b\c", 2))
        Assert.Equal("", PrivavioFiles.GetFolderName("", 1))                 ' error path
        ' The quote markers are hidden strings, so nothing is trimmed.
        Dim s As String = """quoted"""
        Assert.Equal("""quoted""", pf.CheckString(s))
    End Sub

    <Fact>
    Public Sub Files_RemoveFileAndFolder_PlainAndShredded()
        Dim pf As New PrivavioFiles
        Dim a = MakeFile("r/a.bin", 10), b = MakeFile("r/b.bin", 10)
        ' The second argument chooses shredding; the plain path and the shredding path both remove
        ' the file and return True.
        Assert.True(pf.RemoveFile(a, False))
        Assert.True(pf.RemoveFile(b, True))
        Assert.False(File.Exists(a) Or File.Exists(b))
        MakeFile("p/x/1.bin", 5)
        MakeFile("s/y/2.bin", 5)
        Assert.True(pf.RemoveFolder(Path.Combine(Tmp, "p"), False))
        ' Folders are removed together with their subfolders x and y, whether shredded or not.
        Assert.True(pf.RemoveFolder(Path.Combine(Tmp, "s"), True))
        Assert.False(Directory.Exists(Path.Combine(Tmp, "p")) Or Directory.Exists(Path.Combine(Tmp, "s")))
        ' A critical folder is reported removed but stays.
        Dim win As String = New SpecialFolders().Windows
        ' The Windows folder is created first, so the check shows that RemoveFolder left an
        ' existing folder in place, not that there was nothing to remove.
        Directory.CreateDirectory(win)
        Assert.True(pf.RemoveFolder(win, False))
        Assert.True(Directory.Exists(win))
        ' A stop request makes removal refuse.
        PrivavioFiles.StopRemove()
        ' With the stop flag set, RemoveFolder returns False and leaves r and its files in place.
        Assert.False(pf.RemoveFolder(Path.Combine(Tmp, "r"), False))
        Assert.True(Directory.Exists(Path.Combine(Tmp, "r")))
    End Sub

    <Fact>
    Public Sub Files_GetFilesFromDirectories()
        Dim pf As New PrivavioFiles
        Dim f1 = MakeFile("g1/1.txt", 1), f2 = MakeFile("g1/deep/2.txt", 1), f3 = MakeFile("g2/3.txt", 1)
        MakeFile("g2/deep/4.txt", 1)
        ' Three entries. tDirectory must be a value type, since fields are set on array elements
        ' that were never assigned. dirs(2) keeps its default fields.
        Dim dirs(2) As PrivavioFiles.tDirectory
        dirs(0).PathToDirectory = Path.Combine(Tmp, "g1") : dirs(0).IncludeSubDirectories = True
        dirs(1).PathToDirectory = Path.Combine(Tmp, "g2")                  ' top level only
        ' dirs(2) has no path and is skipped
        Dim files = pf.GetFilesFromDirectories(dirs)
        ' g1 gives 1.txt and deep/2.txt; g2 gives only 3.txt, because 4.txt sits in a subfolder.
        ' Both sides are sorted, so the order the walk returns does not matter.
        Assert.Equal({f1, f2, f3}.OrderBy(Function(x) x), files.OrderBy(Function(x) x))
        Dim none(0) As PrivavioFiles.tDirectory
        none(0).PathToDirectory = Path.Combine(Tmp, "missing")
        ' When nothing is found, the result is Nothing, not an empty array.
        Assert.Null(pf.GetFilesFromDirectories(none))
    End Sub

    ' ---- PrivavioNet.DoINeedUpdate ----
    <Fact>
    Public Sub DoINeedUpdate_NoServer_FalseAndLogged()
        Assert.False(PrivavioNet.DoINeedUpdate())
        ' The server address is a hidden string, so the download fails and is logged.
        Assert.Equal("{23090}", PrivavioNet.updServer)
        ' The failed download is written to the log file in Tmp.
        Assert.True(File.Exists(Path.Combine(Tmp, "{22958}")))
    End Sub

    <Fact>
    Public Sub DoINeedUpdate_ComparesVersionsPartByPart()
        ' Server address, INI names and keys and the version separator are hidden strings: their placeholders stand in.
        Dim appDir As String = Path.GetDirectoryName(GetType(PrivavioNet).Assembly.Location) ' the library's My.Application.Info.DirectoryPath
        Dim ini As New PrivavioINI(appDir & "{23296}")
        Try
            Reg.SetRegValue(HKLM, "{23008}", "{23066}", New Uri(MakeFile("upd.bin", 10)).AbsoluteUri, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            ' installed | offered | update?
            For Each v In {"1{23718}2{23718}3{23718}4|1{23718}3|True", "1{23718}3|1{23718}2{23718}3{23718}4|False", "4{23718}0{23718}0{23718}40000|4{23718}0{23718}0{23718}40001|True"}
                Dim p() As String = v.Split("|"c)
                ' The installed version comes from the registry, and the offered version from the
                ' INI file next to the library.
                Reg.SetRegValue(HKLM, "{23440}", "{23498}", p(0), PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                ini.WriteString("{23410}", "{23422}", p(1))
                ' CBool turns the "True" or "False" text of the row into the expected Boolean.
                Assert.Equal(CBool(p(2)), PrivavioNet.DoINeedUpdate())
            Next
        Finally
            Reg.DeleteKeys(HKLM, "{23008}")
            Reg.DeleteKeys(HKLM, "{23440}")
            File.Delete(ini.FileName)
            File.Delete(appDir & "{23258}")
            ' Resets the Shared version fields, so other tests start with Nothing in them.
            PrivavioNet.strVer = Nothing
            PrivavioNet.strNowVer = Nothing
        End Try
    End Sub

    ' ---- PrivavioFile (003) ----
    <Fact>
    Public Sub PrivavioFile_FolderAndFile()
        Dim f = MakeFile("pf/a.bin", 100)
        MakeFile("pf/sub/b.bin", 250)
        Dim folder As New PrivavioSecureDelete.PrivavioFile(Path.Combine(Tmp, "pf"))
        Assert.True(folder.IsDirectory And folder.Exists)
        ' A folder's Size includes files in its subfolders: 100 + 250 = 350.
        Assert.Equal(350L, folder.Size)
        Assert.Equal("pf", folder.Name)
        Assert.Throws(Of IOException)(Sub() folder.Delete())                 ' not recursive
        Dim pfile As New PrivavioSecureDelete.PrivavioFile(f)
        Assert.True(pfile.IsFile And pfile.Exists)
        Assert.Equal(100L, pfile.Size)
        Assert.Equal("a.bin", pfile.Name)
        ' FullName is the path exactly as it was given.
        Assert.Equal(f, pfile.FullName)
        pfile.Delete()
        Assert.False(File.Exists(f))
        Dim empty As New PrivavioSecureDelete.PrivavioFile(Directory.CreateDirectory(Path.Combine(Tmp, "e")).FullName)
        ' An empty folder is deleted without needing recursion.
        empty.Delete()
        Assert.False(Directory.Exists(Path.Combine(Tmp, "e")))
    End Sub

    ' ---- PrivavioShredd.ShredFile ----
    <Fact>
    Public Sub ShredFile_OverwritesBeforeDelete()
        Dim f = MakeFile("shred.bin", 70000)
        Dim link As String = Path.Combine(Tmp, "link.bin")
        ' A hard link keeps the file's data reachable after its name is deleted.
        Process.Start("ln", """" & f & """ """ & link & """").WaitForExit()
        Call New PrivavioShredd().ShredFile(f)
        Assert.False(File.Exists(f))
        Dim left As Byte() = File.ReadAllBytes(link)
        Assert.Equal(70000, left.Length)
        ' Through the link, the data keeps its full length but is all zero, so ShredFile overwrote
        ' the contents in place before deleting the name.
        Assert.True(left.All(Function(x) x = 0))
        ' Shredding a file that no longer exists throws an IOException, or a subclass such as
        ' FileNotFoundException, which ThrowsAny accepts.
        Assert.ThrowsAny(Of IOException)(Sub() Call New PrivavioShredd().ShredFile(f))
    End Sub

    ' ---- Registry, settings, folders ----
    <Fact>
    Public Sub Registry_ValuesKeysAndTrimNull()
        ' A missing key gives the default passed as the fourth argument.
        Assert.Equal("dflt", Reg.GetRegValue(HKCU, TestKey & "\Missing", "x", "dflt"))
        ' A missing key gives Nothing here, not an empty list.
        Assert.Null(Reg.EnumRegValues(HKCU, TestKey & "\Missing"))
        ' SetRegValue creates the keys A and B along the way.
        Reg.SetRegValue(HKCU, TestKey & "\A\B", "n", 7, PrivavioRegistry.ERegistryValueTypes.REG_DWORD)
        Reg.SetRegValue(HKCU, TestKey & "\A", "s", True, PrivavioRegistry.ERegistryValueTypes.String)
        Assert.Equal(7, Reg.GetRegValue(HKCU, TestKey & "\A\B", "n"))
        ' A Boolean written with the String type reads back as its text, "True".
        Assert.Equal("True", Reg.GetRegValue(HKCU, TestKey & "\A", "s"))
        ' ToLower makes the check independent of the case the name comes back in.
        Assert.Equal("b", Reg.EnumRegKeys(HKCU, TestKey & "\A", 0).Single().ToLower())
        ' A key with no subkeys gives Nothing.
        Assert.Null(Reg.EnumRegKeys(HKCU, TestKey & "\A\B", 0))
        Reg.DeleteValue(HKCU, TestKey & "\A", "s")
        ' Once its only value is deleted, A has no values, so the result is Nothing.
        Assert.Null(Reg.EnumRegValues(HKCU, TestKey & "\A"))
        Reg.DeleteKey(HKCU, TestKey & "\A")
        ' Deleting A also removed its subkey B, leaving TestKey with no subkeys.
        Assert.Null(Reg.EnumRegKeys(HKCU, TestKey, 0))
        ' TrimNull cuts the text at the first null character and drops whatever follows it.
        Assert.Equal("abc", Reg.TrimNull("abc" & ControlChars.NullChar & "junk"))
    End Sub

    <Fact>
    Public Sub Settings_CurrentIsCurrentUser_GlobalIsSeparate()
        Try
            SetPrivavioSetting(PrivavioSettings.sUser.Current, "LibTestSetting", "mine", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            ' A value written for Current is read back through CurrentUser.
            Assert.Equal("mine", PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.CurrentUser, "LibTestSetting"))
            Assert.Null(PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.GlobalUser, "LibTestSetting"))
            ' The global scope has no such value: GetPrivavioSetting gives Nothing, and the String
            ' variant turns that into an empty string.
            Assert.Equal("", PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.GlobalUser, "LibTestSetting"))
        Finally
            ClearSettings(PrivavioSettings.sUser.Current, "LibTestSetting")
        End Try
    End Sub

    <Fact>
    Public Sub SpecialFolders_FallBackToWindowsLayout()
        Dim spec As New SpecialFolders
        Dim appData As String = Environment.GetEnvironmentVariable("APPDATA")
        ' The folders are built from environment variables in the Windows layout: windir, then
        ' windir\System32, ProgramFiles and a path under APPDATA.
        Assert.Equal(Environment.GetEnvironmentVariable("windir"), spec.Windows)
        Assert.Equal(spec.Windows & "\System32", spec.WindowsSystem)
        Assert.Equal(Environment.GetEnvironmentVariable("ProgramFiles"), spec.ProgramFiles)
        Assert.Equal(appData & "\Microsoft\Windows\Start Menu\Programs\Startup", spec.StartUp)
        ' Both startup folders must exist on disk, not only have the expected names.
        Assert.True(Directory.Exists(spec.StartUp) And Directory.Exists(spec.CommonStartUp))
    End Sub

    <Fact>
    Public Sub NewListView_AddIcon_CreatesListsAndReplacesKey()
        Using lv As New NewListView, ico As New Icon(SystemIcons.Application, 32, 32)
            ' AddIcon creates both image lists when the ListView has none.
            lv.AddIcon("k", ico, ico)
            lv.AddIcon("k", ico, ico)
            ' Adding the same key twice replaces the entry, so the large list still holds one
            ' image.
            Assert.Equal(1, lv.LargeImageList.Images.Count)
            Assert.True(lv.SmallImageList.Images.ContainsKey("k"))
            ' The icon given is 32x32, so the 16x16 here is the list's own size, which is also
            ' ImageList's default.
            Assert.Equal(New Size(16, 16), lv.SmallImageList.ImageSize)
        End Using
    End Sub

End Class
