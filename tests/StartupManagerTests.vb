Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports PrivavioLibrary
Imports StartupEntries
Imports StartupManagerUI
Imports Xunit
Imports Node = DevComponents.AdvTree.Node

''' <summary>The startup manager (004), driven through its own window and dialog.</summary>
Public Class StartupManagerTests

    ''' <summary>
    ''' Relative key opened under HKEY_CURRENT_USER by the tests below.
    ''' </summary>
    Private Const Winlogon As String = "Software\Microsoft\Windows NT\CurrentVersion\Winlogon"

    ''' <summary>
    ''' Reaches the program assembly's My.Forms object through the Forms property of My.MyProject.
    ''' Its StartupForm property returns the default instance, creating one when none is held.
    ''' </summary>
    Private Shared ReadOnly FormsObject As Object = GetType(StartupForm).Assembly.GetType("My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
    Private Shared ReadOnly FormsProperty As PropertyInfo = FormsObject.GetType().GetProperty("StartupForm")

    ''' <summary>The My.Forms default instance of StartupForm, shown, so Load has run.</summary>
    Private Shared Function OpenForm() As StartupForm
        ' The getter returns the same instance on each call until CloseForm resets it, then a new
        ' one.
        Dim f As StartupForm = CType(FormsProperty.GetValue(FormsObject), StartupForm)
        f.Show()
        ' Pending window messages are processed so the work started by Show completes before the
        ' test inspects the form.
        Application.DoEvents()
        Return f
    End Function

    Private Shared Sub CloseForm()
        ' Setting a My.Forms default instance to Nothing disposes it. Each test does this in
        ' Finally so the next one starts with a fresh window.
        FormsProperty.SetValue(FormsObject, Nothing)
    End Sub

    Private Shared Sub Click(ByVal item As DevComponents.DotNetBar.ButtonItem)
        item.View.PerformClick()
    End Sub

    Private Shared Function Field(ByVal f As StartupForm, ByVal name As String) As Object
        ' Throws if no such private instance field exists, because GetField then returns Nothing.
        Return GetType(StartupForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>A row as the loaders make them: Name, text, then columns 1-3, in the "Shell" group.</summary>
    Private Shared Function AddRow(ByVal f As StartupForm, ByVal name As String, ParamArray cols() As String) As ListViewItem
        ' The row's Name is the key used by Items(name) lookups, cols(0) is its text and the image
        ' key is empty. cols needs at least four entries, or cols(3) is out of range.
        Dim item As ListViewItem = f.ListItems.Items.Add(name, cols(0), "")
        For i As Integer = 1 To 3
            item.SubItems.Add(cols(i))
        Next
        ' Groups are looked up by name, so "Shell" must be one of the list's groups.
        item.Group = f.ListItems.Groups("Shell")
        Return item
    End Function

    ''' <summary>Runs act on the first shown form of type T (named name, if given), from a timer that ticks inside the modal loop.</summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal act As Action(Of T), Optional ByVal name As String = Nothing)
        ' A WinForms timer ticks on the UI thread even inside a modal ShowDialog loop. This lets
        ' act run while the click that opened the form has not yet returned.
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' Only visible forms count, so a form that is created but hidden,
                                ' or already closed, is not picked.
                                Dim fo As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(o) o.Visible AndAlso (name Is Nothing OrElse o.GetType().Name = name))
                                If fo IsNot Nothing Then
                                    ' The timer is stopped before act, so act runs once even if it
                                    ' pumps messages or opens another form.
                                    tm.Stop()
                                    act(fo)
                                End If
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Answers the next message box (MsgBox shows Mono's MessageBoxForm) with the given button.</summary>
    Private Shared Sub AnswerMessageBox(ByVal answer As DialogResult)
        ' Setting DialogResult on a modal form closes it and makes ShowDialog return that value.
        WhenShown(Of Form)(Sub(box) box.DialogResult = answer, "MessageBoxForm")
    End Sub

    Private Shared Function NodeNames(ByVal nodes As TreeNodeCollection) As String
        ' Names a node followed by its children in parentheses, e.g. node A with children B and C
        ' gives "A(B,C)".
        Return String.Join(",", nodes.Cast(Of TreeNode).Select(Function(n) n.Name & If(n.Nodes.Count > 0, "(" & NodeNames(n.Nodes) & ")", "")))
    End Function

    Private Shared Iterator Function AllNodes(ByVal nodes As TreeNodeCollection) As IEnumerable(Of Node)
        For Each n As TreeNode In nodes
            ' Each TreeNode's Tag holds its tree Node. Nodes are yielded parent first, then
            ' depth-first through the children.
            Yield CType(n.Tag, Node)
            For Each c As Node In AllNodes(n.Nodes)
                Yield c
            Next
        Next
    End Function

    ''' <summary>What every finished LoadNodeItems leaves: an empty, sorted list, Icon101 re-added, the counts shown.</summary>
    Private Shared Sub AssertLoaded(ByVal f As StartupForm, ByVal rows As Integer)
        Assert.Equal(rows, f.ListItems.Items.Count)
        ' Only one image remains in the small image list after a load.
        Assert.Equal(1, f.imgStSmall.Images.Count)
        Assert.Equal(SortOrder.Ascending, f.ListItems.Sorting)
        ' Both labels begin with the row count and a space, e.g. "2 " for two rows.
        Assert.StartsWith(rows & " ", f.SectionLabels(0).Text)
        Assert.StartsWith(rows & " ", f.labelStatus.Text)
        ' The private IsIdle field is True once loading has finished.
        Assert.True(CBool(Field(f, "IsIdle")))
    End Sub

    <Fact>
    Public Sub WindowOpensWithTreeColumnsGroupsAndFirstNodeLoaded()
        Try
            Dim f As StartupForm = OpenForm()
            ' The True argument allows the non-public constructor of My.MyApplication.
            Dim app As Object = Activator.CreateInstance(GetType(StartupForm).Assembly.GetType("My.MyApplication"), True)
            app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
            ' OnCreateMainForm sets MainForm to the My.Forms default instance, so Assert.Same
            ' proves the application and the test share one window.
            Assert.Same(f, app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(app))
            Assert.Equal("RunKey(Monitor(CodeInjection,Disabled),Winstart(Shell(DNS,BHO),APC-Services(Tasks,LimitRam)))", NodeNames(f.treeSections.Tree.Nodes))
            Assert.Equal(4, f.ListItems.Columns.Count)
            ' The group names are compared in order.
            Assert.Equal({"Personality", "Windows Version", "MSConfig50", "SOFTWARE\Software 64 bit", "Special", "External", "userinit", "Shell"}, f.ListItems.Groups.Cast(Of ListViewGroup).Select(Function(g) g.Name))
            Assert.Equal("RunKey", f.treeSections.SelectedNode.Name)
            AssertLoaded(f, 0)
            ' tmrCheck runs from the start. Later tests rely on it to switch buttons by selection.
            Assert.True(f.tmrCheck.Enabled)
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub EditOfAnAllFilesContextEntryReadsItsCommand()
        ' An edit of kind SENDTO_SYSTEM_SHELL_OPTIONS reads the default value of
        ' <RegistryPath><ItemName>\command under HKEY_LOCAL_MACHINE when the dialog is shown.
        Registry.LocalMachine.CreateSubKey("*\shell\S4Cmd\command").SetValue("", "/opt/s4.exe")
        Try
            Using d As New AddStartupForm With {.IsEditMode = True, .StartupKind = "SENDTO_SYSTEM_SHELL_OPTIONS", .RegistryPath = "*\shell\", .ItemName = "S4Cmd"}
                d.Show()
                Assert.Equal("/opt/s4.exe", d.txtPathToExe.Text)
            End Using
        Finally
            ' False keeps DeleteSubKeyTree from throwing when the key is already gone.
            Registry.LocalMachine.DeleteSubKeyTree("*", False)
        End Try
    End Sub

    <Fact>
    Public Sub AFailedEditLeavesTheFormRecordingChecksIn32BitMode()
        Try
            Dim f As StartupForm = OpenForm()
            ' No colon after the name, so the edit throws after the row's group switched 64-bit mode on.
            Dim row As ListViewItem = AddRow(f, "HKLM_RunApp", "App", "RunApp", "Co", "Target:/opt/app")
            ' A row in the Special group.
            row.Group = f.ListItems.Groups("Special")
            row.Selected = True
            ' The button timer enables Edit only for a single selected row, so the test waits for
            ' it before clicking.
            PumpUntil(Function() f.buttonEdit.Enabled)
            Click(f.buttonEdit)
            ' After the failed edit the shared 64-bit flag reads False.
            Assert.False(Privavio64bit.x64BitMode)
            row.Checked = True
            ' Checking the row still sets its Tag to "$1", as checking does in
            ' SaveStopsAtItsRefusedGuard.
            Assert.Equal("$1", row.Tag)
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub StartOfAMissingTargetIsLoggedAndRestoresTheCursor()
        Dim log As String = Path.GetFullPath("{22958}")
        ' Existing log lines are counted so only lines written during this test are searched.
        Dim before As Integer = If(File.Exists(log), File.ReadAllLines(log).Length, 0)
        Try
            Dim f As StartupForm = OpenForm()
            AddRow(f, "app", "App", "1", "2", "Target:/no/such/s7.exe").Selected = True
            Click(f.buttonStartApp)
            Assert.Contains(File.ReadAllLines(log).Skip(before), Function(l) l.Contains("Exception"))
            ' The cursor is back to the default even though starting the target failed.
            Assert.Equal(Cursors.Default, Cursor.Current)
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub WinlogonValueIsListedAtStartAndOnATreeNodeClick()
        Registry.CurrentUser.CreateSubKey(Winlogon).SetValue("S2Start", "/no/such/start.exe")
        Try
            Dim f As StartupForm = OpenForm()
            ' The first click (RunKey) scans HKCU's Winlogon twice, Tasks once.
            AssertLoaded(f, 2)
            ' The value name appears in column 1 of the second row.
            Assert.Equal("S2Start", f.ListItems.Items(1).SubItems(1).Text)
            ' Finds the Tasks node anywhere in the tree and raises its click, which loads that
            ' section's rows.
            AllNodes(f.treeSections.Tree.Nodes).First(Function(n) n.Name = "Tasks").RaiseClick()
            AssertLoaded(f, 1)
            Assert.Equal("S2Start", f.ListItems.Items(0).SubItems(1).Text)
        Finally
            CloseForm()
            Registry.CurrentUser.OpenSubKey(Winlogon, True).DeleteValue("S2Start")
        End Try
    End Sub

    <Fact>
    Public Sub RunKeyNodeListsWinlogonValuesAndStopsAtTheRefusedGuards()
        Const run As String = "Software\Microsoft\Windows\CurrentVersion\Run"
        Registry.CurrentUser.CreateSubKey(Winlogon).SetValue("S2Shell", "/no/such/shell.exe")
        Registry.CurrentUser.CreateSubKey(run).SetValue("S2Run", "/no/such/run.exe")
        Try
            Dim f As StartupForm = OpenForm()
            ' Nodes(0) is RunKey, and clicking it reloads that section.
            f.treeSections.Nodes(0).RaiseClick()
            ' AddRegistryValues's HKCU Run value stops at AddStartupItem's refused guard, as do the
            ' two shortcut loaders.
            Dim rows = f.ListItems.Items.Cast(Of ListViewItem).Where(Function(r) r.SubItems(1).Text = "S2Shell").ToList()
            Assert.All(rows, Sub(r) Assert.Equal("Shell", r.Group.Name))
            ' At least one row is keyed by the Policies Explorer Run path, then "_S2Shell|".
            Assert.Contains(rows, Function(r) r.Name.StartsWith("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run_S2Shell|"))
            ' The HKCU Run value produces no row, either by text or by column 1.
            Assert.DoesNotContain(f.ListItems.Items.Cast(Of ListViewItem), Function(r) r.Text = "S2Run" OrElse r.SubItems(1).Text = "S2Run")
        Finally
            CloseForm()
            Registry.CurrentUser.OpenSubKey(Winlogon, True).DeleteValue("S2Shell")
            Registry.CurrentUser.OpenSubKey(run, True).DeleteValue("S2Run")
        End Try
    End Sub

    ''' <summary>Clicks Add, lets the dialog set itself up, then runs act on it; returns the dialog.</summary>
    Private Shared Function AddDialog(ByVal f As StartupForm, ByVal act As Action(Of AddStartupForm)) As AddStartupForm
        Dim dlg As AddStartupForm = Nothing
        ' The handler is registered before the click because Click blocks inside ShowDialog. act
        ' must close the dialog, or the click never returns.
        WhenShown(Of AddStartupForm)(Sub(d)
                                         dlg = d
                                         act(d)
                                     End Sub)
        Click(f.buttonAdd)
        Assert.NotNull(dlg)
        ' Once Click has returned, the dialog has closed and is hidden.
        Assert.False(dlg.Visible)
        Return dlg
    End Function

    <Fact>
    Public Sub AddWithContextMenuTargetWritesTheValueAndStopsAtTheGuard()
        Try
            Dim f As StartupForm = OpenForm()
            Dim dlg = AddDialog(f, Sub(d)
                                       Assert.False(d.IsEditMode)
                                       Assert.True(d.cmbStart.Enabled)
                                       ' Index 2 selects the all-files context-menu target,
                                       ' written under HKCU "*\shell".
                                       d.cmbStart.SelectedIndex = 2
                                       d.txtItemName.Text = "S3Item"
                                       d.txtPathToExe.Text = "/opt/s3.exe"
                                       d.OKButton.PerformClick()
                                   End Sub)
            Assert.True(dlg.Saved)
            Assert.Equal("/opt/s3.exe", Registry.CurrentUser.OpenSubKey("*\shell").GetValue("S3Item"))
            ' No row is added to the list after the save.
            Assert.Equal(0, f.ListItems.Items.Count)
        Finally
            CloseForm()
            ' Removes the "*" key that the save created under HKEY_CURRENT_USER.
            Registry.CurrentUser.DeleteSubKeyTree("*", False)
        End Try
    End Sub

    <Fact>
    Public Sub AddWithStartupFolderTargetLogsTheShortcutErrorAndIsNotSaved()
        Dim log As String = Path.GetFullPath("{22958}")
        Dim before As Integer = If(File.Exists(log), File.ReadAllLines(log).Length, 0)
        Try
            Dim f As StartupForm = OpenForm()
            Dim stillOpen As Boolean
            Dim dlg = AddDialog(f, Sub(d)
                                       ' Index 0 selects the startup folder target.
                                       d.cmbStart.SelectedIndex = 0
                                       d.txtItemName.Text = "S3Link"
                                       d.txtPathToExe.Text = "/opt/s3.exe"
                                       d.OKButton.PerformClick()
                                       ' OK leaves the dialog open when the shortcut cannot be
                                       ' written. Cancel then closes it so the Add click can
                                       ' return.
                                       stillOpen = d.Visible
                                       d.CancelButton_Renamed.PerformClick()
                                   End Sub)
            Assert.True(stillOpen)
            Assert.False(dlg.Saved)
            Assert.Contains(File.ReadAllLines(log).Skip(before), Function(l) l.Contains("Exception"))
            ' No shortcut file was created in the startup folder.
            Assert.False(File.Exists(Path.Combine(f.Folders.StartUp, "S3Link.lnk")))
            Assert.Equal(0, f.ListItems.Items.Count)
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub BrowseFillsThePathAndTheNameFromVersionInfo()
        ' The program assembly is used as the file to browse to, so its version info supplies the
        ' name.
        Dim exe As String = GetType(StartupForm).Assembly.Location
        Try
            Dim f As StartupForm = OpenForm()
            Dim seen As String = Nothing
            AddDialog(f, Sub(d)
                             ' The file dialog opens modally from btnSelectFolder, so its handler
                             ' is registered first and finds Mono's DialogForm by type name.
                             WhenShown(Of Form)(Sub(box)
                                                    Dim all = Descendants(box).ToList()
                                                    ' The editable combo box is the file name box. The
                                                    ' Open button is matched with its "&" mnemonic
                                                    ' removed.
                                                    all.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = exe
                                                    all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                                End Sub, "DialogForm")
                             d.btnSelectFolder.PerformClick()
                             seen = d.txtPathToExe.Text & "|" & d.txtItemName.Text
                             d.CancelButton_Renamed.PerformClick()
                         End Sub)
            ' The path box holds the chosen file, and the name box holds the name read from that
            ' file's version info.
            Assert.Equal(exe & "|PrivavioStartupManager", seen)
        Finally
            CloseForm()
        End Try
    End Sub

    Private Shared Iterator Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        ' Yields each control and then all of its children, depth first.
        For Each child As Control In c.Controls
            Yield child
            For Each d As Control In Descendants(child)
                Yield d
            Next
        Next
    End Function

    <Fact>
    Public Sub CancelClosesTheDialogWithoutSaving()
        Try
            Dim f As StartupForm = OpenForm()
            Dim dlg = AddDialog(f, Sub(d)
                                       d.cmbStart.SelectedIndex = 2
                                       d.txtItemName.Text = "S3Cancel"
                                       d.CancelButton_Renamed.PerformClick()
                                   End Sub)
            Assert.False(dlg.Saved)
            ' Cancel wrote nothing, so no "*\shell" key exists under HKEY_CURRENT_USER.
            Assert.Null(Registry.CurrentUser.OpenSubKey("*\shell"))
            Assert.True(CBool(Field(f, "IsIdle")))
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub EditOpensTheDialogInEditModeForTheSelectedRow()
        Try
            Dim f As StartupForm = OpenForm()
            ' An unselected first row shows that Edit uses the selected row rather than the first
            ' one.
            AddRow(f, "other", "Other", "o", "o", "o")
            AddRow(f, "HKLM_RunApp:x64", "App", "RunApp", "Co", "Target:/opt/app").Selected = True
            Dim seen As String = Nothing
            WhenShown(Of AddStartupForm)(Sub(d)
                                             seen = String.Join("|", d.IsEditMode, d.cmbStart.Enabled, d.StartupKind, d.ItemName, d.txtItemName.Text, d.RegistryPath, d.OriginalStartLocation, d.RegistryHive)
                                             d.CancelButton_Renamed.PerformClick()
                                         End Sub)
            Click(f.buttonEdit)
            ' From the key "HKLM_RunApp:x64", the dialog receives kind HKLM, item name RunApp and
            ' OriginalStartLocation x64. It also receives the Run path under HKEY_LOCAL_MACHINE,
            ' with the kind combo disabled.
            Assert.Equal("True|False|HKLM|RunApp|RunApp|Software\Microsoft\Windows\CurrentVersion\Run|x64|HKEY_LOCAL_MACHINE", seen)
            ' Cancelling an edit leaves both rows and the count untouched.
            Assert.Equal(2, f.ListItems.Items.Count)
            Assert.StartsWith("2 ", f.labelStatus.Text)
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub EditOfAStartupFolderRowPassesFolderKindAndPath()
        Try
            Dim f As StartupForm = OpenForm()
            ' From the key "userstarts_Notes:(HKCU)", the expected values are kind HKCU, item name
            ' Notes and the User Shell Folders path. The folder is StartUp plus "\", the combo is
            ' at index 1, and the path comes from column 3.
            AddRow(f, "userstarts_Notes:(HKCU)", "Notes", "Notes.lnk", "Co", "/opt/notes").Selected = True
            Dim seen As String = Nothing
            WhenShown(Of AddStartupForm)(Sub(d)
                                             seen = String.Join("|", d.StartupKind, d.ItemName, d.RegistryHive, d.RegistryPath, d.StartupFolder = f.Folders.StartUp & "\", d.cmbStart.SelectedIndex, d.txtPathToExe.Text)
                                             d.CancelButton_Renamed.PerformClick()
                                         End Sub)
            ' The context-menu Edit opens the same dialog as the toolbar one.
            Click(f.buttonConEdit)
            Assert.Equal("HKCU|Notes|HKEY_CURRENT_USER|Software\Microsoft\Windows\CurrentVersion\Explorer\User Shell Folders|True|1|/opt/notes", seen)
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAsksThenRemovesTheRowsByTheirHiddenMarkers()
        Const key As String = "{5432}"
        ' The value that the registry row's delete is expected to remove.
        Registry.CurrentUser.CreateSubKey(key).SetValue("5368}", "x")
        Try
            Dim f As StartupForm = OpenForm()
            ' k is the text after the first character of marker {5368}, up to marker {5374}.
            ' {6586} sends a row to RemoveFile in the common startup folder; {5380} with {5394} and
            ' {6044} to DeleteValue(HKEY_CURRENT_USER, {5432}, k).
            Dim file As String = f.Folders.CommonStartUp & "{6600}5368}"
            ' The file that the first row's delete is expected to remove.
            IO.File.WriteAllText(file, "")
            AddRow(f, "{5368}{5374}{6586}", "File", "1", "2", "3").Selected = True
            AddRow(f, "{5368}{5374}{5380}{5394}{6044}", "Reg", "1", "2", "3").Selected = True
            ' An unselected row, which must survive the delete.
            AddRow(f, "kept", "Kept", "1", "2", "3")
            PumpUntil(Function() f.buttonDelete.Enabled)
            ' The answer is queued before the click because the confirmation box is modal and
            ' Click blocks until it closes.
            AnswerMessageBox(DialogResult.Yes)
            Click(f.buttonDelete)
            Assert.False(IO.File.Exists(file))
            Assert.Null(Registry.CurrentUser.OpenSubKey(key).GetValue("5368}"))
            Assert.Equal({"kept"}, f.ListItems.Items.Cast(Of ListViewItem).Select(Function(r) r.Name))
            ' The count label now shows the single remaining row.
            Assert.StartsWith("1 ", f.labelStatus.Text)
            Assert.True(CBool(Field(f, "IsIdle")))
        Finally
            CloseForm()
            Registry.CurrentUser.DeleteSubKeyTree(key, False)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAnsweredNoKeepsEverything()
        Try
            Dim f As StartupForm = OpenForm()
            AddRow(f, "{5368}{5374}{6606}", "File", "1", "2", "3").Selected = True
            ' Answering No must leave every row in place.
            AnswerMessageBox(DialogResult.No)
            Click(f.buttonConDelete)
            Assert.Equal(1, f.ListItems.Items.Count)
            Assert.True(CBool(Field(f, "IsIdle")))
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub SaveStopsAtItsRefusedGuard()
        Try
            Dim f As StartupForm = OpenForm()
            Dim row As ListViewItem = AddRow(f, "row", "Row", "1", "2", "3")
            ' Checking a row changes its Tag to "$1" and makes Save available.
            row.Checked = True
            Assert.Equal("$1", row.Tag)
            PumpUntil(Function() f.buttonSave.Enabled)
            Click(f.buttonSave)
            ' The click turns Save off but leaves the Tag unchanged and sets the private
            ' ReloadPending field.
            Assert.False(f.buttonSave.Enabled)
            Assert.Equal("$1", row.Tag)
            Assert.True(CBool(Field(f, "ReloadPending")))
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub StartLaunchesTheSelectedRowsTarget()
        ' A unique file name, so a leftover from another run cannot satisfy the wait.
        Dim marker As String = Path.Combine(Path.GetTempPath(), "s7_" & Guid.NewGuid().ToString("N"))
        Try
            Dim f As StartupForm = OpenForm()
            ' The target after "Target:" is a command with an argument. Running it creates the
            ' marker file.
            AddRow(f, "app", "App", "1", "2", "Target:/usr/bin/touch " & marker).Selected = True
            Click(f.buttonStartApp)
            ' The marker only exists once the started process has run.
            PumpUntil(Function() File.Exists(marker))
        Finally
            CloseForm()
            File.Delete(marker)
        End Try
    End Sub

    <Fact>
    Public Sub CopyAllPutsTheSelectedRowsTabSeparated()
        Try
            Dim f As StartupForm = OpenForm()
            AddRow(f, "a", "A", "a1", "a2", "a3").Selected = True
            AddRow(f, "b", "B", "b1", "b2", "b3")
            AddRow(f, "c", "C", "c1", "c2", "c3").Selected = True
            Click(f.buttonCopyAll)
            ' Only selected rows are copied, in list order. Columns are joined by tabs and rows by
            ' CRLF.
            Assert.Equal("A" & vbTab & "a1" & vbTab & "a2" & vbTab & "a3" & vbCrLf & "C" & vbTab & "c1" & vbTab & "c2" & vbTab & "c3", Clipboard.GetText())
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub EachCopyColumnPutsThatColumnOfTheSelectedRows()
        Try
            Dim f As StartupForm = OpenForm()
            AddRow(f, "a", "A", "a1", "a2", "a3").Selected = True
            AddRow(f, "b", "B", "b1", "b2", "b3").Selected = True
            ' Each pair is a copy button and the clipboard text it should produce, covering
            ' toolbar and context-menu variants.
            Dim cases = {(f.buttonCopyDescription, "A" & vbCrLf & "B"), (f.buttonCopyName, "a1" & vbCrLf & "b1"), (f.buttonConCopyName, "a1" & vbCrLf & "b1"), (f.buttonConCopyPublisher, "a2" & vbCrLf & "b2"), (f.buttonCopyTarget, "a3" & vbCrLf & "b3")}
            For Each c In cases
                ' The clipboard is reset first, so a button that copies nothing fails the
                ' assertion.
                Clipboard.SetText("-")
                Click(c.Item1)
                Assert.Equal(c.Item2, Clipboard.GetText())
            Next
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub RefreshReloadsTheCurrentNode()
        Try
            Dim f As StartupForm = OpenForm()
            AddRow(f, "a", "A", "1", "2", "3")
            ' Refresh reloads the section from its sources, so the hand-added row is dropped.
            Click(f.buttonConRefresh)
            AssertLoaded(f, 0)
            Assert.True(f.buttonRefresh.Enabled)
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub ButtonTimerEnablesDeleteCopyForAnySelectionAndEditStartForOne()
        Try
            Dim f As StartupForm = OpenForm()
            Dim a = AddRow(f, "a", "A", "1", "2", "3")
            Dim b = AddRow(f, "b", "B", "1", "2", "3")
            Dim state As Func(Of String) = Function() String.Join(",", f.buttonDelete.Enabled, f.buttonCopy.Enabled, f.buttonEdit.Enabled, f.buttonStartApp.Enabled)
            ' Right after a load the timer first switches all four off, then follows the selection.
            PumpUntil(Function() state() = "False,False,False,False")
            a.Selected = True
            ' One selected row turns all four on. Two rows keep Delete and Copy on but turn Edit
            ' and Start off.
            PumpUntil(Function() state() = "True,True,True,True")
            b.Selected = True
            PumpUntil(Function() state() = "True,True,False,False")
            a.Selected = False
            b.Selected = False
            PumpUntil(Function() state() = "False,False,False,False")
            a.Selected = True
            b.Selected = True
            PumpUntil(Function() state() = "True,True,False,False")
            b.Selected = False
            PumpUntil(Function() state() = "True,True,True,True")
            a.Selected = False
            PumpUntil(Function() state() = "False,False,False,False")
        Finally
            CloseForm()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingStopsAtSaveFormStatesRefusedGuard()
        Dim f As StartupForm = OpenForm()
        Dim closing As Boolean
        ' The flag records that FormClosing was raised.
        AddHandler f.FormClosing, Sub() closing = True
        f.Close()
        Assert.True(closing)
        ' Closing a form shown without ShowDialog disposes it.
        Assert.True(f.IsDisposed)
        ' No form state was stored under cMain_FormState.
        Assert.True(String.IsNullOrEmpty(PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, "cMain_FormState")))
        ' Clears the disposed default instance so the next test gets a new form.
        CloseForm()
    End Sub

    ''' <summary>Exit ends the whole process, so it runs in a child xunit run of this same test.</summary>
    <Fact>
    Public Sub ExitEndsTheProgram()
        ' Inside the child run, Exit is clicked. If it ended only the form, Return would let the
        ' test finish normally.
        If Environment.GetEnvironmentVariable("STARTUP_MANAGER_EXIT_CHILD") = "1" Then
            Click(OpenForm().buttonExit)
            Return
        End If
        ' Runs the same test runner, taken from the first command-line argument, on this assembly
        ' under mono, limited by -method to this one test.
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -method Tests.StartupManagerTests.ExitEndsTheProgram", Environment.GetCommandLineArgs()(0), GetType(StartupManagerTests).Assembly.Location)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("STARTUP_MANAGER_EXIT_CHILD") = "1"
        Using p As Process = Process.Start(psi)
            ' Standard output is read to the end before waiting, so a full pipe cannot stall the
            ' child.
            Dim output As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            ' Exit code 1 and output that has "Starting" but no "Finished" show that the process
            ' ended inside the test.
            Assert.Equal(1, p.ExitCode)
            Assert.Contains("Starting", output)
            Assert.DoesNotContain("Finished", output)
        End Using
    End Sub

    <Fact>
    Public Sub WinlogonRowShowsCompanyAndPathUnderTheirHeaders()
        Dim ini As String = Path.Combine(Path.GetTempPath(), "s2cols_" & Guid.NewGuid().ToString("N") & ".ini")
        ' The language file supplies the header texts "Company" and "Path", and the text
        ' "Unknown".
        File.WriteAllText(ini, "[colCompany]" & vbCrLf & "Company=Company" & vbCrLf & "[colPath]" & vbCrLf & "Path=Path" & vbCrLf & "[Unknown]" & vbCrLf & "Unknown=Unknown" & vbCrLf)
        ' Pointing the language at this file makes the headers use its texts.
        PrivavioLang.lang.INIFile = ini
        Registry.CurrentUser.CreateSubKey(Winlogon).SetValue("S2Cols", "/no/such/cols.exe")
        Try
            Dim f As StartupForm = OpenForm()
            Dim row = f.ListItems.Items.Cast(Of ListViewItem).First(Function(r) r.SubItems(1).Text = "S2Cols")
            Dim headers = f.ListItems.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToList()
            ' Columns are found by header text, so the check holds in any column order. A missing
            ' file gives "Unknown" as its company.
            Assert.Equal("Unknown", row.SubItems(headers.IndexOf("Company")).Text)
            Assert.Equal("/no/such/cols.exe", row.SubItems(headers.IndexOf("Path")).Text)
        Finally
            CloseForm()
            ' Resets the language file so later tests read their default texts.
            PrivavioLang.lang.INIFile = ""
            File.Delete(ini)
            Registry.CurrentUser.OpenSubKey(Winlogon, True).DeleteValue("S2Cols")
        End Try
    End Sub

End Class
