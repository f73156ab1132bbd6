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
    ''' Deletes each selected startup entry from the registry or a startup folder after the user
    ''' confirms. The parts of the entry to act on are read back from the item's Name.
    ''' </summary>
    Private Sub RemoveSelectedItems()
        If StringTable.GetFlag(28) Then
            Return
        End If
        Try
            ' The names are gathered before anything is removed, so the list is changed only after
            ' the loop over SelectedItems has finished.
            Dim h As New List(Of String)
            Me.IsIdle = False
            For Each v As ListViewItem In Me.ListItems.SelectedItems
                h.Add(v.Name)
            Next
            Dim i As String = ""
            Dim j As String = ""
            Dim k As String = ""
            Dim l As String = ""
            Dim s As PrivavioRegistry.ERegistryClassConstants
            If MsgBox(PrivavioLang.lang.GetValue(StringTable.GetString(5328), StringTable.GetString(5362)), MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Me.IsIdle = False
                For Each r As ListViewItem In Me.ListItems.SelectedItems
                    ' The 64-bit view is set again for every item from its group, because the flag
                    ' is shared and would otherwise carry over from the previous item. Or
                    ' evaluates both sides, so an item with no group throws here, and the Catch
                    ' ends the whole pass.
                    If r.Group.Name = Me.Group64Primary.Name Or r.Group.Name = Me.Group64Secondary.Name Then
                        Privavio64bit.x64BitMode = True
                    Else
                        Privavio64bit.x64BitMode = False
                    End If
                    i = r.Name
                    ' k is the text between the two markers. If the first marker is missing,
                    ' IndexOf gives -1, so k starts at index 0. If the second is missing,
                    ' Substring throws and the remaining items are skipped.
                    k = i.Substring(i.IndexOf(StringTable.GetString(5368)) + 1)
                    k = k.Substring(0, k.IndexOf(StringTable.GetString(5374)))
                    If i.Contains(StringTable.GetString(5380)) Then
                        If i.Contains(StringTable.GetString(5394)) And Not i.Contains(StringTable.GetString(5408)) Then
                            j = StringTable.GetString(5432)
                        ElseIf i.Contains(StringTable.GetString(5526)) And Not i.Contains(StringTable.GetString(5548)) Then
                            j = StringTable.GetString(5572)
                        ElseIf i.Contains(StringTable.GetString(5674)) And i.Contains(StringTable.GetString(5688)) Then
                            If i.Contains(StringTable.GetString(5712)) Then
                                j = StringTable.GetString(5736)
                            Else
                                j = StringTable.GetString(5842)
                            End If
                        ElseIf i.Contains(StringTable.GetString(5908)) And i.Contains(StringTable.GetString(5930)) Then
                            j = StringTable.GetString(5954)
                        End If
                        Dim u As Boolean
                        If i.Contains(StringTable.GetString(6028)) Then
                            s = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                        ElseIf i.Contains(StringTable.GetString(6044)) Then
                            s = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                        End If
                        If i.Contains(StringTable.GetString(6060)) Then
                            u = Not Privavio64bit.x64BitMode
                            If Use64BitRegistry Then
                                If Not Privavio64bit.x64BitMode Then
                                    Privavio64bit.x64BitMode = True
                                End If
                            End If
                            ' This branch removes a whole key under HKEY_LOCAL_MACHINE, whatever
                            ' hive s holds, with k appended to the path j.
                            Me.Registry.DeleteKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, j & StringTable.GetString(6084) & k)
                            If Use64BitRegistry Then
                                If u Then
                                    If Privavio64bit.x64BitMode Then
                                        Privavio64bit.x64BitMode = False
                                    End If
                                End If
                            End If
                        Else
                            ' Only the value named k is removed here; the key j itself stays.
                            Me.Registry.DeleteValue(s, j, k)
                        End If
                    ElseIf i.Contains(StringTable.GetString(6090)) Then
                        If i.Contains(StringTable.GetString(6114)) Then
                            s = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                            If i.Contains(StringTable.GetString(6128)) Then
                                l = StringTable.GetString(6152) & Me.Folders.CommonStartUp.Replace(StringTable.GetString(6266), StringTable.GetString(6272)) & StringTable.GetString(6278) & k & StringTable.GetString(6284)
                            End If
                        ElseIf i.Contains(StringTable.GetString(6296)) Then
                            s = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                            If i.Contains(StringTable.GetString(6308)) Then
                                l = StringTable.GetString(6332) & Me.Folders.StartUp.Replace(StringTable.GetString(6446), StringTable.GetString(6452)) & StringTable.GetString(6458) & k & StringTable.GetString(6464)
                            End If
                        End If
                        If i.Contains(StringTable.GetString(6476)) Then
                            ' The key in l is always removed from HKEY_LOCAL_MACHINE, even when s
                            ' was set to HKEY_CURRENT_USER above.
                            Me.Registry.DeleteKeys(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, l)
                        Else
                            Me.Registry.DeleteValue(s, StringTable.GetString(6500), k)
                        End If
                    ElseIf i.Contains(StringTable.GetString(6586)) Then
                        ' The file path is the startup folder with k appended, so k must be the
                        ' file name as stored in the item's Name.
                        Me.FileManager.RemoveFile(Me.Folders.CommonStartUp & StringTable.GetString(6600) & k, False)
                    ElseIf i.Contains(StringTable.GetString(6606)) Then
                        Me.FileManager.RemoveFile(Me.Folders.StartUp & StringTable.GetString(6618) & k, False)
                    End If
                Next
                ' Items are removed by their Name key, so that key must still match the name
                ' gathered before the loop.
                For Each r As String In h
                    Me.ListItems.Items.Remove(Me.ListItems.Items.Item(r))
                Next
                Me.RefreshStatus()
            End If
        Catch t As Exception
            PrivavioLog.Handle(t)
        Finally
            ' However the pass ends (No at the prompt, done, or an error), the form is idle again
            ' and the 64-bit view set for the last item is switched back off.
            Me.IsIdle = True
            If Use64BitRegistry Then Privavio64bit.x64BitMode = False
        End Try
    End Sub

    ''' <summary>
    ''' Applies pending check-box changes. Unchecked items are disabled and checked items are
    ''' re-enabled. A non-Nothing Tag marks an item as changed.
    ''' </summary>
    Private Sub ApplyItemChanges()
        If StringTable.GetFlag(32) Then
            Try
                Me.IsIdle = False
                Dim j As String = ""
                Dim k As String = ""
                Dim l As String = ""
                Dim m As String = ""
                Dim s As PrivavioRegistry.ERegistryClassConstants
                For Each u As ListViewItem In Me.ListItems.Items
                    If u.Tag Is Nothing Then
                        Continue For
                    End If
                    ' Tag is cleared before the change is applied, so each item is handled once
                    ' per pass even if a later step throws.
                    u.Tag = Nothing
                    If u.Group.Name = Me.Group64Primary.Name Or u.Group.Name = Me.Group64Secondary.Name Then
                        Privavio64bit.x64BitMode = True
                    Else
                        Privavio64bit.x64BitMode = False
                    End If
                    If Not u.Checked Then
                        Dim r As String = u.Name
                        If r.Contains(StringTable.GetString(6624)) Then
                            ' The suffix appended below marks an item as already disabled. Testing
                            ' for it here keeps a second pass from disabling it twice.
                            If Not r.Contains(StringTable.GetString(6638)) Then
                                k = r.Substring(r.IndexOf(StringTable.GetString(6662)) + 1)
                                k = k.Substring(0, k.IndexOf(StringTable.GetString(6668)))
                                If r.Contains(StringTable.GetString(6674)) Then
                                    s = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                                ElseIf r.Contains(StringTable.GetString(6690)) Then
                                    s = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                                End If
                                If r.Contains(StringTable.GetString(6706)) Then
                                    j = StringTable.GetString(6720)
                                ElseIf r.Contains(StringTable.GetString(6814)) Then
                                    j = StringTable.GetString(6836)
                                End If
                                Me.DisableRegistryEntry(s, j, k)
                                ' The Name is kept in step with the item's state, so later
                                ' Contains tests send the item down the right branch.
                                u.Name = u.Name & StringTable.GetString(6938)
                            End If
                        ElseIf Not r.Contains(StringTable.GetString(6962)) Then
                            k = r.Substring(r.IndexOf(StringTable.GetString(6986)) + 1)
                            k = k.Substring(0, k.IndexOf(StringTable.GetString(6992)))
                            If r.Contains(StringTable.GetString(6998)) Then
                                j = StringTable.GetString(7012)
                            Else
                                j = StringTable.GetString(7026)
                            End If
                            ' SubItems(3) must exist. An item with fewer than four sub-items
                            ' throws, and the rest of the pass is skipped.
                            m = u.SubItems(3).Text
                            If j = StringTable.GetString(7038) Then
                                ' The category j decides which startup folder the file name k is
                                ' joined to.
                                k = Me.Folders.CommonStartUp & StringTable.GetString(7052) & k
                            Else
                                k = Me.Folders.StartUp & StringTable.GetString(7058) & k
                            End If
                            Me.RegisterFileEntry(k, j, m)
                            u.Name = u.Name & StringTable.GetString(7064)
                        End If
                    Else
                        Dim r As String = u.Name
                        If r.Contains(StringTable.GetString(7088)) Then
                            If r.Contains(StringTable.GetString(7102)) Then
                                k = r.Substring(r.IndexOf(StringTable.GetString(7126)) + 1)
                                k = k.Substring(0, k.IndexOf(StringTable.GetString(7132)))
                                If r.Contains(StringTable.GetString(7138)) Then
                                    s = PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE
                                ElseIf r.Contains(StringTable.GetString(7154)) Then
                                    s = PrivavioRegistry.ERegistryClassConstants.HKEY_CURRENT_USER
                                End If
                                If r.Contains(StringTable.GetString(7170)) Then
                                    j = StringTable.GetString(7184)
                                    If r.Contains(StringTable.GetString(7278)) Then
                                        l = StringTable.GetString(7302)
                                    Else
                                        l = StringTable.GetString(7408)
                                    End If
                                ElseIf r.Contains(StringTable.GetString(7474)) Then
                                    j = StringTable.GetString(7496)
                                    l = StringTable.GetString(7598)
                                End If
                                Me.MoveRegistryValue(s, j, l, k)
                                ' The disabled marker is removed from the Name, which undoes the
                                ' suffix added when the item was disabled.
                                u.Name = Replace(u.Name, StringTable.GetString(7672), "")
                            End If
                        ElseIf r.Contains(StringTable.GetString(7696)) Then
                            k = r.Substring(r.IndexOf(StringTable.GetString(7720)) + 1)
                            k = k.Substring(0, k.IndexOf(StringTable.GetString(7726)))
                            If r.Contains(StringTable.GetString(7732)) Then
                                j = StringTable.GetString(7746)
                            Else
                                j = StringTable.GetString(7760)
                            End If
                            m = u.SubItems(3).Text
                            If j = StringTable.GetString(7772) Then
                                k = Me.Folders.CommonStartUp & StringTable.GetString(7786) & k
                            Else
                                k = Me.Folders.StartUp & StringTable.GetString(7792) & k
                            End If
                            Me.ConvertToShortcut(k, j, m)
                            u.Name = Replace(u.Name, StringTable.GetString(7798), "")
                        End If
                    End If
                Next
                ' After the loop the view is set back to non-64-bit, so later registry calls do
                ' not inherit the last item's setting.
                If Me.Use64BitRegistry Then
                    If Privavio64bit.x64BitMode Then
                        Privavio64bit.x64BitMode = False
                    End If
                End If
                ' ReloadPending is cleared only after every changed item has been applied.
                Me.ReloadPending = False
                Me.IsIdle = True
            Catch q As Exception
                PrivavioLog.Handle(q)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The window state is saved each time the form closes.
    ''' </summary>
    Private Sub HandleFormClosing(ByVal e As Object, ByVal m As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        PrivavioFormStyles.SaveFormState(Me)
    End Sub
#End Region
End Class
End Namespace
