Namespace ProcessExplorer
Partial Friend Class ProcessExplorerForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Clears the list and its keys, adds every running process through AddProcessItem, sorts the
    ''' list and shows the count in the status bar.
    ''' </summary>
    Private Sub FillProcessList(ByVal lv As PrivavioProcessViewer.NewListView)
        Dim slist As ProcessInfo()
        Try
            lv.Items.Clear()
            Me._itemKeys.Clear()
            ReDim slist(0)
            ProcessInfo.GetAll(slist)
            For Each proc As ProcessInfo In slist
                Me.AddProcessItem(proc)
            Next
            lv.Sorting = SortOrder.Ascending
            lv.Sort()
            Me.labelStatus.Text = PrivavioLibrary.PrivavioLang.lang.GetValue("StrTotalProcC", "Total process: ") & " " & lv.Items.Count.ToString()
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub

    Private Function ProcessExists(ByVal pid As String) As Boolean
        Try
            Process.GetProcessById(Integer.Parse(pid))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the process has a main window; False too when it has gone.
    ''' </summary>
    Private Function IsUIProcess(ByVal pid As Integer) As Boolean
        Try
            Return Process.GetProcessById(pid).MainWindowHandle <> IntPtr.Zero
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The window is closed by tmrClose, so the menu item that asked for it can finish first.
    ''' </summary>
    Private Sub CloseViewer()
        tmrClose.Enabled = True
    End Sub
End Class
End Namespace
