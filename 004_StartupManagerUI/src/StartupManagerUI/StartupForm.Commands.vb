' Handles the startup manager form's toolbar and context-menu commands. One click handler routes
' each button by name to launching, editing, adding, copying, deleting, saving or refreshing
' startup entries. Editing reads the selected row's Name key to work out the registry hive, path
' and startup folder, opens AddStartupForm in edit mode with those values, then removes the rows
' the dialog queued for removal. The IsIdle flag is cleared while editing, so check events raised
' meanwhile are not recorded; once idle, ticking a row sets ReloadPending and tags that row.
Imports PrivavioLibrary
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports StartupEntries

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Signature for a routine that fills a list view from a startup folder path, using one icon
    ''' for plain files and another for links.
    ''' </summary>
    Public Delegate Sub PopulateListViewDelegate(LIVW As PrivavioStartupManager.NewListView, PrivavioStartupFolderPath As String, FullFileIcon As Drawing.Icon, LinkIcon As Drawing.Icon)

    ''' <summary>
    ''' Each toolbar button and its "Con" context-menu twin are wired here, and each Case pairs the
    ''' two names, so either entry point runs the same action.
    ''' </summary>
    Private Sub OnItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        buttonStartApp.Click, buttonAdd.Click, buttonEdit.Click, buttonCopy.Click, buttonCopyAll.Click, buttonCopyDescription.Click,
        buttonCopyName.Click, buttonCopyPublisher.Click, buttonCopyTarget.Click, buttonDelete.Click, buttonSave.Click, buttonRefresh.Click, buttonExit.Click,
        buttonConStartApp.Click, buttonConAdd.Click, buttonConEdit.Click, buttonConCopy.Click, buttonConCopyAll.Click, buttonConCopyDescription.Click,
        buttonConCopyName.Click, buttonConCopyPublisher.Click, buttonConCopyTarget.Click, buttonConDelete.Click, buttonConSave.Click, buttonConRefresh.Click
        Dim btn As ButtonItem
        Dim curLVItem As ListViewItem
        Dim TargetPath As String

        Try

            ' Only ButtonItem senders carry a Name to match, so any other sender returns without
            ' acting.
            If (TypeOf sender Is ButtonItem) = False Then
                Return
            Else
                btn = CType(sender, ButtonItem)

            End If
            ' Matching is by Name string, so a name that matches no Case simply does nothing.
            Select Case btn.Name 'Filled with MenuItem names.

                Case buttonEdit.Name, buttonConEdit.Name
                    EditSelectedItem()


                Case buttonExit.Name
                    ' Ends the whole process at once with exit code 1, without going through the
                    ' form's normal closing.
                    Environment.Exit(1)

                Case buttonStartApp.Name,
                     buttonConStartApp.Name
                    Try
                        ' Only the first selected row is launched, even when several rows are
                        ' selected.
                        If Me.ListItems.SelectedItems.Count > 0 Then
                            ' The True/False pair around Shell brackets the launch only.
                            Privavio64bit.Disable64Redirection(True)

                            Cursor.Current = Cursors.WaitCursor

                            ' Column 3 holds the target, possibly labelled with "Target:", so
                            ' "Target:C:\app.exe /min" becomes "C:\app.exe /min" for Shell.
                            TargetPath = Me.ListItems.SelectedItems(index:=0) _
                                .SubItems(index:=3).Text.Replace("Target:", "")


                            ' With Wait set to False, Shell returns as soon as the process starts,
                            ' so the wait cursor and redirection cover only the launch call.
                            Shell(PathName:=TargetPath, Style:=AppWinStyle.NormalFocus, Wait:=False)

                            Cursor.Current = Cursors.Default
                            Privavio64bit.Disable64Redirection(False)
                        End If
                    Catch ex As Exception
                        ' A failed launch is logged, and the cursor and redirection are restored.
                        Cursor.Current = Cursors.Default
                        Privavio64bit.Disable64Redirection(False)
                        PrivavioLog.Handle(ex)
                    End Try

                Case buttonAdd.Name, buttonConAdd.Name
                    ShowOptionsDialog()

                Case buttonCopyAll.Name, buttonConCopyAll.Name
                    ' Clearing first means the clipboard ends up empty when no rows are selected.
                    My.Computer.Clipboard.Clear()

                    Dim tmpStr As String = ""


                    ' All items are scanned and filtered by Selected, so the copied lines follow
                    ' list order rather than selection order.
                    For Each curLVItem In Me.ListItems.Items

                        If curLVItem.Selected = True Then
                            If tmpStr <> "" Then tmpStr &= ControlChars.NewLine
                            ' Each selected row becomes one tab-separated line of its text and
                            ' subitems 1 to 3, with rows joined by newlines.
                            tmpStr &= curLVItem.Text & vbTab & curLVItem.SubItems(1).Text & vbTab & _
                                curLVItem.SubItems(2).Text & vbTab & curLVItem.SubItems(3).Text
                            ' The clipboard is rewritten after every selected row with the text so
                            ' far, so the last write holds all of them.
                            My.Computer.Clipboard.SetText("" & tmpStr)
                        End If
                    Next

                Case buttonCopyName.Name, buttonConCopyName.Name
                    ' Name, description, publisher and target map to the column indexes 1, 0, 2
                    ' and 3 passed to CopySelectedItems.
                    CopySelectedItems(1)

                Case buttonCopyDescription.Name, buttonConCopyDescription.Name
                    CopySelectedItems(0)

                Case buttonCopyPublisher.Name, buttonConCopyPublisher.Name
                    CopySelectedItems(2)

                Case buttonCopyTarget.Name, buttonConCopyTarget.Name
                    CopySelectedItems(3)

                Case buttonDelete.Name, buttonConDelete.Name
                    RemoveSelectedItems()

                Case buttonSave.Name, buttonConSave.Name
                    ' The toolbar Save button is disabled before ApplyItemChanges runs and is not
                    ' re-enabled in this branch.
                    buttonSave.Enabled = False
                    ApplyItemChanges()

                Case buttonRefresh.Name, buttonConRefresh.Name
                    buttonRefresh.Enabled = False
                    ' Refresh reuses the tree's click handler by passing a single left click on
                    ' the selected section node, so the list reloads that section while the button
                    ' stays disabled.
                    LoadNodeItems(Me, New DevComponents.AdvTree.TreeNodeMouseEventArgs(Me.treeSections.SelectedNode, MouseButtons.Left,
                                                                       1, 0, 0, 0))
                    buttonRefresh.Enabled = True
            End Select

        Catch ex As Exception
            ' An exception in any command is logged and not rethrown, so the form stays open.
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every value is read from the first selected row, so with no selection SelectedItems(0)
    ''' throws and the catch logs it.
    ''' </summary>
    Private Sub EditSelectedItem()

        Try
            ' With IsIdle False, OnItemChecked ignores check changes made while the dialog runs
            ' and rows are removed.
            Me.IsIdle = False

            Dim frmProp As AddStartupForm = New AddStartupForm

            Dim CurApp As String
            CurApp = ""

            frmProp.IsEditMode = True


            ' The 64-bit mode follows the group of the first selected row, and it is switched back
            ' off after the refresh, or after an error.
            If Me.Use64BitRegistry = True Then
                ' The flag is set only when Use64BitRegistry is on, and then only for rows in
                ' either 64-bit group.
                If (Me.ListItems.SelectedItems(0).Group.Name = Group64Primary.Name) Or
                   (Me.ListItems.SelectedItems(0).Group.Name = Group64Secondary.Name) Then
                    Privavio64bit.x64BitMode = True
                Else
                    Privavio64bit.x64BitMode = False
                End If
            End If

            Dim curVal As String = Me.ListItems.SelectedItems(0).Name
            ' The row index is converted to Short, so an index above 32767 throws
            ' OverflowException, which the catch logs.
            frmProp.ItemId = CShort(Me.ListItems.SelectedItems(0).Index)


            ' Names containing "HKLM_Run" are edited as registry Run entries, and all others are
            ' edited as startup-folder entries.
            If curVal.Contains("HKLM_Run") Then
                frmProp.StartupKind = "HKLM"
                ' The item name is the text between the first underscore and the next colon; with
                ' no colon, IndexOf gives -1 and Substring throws.
                CurApp = curVal.Substring(curVal.IndexOf("_") + 1)
                CurApp = CurApp.Substring(0, CurApp.IndexOf(":"))
                frmProp.ItemName = CurApp
                Dim hklm As PrivavioRegistry.ERegistryClassConstants = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE

                ' An HKLM Run entry lives under HKEY_LOCAL_MACHINE with either spelling of the
                ' 32-bit node, or with none.
                If curVal.Contains("WOW6432Node") Then
                    hklm = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                ElseIf curVal.Contains("Wow6432Node") Then
                    hklm = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                End If
                ' Every path through the checks above leaves the hive at HKEY_LOCAL_MACHINE.
                frmProp.RegistryHive = hklm

                ' "x64" or "x86" selects the Run key under RegKeyX64 or RegKeyX86 and records that
                ' location, while a name that also holds "Perms" gets RunOnce and an empty
                ' location; if none match, RegistryPath is left unset.
                If curVal.Contains("x64") And Not curVal.Contains("Perms") Then
                    frmProp.RegistryPath = RegKeyX64 & "Run"
                    frmProp.OriginalStartLocation = "x64"
                ElseIf curVal.Contains("x86") And Not curVal.Contains("Perms") Then
                    frmProp.RegistryPath = RegKeyX86 & "Run"
                    frmProp.OriginalStartLocation = "x86"
                ElseIf curVal.Contains("x64") And curVal.Contains("Perms") Then
                    If curVal.Contains("") Then
                        frmProp.RegistryPath = RegKeyX64 & "RunOnce"
                    Else
                        frmProp.RegistryPath = ""
                    End If
                    frmProp.OriginalStartLocation = ""
                ElseIf curVal.Contains("x86") And curVal.Contains("Perms") Then
                    frmProp.RegistryPath = RegKeyX86 & "RunOnce"
                    frmProp.OriginalStartLocation = ""
                End If
                ' ShowDialog blocks until the edit dialog closes, so the removals below see its
                ' final PendingRemovals.
                frmProp.ShowDialog(Me)

                If frmProp.PendingRemovals.Count > 0 Then
                    For Each itm As Short In frmProp.PendingRemovals
                        Me.ListItems.Items.RemoveAt(itm)
                    Next
                End If

                ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
                frmProp.Dispose()
                frmProp = Nothing
            Else

                ' "(HKCU)" in the name marks a per-user startup entry, and any other name is
                ' treated as the common kind.
                If curVal.Contains("(HKCU)") Then
                    frmProp.StartupKind = CommonConstants.COMMON_CONSTANT_PLAIN_HKCU

                Else
                    frmProp.StartupKind = CommonConstants.COMMON_CONSTANT_EXPAND_HKLM
                End If
                CurApp = curVal.Substring(curVal.IndexOf("_") + 1)
                CurApp = CurApp.Substring(0, CurApp.IndexOf(CommonConstants.COMMON_CONSTANT_COLON_PREFIX))
                ' Backup entries record the startup ident plus "Backup" as their origin and always
                ' use the common startup folder, while the hive and path are set only for the
                ' per-user kind.
                If curVal.Contains("Backup") Then
                    frmProp.OriginalStartLocation = CommonConstants.COMMON_CONSTANT_STARTUP_IDENT & "Backup"
                    If frmProp.StartupKind = CommonConstants.COMMON_CONSTANT_PLAIN_HKCU Then
                        frmProp.RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                        If curVal.Contains(CommonConstants.COMMON_CONSTANT_STARTUP_IDENT) Then
                            ' Swaps the common prefix for the user prefix in the common startup
                            ' folder path with a case-sensitive match, then appends the ident,
                            ' "Backup", a backslash, the item name and ".lnk".
                            frmProp.RegistryPath = "" & Replace(Folders.CommonStartUp, CommonConstants.COMMON_CONSTANT_COMMON_PREFIX, CommonConstants.COMMON_CONSTANT_USER_PREFIX, , , CompareMethod.Binary) &
                                                      CommonConstants.COMMON_CONSTANT_STARTUP_IDENT & "Backup" &
                                                      CommonConstants.COMMON_CONSTANT_PLAIN_BACKSLASH & CurApp &
                                                      ".lnk"
                        Else
                            frmProp.RegistryPath = CommonConstants.COMMON_CONSTANT_PATH_STARTUP
                        End If
                    End If
                    frmProp.StartupFolder = Folders.CommonStartUp & CommonConstants.COMMON_CONSTANT_PLAIN_BACKSLASH
                Else
                    frmProp.OriginalStartLocation = CommonConstants.COMMON_CONSTANT_STARTUP_IDENT
                    ' Non-backup per-user entries use HKEY_CURRENT_USER, with the shortcut path
                    ' built from Folders.StartUp using the same prefix swap.
                    If frmProp.StartupKind = CommonConstants.COMMON_CONSTANT_PLAIN_HKCU Then
                        frmProp.RegistryHive = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                        If curVal.Contains(CommonConstants.COMMON_CONSTANT_COMMON_PREFIX) Then
                            frmProp.RegistryPath = "" & Replace(Folders.StartUp, CommonConstants.COMMON_CONSTANT_COMMON_PREFIX, CommonConstants.COMMON_CONSTANT_USER_PREFIX, , , CompareMethod.Binary) &
                                                      CommonConstants.COMMON_CONSTANT_STARTUP_IDENT & CommonConstants.COMMON_CONSTANT_PLAIN_BACKSLASH & CurApp &
                                                      ".lnk"
                        Else
                            frmProp.RegistryPath = CommonConstants.COMMON_CONSTANT_PATH_STARTUP
                        End If
                    End If
                    frmProp.StartupFolder = Folders.StartUp & CommonConstants.COMMON_CONSTANT_PLAIN_BACKSLASH
                End If


                frmProp.ItemName = CurApp

                ' OriginalPath keeps the raw column-3 text, including any "Target:" label that the
                ' launch command strips.
                frmProp.OriginalPath = Me.ListItems.SelectedItems(0).SubItems(3).Text
                frmProp.ShowDialog(Me)
                If frmProp.PendingRemovals.Count > 0 Then
                    For Each itm As Short In frmProp.PendingRemovals
                        Me.ListItems.Items.RemoveAt(itm)
                    Next
                End If


                frmProp.Dispose()
                frmProp = Nothing

            End If

            ' Status is refreshed and idle restored after either branch, so later check events are
            ' recorded again.
            RefreshStatus()
            Me.IsIdle = True

            ' Resetting x64BitMode means the next edit starts with the flag off unless its row is
            ' in a 64-bit group.
            If Me.Use64BitRegistry Then
                If Privavio64bit.x64BitMode Then Privavio64bit.x64BitMode = False
            End If

        Catch ex As Exception
            PrivavioLog.Handle(ex)
            Me.IsIdle = True
            ' The error path also clears the 64-bit flag, so a failed edit cannot leave it set.
            If Me.Use64BitRegistry Then Privavio64bit.x64BitMode = False

        End Try
    End Sub

    Private Sub OnItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles ListItems.ItemChecked
        Try
            ' Only checks made while idle count as edits; checks raised during loading or editing
            ' leave the row untouched.
            If Me.IsIdle = True Then
                Me.ReloadPending = True
                ' The "$1" Tag marks this row as changed by the user.
                e.Item.Tag = "$1"
            End If
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try

    End Sub

End Class
End Namespace
