' Handles the process viewer's menu buttons, row activation and resizing, and keeps the process
' list in step with the running system on every tick of tmrProc. Each row is keyed
' "PID+ParentPID". The same key names the ListView item, the tree node and the entry in _itemKeys.
' RefreshProcessList compares those keys with a fresh ProcessInfo snapshot to remove ended
' processes and add new ones through AddProcessItem. Columns are read back by fixed index, and
' errors are passed to PrivavioLog.Handle rather than shown.
Namespace ProcessExplorer
Partial Friend Class ProcessExplorerForm
    Inherits DevComponents.DotNetBar.Office2007Form

    Private Sub OnMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonRefresh.Click, buttonTerminate.Click, buttonAdvanced.Click, buttonSearchOnline.Click, buttonSelectAll.Click, buttonCopy.Click, buttonCopyAll.Click, buttonExit.Click, buttonConCopyAll.Click, buttonConCopyDescription.Click, buttonConCopyName.Click, buttonConCopyPublisher.Click, buttonConCopyTarget.Click
        Try
            Dim item As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

            ' A name containing "col" selects a column copy: the rest of the name is parsed as the
            ' column index, so "col3" gives 3. If the rest is not a number, TryParse leaves iNum
            ' at 0 and 0 is passed on.
            If item.Name.Contains("col") Then
                Dim sNum As String = item.Name.Replace("col", "")
                Dim iNum As Integer = 0
                Int32.TryParse(sNum, iNum)

                CopySelectedText(iNum)
            Else
                Select Case item.Name
                    Case "buttonSelectAll", "buttonCopy"

                        My.Computer.Clipboard.Clear()

                        ' Selected rows are joined by line breaks. Each row gives its name, PID,
                        ' parent PID and owner label separated by spaces, which are columns 0 to 3
                        ' as AddProcessItem builds them. Two rows give "a.exe 10 4 user", a line
                        ' break, then "b.exe 12 10 user".
                        Dim _str As String = ""
                        For Each I As ListViewItem In listProcess.Items
                            If I.Selected Then
                                If _str <> "" Then
                                    _str &= Microsoft.VisualBasic.ControlChars.NewLine
                                End If
                                _str &= I.Text & " " & I.SubItems(1).Text & " " & I.SubItems(2).Text & " " & I.SubItems(3).Text
                                My.Computer.Clipboard.SetText(_str)
                            End If
                        Next
                    Case "buttonTerminate"
                        ' Ends the selected processes.
                        TerminateSelectedProcesses()
                    Case "buttonMenuAll"

                        For Each I As ListViewItem In Me.listProcess.Items
                            I.Selected = True
                        Next
                        Me.buttonTerminate.Enabled = True
                        Me.buttonAdvanced.Enabled = True
                        Me.buttonSearchOnline.Enabled = False
                        Me.buttonCopy.Enabled = True
                    Case "buttonSearchOnline"
                        ' Only the first selected row is searched. Its name is URL-escaped before
                        ' it is joined into the query, so spaces or ampersands in it stay inside
                        ' the search term.
                        Dim str1 As String = Me.listProcess.SelectedItems(0).Text
                        Diagnostics.Process.Start("http://www.bing.com/search?q=" & Uri.EscapeDataString(str1) & "+exe&form=QBLH&qs=n&sk=&sc=3-3" & PrivavioLibrary.PrivavioLang.lang.GetValue("pidSearchOnlineSuffix", ""))
                    Case "buttonRefresh"
                        ' The loading picture and the disabled buttons cover the fill, and both
                        ' are restored once FillProcessList returns.
                        Me.picLoading.Visible = True
                        Me.SetButtonsEnabled(False)
                        Me.FillProcessList(Me.listProcess)

                        Me.picLoading.Visible = False
                        Me.SetButtonsEnabled(True)
                    Case "buttonClose"
                        Me.CloseViewer()
                    Case "buttonAdvanced"
                        Me.ShowSelectedItemDetails()

                End Select
            End If

        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens one details window for each selected row, so three selected UI processes open three
    ''' windows. A row is skipped silently when its path column holds the localized no-file text,
    ''' which is what AddProcessItem writes when the path cannot be read.
    ''' </summary>
    Private Sub ShowSelectedItemDetails()
        Try
            For Each item As ListViewItem In Me.listProcess.Items
                If Not item.Selected Then
                    Continue For
                End If

                If item.SubItems(5).Text = PrivavioLibrary.PrivavioLang.lang.GetValue("pidProcNoFile", "(no file name)") Then
                    Continue For
                End If

                ' The PID is read back from column 1. If it fails to parse, the whole loop ends in
                ' the Catch, and later rows get no window.
                If Me.IsUIProcess(Integer.Parse(item.SubItems(1).Text)) Then
                    ' The ProcessInfo comes from the row's Tag, which AddProcessItem sets.
                    ' Show(Me) opens a modeless window owned by this form, so several can be open
                    ' at once.
                    Dim _tpAdv As New ProcessDetailsForm(CType(item.Tag, ProcessInfo))
                    _tpAdv.StartPosition = FormStartPosition.CenterParent
                    _tpAdv.Show(Me)
                Else
                    MsgBox(PrivavioLibrary.PrivavioLang.lang.GetValue("pidCantShowAdvanced", "Unable to show the Advanced Information window for this process because ") & ControlChars.Quote & item.Text & ControlChars.Quote & " (PID " & item.SubItems(1).Text & ") " & PrivavioLibrary.PrivavioLang.lang.GetValue("pidCantShowAdvancedDesc", "does not have a user interface (UI).") & System.Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("pidCantShowAdvancedDesc2", "Only processes with a UI are supported."), Microsoft.VisualBasic.MsgBoxStyle.Exclamation)
                End If
            Next
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Merges a fresh snapshot into the existing rows instead of rebuilding the list, so selection
    ''' and scroll position survive a tick.
    ''' </summary>
    Private Sub RefreshProcessList(ByVal sender As Object, ByVal e As EventArgs) Handles tmrProc.Tick
        Try
            ' Stopping the timer first keeps a slow refresh from overlapping the next tick. The
            ' Finally starts it again even when the refresh throws.
            Me.tmrProc.Stop()
            ' _processNames is reused as this pass's list of stale keys.
            Me._processNames.Clear()

            Dim newName As String

            Dim slist As ProcessInfo()
            ReDim slist(0)
            ProcessInfo.GetAll(slist)

            ' A recorded key is stale when no process in the snapshot builds the same key.
            ' "1234+4" is kept only if some process still has PID 1234 with parent 4, so a PID
            ' reused under another parent is treated as a new row.
            For Each x As String In _itemKeys
                Dim mj As Boolean = False

                For Each p As ProcessInfo In slist
                    newName = p.ProcessId().ToString() & "+" & p.ParentProcessId().ToString()

                    If x = newName Then
                        mj = True
                    End If
                Next
                If Not mj Then
                    _processNames.Add(x)
                End If
            Next

            Dim item As ListViewItem

            For Each proc As ProcessInfo In slist
                ' Items(key) finds the row by the Name set from the key in AddProcessItem, and
                ' gives Nothing when there is none.
                item = Me.listProcess.Items(proc.ProcessId().ToString() & "+" & proc.ParentProcessId().ToString())

                If item IsNot Nothing Then
                    ' This reads the fresh snapshot entry. Example: a CpuUsage of 0.125 gives
                    ' CInt(12.5) = 12, because CInt rounds halves to even.
                    Dim percent As Integer = CInt(proc.CpuUsage() * 100)

                    '只在数值不同时才更新
                    If Not item.SubItems(8).Text = percent.ToString() & Microsoft.VisualBasic.ControlChars.NullChar Then
                        ' The NullChar is appended here just as in AddProcessItem, so an unchanged
                        ' percentage compares equal and the cell is left alone.
                        item.SubItems(8).Text = percent.ToString() & Microsoft.VisualBasic.ControlChars.NullChar
                    End If
                Else
                    ' Each new process is added and the list is re-sorted ascending straight away,
                    ' once per new process.
                    Me.AddProcessItem(proc)
                    Me.listProcess.Sorting = SortOrder.Ascending
                    Me.listProcess.Sort()
                End If
            Next

            ' Each stale key is removed by that same key from the list, from _itemKeys and, when
            ' the tree is visible, from the children of its first node.
            For Each s As String In _processNames

                Me.listProcess.Items.Remove(Me.listProcess.Items(s))
                Me._itemKeys.Remove(s)
                If Me.ctreeProcess.Visible Then Me.ctreeProcess.Nodes(0).Nodes.RemoveByKey(s)
            Next

            ' The total in the status label is updated on every refresh, after items were added
            ' and removed.
            Me.labelStatus.Text = PrivavioLibrary.PrivavioLang.lang.GetValue("StrTotalProcC", "Total process: ") & " " & Me.listProcess.Items.Count.ToString()
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
            tmrProc.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row in this column order: name, PID, parent PID, owner label, description, path,
    ''' formatted memory, start time and CPU percent. The copy, details and refresh code all read
    ''' these columns by index.
    ''' </summary>
    Private Sub AddProcessItem(ByVal I As ProcessInfo)
        Try
            Dim username As String = I.OwnerName()
            ' OwnerName gives the account name alone, without its domain.
            Dim domain As String = ""
            Dim itemIcon As Short = 0
            Dim hIconLarge As Integer = 0
            Dim hIconSmall As Integer = 0
            Dim strFilePath As String = ""
            Dim _description As String = ""
            Dim itemName As String = ""
            Dim memorySize As String = ""
            Dim location As String = ""

            Try
                ' Any failure reading the main module or its version info falls back to the
                ' localized no-file text, which ShowSelectedItemDetails later checks for.
                strFilePath = I.MainModule().FileName
                _description = System.Diagnostics.FileVersionInfo.GetVersionInfo(strFilePath).FileDescription
            Catch excep As Exception
                strFilePath = PrivavioLibrary.PrivavioLang.lang.GetValue("pidProcNoFile", "(no file name)")
                _description = ""
            End Try

            If strFilePath = "" Then
                strFilePath = PrivavioLibrary.PrivavioLang.lang.GetValue("pidProcNoFile", "(no file name)")
            End If

            If _description = "" Then
                _description = PrivavioLibrary.PrivavioLang.lang.GetValue("pidProcNoDesc", "(no file description)")
            End If

            Dim _CreationTime As DateTime

            Try
                ' If StartTime throws, _CreationTime keeps its default value, and the year test
                ' below turns that into the unknown label.
                _CreationTime = I.StartTime()
            Catch ex As Exception
            End Try

            hIconLarge = 0
            hIconSmall = 0
            PrivavioLibrary.PrivavioFiles.ExtractIconEx(strFilePath, 0, hIconLarge, hIconSmall, 1)
            ' Only a positive small-icon handle gets its own image key, one more than imgStBig's
            ' current count: with 10 images the key is "11". Otherwise the row uses key "0".
            If hIconSmall > 0 Then
                itemIcon = CShort(imgStBig.Images.Count + 1)

                Me.listProcess.AddIcon(itemIcon.ToString(), Icon.FromHandle(New IntPtr(hIconLarge)), Icon.FromHandle(New IntPtr(hIconSmall)))
            Else
                itemIcon = 0
            End If

            ' The same key names the row, the tree node and the _itemKeys entry, and
            ' RefreshProcessList matches it against each snapshot.
            Dim itemKey As String = I.ProcessId().ToString() & "+" & I.ParentProcessId().ToString()

            ' An empty owner is labelled "Services and Ports". Any other owner is shown as the
            ' account OwnerName returns, after its domain when there is one.
            If I.OwnerName() = "" Then
                itemName = PrivavioLibrary.PrivavioLang.lang.GetValue("pidServicesAndPorts", "Services and Ports")
            ElseIf Not username = "" And Not domain = "" Then
                itemName = domain & "\" & username
            ElseIf username <> "" Then
                itemName = username
            ElseIf domain <> "" Then
                itemName = domain
            End If

            If itemName = "" And I.ProcessId() = 0 Then
                itemName = "System Process"
            End If

            If Me.ctreeProcess.Visible Then
                Me.ctreeProcess.Nodes(0).Nodes.Add(itemKey, I.ProcessName(), itemIcon.ToString())
            End If

            memorySize = I.MemorySize()

            location = I.GetLocation().Path.ToString()

            ' Parentheses are stripped so that CDbl below gets a bare number. A value such as
            ' "(4096)" becomes "4096".
            If InStr(memorySize, "(") > 0 Then
                memorySize = Replace(memorySize, "(", "")
            End If

            If InStr(memorySize, ")") > 0 Then
                memorySize = Replace(memorySize, ")", "")
            End If

            If InStr(location, "(") > 0 Then
                location = Replace(location, "(", "")
            End If

            If InStr(location, ")") > 0 Then
                location = Replace(location, ")", "")
            End If

            Dim itemAdd As ListViewItem = listProcess.Items.Add(itemKey, I.ProcessName(), itemIcon.ToString())
            itemAdd.ImageKey = itemIcon.ToString()
            itemAdd.SubItems.Add(I.ProcessId())
            itemAdd.SubItems.Add(I.ParentProcessId())
            itemAdd.SubItems.Add(itemName)
            itemAdd.SubItems.Add(_description)
            itemAdd.SubItems.Add(strFilePath)
            itemAdd.SubItems.Add(fileUtils.FormatByteSize(CDbl(memorySize)))

            ' A start time in the year 1901 or earlier (none read) is shown as unknown.
            If _CreationTime.Year > 1901 Then
                itemAdd.SubItems.Add(_CreationTime.ToShortDateString() & " " & _CreationTime.ToShortTimeString())
            Else
                itemAdd.SubItems.Add(PrivavioLibrary.PrivavioLang.lang.GetValue("pidUnknownTime", "(Unknwon)"))
            End If

            ' The NullChar suffix has to match the text that RefreshProcessList compares against.
            itemAdd.SubItems.Add(CInt(I.CpuUsage() * 100).ToString() & Microsoft.VisualBasic.ControlChars.NullChar)
            itemAdd.Tag = I

            ' The key is recorded last, so it is kept only once the row is complete.
            Me._itemKeys.Add(itemKey)
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
            ' A row already added is taken out again, as its key was not recorded.
            listProcess.Items.RemoveByKey(I.ProcessId().ToString() & "+" & I.ParentProcessId().ToString())
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Its parameters mirror the image key and the large and small icon pair that AddProcessItem
    ''' passes to AddIcon.
    ''' </summary>
    Public Delegate Sub ListItemAddHandler(ByVal listView As PrivavioProcessViewer.NewListView, ByVal imageKey As String, ByVal largeIcon As Icon, ByVal smallIcon As Icon)
    ''' <summary>
    ''' Activating rows opens the same details windows as the Advanced button. With nothing selected
    ''' it does nothing.
    ''' </summary>
    Private Sub OnItemActivated(ByVal sender As Object, ByVal e As EventArgs) Handles listProcess.ItemActivate
        Try
            If Me.listProcess.SelectedItems.Count = 0 Then
                Return
            End If

            Me.ShowSelectedItemDetails()
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub

    Private Sub CenterLoadingPanel(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Try
            ' Centers on the form's outer size, and CInt rounds each half value. A form 800 wide
            ' and a picture 101 wide give 400 - 50.5 = 349.5, which rounds to 350.
            Me.picLoading.Location = New Point(CInt(Me.Width / 2 - Me.picLoading.Width / 2), CInt(Me.Height / 2 - Me.picLoading.Height / 2))
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs alongside CenterLoadingPanel on the same Resize event and uses the same centering
    ''' arithmetic for the terminating picture.
    ''' </summary>
    Private Sub CenterTerminatingPanel(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Try
            Me.picTerminating.Location = New Point(CInt(Me.Width / 2 - Me.picTerminating.Width / 2), CInt(Me.Height / 2 - Me.picTerminating.Height / 2))
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
        End Try
    End Sub
End Class
End Namespace
