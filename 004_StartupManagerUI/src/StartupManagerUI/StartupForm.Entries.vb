' Builds the form's startup list and moves entries between startup locations. On load it
' initializes language and style, adds four localized columns and eight list groups, then selects
' and expands the section tree and raises a click on its first node. Entries come from two
' sources, each turned into one list item with an icon and product and company names from the
' file's version info. The first is values under the Winlogon key, read from HKLM for section
' "userinit" and from HKCU otherwise; the second is .lnk shortcuts in a folder. The shared
' _itemCount suffix keeps item keys distinct across both sources. The remaining methods rewrite an
' entry as a registry value or a shortcut and remove its previous form.
Imports System.IO, System.ComponentModel, PrivavioLibrary

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' The language file is initialized before any GetValue lookup. LoadColumnSizes runs only after
    ''' the four columns exist, so saved widths have columns to apply to. An exception anywhere
    ''' aborts the rest of the setup and is only logged, so the tree is not selected and the timer
    ''' does not start.
    ''' </summary>
    Private Sub LoadForm(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim hidePrefix As String
            PrivavioLibrary.PrivavioLang.InitLanguageFile()
            Call PrivavioLibrary.PrivavioFormStyles.LoadFormState(Me)
            Call PrivavioLibrary.PrivavioFormStyles.LoadStyle(StyleManager1)
            Call PrivavioLibrary.PrivavioLang.LoadFontChar(Me, PrivavioLibrary.PrivavioLang.currFontChar)
            treeSections.ImageList = imgStList
            cLogo.BackColor = Color.FromArgb(35, 118, 219)
            Call PopulateTree(treeSections)
            ListItems.Columns.Add("1", PrivavioLibrary.PrivavioLang.lang.GetValue("colDesc", "Description"), 300)
            ListItems.Columns.Add("2", PrivavioLibrary.PrivavioLang.lang.GetValue("colStatus", "Status"), 200)
            ListItems.Columns.Add("3", PrivavioLibrary.PrivavioLang.lang.GetValue("colCompany", "Company"), 200)
            ListItems.Columns.Add("4", PrivavioLibrary.PrivavioLang.lang.GetValue("colPath", "Path"), 200)
            Call ApplyLocalizedText()
            Call PrivavioLibrary.PrivavioFormStyles.LoadColumnSizes(Me)
            ListItems.SmallImageList = imgStSmall
            ListItems.LargeImageList = imgStBig
            ' When Use64BitRegistry is off, hidePrefix stays Nothing, which VB concatenates as an
            ' empty string. The Personality and MSConfig50 headers then carry no "error=hide;"
            ' prefix.
            If Use64BitRegistry Then
                hidePrefix = "error=hide;"
            End If
            ' Each group gets a fixed key, and its header joins a localized label, the key text
            ' and a second localized label. Of the fields set here, AddRegistryEntry and
            ' AddFileEntry place items only in _commonGroup and _groupDisabled.
            _groupPrograms = ListItems.Groups.Add("Personality", hidePrefix & PrivavioLibrary.PrivavioLang.lang.GetValue("gpPersonality", "Personality") & "Personality" & PrivavioLibrary.PrivavioLang.lang.GetValue("groupPersonality", "Personality"))
            _groupUserRunOnce = ListItems.Groups.Add("Windows Version", PrivavioLibrary.PrivavioLang.lang.GetValue("gpWin", "Windows Version") & "Windows Version" & PrivavioLibrary.PrivavioLang.lang.GetValue("groupWindows", "Windows Version"))
            _groupMachineRun = ListItems.Groups.Add("MSConfig50", hidePrefix & PrivavioLibrary.PrivavioLang.lang.GetValue("gpMSConfig50", "MSConfig") & "MSConfig50" & PrivavioLibrary.PrivavioLang.lang.GetValue("groupMSConfig50", "MSConfig"))
            _groupMachineRunOnce = ListItems.Groups.Add("SOFTWARE\Software 64 bit", PrivavioLibrary.PrivavioLang.lang.GetValue("gp64Bit", "64 bits software") & "SOFTWARE\Software 64 bit" & PrivavioLibrary.PrivavioLang.lang.GetValue("group64Bit", "64 bits software"))
            Group64Primary = ListItems.Groups.Add("Special", "" & PrivavioLibrary.PrivavioLang.lang.GetValue("gpSpecial", "Special") & "Special" & PrivavioLibrary.PrivavioLang.lang.GetValue("special_group", "Special"))
            Group64Secondary = ListItems.Groups.Add("External", "" & PrivavioLibrary.PrivavioLang.lang.GetValue("gpExternal", "External") & "External" & PrivavioLibrary.PrivavioLang.lang.GetValue("extern_group", "External"))
            _commonGroup = ListItems.Groups.Add("userinit", PrivavioLibrary.PrivavioLang.lang.GetValue("gpUserInit", "Userinit"))
            _groupDisabled = ListItems.Groups.Add("Shell", PrivavioLibrary.PrivavioLang.lang.GetValue("gpShell", "Shell"))
            ' The first node's click is raised only after every group exists, so items added in
            ' response can be placed in them.
            treeSections.SelectedIndex = 0
            treeSections.ExpandAll()
            treeSections.Nodes(0).RaiseClick()
            tmrCheck.Start()
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Enumerates the value names under Winlogon and adds one item per name through
    ''' AddRegistryEntry. A Nothing result from EnumRegValues returns silently with nothing added,
    ''' and Nothing entries in the array are skipped.
    ''' </summary>
    Private Sub ScanRegistryKey(ByRef section As String)
        Try
            Dim rootKey As PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants
            Dim valueName As Object
            If section = "userinit" Then
                rootKey = PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
            Else
                rootKey = PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
            End If
            Dim valueNames As String() = Registry.EnumRegValues(rootKey, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon")
            If (valueNames Is Nothing) Then
                Exit Sub
            End If
            For Each valueName In valueNames
                If Not (valueName Is Nothing) Then
                    Call AddRegistryEntry(rootKey, section, CStr(valueName))
                End If
            Next valueName
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds one list item from a Winlogon value, taking the value's data as the file path used
    ''' for the icon and the version info. Any exception is logged, and no item is added if it comes
    ''' before Items.Add.
    ''' </summary>
    Public Sub AddRegistryEntry(ByRef rootKey As PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants, ByRef section As String, ByRef valueName As String)
        Dim item As ListViewItem
        Dim largeIcon As Integer
        Dim noIcon As Boolean
        Dim productName As String
        Dim companyName As String
        Dim imageKey As String
        Dim smallIcon As Integer
        Dim filePath As String
        Dim itemKey As String

        Try
            filePath = ""
            productName = ""
            companyName = ""
            ' Redirection stays off through the registry read, the icon extraction and the file
            ' checks. The Finally switches it back on even after an error.
            Privavio64bit.Disable64Redirection(True)
            filePath = Registry.GetRegValue(rootKey, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon", valueName, Nothing)
            largeIcon = 0
            smallIcon = 0
            imageKey = ""
            ' Asks for one icon, the first, in both sizes; a handle still at 0 means the file gave
            ' none, and the icon is used only when both sizes came back.
            PrivavioLibrary.PrivavioFiles.ExtractIconEx(filePath, 0, largeIcon, smallIcon, 1)
            If largeIcon > 0 And smallIcon > 0 Then
                _iconCount = _iconCount + 1
                ListItems.AddIcon(valueName, System.Drawing.Icon.FromHandle(CType(largeIcon, IntPtr)), System.Drawing.Icon.FromHandle(CType(smallIcon, IntPtr)))
                imageKey = valueName
            Else
                imageKey = "null"
                noIcon = True
            End If
            ' If the path is Nothing or no such file exists, the value name stands in as the
            ' product and the company shows the localized "Unknown".
            If filePath IsNot Nothing AndAlso IO.File.Exists(filePath) Then
                _fileVersionInfo = FileVersionInfo.GetVersionInfo(filePath)
                productName = _fileVersionInfo.ProductName
                companyName = _fileVersionInfo.CompanyName
            Else
                productName = valueName
                companyName = PrivavioLibrary.PrivavioLang.lang.GetValue("Unknown", "Unknown")
            End If
            ' Key example: section "userinit", valueName "Shell" and _itemCount 4 give
            ' "userinit_Shell|4". The counter keeps keys distinct when the same name is read from
            ' both hives, and it advances only when the item was added without an exception.
            itemKey = section & "_" & valueName & "|" & _itemCount
            item = ListItems.Items.Add(itemKey, productName, imageKey)
            item.ImageKey = imageKey
            ' The subitems fill the Status, Company and Path columns in that order, so the Status
            ' column shows the value name.
            item.SubItems.Add(valueName)
            item.SubItems.Add(companyName)
            item.SubItems.Add(filePath)
            item.Font = _baseFont
            ' Section "userinit" goes to _commonGroup (the Userinit header); every other section
            ' goes to _groupDisabled (the Shell header).
            If section = "userinit" Then
                item.Group = _commonGroup
            Else
                item.Group = _groupDisabled
            End If
            _itemCount += 1
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
            Privavio64bit.Disable64Redirection(False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an unselected item for each .lnk file directly inside folder, since GetFiles with a
    ''' pattern does not recurse. If the folder is missing or unreadable, GetFiles throws before any
    ''' item is added; the error is logged and the list is unchanged.
    ''' </summary>
    Private Sub ScanFolder(ByRef folder As String)
        Try
            Dim files As String()
            Dim shortcutPath As String
            Dim fileName As String
            shortcutPath = ""
            files = Directory.GetFiles(folder, "*.lnk")
            For Each fileName In files
                If Not IsNothing(fileName) Then
                    shortcutPath = fileName
                    Call AddFileEntry(folder, shortcutPath, False)
                End If
            Next
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the shortcut to its target, and GetPFile then derives the file used for the icon
    ''' and the version info. Because fileName is ByRef, it is overwritten with the short name from
    ''' GetFileName, and the caller's variable sees that change.
    ''' </summary>
    Public Sub AddFileEntry(ByRef folder As String, ByRef fileName As String, ByRef selectItem As Boolean)
        Dim item As ListViewItem
        Dim largeIcon As Integer
        Dim noIcon As Boolean
        Dim filePath As String
        Dim productName As String
        Dim companyName As String
        Dim imageKey As String
        Dim smallIcon As Integer
        Dim targetPath As String
        Dim itemPrefix As String
        Dim iconIndex As Int16
        Try
            ' IsIdle is cleared here and not set back by this method.
            IsIdle = False

            targetPath = FileManager.GetTargetPath(fileName)
            filePath = FileManager.GetPFile(targetPath, iconIndex)

            largeIcon = 0
            smallIcon = 0
            imageKey = ""
            PrivavioLibrary.PrivavioFiles.ExtractIconEx(filePath, 0, largeIcon, smallIcon, 1)
            fileName = FileManager.GetFileName(fileName, False)
            If largeIcon > 0 And smallIcon > 0 Then
                _iconCount = _iconCount + 1
                ListItems.AddIcon(fileName, System.Drawing.Icon.FromHandle(CType(largeIcon, IntPtr)), System.Drawing.Icon.FromHandle(CType(smallIcon, IntPtr)))
                imageKey = fileName
            Else
                imageKey = "null"
                noIcon = True
            End If
            If filePath IsNot Nothing AndAlso IO.File.Exists(filePath) Then
                _fileVersionInfo = FileVersionInfo.GetVersionInfo(filePath)
                productName = _fileVersionInfo.ProductName
                companyName = _fileVersionInfo.CompanyName
                ' An empty ProductName falls back to the short name, and an empty CompanyName
                ' falls back to the localized "Unknown".
                If productName = "" Then
                    productName = fileName
                End If
                If companyName = "" Then
                    companyName = PrivavioLibrary.PrivavioLang.lang.GetValue("Unknown", "Unknown")
                End If
            Else
                productName = fileName
                companyName = PrivavioLibrary.PrivavioLang.lang.GetValue("Unknown", "Unknown")
            End If
            ' Only a folder string exactly equal to CommonStartUp & "\PrivavioStartUp" gets prefix
            ' "starts" and _commonGroup. Any other folder, including CommonStartUp itself or that
            ' path with a trailing backslash, gets "userstarts" and _groupDisabled.
            If Folders.CommonStartUp & "\PrivavioStartUp" = folder Then
                itemPrefix = "starts"
            Else
                itemPrefix = "userstarts"
            End If
            ' Key example: prefix "starts", name "App" and _itemCount 7 give "starts_App_7".
            item = ListItems.Items.Add(itemPrefix & "_" & fileName & "_" & _itemCount, productName, imageKey)
            item.ImageKey = imageKey
            item.SubItems.Add(fileName)
            item.SubItems.Add(companyName)
            item.SubItems.Add(filePath)
            item.Font = _baseFont
            ' Shortcut items start checked, while registry items keep the default unchecked state.
            item.Checked = True
            If itemPrefix = "starts" Then
                item.Group = _commonGroup
            Else
                item.Group = _groupDisabled
            End If
            _itemCount += 1
            ' With selectItem set, existing selections are cleared and the new item is scrolled
            ' into view before it is selected, so it ends up as the selected item.
            If selectItem Then
                Dim selectedItem As ListViewItem
                For Each selectedItem In ListItems.SelectedItems
                    selectedItem.Selected = False
                Next
                item.EnsureVisible()
                item.Selected = True
            End If
            ' RefreshStatus runs after each added shortcut, so ScanFolder triggers it once per
            ' file.
            Call RefreshStatus()
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Moves a value from keyPath into a subkey of the Run key, under the same root, named after
    ''' keyPath's last segment. For example, "Software\X\Winlogon" gives "...\Run\Winlogon". With no
    ''' backslash, LastIndexOf returns -1 and the whole keyPath becomes the name. The copy is
    ''' written as a string before the original is deleted, so a failed write leaves the original in
    ''' place.
    ''' </summary>
    Private Sub DisableRegistryEntry(ByRef rootKey As PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants, ByRef keyPath As String, ByRef valueName As String)
        Try
            Dim value As Object
            Dim keyName As String

            value = Me.Registry.GetRegValue(rootKey, keyPath, valueName, Nothing)
            keyName = keyPath.Substring(keyPath.LastIndexOf("\") + 1)
            Registry.SetRegValue(rootKey, "Software\Microsoft\Windows\CurrentVersion\Run\" & keyName, valueName, value, PrivavioLibrary.PrivavioRegistry.ERegistryValueTypes.String)
            Registry.DeleteValue(rootKey, keyPath, valueName)
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Turns a shortcut into a Winlogon value that is named after the shortcut's file name and
    ''' holds targetPath. The value goes to HKLM for "userinit" and to HKCU otherwise. The shortcut
    ''' file is removed only after SetRegValue returns, so if the write throws the file stays.
    ''' </summary>
    Private Sub RegisterFileEntry(ByRef shortcutPath As String, ByRef section As String, ByRef targetPath As String)
        Dim was32BitMode As Boolean
        ' Captured before the Try so the Finally knows the mode at entry.
        was32BitMode = Not PrivavioLibrary.Privavio64bit.x64BitMode
        Try
            Dim entryName As String
            Dim rootKey As PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants
            If section = "userinit" Then
                rootKey = PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
            Else
                rootKey = PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
            End If
            entryName = FileManager.GetFileName(shortcutPath, False)
            ' The 64-bit mode is switched off only if it was on, and switched back on (in the
            ' Finally, so also after an error) only in that case, so a caller already in 32-bit
            ' mode stays there.
            If Use64BitRegistry AndAlso PrivavioLibrary.Privavio64bit.x64BitMode Then
                PrivavioLibrary.Privavio64bit.x64BitMode = False
            End If
            Registry.SetRegValue(rootKey, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon", entryName, targetPath, PrivavioLibrary.PrivavioRegistry.ERegistryValueTypes.String)
            FileManager.RemoveFile(shortcutPath, False)
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
            If Use64BitRegistry AndAlso Not was32BitMode Then
                PrivavioLibrary.Privavio64bit.x64BitMode = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reverses RegisterFileEntry by deleting the Winlogon value and creating a shortcut to
    ''' targetPath. The shortcut goes in the common startup folder for "userinit" and in the user's
    ''' startup folder otherwise. The value is deleted before the shortcut is created, so an
    ''' exception from DeleteValue skips shortcut creation.
    ''' </summary>
    Private Sub ConvertToShortcut(ByRef valueName As String, ByRef section As String, ByRef targetPath As String)
        Dim was32BitMode As Boolean
        was32BitMode = Not PrivavioLibrary.Privavio64bit.x64BitMode
        Try
            Dim entryName As String
            Dim rootKey As PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants
            Dim startupFolder As String
            If section = "userinit" Then
                rootKey = PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                startupFolder = Folders.CommonStartUp
            Else
                startupFolder = Folders.StartUp
                rootKey = PrivavioLibrary.PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
            End If
            ' The same entryName names both the value being deleted and the new shortcut.
            entryName = FileManager.GetFileName(valueName, False)
            ' Same save-and-restore of the 64-bit mode as in RegisterFileEntry.
            If Use64BitRegistry AndAlso PrivavioLibrary.Privavio64bit.x64BitMode Then
                PrivavioLibrary.Privavio64bit.x64BitMode = False
            End If
            Registry.DeleteValue(rootKey, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon", entryName)
            FileManager.CreateShortcut(entryName, startupFolder, targetPath, "", targetPath)
        Catch ex As Exception
            Call PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
            If Use64BitRegistry AndAlso Not was32BitMode Then
                PrivavioLibrary.Privavio64bit.x64BitMode = True
            End If
        End Try
    End Sub
End Class
End Namespace
