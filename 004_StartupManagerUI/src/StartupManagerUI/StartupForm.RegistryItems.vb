' Builds the form's startup list from registry data and moves single entries between registry
' locations. AddRegistryValues enumerates the value names under one key and passes each to
' AddStartupItem. AddStartupItem reads the command, extracts an icon, takes names from the file's
' version info, picks a group and adds a ListViewItem. LoadStartupShortcuts and
' LoadRegistryStartupItems do the same for subkeys under fixed HKEY_LOCAL_MACHINE paths, filtered
' by their txtRunFile argument. MoveRegistryValue copies a value to a new place and then deletes
' the source, switching the shared 64-bit mode flag and restoring it. All of them share the list
' view, the group and icon fields and the counters, and they log exceptions instead of raising
' them.
Imports System.Reflection
Imports PrivavioLibrary
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports ResourceHelper

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Shared by the loaders below: each call of AddRegistryValues, LoadStartupShortcuts and
    ''' LoadRegistryStartupItems adds one, and each item added by LoadRegistryStartupItems or
    ''' AddStartupItem adds another. Its value ends those items' keys, so entries with equal names
    ''' still get distinct keys. With VB's default integer overflow checks, going past 32767 throws
    ''' an OverflowException; the enclosing Catch logs it and that item is not added.
    ''' </summary>
    Dim GlobalCounter As Short

    ''' <summary>
    ''' Moves value FileName from a hidden place to RootKey\RegName, written as REG_SZ, and then
    ''' removes the source. Two source layouts are handled. When HideGroup contains table string
    ''' 9628, the data sits in its own HKEY_LOCAL_MACHINE subkey named after FileName. Otherwise it
    ''' is a value named FileName directly under RootKey\HideGroup. Any exception is logged and not
    ''' rethrown, so the caller cannot tell whether the move happened.
    ''' </summary>
    Private Sub MoveRegistryValue(ByRef RootKey As PrivavioRegistry.ERegistryClassConstants, ByRef RegName As String, ByRef HideGroup As String, ByRef FileName As String)
        If StringTable.ReturnValue(64) Then
            Dim x64BitMode As Boolean
            ' This holds whether the 64-bit mode was off on entry. The restores below then
            ' switch it off only if this method was the one that switched it on.
            x64BitMode = Not PrivavioLibrary.Privavio64bit.x64BitMode
            Try
                Dim value As Object
                If HideGroup.Contains(StringTable.GetValue(9628)) Then
                    ' The mode is switched on only when Use64BitRegistry is set and the mode is
                    ' currently off. In exactly that case the local x64BitMode is True, and the
                    ' restores below act on it.
                    If Use64BitRegistry = True AndAlso Not PrivavioLibrary.Privavio64bit.x64BitMode Then
                        PrivavioLibrary.Privavio64bit.x64BitMode = True
                    End If
                    ' Read, write, then delete: if the write throws, the hidden entry is still
                    ' in place.
                    value = Registry.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, HideGroup & StringTable.GetValue(9670) & FileName, StringTable.GetValue(9676))
                    If Use64BitRegistry = True Then
                        ' Restored before SetRegValue, so the write goes through the view
                        ' that was active on entry, not the forced 64-bit one.
                        If x64BitMode AndAlso PrivavioLibrary.Privavio64bit.x64BitMode Then
                            PrivavioLibrary.Privavio64bit.x64BitMode = False
                        End If
                    End If

                    ' The Object just read is passed on unchanged under the same value name, and
                    ' the value type is always REG_SZ, whatever the source held.
                    Registry.SetRegValue(RootKey, RegName, FileName, value, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                    ' This branch removes a whole key, not a single value as the Else branch does,
                    ' so anything else stored under it goes too. It goes through the forced 64-bit
                    ' view it was read from.
                    If Use64BitRegistry = True Then PrivavioLibrary.Privavio64bit.x64BitMode = True
                    Registry.DeleteKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, HideGroup & StringTable.GetValue(9694) & FileName)
                Else
                    ' In the plain layout no view switching happens. The value keeps its name and
                    ' moves from RootKey\HideGroup to RootKey\RegName under the same root, again
                    ' read, then written, then deleted.
                    value = Registry.GetRegValue(RootKey, HideGroup, FileName)
                    Registry.SetRegValue(RootKey, RegName, FileName, value, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                    Registry.DeleteValue(RootKey, HideGroup, FileName)
                End If
            Catch ex As Exception
                PrivavioLibrary.PrivavioLog.Handle(ex)
            Finally
                ' Runs after success and after a logged exception alike. If the mode was off on
                ' entry, it ends off even when a registry call threw while it was forced on. If it
                ' was already on, x64BitMode is False and nothing is changed.
                If Use64BitRegistry = True AndAlso x64BitMode Then
                    PrivavioLibrary.Privavio64bit.x64BitMode = False
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds one list item per value name under RootKey\key, always with AddBridgeMode False. It
    ''' returns False when enumeration yields Nothing, or when a Nothing name is met, and it stops
    ''' at that point with earlier items already added. An empty array, a full pass, or an exception
    ''' (logged) all return True.
    ''' </summary>
    Private Function AddRegistryValues(ByRef RootKey As PrivavioRegistry.ERegistryClassConstants, ByRef key As String) As Boolean
        Try
            Dim valueName As Object
            Dim regsArray() As String
            Dim sName As String
            GlobalCounter = GlobalCounter + 1
            regsArray = Registry.EnumRegValues(RootKey, key)
            If regsArray Is Nothing Then
                Return False
            End If
            For Each valueName In regsArray
                If (valueName Is Nothing) = False Then
                    sName = CType(valueName, String)
                    AddStartupItem(RootKey, key, sName, False)
                Else
                    Return False
                End If
            Next
        Catch excepValues As Exception
            PrivavioLibrary.PrivavioLog.Handle(excepValues)
        Finally
        End Try
        Return True
    End Function

    '************MODULE IN FORM FOR FOLDER FUNCTION *****

    Private Sub LoadStartupShortcuts(ByRef txtRunFile As String)
        ' Adds one item per subkey under the HKEY_LOCAL_MACHINE path in table string 9700 whose
        ' stored location equals txtRunFile exactly. For each match it reads the command, item
        ' name and location from that subkey, derives the file, icon and names, and files the item
        ' under _commonGroup or _groupDisabled. Subkeys that don't match are skipped silently.
        If StringTable.ReturnValue(68) Then
            Try
                Dim keyName As Object
                Dim regsArray() As String
                Dim Command As String = ""
                Dim pnode As System.Windows.Forms.ListViewItem
                Dim nodeID As String = ""
                Dim ItemName As String = ""
                Dim sKey As String = ""
                Dim AppName As String = ""
                Dim location As String = ""
                Dim myicon As String
                Dim noIcon As Boolean = False
                Dim FileName As String = ""
                Dim AppCompany As String = ""
                Dim FileRunBefore As String = ""
                Dim intIconLarge As Integer
                Dim intIconSmall As Integer
                GlobalCounter = GlobalCounter + 1
                sKey = StringTable.GetValue(9700)
                regsArray = Registry.EnumRegKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, sKey, 0)
                Dim pIcon As System.Drawing.Image = New Bitmap(1, 1)
                myicon = ""
                If (regsArray Is Nothing) = False Then
                    For Each keyName In regsArray
                        If (keyName Is Nothing) = False Then
                            ' The subkey name is joined to sKey with a table separator, and that
                            ' path serves all three value reads below.
                            nodeID = CType(keyName, String)
                            Command = CType(Registry.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, sKey & StringTable.GetValue(9812) & nodeID, StringTable.GetValue(9818)), String)
                            ItemName = CType(Registry.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, sKey & StringTable.GetValue(9836) & nodeID, StringTable.GetValue(9842)), String)
                            location = CType(Registry.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, sKey & StringTable.GetValue(9854) & nodeID, StringTable.GetValue(9860)), String)
                            ' The raw stored location is compared here, before the branch below
                            ' overwrites it with a folder path.
                            If txtRunFile = location Then

                                ' Only the stored location is lower-cased; the table string is
                                ' compared as it is. The outcome also sets FileName, which later
                                ' decides the group.
                                If LCase(location) = StringTable.GetValue(9880) = True Then
                                    location = Folders.CommonStartUp
                                    FileName = StringTable.GetValue(9912)
                                Else
                                    location = Folders.StartUp
                                    FileName = StringTable.GetValue(9926)
                                End If
                                ' The file path comes out of the command text, and this one path
                                ' feeds both icon extraction and the version lookup.
                                FileRunBefore = FileManager.GetPFile(Command, 0)
                                noIcon = False
                                intIconLarge = 0
                                intIconSmall = 0
                                ' Both handle variables are reset to zero just before this call,
                                ' so a failed extraction leaves zeros, and the test below falls
                                ' back to a default image key.
                                PrivavioLibrary.PrivavioFiles.ExtractIconEx(FileRunBefore, 0, intIconLarge, intIconSmall, 1)
                                ' If both handles are nonzero, the icon is registered under
                                ' ItemName, and ItemName becomes the image key.
                                If intIconLarge > 0 And intIconSmall > 0 Then
                                    _iconCount += 1
                                    myicon = ItemName
                                    ListItems.AddIcon(ItemName, System.Drawing.Icon.FromHandle(New System.IntPtr(intIconLarge)), System.Drawing.Icon.FromHandle(New System.IntPtr(intIconSmall)))
                                Else
                                    myicon = StringTable.GetValue(9938)
                                    noIcon = True
                                End If

                                ' A file path of Nothing and a missing file take the same
                                ' fallback: item name plus a localized default company. VB treats
                                ' a Nothing ProductName or CompanyName as equal to "", so an empty
                                ' or absent version field also falls back.
                                If FileRunBefore Is Nothing = False Then
                                    If System.IO.File.Exists(FileRunBefore) = True Then
                                        _fileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(FileRunBefore)
                                        AppName = _fileVersionInfo.ProductName
                                        AppCompany = _fileVersionInfo.CompanyName
                                        If AppName = "" Then
                                            AppName = ItemName
                                        End If
                                        If AppCompany = "" Then
                                            AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(9944), StringTable.GetValue(9964))
                                        End If
                                    Else
                                        AppName = ItemName
                                        AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(9972), StringTable.GetValue(9992))
                                    End If
                                Else
                                    AppName = ItemName
                                    AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(9972), StringTable.GetValue(9992))
                                End If
                                ' The key is a table prefix, the item name, a separator, FileName
                                ' and _itemCount. _itemCount goes up after each add, so two
                                ' shortcuts named alike get keys ending in, for example, 3 and 4.
                                ' The text is AppName and the image is myicon.
                                pnode = ListItems.Items.Add(StringTable.GetValue(10000) & ItemName & StringTable.GetValue(10056) & FileName & CStr(_itemCount), AppName, myicon)
                                pnode.ImageKey = myicon

                                ' FileName was set by the location test above, so it picks the
                                ' group here.
                                If FileName = StringTable.GetValue(10062) Then
                                    pnode.Group = _commonGroup
                                Else
                                    pnode.Group = _groupDisabled
                                End If
                                _itemCount = _itemCount + 1
                                ' Sub-items are added in a fixed order (name, company, command),
                                ' and the list's columns follow that order.
                                pnode.SubItems.Add(ItemName)
                                pnode.SubItems.Add(AppCompany)
                                pnode.SubItems.Add(Command)
                                pnode.Font = _baseFont

                            End If


                        End If
                    Next
                End If

            Catch excepFolder As Exception
                PrivavioLibrary.PrivavioLog.Handle(excepFolder)
            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Adds one item per subkey under the HKEY_LOCAL_MACHINE path in table string 10076 whose
    ''' stored location occurs inside txtRunFile. Icons are stored under the subkey name nodeID.
    ''' Each added item's key ends with GlobalCounter, which then rises by one: an item added at 5
    ''' ends in "5", and the next one in "6".
    ''' </summary>
    Private Sub LoadRegistryStartupItems(ByRef txtRunFile As String)
        If StringTable.ReturnValue(72) Then
            Try
                Dim keyName As Object
                Dim regsArray() As String
                Dim Command As String
                Dim Loc As String
                Dim pnode As System.Windows.Forms.ListViewItem
                Dim nodeID As String
                Dim sKey As String
                Dim AppName As String
                Dim location As String
                Dim myicon As String
                Dim noIcon As Boolean
                Dim AppCompany As String
                Dim FileRunBefore As String
                Dim intIconLarge As Integer
                Dim intIconSmall As Integer
                nodeID = ""
                location = ""
                Command = ""
                sKey = ""
                FileRunBefore = ""
                AppName = ""
                AppCompany = ""
                noIcon = False
                GlobalCounter += 1
                sKey = StringTable.GetValue(10076)
                ' A Nothing result skips the loop entirely, so the method adds nothing and returns
                ' normally.
                regsArray = Registry.EnumRegKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, sKey, 0)
                intIconLarge = 0
                intIconSmall = 0
                Dim pIcon As System.Drawing.Image = New Bitmap(1, 1)
                myicon = ""
                If (regsArray Is Nothing) = False Then
                    For Each keyName In regsArray
                        If (keyName Is Nothing) = False Then
                            nodeID = CType(keyName, String)
                            Command = CType(Registry.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, sKey & StringTable.GetValue(10182) & nodeID, StringTable.GetValue(10188)), String)
                            location = CType(Registry.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, sKey & StringTable.GetValue(10206) & nodeID, StringTable.GetValue(10212)), String)
                            ' This uses Contains, not equality as the shortcut loader does. A
                            ' subkey with no stored location (Nothing or empty) matches nothing.
                            If location <> "" AndAlso txtRunFile.Contains(location) Then
                                ' As in the shortcut loader, the command yields the file path used
                                ' for the icon and version info, with the handles reset so that a
                                ' failed extraction reads as zero.
                                FileRunBefore = FileManager.GetPFile(Command, 0)
                                noIcon = False
                                intIconLarge = 0
                                intIconSmall = 0
                                PrivavioLibrary.PrivavioFiles.ExtractIconEx(FileRunBefore, 0, intIconLarge, intIconSmall, 1)
                                ' If the icon is found, it is registered under nodeID. Otherwise
                                ' the image key is table string 10224 and noIcon is set.
                                If intIconLarge > 0 And intIconSmall > 0 Then
                                    _iconCount = _iconCount + 1
                                    ListItems.AddIcon(nodeID, System.Drawing.Icon.FromHandle(New System.IntPtr(intIconLarge)), System.Drawing.Icon.FromHandle(New System.IntPtr(intIconSmall)))
                                    myicon = nodeID
                                Else
                                    myicon = StringTable.GetValue(10224)
                                    noIcon = True
                                End If

                                ' Same name fallback as above: version-info fields when the file
                                ' exists and they are non-empty, otherwise the subkey name plus a
                                ' localized company string.
                                If FileRunBefore Is Nothing = False Then
                                    If System.IO.File.Exists(FileRunBefore) = True Then
                                        _fileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(FileRunBefore)
                                        AppName = _fileVersionInfo.ProductName
                                        AppCompany = _fileVersionInfo.CompanyName
                                        If AppName = "" Then
                                            AppName = nodeID
                                        End If
                                        If AppCompany = "" Then
                                            AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(10230), StringTable.GetValue(10250))
                                        End If
                                    Else
                                        AppName = nodeID
                                        AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(10258), StringTable.GetValue(10278))
                                    End If
                                Else
                                    AppName = nodeID
                                    AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(10258), StringTable.GetValue(10278))
                                End If
                                ' The location is wrapped here, before it goes into the item key and
                                ' the group test below. The test compares against the wrapped
                                ' form.
                                location = StringTable.GetValue(10286) & location & StringTable.GetValue(10292)
                                pnode = ListItems.Items.Add(StringTable.GetValue(10298) & nodeID & StringTable.GetValue(10364) & location & Loc & CStr(GlobalCounter), AppName, myicon)
                                pnode.ImageKey = myicon

                                ' The 64-bit flag is read at load time. The same wrapped location
                                ' lands in Group64Primary or _groupPrograms depending on the mode
                                ' active now, and any other location goes to _groupUserRunOnce.
                                If location = StringTable.GetValue(10370) Then
                                    If PrivavioLibrary.Privavio64bit.x64BitMode Then
                                        pnode.Group = Group64Primary
                                    Else
                                        pnode.Group = _groupPrograms
                                    End If
                                Else
                                    pnode.Group = _groupUserRunOnce
                                End If
                                pnode.SubItems.Add(nodeID)
                                pnode.SubItems.Add(AppCompany)
                                pnode.SubItems.Add(Command)
                                pnode.Font = _baseFont
                                GlobalCounter = GlobalCounter + 1
                            End If

                        End If
                    Next
                End If

            Catch excepFolder As Exception
                PrivavioLibrary.PrivavioLog.Handle(excepFolder)
            Finally
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Adds the value Name under RootKey\key as one list item, or only refreshes the counters when
    ''' the configuration excludes its group. The group comes from the root key and from the last
    ''' segment of key. When AddBridgeMode is True, the new item becomes the only selection and is
    ''' scrolled into view. IsIdle is cleared on entry. Errors are logged, and the item may then be
    ''' missing.
    ''' </summary>
    Public Sub AddStartupItem(ByRef RootKey As PrivavioRegistry.ERegistryClassConstants, ByRef key As String, ByRef Name As String, ByRef AddBridgeMode As Boolean)
        If StringTable.ReturnValue(76) Then
            Dim pnode As System.Windows.Forms.ListViewItem
            Dim AppName As String
            Dim FileRunBefore As String
            Dim noIcon As Boolean
            Dim FileName As String
            Dim AppCompany As String
            Dim intIconLarge As Integer
            Dim intIconSmall As Integer
            Dim CheckRegistry As String
            Dim GroupDesc As String
            Dim StatePrefix As String
            Try
                IsIdle = False
                CheckRegistry = ""
                FileRunBefore = ""
                AppName = ""
                AppCompany = ""
                noIcon = False
                FileName = ""

                CheckRegistry = CType(Registry.GetRegValue(RootKey, key, Name), String)
                ' InStr returns 0 for no match, and also for a Nothing command, which converts to
                ' False. Any positive position converts to True, and Replace then removes every
                ' occurrence of table string 10392.
                If InStr(CheckRegistry, StringTable.GetValue(10386)) Then

                    CheckRegistry = Replace(CheckRegistry, StringTable.GetValue(10392), "")
                End If

                FileRunBefore = FileManager.GetPFile(CheckRegistry, 0)
                noIcon = False
                intIconLarge = 0
                intIconSmall = 0
                PrivavioLibrary.PrivavioFiles.ExtractIconEx(FileRunBefore, 0, intIconLarge, intIconSmall, 1)
                ' The icon is stored under the value name, and that name becomes the item's image
                ' key. Otherwise a fallback key is used, and noIcon is set.
                If intIconLarge > 0 And intIconSmall > 0 Then
                    _iconCount = _iconCount + 1
                    ListItems.AddIcon(Name, System.Drawing.Icon.FromHandle(New System.IntPtr(intIconLarge)), System.Drawing.Icon.FromHandle(New System.IntPtr(intIconSmall)))
                    ' The image key is either the value name, when icons were registered under it,
                    ' or the fallback key from table string 10398.
                    FileName = Name
                Else
                    FileName = StringTable.GetValue(10398)
                    noIcon = True
                End If

                ' Names fall back to the value name and a localized company string when the file
                ' path is Nothing, the file is absent, or a version field is empty.
                If FileRunBefore Is Nothing = False Then
                    If System.IO.File.Exists(FileRunBefore) = True Then
                        _fileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(FileRunBefore)
                        AppName = _fileVersionInfo.ProductName
                        If AppName = "" Then
                            AppName = Name
                        End If
                        AppCompany = _fileVersionInfo.CompanyName
                        If AppCompany = "" Then
                            AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(10404), StringTable.GetValue(10424))
                        End If
                    Else
                        AppName = Name
                        AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(10432), StringTable.GetValue(10452))
                    End If
                Else
                    AppName = Name
                    AppCompany = PrivavioLibrary.PrivavioLang.lang.GetValue(StringTable.GetValue(10432), StringTable.GetValue(10452))
                End If
                GroupDesc = ""
                ' Roots other than HKEY_CURRENT_USER and HKEY_LOCAL_MACHINE leave GroupDesc empty,
                ' so they go through the Else branches of the group tests below.
                Select Case RootKey
                    Case PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                        GroupDesc = StringTable.GetValue(10476)
                    Case PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                        GroupDesc = StringTable.GetValue(10460)
                End Select

                Dim mfolder As String
                mfolder = ""
                ' InStrRev gives the position of the last separator, and Mid takes the text after
                ' it. For "X" & separator & "Y", mfolder becomes "Y". With no separator, InStrRev
                ' returns 0 and Mid starts at 1, so the whole key is used.
                mfolder = Mid(key, InStrRev(key, StringTable.GetValue(10492)) + 1)

                ' Wrapped here so that the folder tests below compare against the wrapped form,
                ' which also goes into the item key.
                mfolder = StringTable.GetValue(10498) & mfolder & StringTable.GetValue(10504)
                StatePrefix = ""
                ' StatePrefix stays empty unless key contains table string 10510. It heads the
                ' item key, so the same value name gets a different key in each state.
                If key.Contains(StringTable.GetValue(10510)) Then
                    StatePrefix = StringTable.GetValue(10550)
                End If

                Dim skipCheck As Boolean
                skipCheck = False
                ' The item is dropped unless _configPath contains the name of its target group
                ' between two table markers. The check uses the names of _groupPrograms,
                ' _groupMachineRun, _groupUserRunOnce and _groupMachineRunOnce, even when 64-bit
                ' mode later places the item in a Group64 group.
                If GroupDesc = StringTable.GetValue(10574) Then

                    If mfolder = StringTable.GetValue(10590) Then
                        If Not _configPath.Contains(StringTable.GetValue(10604) & _groupPrograms.Name & StringTable.GetValue(10610)) Then
                            skipCheck = True
                        End If
                    Else
                        If Not _configPath.Contains(StringTable.GetValue(10616) & _groupMachineRun.Name & StringTable.GetValue(10622)) Then
                            skipCheck = True
                        End If
                    End If
                Else
                    If mfolder = StringTable.GetValue(10628) Then
                        If Not _configPath.Contains(StringTable.GetValue(10642) & _groupUserRunOnce.Name & StringTable.GetValue(10648)) Then
                            skipCheck = True
                        End If
                    Else
                        If Not _configPath.Contains(StringTable.GetValue(10654) & _groupMachineRunOnce.Name & StringTable.GetValue(10660)) Then
                            skipCheck = True
                        End If
                    End If
                End If
                ' The skip path still refreshes the counters and sets IsIdle back to True, without
                ' adding anything.
                If skipCheck = True Then
                    UpdateCounters()
                    IsIdle = True
                Else
                    ' The key is StatePrefix, a table prefix, Name, a separator, GroupDesc,
                    ' mfolder and GlobalCounter. GlobalCounter rises after the add, so repeated
                    ' loads of one value get distinct keys.
                    pnode = ListItems.Items.Add(StatePrefix & StringTable.GetValue(10666) & Name & StringTable.GetValue(10682) & GroupDesc & mfolder & CStr(GlobalCounter), AppName, FileName)
                    pnode.ImageKey = FileName

                    ' The branch for a GroupDesc matching table string 10688 chooses by folder and
                    ' by the current 64-bit mode. The other branch chooses only between
                    ' _groupUserRunOnce and _groupMachineRunOnce.
                    If GroupDesc = StringTable.GetValue(10688) Then
                        If mfolder = StringTable.GetValue(10704) Then
                            If PrivavioLibrary.Privavio64bit.x64BitMode Then
                                pnode.Group = Group64Primary
                            Else
                                pnode.Group = _groupPrograms
                            End If


                        ElseIf PrivavioLibrary.Privavio64bit.x64BitMode Then
                            pnode.Group = Group64Secondary
                        Else
                            pnode.Group = _groupMachineRun
                        End If
                    ElseIf mfolder = StringTable.GetValue(10718) Then
                        pnode.Group = _groupUserRunOnce
                    Else
                        pnode.Group = _groupMachineRunOnce
                    End If
                    pnode.SubItems.Add(Name)
                    pnode.SubItems.Add(AppCompany)
                    pnode.SubItems.Add(CheckRegistry)
                    pnode.Font = _baseFont
                    ' The item is checked only when key lacks table string 10732. Otherwise it
                    ' keeps the ListViewItem default of unchecked.
                    If key.Contains(StringTable.GetValue(10732)) = False Then
                        pnode.Checked = True
                    End If

                    GlobalCounter = GlobalCounter + 1
                    ' Every selected item is deselected before the new one is selected, so after
                    ' an interactive add only the new item is selected and visible.
                    If AddBridgeMode = True Then
                        Dim pitem As ListViewItem
                        For Each pitem In ListItems.SelectedItems
                            pitem.Selected = False
                        Next
                        pnode.EnsureVisible()
                        pnode.Selected = True
                    End If
                    UpdateCounters()
                End If
            Catch ex As Exception
                PrivavioLibrary.PrivavioLog.Handle(ex)
            Finally
            End Try
        End If

    End Sub


End Class
End Namespace
