' Lets the user add a startup or shell-menu entry, or edit an existing one. The caller sets the
' public fields, including IsEditMode, before the form loads. On load the form fills the location
' combo with six choices; in edit mode it also calls LoadExistingItem to fill the fields and locks
' the combo. The OK handler writes a REG_SZ value under a shell key for combo indices 2 to 5, or
' for an existing SENDTO_SYSTEM_SHELL_OPTIONS item. Otherwise it creates a .lnk shortcut in a
' startup folder or writes a registry value. In edit mode the old entry is deleted first and its
' ItemId is queued in PendingRemovals.
Imports PrivavioLibrary


Namespace StartupEntries
Friend Class AddStartupForm
    ''' <summary>
    ''' Reset to False on load and on Cancel, and set to True only just before OK closes the form,
    ''' so an exception logged in OK leaves it False.
    ''' </summary>
    Public Saved As Boolean
    Public IsEditMode As Boolean
    ''' <summary>
    ''' Supplied by the caller in edit mode, but derived from the combo in add mode. A kind
    ''' containing "PRIVAVIO_SERV_" marks a registry-backed old entry, and "CREATESHORTCUT" picks
    ''' the registry branch when saving.
    ''' </summary>
    Public StartupKind As String
    Public OriginalStartLocation As String
    Public ItemName As String
    Public RegistryPath As String
    Public RegistryHive As PrivavioRegistry.ERegistryClassConstants
    Public StartupFolder As String
    Public OriginalPath As String
    ''' <summary>
    ''' Keeps the name from before the textbox value overwrites ItemName, so the old file or
    ''' registry value can still be found and deleted.
    ''' </summary>
    Private previousName As String
    Public ItemId As Short
    ''' <summary>
    ''' Only appended to here, once per edited item; reading it is left to whoever opened the form.
    ''' </summary>
    Public PendingRemovals As New List(Of Short)
    Private registry As New PrivavioRegistry
    Private folders As New SpecialFolders
    Private files As New PrivavioFiles

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        Saved = False
        Me.Close()
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Try

            If IsEditMode = False Then
                ' Indices 2 to 5 are the shell targets added in Load (all files, same extension,
                ' folders, drives), and 0 and 1 are the startup folders. For example, index 3
                ' gives SENDTO_SYSTEM_SHELL_OPTIONS and index 1 gives RUN.
                If cmbStart.SelectedIndex >= 2 And cmbStart.SelectedIndex <= 5 Then
                    StartupKind = "SENDTO_SYSTEM_SHELL_OPTIONS"
                Else
                    StartupKind = "RUN"
                End If
            End If
            If StartupKind = "SENDTO_SYSTEM_SHELL_OPTIONS" Then
                If IsEditMode = True Then
                    ' Under "File Types\" the whole subkey for the item is removed from HKLM and
                    ' the path is reset. Elsewhere only the named value is deleted.
                    If RegistryPath.Contains("File Types\") = True Then
                        registry.DeleteKey(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, RegistryPath & "" & ItemName) 'DELETE SUBKEY
                        RegistryPath = "File Types\"
                    Else
                        registry.DeleteValue(RegistryHive, RegistryPath, ItemName)
                    End If
                    ItemName = txtItemName.Text
                    ' The new value goes under the same hive and path, so a rename moves the entry
                    ' instead of copying it.
                    registry.SetRegValue(RegistryHive, RegistryPath, ItemName, txtPathToExe.Text, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                    My.Forms.StartupForm.AddStartupItem(RegistryHive, RegistryPath, ItemName, True)
                    PendingRemovals.Add(ItemId)
                    Saved = True
                    Me.Close()
                Else
                    ' There is no Case Else, because only indices 2 to 5 reach this branch. For
                    ' example, index 2 writes to HKCU under "*\shell\".
                    Select Case cmbStart.SelectedIndex
                        Case 2
                            RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                            RegistryPath = "*\shell\"
                        Case 3
                            RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                            RegistryPath = "Directory\shell\"
                        Case 4
                            RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                            RegistryPath = "Folder\shell\"
                        Case 5
                            RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                            RegistryPath = "Drive\shell\"
                    End Select
                    ItemName = txtItemName.Text
                    registry.SetRegValue(RegistryHive, RegistryPath, ItemName, txtPathToExe.Text, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                    My.Forms.StartupForm.AddStartupItem(RegistryHive, RegistryPath, ItemName, True)
                    Saved = True
                    Me.Close()
                End If
            Else
                ' Only indices 0 and 1 set the folder. Any other index keeps the StartupFolder the
                ' caller supplied.
                Select Case cmbStart.SelectedIndex
                    Case 0
                        StartupFolder = folders.StartUp
                    Case 1
                        StartupFolder = folders.CommonStartUp
                End Select
                previousName = ItemName
                ItemName = txtItemName.Text
                If IsEditMode = True Then
                    ' A non-service old entry is a file named previousName in StartupFolder. A
                    ' service entry lives in the registry and is removed from there.
                    If ItemNameContainsService() = False Then
                        files.RemoveFile(StartupFolder & "\" & previousName, False)
                    Else
                        If RegistryPath.Contains("File Types\") = True Then
                            ' Unlike the shell branch, the key is deleted at RegistryPath itself
                            ' without the item name appended.
                            registry.DeleteKey(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, RegistryPath)
                            RegistryPath = ""
                        Else
                            registry.DeleteValue(RegistryHive, RegistryPath, previousName)
                        End If
                    End If
                    PendingRemovals.Add(ItemId)
                End If

                ' This is a substring test, so "Tool" becomes "Tool.lnk" but a name with ".lnk"
                ' anywhere in it is left as is.
                If Not ItemName.Contains(".lnk") Then
                    ItemName = ItemName & ".lnk"
                End If

                ' Contains returns a Boolean, and comparing it to 0 is true when the kind lacks
                ' "CREATESHORTCUT". So "RUN" and other plain kinds create a shortcut file here.
                If StartupKind.Contains("CREATESHORTCUT") = 0 Then
                    ' The executable path is passed both as the third and the fifth argument, with
                    ' an empty string between them.
                    files.CreateShortcut(ItemName, StartupFolder, txtPathToExe.Text, "", txtPathToExe.Text)
                    ' StartupForm receives the folder with "\Desktop\" appended, together with the
                    ' full path of the new shortcut.
                    My.Forms.StartupForm.AddFileEntry(StartupFolder & "\Desktop\", StartupFolder & "\" & ItemName, True)
                Else
                    registry.SetRegValue(RegistryHive, RegistryPath, ItemName, txtPathToExe.Text, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                    ' The entry is reported using OriginalStartLocation rather than RegistryPath.
                    My.Forms.StartupForm.AddRegistryEntry(RegistryHive, OriginalStartLocation, ItemName)
                End If

                Saved = True
                Me.Close()
            End If
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' A "PRIVAVIO_SERV_" kind means the old entry lives in the registry rather than as a file in the
    ''' startup folder.
    ''' </summary>
    Private Function ItemNameContainsService() As Boolean
        Return StartupKind.Contains("PRIVAVIO_SERV_")
    End Function

    ''' <summary>
    ''' Called from Load in edit mode and relies on StartupKind, ItemName, RegistryPath,
    ''' RegistryHive, OriginalStartLocation and OriginalPath already being set by the caller.
    ''' </summary>
    Public Sub LoadExistingItem()
        Try
            If StartupKind = "SENDTO_SYSTEM_SHELL_OPTIONS" Then
                txtItemName.Text = ItemName
                ' For paths containing "*\shell\", the default value of the item's "command"
                ' subkey is read from HKLM. Other paths read the item's named value from
                ' RegistryHive.
                If InStr(RegistryPath, "*\shell\", CompareMethod.Binary) > 0 Then
                    txtPathToExe.Text = CStr(registry.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, RegistryPath & ItemName & "\command", "", Nothing))
                Else
                    txtPathToExe.Text = CStr(registry.GetRegValue(RegistryHive, RegistryPath, ItemName, Nothing))
                End If
                ' Maps hive and location back to the combo order built in Load. A combination that
                ' matches none of these leaves the combo with no selection.
                If RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE And OriginalStartLocation = "Drive" Then
                    cmbStart.SelectedIndex = 5
                ElseIf RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER And OriginalStartLocation = "File" Then
                    cmbStart.SelectedIndex = 2
                ElseIf RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE And OriginalStartLocation = "Directory" Then
                    cmbStart.SelectedIndex = 3
                ElseIf RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER And OriginalStartLocation = "Folder" Then
                    cmbStart.SelectedIndex = 4
                End If
            Else
                ' "Startup" selects index 1, the common startup folder; any other location selects
                ' index 0.
                If OriginalStartLocation = "Startup" Then
                    cmbStart.SelectedIndex = 1
                Else
                    cmbStart.SelectedIndex = 0
                End If
                txtItemName.Text = ItemName
                ' The path box shows OriginalPath in both branches.
                If StartupKind.Contains("CREATESHORTCUT") > 0 Then
                    txtPathToExe.Text = OriginalPath
                Else
                    txtPathToExe.Text = OriginalPath
                End If

            End If

        Catch ex As Exception
            PrivavioLog.Handle(ex)
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Shared by both browse buttons. It fills the path box and, when adding, proposes a display
    ''' name.
    ''' </summary>
    Private Sub btnSelectFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectFolder.Click, cmdSelectManually.Click
        Try
            Dim fDiag As New PrivavioDialogs
            With fDiag
                .hOwner = Me.Handle.ToInt32
                .InitDir = folders.Windows
                ' The filter offers executables, text files and shortcuts, with the dialog
                ' starting in the Windows folder.
                .Filter_Renamed = "Program files|*.exe|Immediate Message|*.txt|Short Cut|*.lnk"
                .ShowOpen()
                If Not .FileName = "" Then
                    txtPathToExe.Text = (.FileName)

                    ' When adding, the file's product name from its version resource becomes the
                    ' item name. A file without one clears the name instead of keeping stale text.
                    If IsEditMode = False Then
                        Dim MyVersionInfo As FileVersionInfo
                        MyVersionInfo = FileVersionInfo.GetVersionInfo(txtPathToExe.Text)
                        If Not MyVersionInfo.ProductName = "" Then
                            txtItemName.Text = MyVersionInfo.ProductName
                            Dim Autor As String = MyVersionInfo.CompanyName
                        Else
                            txtItemName.Text = ""
                        End If
                    End If

                    ' Selects the name text and focuses the box so the user can type over the
                    ' proposed name.
                    txtItemName.SelectionLength = Len(txtItemName.Text)
                    txtItemName.Focus()
                End If
            End With
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        Finally

        End Try

    End Sub

    Private Sub AddStartupForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            ' Parenting the label to the image lets it draw over the header picture.
            HeaderLabel.Parent = HeaderImage
            PrivavioLang.LoadFontChar(Me, PrivavioLang.currFontChar)
            LabelArray.Item(0).ForeColor = System.Drawing.Color.White

            If IsEditMode = True Then
                ' The title switches between modify and add wording according to IsEditMode.
                LabelArray.Item(0).Text = PrivavioLang.lang.GetValue("AddApplication_Modify", "AddApplication_Modify")
            Else
                LabelArray.Item(0).Text = PrivavioLang.lang.GetValue("AddApplication_Add", "AddApplication_Add")
            End If
            Saved = False
            OKButton.Text = PrivavioLang.lang.GetValue("OkButton", "cOkButton")
            CancelButton_Renamed.Text = PrivavioLang.lang.GetValue("CancelButton", "cCancelButton")
            LabelArray.Item(1).Text = PrivavioLang.lang.GetValue("mnuHot_PathToExe", "mnuHot_PathToExe")
            LabelArray.Item(2).Text = PrivavioLang.lang.GetValue("mnuHot_WhenStart", "mnuHot_WhenStart")
            LabelArray.Item(3).Text = PrivavioLang.lang.GetValue("EditItem_ItemName", "EditItem_ItemName")
            ' The order these six items are added fixes the indices that OKButton_Click and
            ' LoadExistingItem rely on. Reordering them would send entries to the wrong folder or
            ' registry key.
            cmbStart.Items.Add(PrivavioLang.lang.GetValue("frmSendToOptions_Desk", "frmSendToOptions_Desktop"))
            cmbStart.Items.Add(PrivavioLang.lang.GetValue("mnuAll_CommonStartup", "mnuAll_CommonStartup"))
            cmbStart.Items.Add(PrivavioLang.lang.GetValue("FrmAddApplication_AllFiles", "FrmAddApplication_AllFiles"))
            cmbStart.Items.Add(PrivavioLang.lang.GetValue("FrmAddApplication_ALLFi", "FrmAddApplication_AllFilesThatShareTheSameExtension"))
            cmbStart.Items.Add(PrivavioLang.lang.GetValue("FrmAddApplication_AllF", "FrmAddApplication_AllFolders"))
            cmbStart.Items.Add(PrivavioLang.lang.GetValue("FrmAddApplication_DiskDrives", "FrmAddApplication_DiskDrives"))

            ' The combo is filled before LoadExistingItem runs, so the index it selects exists.
            ' Disabling the combo afterwards keeps an edit from changing the entry's target.
            If IsEditMode = True Then
                LoadExistingItem()
                cmbStart.Enabled = False
            Else
                cmbStart.SelectedIndex = 0
                cmbStart.Enabled = True
            End If

        Catch ex As Exception
            PrivavioLog.Handle(ex)
        Finally

        End Try


    End Sub
End Class
End Namespace
