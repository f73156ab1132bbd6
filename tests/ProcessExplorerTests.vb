Imports System.Reflection
Imports System.Windows.Forms
Imports PrivavioLibrary
Imports PrivavioLibrary.PrivavioProcess
Imports ProcessExplorer
Imports Xunit

''' <summary>
''' The process explorer's window driven through its own events and handlers.
''' </summary>
Public Class ProcessExplorerTests
    ''' <summary>
    ''' Instance members that are not public, used to call the protected On... event raisers, read
    ''' the non-public tmrProc property and read the message box's msgbox_text field.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Shows the window and waits until its start timer has filled the list.</summary>
    Private Shared Function OpenForm() As ProcessExplorerForm
        Dim f As New ProcessExplorerForm()
        f.Show()
        ' The status label stays empty until the first listing has run, so any non-empty text
        ' shows the rows are present and can be looked up by key.
        PumpUntil(Function() f.labelStatus.Text <> "")
        Return f
    End Function

    ''' <summary>Raises a protected On... event method of a control or timer.</summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        ' The overload is chosen by the runtime type of e, so a MouseEventArgs selects
        ' OnMouseUp(MouseEventArgs). If no method matches, GetMethod returns Nothing and the
        ' Invoke call throws.
        target.GetType().GetMethod(method, Flags, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    Private Shared Sub TickProcessTimer(ByVal f As ProcessExplorerForm)
        ' Calling OnTick runs the form's process timer handler once, synchronously, so a test sees
        ' the refreshed list right away instead of waiting for the interval.
        Raise(f.GetType().GetProperty("tmrProc", Flags).GetValue(f), "OnTick", EventArgs.Empty)
    End Sub

    Private Shared Function ParentOf(ByVal pid As Integer) As Integer
        Dim stat As String = IO.File.ReadAllText("/proc/" & pid & "/stat")
        ' Reads the parent PID from /proc/<pid>/stat, where it is the second field after the
        ' parenthesised command name. The last ")" is used because the name itself may hold
        ' parentheses or spaces. The +4 skips ") ", the state letter and a space. For example, "42
        ' (a) b) S 7 7 ..." gives "7 7 ...", which yields 7. This throws once the process's /proc
        ' entry is gone.
        Return Integer.Parse(stat.Substring(stat.LastIndexOf(")"c) + 4).Split(" "c)(0))
    End Function

    Private Shared Function KeyOf(ByVal p As Process) As String
        ' Builds the row key as "pid+ppid", e.g. PID 42 with parent 7 gives "42+7". Items(key)
        ' finds the form's rows by this key, as the assertions below show.
        Return p.Id & "+" & ParentOf(p.Id)
    End Function

    Private Shared Sub SelectOnly(ByVal f As ProcessExplorerForm, ByVal key As String)
        ' Clearing first leaves exactly one selected row. Items(key) is Nothing for an unlisted
        ' key, so setting Selected then throws.
        f.listProcess.SelectedItems.Clear()
        f.listProcess.Items(key).Selected = True
    End Sub

    <Fact>
    Public Sub WindowListsTheRunningProcessesWithEveryColumnAndTheCount()
        Using f As ProcessExplorerForm = OpenForm()
            Dim self As Process = Process.GetCurrentProcess()
            Dim row As ListViewItem = f.listProcess.Items(KeyOf(self))
            Assert.Equal(self.ProcessName, row.Text)
            Assert.Equal(self.Id.ToString(), row.SubItems(1).Text)
            Assert.Equal(ParentOf(self.Id).ToString(), row.SubItems(2).Text)
            Assert.Equal(Environment.UserName, row.SubItems(3).Text)
            Assert.Equal(self.MainModule.FileName, row.SubItems(5).Text)
            Assert.NotEqual("", row.SubItems(6).Text)
            Assert.Equal(self.StartTime.ToShortDateString() & " " & self.StartTime.ToShortTimeString(), row.SubItems(7).Text)
            ' Trailing NUL characters are trimmed from the text before parsing, and the value must
            ' fall from 0 to 100.
            Assert.InRange(Integer.Parse(row.SubItems(8).Text.TrimEnd(ControlChars.NullChar)), 0, 100)
            ' The status text ends with a space followed by the number of rows.
            Assert.EndsWith(" " & f.listProcess.Items.Count, f.labelStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OwnerColumnShowsTheAccountThatOwnsTheProcess()
        ' setpriv runs sleep as nobody/nogroup with no supplementary groups, which gives a process
        ' owned by another account.
        Using f As ProcessExplorerForm = OpenForm(), other As Process = Process.Start("setpriv", "--reuid=nobody --regid=nogroup --clear-groups sleep 60")
            ' setpriv replaces itself with sleep, so comm reads "sleep" only once the switch has
            ' happened. Ticking before that would list the wrong name.
            PumpUntil(Function() IO.File.ReadAllText("/proc/" & other.Id & "/comm").Trim() = "sleep")
            TickProcessTimer(f)
            Assert.Equal("nobody", f.listProcess.Items(KeyOf(other)).SubItems(3).Text)
            ' Disposing a Process does not end it, so the child is killed explicitly before the
            ' Using block closes.
            other.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub TimerTickAddsAStartedProcessAndDropsAnEndedOne()
        Using f As ProcessExplorerForm = OpenForm(), child As Process = Process.Start("sleep", "60")
            Dim key As String = KeyOf(child)
            ' The child started after the window's first listing, so it has no row until the next
            ' tick.
            Assert.Null(f.listProcess.Items(key))
            TickProcessTimer(f)
            Assert.Equal("sleep", f.listProcess.Items(key).Text)
            child.Kill()
            ' Waiting for exit makes sure the PID has left /proc before the second tick rescans.
            child.WaitForExit()
            TickProcessTimer(f)
            Assert.Null(f.listProcess.Items(key))
        End Using
    End Sub

    <Fact>
    Public Sub EveryMenuItemDispatchesOnItsNameAndTerminateEndsTheSelectedProcess()
        Using f As ProcessExplorerForm = OpenForm(), child As Process = Process.Start("sleep", "60")
            TickProcessTimer(f)
            Dim items As New List(Of DevComponents.DotNetBar.ButtonItem)
            ' Collects every leaf button, descending recursively into items that have sub-items.
            Dim walk As Action(Of IEnumerable) = Sub(list)
                                                      For Each item As DevComponents.DotNetBar.ButtonItem In list
                                                          If item.SubItems.Count = 0 Then items.Add(item) Else walk(item.SubItems)
                                                      Next
                                                  End Sub
            walk(f.BarMenu.Items)
            walk(f.ContextMenu.SubItems)
            ' Toolbar: 6 buttons, Copy's "all" and its 9 column entries; context menu: copies of 4 buttons and of Copy's 10.
            Assert.Equal(30, items.Count)
            For Each item As DevComponents.DotNetBar.ButtonItem In items
                Dim name As String = item.Name
                f.listProcess.SelectedItems.Clear()
                ' Each leaf is briefly renamed "buttonMenuAll" and clicked. Since every click then
                ' selects all rows, each leaf is shown to reach the one handler that dispatches on
                ' the item's Name. The original name is restored right after.
                item.Name = "buttonMenuAll"
                item.View.PerformClick()
                item.Name = name
                Assert.Equal(f.listProcess.Items.Count, f.listProcess.SelectedItems.Count)
            Next
            ' Under its hidden-string placeholder name Terminate matches no case and ends nothing.
            SelectOnly(f, KeyOf(child))
            f.buttonTerminate.View.PerformClick()
            Assert.False(child.HasExited)
            ' Under the name its dispatcher matches, the same click now terminates the selected
            ' process.
            f.buttonTerminate.Name = "buttonTerminate"
            SelectOnly(f, KeyOf(child))
            ' The key is taken before the click because ParentOf can no longer read /proc once the
            ' child has ended.
            Dim key As String = KeyOf(child)
            f.buttonTerminate.View.PerformClick()
            ' WaitForExit(5000) returns False if the child is still running after five seconds.
            Assert.True(child.WaitForExit(5000))
            Assert.Null(f.listProcess.Items(key))
        End Using
    End Sub

    <Fact>
    Public Sub TerminateGoesOnPastASelectedProcessThatHasAlreadyEnded()
        Using f As ProcessExplorerForm = OpenForm(), ended As Process = Process.Start("sleep", "60"),
              running As Process = Process.Start("tail", "--pid=" & Process.GetCurrentProcess().Id & " -f /dev/null")
            TickProcessTimer(f)
            ' Both keys are taken before either process ends, since ParentOf needs the stat file.
            Dim endedKey As String = KeyOf(ended), runningKey As String = KeyOf(running)
            ended.Kill()
            ended.WaitForExit()
            ' "sleep" sorts before "tail", so the ended process comes first.
            SelectOnly(f, endedKey)
            ' Adding the running row keeps the ended one selected too, so Terminate meets the
            ' ended process first and must carry on to the second.
            f.listProcess.Items(runningKey).Selected = True
            f.buttonTerminate.Name = "buttonTerminate"
            f.buttonTerminate.View.PerformClick()
            Assert.True(running.WaitForExit(5000))
            Assert.Null(f.listProcess.Items(endedKey))
            Assert.Null(f.listProcess.Items(runningKey))
        End Using
    End Sub

    ''' <summary>Closes the first message box the window shows and returns its text.</summary>
    Private Shared Function ActivateAndReadMessage(ByVal f As ProcessExplorerForm) As String
        Dim text As String = Nothing
        ' The message box is modal, so the handler is reached from a timer that ticks inside its
        ' message loop. The timer finds Mono's MessageBoxForm by type name, copies its msgbox_text
        ' field and closes it, which lets the activation call return.
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each box As Form In Application.OpenForms
                                       If box.GetType().Name = "MessageBoxForm" Then
                                           text = CStr(box.GetType().GetField("msgbox_text", Flags).GetValue(box))
                                           box.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
            t.Start()
            ' The call returns only after any box is closed. If no box appears, text stays
            ' Nothing.
            Raise(f.listProcess, "OnItemActivate", EventArgs.Empty)
        End Using
        Return text
    End Function

    <Fact>
    Public Sub ActivatingARowOfAProcessWithoutAWindowShowsTheNoUserInterfaceMessage()
        Using f As ProcessExplorerForm = OpenForm(), child As Process = Process.Start("sleep", "60")
            TickProcessTimer(f)
            SelectOnly(f, KeyOf(child))
            Dim message As String = ActivateAndReadMessage(f)
            ' The message quotes the process name and shows its PID.
            Assert.Contains("""sleep"" (PID " & child.Id & ")", message)
            ' No details window is opened for a process that has no window.
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(x) TypeOf x Is ProcessDetailsForm)
            child.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub RowWithThePathPlaceholderIsSkipped()
        Using f As ProcessExplorerForm = OpenForm()
            SelectOnly(f, KeyOf(Process.GetCurrentProcess()))
            ' Replaces the path column with the language text for pidProcNoFile, whose default is
            ' "(no file name)".
            f.listProcess.SelectedItems(0).SubItems(5).Text = PrivavioLang.lang.GetValue("pidProcNoFile", "(no file name)")
            ' Nothing is returned, so activating this row showed no message box.
            Assert.Null(ActivateAndReadMessage(f))
        End Using
    End Sub

    <Fact>
    Public Sub SelectionAndMouseUpEnableAndDisableTheButtons()
        Using f As ProcessExplorerForm = OpenForm(), child As Process = Process.Start("sleep", "60")
            TickProcessTimer(f)
            Dim buttons = {f.buttonTerminate, f.buttonAdvanced, f.buttonSearchOnline, f.buttonCopy}
            For Each b As DevComponents.DotNetBar.ButtonItem In buttons
                ' The buttons are switched off first so that enabling them can only come from the
                ' selection change.
                b.Enabled = False
            Next
            SelectOnly(f, KeyOf(child))
            Assert.All(buttons, Sub(b) Assert.True(b.Enabled))
            f.buttonAdvanced.Enabled = False
            ' The mouse-up handler turns Advanced back on for a row whose path exists.
            Raise(f.listProcess, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.True(f.buttonAdvanced.Enabled)
            Assert.True(f.buttonSearchOnline.Enabled)
            ' With a second row added to the selection, the mouse-up handler turns Search Online
            ' off.
            f.listProcess.Items(KeyOf(Process.GetCurrentProcess())).Selected = True
            Raise(f.listProcess, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.False(f.buttonSearchOnline.Enabled)
            child.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub AdvancedIsOffWhenTheRowsPathDoesNotExist()
        Using f As ProcessExplorerForm = OpenForm()
            SelectOnly(f, KeyOf(Process.GetCurrentProcess()))
            ' A path that does not exist on disk.
            f.listProcess.SelectedItems(0).SubItems(5).Text = "/nonexistent/program"
            Raise(f.listProcess, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.False(f.buttonAdvanced.Enabled)
            ' Terminate stays on even when Advanced is turned off.
            Assert.True(f.buttonTerminate.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowStoresItsSetting()
        ' Stores "before" under {9964} first, so the assertion below cannot pass on a value left
        ' by an earlier run.
        PrivavioSettings.SetPrivavioSetting(PrivavioSettings.sUser.CurrentUser, "{9964}", "before", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
        Using f As ProcessExplorerForm = OpenForm()
            f.Close()
            ' SaveFormState runs next and stops at its refused guard.
            Assert.Equal("{9984}", CStr(PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.CurrentUser, "{9964}")))
        End Using
    End Sub

    <Fact>
    Public Sub ProcessInfo_AnEndedProcessGivesNoOwnerAndNoParent()
        Dim child As Process = Process.Start("sleep", "60")
        Dim all As ProcessInfo() = Nothing
        ' GetAll fills the array passed ByRef.
        ProcessInfo.GetAll(all)
        Dim info As ProcessInfo = all.First(Function(p) p.ProcessId() = child.Id)
        Assert.Equal(Environment.UserName, info.OwnerName())
        child.Kill()
        child.WaitForExit()
        ' The same object reported the user before the kill and reports "" after it, so OwnerName
        ' is not fixed when GetAll runs.
        Assert.Equal("", info.OwnerName())
        Assert.Equal(0, info.ParentProcessId())
    End Sub

End Class
