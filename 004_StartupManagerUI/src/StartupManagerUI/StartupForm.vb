' Lets the user remove or switch on and off startup entries listed in ListItems, where each entry
' is a registry value or key or a file in a startup folder. Each item's Name holds marker
' substrings (from StringTable) that choose the hive, key path and kind of entry, plus the entry
' name between two markers. RemoveSelectedItems deletes the selected entries and then drops them
' from the list. ApplyItemChanges acts on items whose Tag has been set: it disables or re-enables
' them and edits Name to match the new state. Both methods set Privavio64bit.x64BitMode from each
' item's group before touching the registry, and both clear IsIdle while they work.
Option Explicit On

Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports PrivavioLibrary
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports ResourceHelper

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "Private Declerations"

#End Region

#Region "Events"
    ''' <summary>
    ''' Deletes the entry behind each selected item after a confirmation prompt, then removes those
    ''' rows from the list and refreshes the status display.
    ''' </summary>
    Private Sub RemoveSelectedItems()
        ' When StringTable flag 28 is set, nothing is deleted and IsIdle is not touched, because
        ' this return comes before the Try.
        If StringTable.GetFlag(28) Then
            Return
        End If
        Try
            ' Names are collected before any deletion so that rows can be removed by key after the
            ' deletion loop, without changing SelectedItems while it is being enumerated.
            Dim selectedNames As New List(Of String)
            Me.IsIdle = False
            For Each selectedItem As ListViewItem In Me.ListItems.SelectedItems
                selectedNames.Add(selectedItem.Name)
            Next
            Dim itemName As String = ""
            Dim keyPath As String = ""
            Dim entryName As String = ""
            Dim folderKey As String = ""
            Dim rootKey As PrivavioRegistry.ERegistryClassConstants
            ' Answering No skips all work, but the Finally block still sets IsIdle back to True.
            If MsgBox(PrivavioLang.lang.GetValue(StringTable.GetString(5328), StringTable.GetString(5362)), MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Me.IsIdle = False
                For Each item As ListViewItem In Me.ListItems.SelectedItems
                    ' Items in either 64-bit group are handled with the 64-bit registry view and
                    ' all others with the default view, so a mixed selection switches the view
                    ' from item to item.
                    If item.Group.Name = Me.Group64Primary.Name Or item.Group.Name = Me.Group64Secondary.Name Then
                        Privavio64bit.x64BitMode = True
                    Else
                        Privavio64bit.x64BitMode = False
                    End If
                    itemName = item.Name
                    ' entryName is the text between the two markers. If the first marker is
                    ' missing, IndexOf gives -1, so it starts at index 0. If the second is missing,
                    ' Substring throws and the remaining items are skipped.
                    entryName = itemName.Substring(itemName.IndexOf(StringTable.GetString(5368)) + 1)
                    entryName = entryName.Substring(0, entryName.IndexOf(StringTable.GetString(5374)))
                    ' This branch covers registry-based items. keyPath and rootKey are declared
                    ' outside the loop, so if no marker pair matches here, they keep the previous
                    ' item's values.
                    If itemName.Contains(StringTable.GetString(5380)) Then
                        If itemName.Contains(StringTable.GetString(5394)) And Not itemName.Contains(StringTable.GetString(5408)) Then
                            keyPath = StringTable.GetString(5432)
                        ElseIf itemName.Contains(StringTable.GetString(5526)) And Not itemName.Contains(StringTable.GetString(5548)) Then
                            keyPath = StringTable.GetString(5572)
                        ElseIf itemName.Contains(StringTable.GetString(5674)) And itemName.Contains(StringTable.GetString(5688)) Then
                            If itemName.Contains(StringTable.GetString(5712)) Then
                                keyPath = StringTable.GetString(5736)
                            Else
                                keyPath = StringTable.GetString(5842)
                            End If
                        ElseIf itemName.Contains(StringTable.GetString(5908)) And itemName.Contains(StringTable.GetString(5930)) Then
                            keyPath = StringTable.GetString(5954)
                        End If
                        ' Records whether the 64-bit view was off for this item so it can be
                        ' switched back after the forced 64-bit key deletion below.
                        Dim was32BitMode As Boolean
                        If itemName.Contains(StringTable.GetString(6028)) Then
                            rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                        ElseIf itemName.Contains(StringTable.GetString(6044)) Then
                            rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                        End If
                        If itemName.Contains(StringTable.GetString(6060)) Then
                            was32BitMode = Not Privavio64bit.x64BitMode
                            ' With Use64BitRegistry set, the key deletion always runs in the
                            ' 64-bit view, even for items from a 32-bit group.
                            If Use64BitRegistry Then
                                If Not Privavio64bit.x64BitMode Then
                                    Privavio64bit.x64BitMode = True
                                End If
                            End If
                            ' This branch removes a whole key under HKEY_LOCAL_MACHINE, whatever
                            ' hive rootKey holds, with entryName appended to keyPath.
                            Me.Registry.DeleteKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, keyPath & StringTable.GetString(6084) & entryName)
                            ' Turns the view back off only if this method turned it on above. The
                            ' item's own group setting is then restored for the remaining steps.
                            If Use64BitRegistry Then
                                If was32BitMode Then
                                    If Privavio64bit.x64BitMode Then
                                        Privavio64bit.x64BitMode = False
                                    End If
                                End If
                            End If
                        Else
                            ' Only the value named entryName is removed here; the key itself stays.
                            Me.Registry.DeleteValue(rootKey, keyPath, entryName)
                        End If
                    ElseIf itemName.Contains(StringTable.GetString(6090)) Then
                        ' These items are tied to a startup folder. rootKey comes from the hive
                        ' marker, and folderKey is built only when the second marker is present;
                        ' otherwise folderKey keeps whatever it held before.
                        If itemName.Contains(StringTable.GetString(6114)) Then
                            rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                            If itemName.Contains(StringTable.GetString(6128)) Then
                                ' The folder path has one substring replaced by another before it
                                ' is embedded between fixed strings and entryName, which turns the
                                ' path into part of a key name.
                                folderKey = StringTable.GetString(6152) & Me.Folders.CommonStartUp.Replace(StringTable.GetString(6266), StringTable.GetString(6272)) & StringTable.GetString(6278) & entryName & StringTable.GetString(6284)
                            End If
                        ElseIf itemName.Contains(StringTable.GetString(6296)) Then
                            rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                            If itemName.Contains(StringTable.GetString(6308)) Then
                                folderKey = StringTable.GetString(6332) & Me.Folders.StartUp.Replace(StringTable.GetString(6446), StringTable.GetString(6452)) & StringTable.GetString(6458) & entryName & StringTable.GetString(6464)
                            End If
                        End If
                        If itemName.Contains(StringTable.GetString(6476)) Then
                            ' folderKey is always removed from HKEY_LOCAL_MACHINE, even when rootKey
                            ' was set to HKEY_CURRENT_USER above.
                            Me.Registry.DeleteKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, folderKey)
                        Else
                            ' Without the key marker, only the value named entryName under a fixed
                            ' key path in rootKey is deleted.
                            Me.Registry.DeleteValue(rootKey, StringTable.GetString(6500), entryName)
                        End If
                    ElseIf itemName.Contains(StringTable.GetString(6586)) Then
                        ' The file path is the startup folder with entryName appended, so it must
                        ' be the file name as stored in the item's Name.
                        Me.FileManager.RemoveFile(Me.Folders.CommonStartUp & StringTable.GetString(6600) & entryName, False)
                    ElseIf itemName.Contains(StringTable.GetString(6606)) Then
                        Me.FileManager.RemoveFile(Me.Folders.StartUp & StringTable.GetString(6618) & entryName, False)
                    End If
                Next
                ' Runs only after every deletion has succeeded. If an exception is thrown partway
                ' through, the entries already deleted stay deleted, but every selected row stays
                ' in the list.
                For Each selectedName As String In selectedNames
                    Me.ListItems.Items.Remove(Me.ListItems.Items.Item(selectedName))
                Next
                ' Refreshes the status display only after the rows are gone, so it reflects the
                ' reduced list.
                Me.RefreshStatus()
            End If
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the caller gets no sign of a partial
            ' removal.
            PrivavioLog.Handle(ex)
        Finally
            ' However the pass ends (No at the prompt, done, or an error), the form is idle again
            ' and the 64-bit view set for the last item is switched back off.
            Me.IsIdle = True
            If Use64BitRegistry Then Privavio64bit.x64BitMode = False
        End Try
    End Sub

    ''' <summary>
    ''' Applies pending check-state changes: an unchecked item is disabled and a checked item is
    ''' re-enabled. Registry entries and startup-folder files each have their own helper for each
    ''' direction.
    ''' </summary>
    Private Sub ApplyItemChanges()
        ' With StringTable flag 32 clear, the method does nothing at all.
        If StringTable.GetFlag(32) Then
            Try
                Me.IsIdle = False
                Dim keyPath As String = ""
                Dim entryName As String = ""
                Dim hideGroup As String = ""
                Dim targetPath As String = ""
                Dim rootKey As PrivavioRegistry.ERegistryClassConstants
                For Each item As ListViewItem In Me.ListItems.Items
                    ' A non-Nothing Tag marks a changed item; rows without a Tag are skipped.
                    If item.Tag Is Nothing Then
                        Continue For
                    End If
                    ' Tag is cleared before the work is done. If this item throws, its pending
                    ' mark is already gone, while the items after it keep theirs because the loop
                    ' ends.
                    item.Tag = Nothing
                    If item.Group.Name = Me.Group64Primary.Name Or item.Group.Name = Me.Group64Secondary.Name Then
                        Privavio64bit.x64BitMode = True
                    Else
                        Privavio64bit.x64BitMode = False
                    End If
                    If Not item.Checked Then
                        Dim itemName As String = item.Name
                        If itemName.Contains(StringTable.GetString(6624)) Then
                            ' An item whose name already carries this marker is not disabled
                            ' again.
                            If Not itemName.Contains(StringTable.GetString(6638)) Then
                                entryName = itemName.Substring(itemName.IndexOf(StringTable.GetString(6662)) + 1)
                                entryName = entryName.Substring(0, entryName.IndexOf(StringTable.GetString(6668)))
                                If itemName.Contains(StringTable.GetString(6674)) Then
                                    rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                                ElseIf itemName.Contains(StringTable.GetString(6690)) Then
                                    rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                                End If
                                If itemName.Contains(StringTable.GetString(6706)) Then
                                    keyPath = StringTable.GetString(6720)
                                ElseIf itemName.Contains(StringTable.GetString(6814)) Then
                                    keyPath = StringTable.GetString(6836)
                                End If
                                Me.DisableRegistryEntry(rootKey, keyPath, entryName)
                                ' Appends a marker to Name so that later passes and
                                ' RemoveSelectedItems treat the item as being in its disabled
                                ' state.
                                item.Name = item.Name & StringTable.GetString(6938)
                            End If
                        ElseIf Not itemName.Contains(StringTable.GetString(6962)) Then
                            entryName = itemName.Substring(itemName.IndexOf(StringTable.GetString(6986)) + 1)
                            entryName = entryName.Substring(0, entryName.IndexOf(StringTable.GetString(6992)))
                            If itemName.Contains(StringTable.GetString(6998)) Then
                                keyPath = StringTable.GetString(7012)
                            Else
                                keyPath = StringTable.GetString(7026)
                            End If
                            ' The fourth column supplies the target path. An item with fewer than
                            ' four subitems throws here and ends the pass.
                            targetPath = item.SubItems(3).Text
                            ' The category keyPath decides whether entryName is joined to the
                            ' common or the per-user startup folder before it is passed on.
                            If keyPath = StringTable.GetString(7038) Then
                                ' The category keyPath decides which startup folder the file name
                                ' entryName is joined to.
                                entryName = Me.Folders.CommonStartUp & StringTable.GetString(7052) & entryName
                            Else
                                entryName = Me.Folders.StartUp & StringTable.GetString(7058) & entryName
                            End If
                            Me.RegisterFileEntry(entryName, keyPath, targetPath)
                            item.Name = item.Name & StringTable.GetString(7064)
                        End If
                    Else
                        Dim itemName As String = item.Name
                        If itemName.Contains(StringTable.GetString(7088)) Then
                            ' Only registry items that carry this marker are re-enabled. hideGroup
                            ' names the location that MoveRegistryValue moves the value from or
                            ' to, and it is picked per key path.
                            If itemName.Contains(StringTable.GetString(7102)) Then
                                entryName = itemName.Substring(itemName.IndexOf(StringTable.GetString(7126)) + 1)
                                entryName = entryName.Substring(0, entryName.IndexOf(StringTable.GetString(7132)))
                                If itemName.Contains(StringTable.GetString(7138)) Then
                                    rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                                ElseIf itemName.Contains(StringTable.GetString(7154)) Then
                                    rootKey = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                                End If
                                If itemName.Contains(StringTable.GetString(7170)) Then
                                    keyPath = StringTable.GetString(7184)
                                    If itemName.Contains(StringTable.GetString(7278)) Then
                                        hideGroup = StringTable.GetString(7302)
                                    Else
                                        hideGroup = StringTable.GetString(7408)
                                    End If
                                ElseIf itemName.Contains(StringTable.GetString(7474)) Then
                                    keyPath = StringTable.GetString(7496)
                                    hideGroup = StringTable.GetString(7598)
                                End If
                                Me.MoveRegistryValue(rootKey, keyPath, hideGroup, entryName)
                                ' VB Replace removes every occurrence of the marker text from
                                ' Name, not just a trailing one.
                                item.Name = Replace(item.Name, StringTable.GetString(7672), "")
                            End If
                        ElseIf itemName.Contains(StringTable.GetString(7696)) Then
                            entryName = itemName.Substring(itemName.IndexOf(StringTable.GetString(7720)) + 1)
                            entryName = entryName.Substring(0, entryName.IndexOf(StringTable.GetString(7726)))
                            If itemName.Contains(StringTable.GetString(7732)) Then
                                keyPath = StringTable.GetString(7746)
                            Else
                                keyPath = StringTable.GetString(7760)
                            End If
                            targetPath = item.SubItems(3).Text
                            ' The folder is chosen the same way as in the disable branch, with the
                            ' full path then passed to ConvertToShortcut.
                            If keyPath = StringTable.GetString(7772) Then
                                entryName = Me.Folders.CommonStartUp & StringTable.GetString(7786) & entryName
                            Else
                                entryName = Me.Folders.StartUp & StringTable.GetString(7792) & entryName
                            End If
                            Me.ConvertToShortcut(entryName, keyPath, targetPath)
                            item.Name = Replace(item.Name, StringTable.GetString(7798), "")
                        End If
                    End If
                Next
                ' These resets run only when every item succeeds. On an exception the Catch only
                ' logs, and IsIdle and the 64-bit view keep their last values.
                If Me.Use64BitRegistry Then
                    If Privavio64bit.x64BitMode Then
                        Privavio64bit.x64BitMode = False
                    End If
                End If
                ' Clears the pending-reload flag once every tagged item has been processed.
                Me.ReloadPending = False
                Me.IsIdle = True
            Catch ex As Exception
                PrivavioLog.Handle(ex)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Saves the form's state through PrivavioFormStyles each time the form starts closing,
    ''' whatever the reason for closing.
    ''' </summary>
    Private Sub HandleFormClosing(ByVal e As Object, ByVal m As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        PrivavioFormStyles.SaveFormState(Me)
    End Sub
#End Region
End Class
End Namespace
