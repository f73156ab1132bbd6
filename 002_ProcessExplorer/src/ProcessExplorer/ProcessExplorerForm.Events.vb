Option Explicit On
Imports System.Threading
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports PrivavioLibrary
Imports EmbeddedAssemblyLoading

Namespace ProcessExplorer
Partial Friend Class ProcessExplorerForm
    Inherits DevComponents.DotNetBar.Office2007Form

    Private fileUtils As New PrivavioLibrary.PrivavioFiles

    Private WithEvents tmrProc As System.Windows.Forms.Timer

    Private Sub TerminateSelectedProcesses()
        Dim removed As List(Of String)
        Dim proc As Process
        Dim itemName As String
        Dim pid As String
        Try
            Cursor.Current = Cursors.WaitCursor
            removed = New List(Of String)
            SetButtonsEnabled(False)
            listProcess.Enabled = False
            picTerminating.Visible = True
            Application.DoEvents()
            Me.Refresh()
            For Each item As ListViewItem In listProcess.SelectedItems
                Application.DoEvents()
                itemName = item.Name
                pid = item.SubItems(1).Text
                ' The status label is rebuilt for each item and DoEvents lets it repaint between
                ' kills.
                lblSplash(0).Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(9900), EmbeddedAssemblyLoader.DecryptString(9938)) & item.Text & EmbeddedAssemblyLoader.DecryptString(9944) & pid & EmbeddedAssemblyLoader.DecryptString(9952)
                ' GetProcessById throws once the process has gone, and Kill throws when it is
                ' refused. Either is logged for this item alone and the loop goes on.
                Try
                    proc = Process.GetProcessById(Integer.Parse(pid))
                    proc.Kill()
                    ' Waits with no timeout, so the UI stays blocked until the process has really
                    ' ended.
                    proc.WaitForExit()
                Catch ex As Exception
                    PrivavioLog.Handle(ex)
                End Try
                ' Only rows whose process is confirmed gone are queued for removal.
                If Not ProcessExists(pid) Then
                    removed.Add(itemName)
                End If
            Next
            ' Rows are removed after the loop, because removing them while enumerating
            ' SelectedItems would change that collection.
            For Each name As String In removed
                listProcess.Items.Remove(listProcess.Items(name))
            Next
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        Finally
            picTerminating.Visible = False
            listProcess.Enabled = True
            Cursor.Current = Cursors.Default
            If listProcess.Items.Count > 1 Then listProcess.Items(1).Selected = True
            SetButtonsEnabled(True)
        End Try
    End Sub

    Private Sub SyncSelectionWithTree() Handles ctreeProcess.AfterSelect
        Try
            ' Clears every selection first so that only the tree's process ends up selected.
            For Each item As ListViewItem In listProcess.Items
                item.Selected = False
            Next
            ' The tree node's Name must match a list item's key. When no node is selected or no
            ' key matches, this throws and the exception is only logged.
            listProcess.Items(ctreeProcess.SelectedNode.Name).Selected = True
            listProcess.Items(ctreeProcess.SelectedNode.Name).EnsureVisible()
            listProcess.Focus()
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub SaveSettingsOnClose(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            PrivavioSettings.SetPrivavioSetting(PrivavioSettings.sUser.CurrentUser, EmbeddedAssemblyLoader.DecryptString(9964), EmbeddedAssemblyLoader.DecryptString(9984), PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            PrivavioFormStyles.SaveFormState(Me)
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            PrivavioFormStyles.LoadFormState(Me)
            PrivavioLang.InitLanguageFile()
            PrivavioLang.LoadFontChar(Me, PrivavioLang.currFontChar)
            PrivavioFormStyles.LoadStyle(StyleManager1)
            cLogo.BackColor = Color.FromArgb(35, 118, 219)
            Me.Text = My.Application.Info.ProductName
            ExtraLabels(11).Text = My.Application.Info.ProductName
            InitializeColumnsAndMenu()
            ' Runs after InitializeColumnsAndMenu so the columns to be sized already exist.
            PrivavioFormStyles.LoadColumnSizes(Me)
            ' The buttons stay off until the start timer has filled the list.
            SetButtonsEnabled(False)
            listProcess.SmallImageList = imgStSmall
            listProcess.LargeImageList = imgStBig
            ctreeProcess.ImageList = imgStSmall
            ' Filling the list is left to the timer so the form can show before the slow work
            ' starts.
            tmrStart.Enabled = True
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub SetButtonsEnabled(ByRef enabled As Boolean)
        Try
            buttonRefresh.Enabled = enabled
            buttonTerminate.Enabled = enabled
            buttonAdvanced.Enabled = enabled
            buttonSearchOnline.Enabled = enabled
            buttonSelectAll.Enabled = enabled
            buttonCopy.Enabled = enabled
            buttonExit.Enabled = enabled
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub InitializeColumnsAndMenu()
        Dim menuItem As DevComponents.DotNetBar.ButtonItem
        Dim columnItem As DevComponents.DotNetBar.ButtonItem
        Try
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(9990), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10004), EmbeddedAssemblyLoader.DecryptString(10042)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10048), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10058), EmbeddedAssemblyLoader.DecryptString(10096)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10102), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10114), EmbeddedAssemblyLoader.DecryptString(10152)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10160), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10174), EmbeddedAssemblyLoader.DecryptString(10212)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10220), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10234), EmbeddedAssemblyLoader.DecryptString(10272)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10280), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10294), EmbeddedAssemblyLoader.DecryptString(10332)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10340), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10356), EmbeddedAssemblyLoader.DecryptString(10394)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10402), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10420), EmbeddedAssemblyLoader.DecryptString(10458)))
            listProcess.Columns.Add(EmbeddedAssemblyLoader.DecryptString(10466), PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10476), EmbeddedAssemblyLoader.DecryptString(10514)))
            buttonRefresh.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10522), EmbeddedAssemblyLoader.DecryptString(10544))
            buttonTerminate.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10552), EmbeddedAssemblyLoader.DecryptString(10590))
            buttonAdvanced.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10598), EmbeddedAssemblyLoader.DecryptString(10620))
            buttonSearchOnline.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10628), EmbeddedAssemblyLoader.DecryptString(10650))
            buttonSelectAll.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10658), EmbeddedAssemblyLoader.DecryptString(10696))
            buttonCopy.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10704), EmbeddedAssemblyLoader.DecryptString(10726))
            buttonCopyAll.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10734), EmbeddedAssemblyLoader.DecryptString(10756))
            buttonExit.Text = PrivavioLang.lang.GetValue(EmbeddedAssemblyLoader.DecryptString(10764), EmbeddedAssemblyLoader.DecryptString(10790))
            ' This loop runs after all nine columns are added, so the Copy button gets one entry
            ' per column. The entry's name ends in the column index.
            For Each column As ColumnHeader In listProcess.Columns
                columnItem = New DevComponents.DotNetBar.ButtonItem(EmbeddedAssemblyLoader.DecryptString(10796) & column.Index.ToString(), column.Text)
                ' BeginGroup on the first entry starts a separate group in the menu.
                If column.Index = 0 Then
                    columnItem.BeginGroup = True
                End If
                AddHandler columnItem.Click, AddressOf OnMenuItemClick
                buttonCopy.SubItems.Add(columnItem)
            Next
            ' The context menu gets copies of the buttons, made after their texts and Copy's
            ' column entries are set, each forced to 16x16 images.
            menuItem = CType(buttonTerminate.Copy(), DevComponents.DotNetBar.ButtonItem)
            With menuItem
                .ImageFixedSize = New Size(16, 16)
            End With
            ContextMenu.SubItems.Add(menuItem)
            menuItem = CType(buttonAdvanced.Copy(), DevComponents.DotNetBar.ButtonItem)
            With menuItem
                .ImageFixedSize = New Size(16, 16)
            End With
            ContextMenu.SubItems.Add(menuItem)
            menuItem = CType(buttonSearchOnline.Copy(), DevComponents.DotNetBar.ButtonItem)
            With menuItem
                .ImageFixedSize = New Size(16, 16)
            End With
            ContextMenu.SubItems.Add(menuItem)
            menuItem = CType(buttonSelectAll.Copy(), DevComponents.DotNetBar.ButtonItem)
            With menuItem
                .ImageFixedSize = New Size(16, 16)
            End With
            ContextMenu.SubItems.Add(menuItem)
            menuItem = CType(buttonCopy.Copy(), DevComponents.DotNetBar.ButtonItem)
            With menuItem
                .ImageFixedSize = New Size(16, 16)
            End With
            ContextMenu.SubItems.Add(menuItem)
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub OnFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
    End Sub

    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listProcess.SelectedIndexChanged
        Try
            ' This only ever enables buttons. An empty selection leaves them as they were, and
            ' UpdateButtonStates narrows them for a single item.
            If listProcess.SelectedItems.Count > 0 Then
                buttonTerminate.Enabled = True
                buttonAdvanced.Enabled = True
                buttonSearchOnline.Enabled = True
                buttonCopy.Enabled = True
            End If
        Catch ex As Exception
            PrivavioLog.Handle(ex)
            buttonCopy.Enabled = False
            buttonTerminate.Enabled = False
            buttonAdvanced.Enabled = False
            buttonSearchOnline.Enabled = False
        End Try
    End Sub

    Private Sub UpdateButtonStates(ByVal sender As Object, ByVal e As MouseEventArgs) Handles listProcess.MouseUp
        Try
            ' With several items selected, only Search Online is turned off. Advanced and
            ' Terminate keep the state from the last single selection.
            If listProcess.SelectedItems.Count > 1 Then
                buttonSearchOnline.Enabled = False
            Else
                buttonSearchOnline.Enabled = True
                ' Advanced is offered only when the path in column 5 exists.
                If fileUtils.PathExists(listProcess.SelectedItems(0).SubItems(5).Text) Then
                    buttonAdvanced.Enabled = True
                Else
                    buttonAdvanced.Enabled = False
                End If
                ' Terminate is refused when column 2 holds this fixed value.
                If listProcess.SelectedItems(0).SubItems(2).Text <> EmbeddedAssemblyLoader.DecryptString(10826) Then
                    buttonTerminate.Enabled = True
                Else
                    buttonTerminate.Enabled = False
                End If
            End If
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub OnCloseTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrClose.Tick
        Try
            ' Disabled first so a slow Close cannot let the timer fire again.
            tmrClose.Enabled = False
            Me.Close()
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub OnStartTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStart.Tick
        Try
            ' Turned off at once so the list is filled only once.
            tmrStart.Enabled = False
            picLoading.Visible = True
            FillProcessList(listProcess)
            picLoading.Visible = False
            SetButtonsEnabled(True)
            ' Reuses the mouse handler with a synthetic left click to set the buttons for the
            ' initial selection.
            UpdateButtonStates(Me, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            ' The process timer starts only after the first fill is done.
            tmrProc.Start()
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Sub CopySelectedText(ByVal column As Integer)
        Dim clipText As String
        Try
            clipText = ""
            For Each item As ListViewItem In listProcess.Items
                If item.Selected Then
                    ' The separator goes only between entries, never before the first.
                    If clipText <> "" Then
                        clipText &= EmbeddedAssemblyLoader.DecryptString(10832)
                    End If
                    ' Column 0 is the item's own Text. Higher indexes read that subitem.
                    If column > 0 Then
                        clipText &= item.SubItems(column).Text
                    Else
                        clipText &= item.Text
                    End If
                    ' The clipboard is rewritten with the text collected so far on every selected
                    ' item, so the last write holds them all.
                    My.Computer.Clipboard.SetText(clipText)
                End If
            Next
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
    End Sub
End Class
End Namespace
