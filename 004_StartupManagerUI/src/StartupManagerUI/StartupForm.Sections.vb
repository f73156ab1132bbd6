' Fills the startup list for whichever category node is clicked in the tree, and offers two list
' actions: copying selected rows to the clipboard and opening the add-entry dialog. For each
' category, LoadNodeItems calls folder, registry and ini readers that all append to ListItems, its
' image lists and the shared counters. Privavio64bit.x64BitMode decides whether a pass clears the
' list and which readers run, so one click can span two calls. IsIdle is held False while a load
' or the dialog is in progress.
Imports System.Threading
Imports PrivavioLibrary

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form


    ''' <summary>
    ''' Reset to zero only on a pass that starts with x64BitMode False, so one count covers both
    ''' passes of a two-pass load; as a Short it holds at most 32767.
    ''' </summary>
    Private _loadedCount As Short

    ''' <summary>
    ''' Fills the list for the clicked category node. With Use64BitRegistry set it runs twice: first
    ''' with Privavio64bit.x64BitMode False, then again through the recursive call with it True,
    ''' adding to the same list.
    ''' </summary>
    Private Sub LoadNodeItems(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles treeSections.NodeClick
        ' An exception anywhere in here skips the rest of the category's readers but still falls
        ' through to the status refresh, label update and redirection reset after End Try.
        Try


            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Clearing happens only on the first pass, so the second pass appends to the same list
            ' and image lists instead of replacing the first pass's results.
            If Not Privavio64bit.x64BitMode Then
                ListItems.Items.Clear()

                imgStBig.Images.Clear()
                imgStSmall.Images.Clear()

                ' Icon101 is re-added straight after each clear, so both image lists always start
                ' with that image at index 0 before any reader adds icons.
                imgStBig.Images.Add("", My.Resources.Icon101)
                imgStSmall.Images.Add("", My.Resources.Icon101)

                _loadedCount = 0
                _itemCount = 0
            End If


            ' Unlike the other counters, this one restarts on every pass, including the second
            ' pass of a two-pass load.
            _iconCount = 0

            ' Matched by Disable64Redirection(False) after End Try. In a two-pass load the first
            ' call leaves through Exit Sub, so only the recursive call reaches that reset.
            Privavio64bit.Disable64Redirection(True)

            IsIdle = False

            ' Pumps pending window messages so the wait cursor appears before the registry and
            ' folder reads start.
            Application.DoEvents()

            ' Neither button is re-enabled in this method, so both stay disabled after the list is
            ' refilled.
            buttonDelete.Enabled = False
            buttonSave.Enabled = False

            ' Readers guarded by Not x64BitMode run only on the first pass, and unguarded readers
            ' run on both passes. For example, RunKey with Use64BitRegistry True reads 2 folders,
            ' 2 scanned keys, 2 shortcut keys, 4 HKCU keys, 4 HKLM keys and the ini on pass one,
            ' then only the 4 HKLM keys and the ini on pass two. A node name with no matching case
            ' adds nothing.
            Select Case e.Node.Name
                Case "RunKey"
                    ' _configPath records the active category for the readers and later actions.
                    ' It is set again on the second pass to the same value.
                    _configPath = "Run"

                    If Not Privavio64bit.x64BitMode Then ScanFolder(Folders.StartUp & "\*.lnk")

                    If Not Privavio64bit.x64BitMode Then ScanFolder(Folders.CommonStartUp & "\*.lnk")

                    If Not Privavio64bit.x64BitMode Then ScanRegistryKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run")

                    If Not Privavio64bit.x64BitMode Then ScanRegistryKey("Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders")

                    If Not Privavio64bit.x64BitMode Then LoadStartupShortcuts("Software\Microsoft\Windows\CurrentVersion\Run")
                    If Not Privavio64bit.x64BitMode Then LoadStartupShortcuts("Software\Microsoft\Windows\CurrentVersion\RunOnce")

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Run")
                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\RunOnce")
                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\RunServices")
                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\RunServicesOnce")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\Run")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\RunOnce")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\RunServices")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\RunServicesOnce")

                    LoadRegistryStartupItems("c:\windows\wininit.ini")


                    If ListItems.Items.Count <= 0 Then
                    End If

                Case "Monitor"
                    _configPath = "Monitor"

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon\System")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon\Shell")

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows NT\CurrentVersion\Terminal Server\Install\Software\Microsoft\Windows\CurrentVersion\Run")
                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows NT\CurrentVersion\Terminal Server\Install\Software\Microsoft\Windows\CurrentVersion\Run")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows NT\CurrentVersion\Windows\AppInit_DLLs")

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon")
                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows NT\CurrentVersion\Windows\AppInit_DLLs")

                    LoadRegistryStartupItems("c:\windows\wininit.ini")


                Case "CodeInjection"
                    _configPath = "CodeInjection"

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\Control\Session Manager\KnownDlls")

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\Control\Session Manager\SetupExecute")
                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\Control\Session Manager\KnownDlls")

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\Control\Session Manager\BootExecute")

                    LoadRegistryStartupItems("c:\windows\wininit.ini")


                    If ListItems.Items.Count <= 0 Then
                    End If

                Case "Disabled"

                    _configPath = "Disabled"

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Shared Tools\MSConfig\startupfolder")

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Shared Tools\MSConfig\startupreg")

                    LoadRegistryStartupItems("Software\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved")


                    If ListItems.Items.Count <= 0 Then
                    End If

                Case "Winstart"
                    _configPath = "Winstart"

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\UnInstall")

                    If Not Privavio64bit.x64BitMode Then AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\UnInstall")


                    If ListItems.Items.Count <= 0 Then
                    End If

                Case "Shell"

                    _configPath = "Shell"

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows NT\CurrentVersion\Winlogon\System")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\Run")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\Shell")

                    LoadRegistryStartupItems("c:\windows\wininit.ini")


                    If ListItems.Items.Count <= 0 Then
                    End If


                Case "DNS"

                    _configPath = "DNS"

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces")

                    LoadRegistryStartupItems("c:\windows\wininit.ini")


                    If ListItems.Items.Count <= 0 Then
                    End If

                Case "BHO"

                    _configPath = "BHO"

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Internet Explorer\Toolbar")

                    AddRegistryValues(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, "Software\Microsoft\Internet Explorer\Extensions")


                    If ListItems.Items.Count <= 0 Then
                    End If


                Case "APC-Services"

                    _configPath = "APC-Services"

                    ' Every reader in this category sits inside the guard, so a second pass adds
                    ' nothing here.
                    If Not Privavio64bit.x64BitMode Then
                        ScanFolder(Folders.StartUp & "\*.lnk")

                        ScanFolder(Folders.CommonStartUp & "\*.lnk")

                        ScanRegistryKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run")


                        ScanRegistryKey("Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders")

                        LoadStartupShortcuts("Software\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved")
                        LoadStartupShortcuts("Software\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved")
                    End If


                Case "Tasks"

                    _configPath = "Tasks"

                    ' All three Tasks readers are guarded, so like APC-Services this category is
                    ' filled entirely on the first pass.
                    If Not Privavio64bit.x64BitMode Then ScanFolder(Folders.StartUp & "\*.job")

                    If Not Privavio64bit.x64BitMode Then ScanRegistryKey("Software\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tasks")
                    If Not Privavio64bit.x64BitMode Then LoadStartupShortcuts("Software\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tree")


                Case "LimitRam"
                    _configPath = "LimitRam"

                    If Not Privavio64bit.x64BitMode Then ScanFolder(Folders.CommonStartUp & "\*.lnk")

                    If Not Privavio64bit.x64BitMode Then ScanRegistryKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run")

                    If Not Privavio64bit.x64BitMode Then LoadStartupShortcuts("Software\Microsoft\Windows\CurrentVersion\Run")


            End Select

            ' With Use64BitRegistry, the first call sets the flag and recurses. The recursive call
            ' does the second pass, resets the flag, then runs the refresh, label and sort below.
            ' Exit Sub then stops the first call from doing that closing work a second time.
            If Use64BitRegistry = True Then
                If Not Privavio64bit.x64BitMode Then
                    Privavio64bit.x64BitMode = True
                    LoadNodeItems(Me, e)
                    Exit Sub
                Else
                    ' Putting the flag back to False means the next node click starts as a fresh
                    ' first pass that clears the list.
                    Privavio64bit.x64BitMode = False
                End If
            End If
        Catch ex As Exception
            PrivavioLog.Handle(ex)
            ' An error in the second pass ends it here, so the flag is restored here too.
            If Use64BitRegistry = True Then Privavio64bit.x64BitMode = False
        Finally
        End Try

        ' Runs after End Try, so the status is refreshed even when a reader threw and the list
        ' holds only part of the items.
        RefreshStatus()

        IsIdle = True

        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' A second message pump so the restored cursor and status redraw before the label is
        ' updated and the list is sorted.
        Application.DoEvents()

        Privavio64bit.Disable64Redirection(False)


        ' The count includes items from both passes, because the second pass never clears the
        ' list.
        SectionLabels(0).Text = ListItems.Items.Count & " " & PrivavioLang.lang.GetValue("Startup", "ItemsFound")

        ' Sorting runs once, after every reader has appended, so the rows from both passes are
        ' merged into one ascending order.
        ListItems.Sorting = System.Windows.Forms.SortOrder.Ascending
        ListItems.Sort()
    End Sub

    ''' <summary>
    ''' Copies one column of every selected row, one line per row. Column 0 or below uses the item
    ''' text. A higher column reads that subitem, and an index past the row's subitems throws and
    ''' is only logged.
    ''' </summary>
    Private Sub CopySelectedItems(ByVal column As Integer)
        ' Collects the chosen column of the selected rows as newline-separated lines with no
        ' trailing newline. For example, selected rows with texts "A" and "B" and column 0 give
        ' "A", a newline, then "B".
        Dim text As String

        Try
            text = ""
            ' Walks all rows in display order rather than SelectedItems, so the copied lines
            ' follow list order. With nothing selected, the clipboard is left untouched.
            For Each item As ListViewItem In ListItems.Items
                If item.Selected Then
                    If text <> "" Then
                        text &= ControlChars.NewLine
                    End If

                    If column > 0 Then
                        text &= item.SubItems(column).Text
                    Else
                        text &= item.Text
                    End If

                    ' The clipboard is overwritten with the accumulated text after each selected
                    ' row, so after the last selected row it holds every line.
                    My.Computer.Clipboard.SetText(text)
                End If
            Next

        Catch ex As Exception
            PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Opens the add-entry form in add mode, not edit mode, as a modal dialog owned by this form,
    ''' and keeps IsIdle False while the dialog is open.
    ''' </summary>
    Private Sub ShowOptionsDialog()

        Try
            Dim AddForm As New StartupEntries.AddStartupForm()
            AddForm.IsEditMode = False

            IsIdle = False
            ' ShowDialog blocks until the dialog closes, so the lines below run only after the
            ' user has finished with it.
            AddForm.ShowDialog(Me)

            Application.DoEvents()

            ' IsIdle goes back to True when the dialog closes, saved or not.
            IsIdle = True
            ' A form shown with ShowDialog is hidden rather than disposed when it closes, so it is
            ' disposed explicitly here.
            AddForm.Dispose()


        Catch ex As Exception
            PrivavioLog.Handle(ex)
        Finally
        End Try

    End Sub

End Class
End Namespace
