Imports PrivavioLibrary

Namespace StartupManagerUI
Partial Friend Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ' The CurrentVersion key in the 64-bit and in the 32-bit (Wow6432Node) registry view; the
    ' callers append "Run" or "RunOnce".
    Private Const RegKeyX64 As String = "Software\Microsoft\Windows\CurrentVersion\"
    Private Const RegKeyX86 As String = "Software\Wow6432Node\Microsoft\Windows\CurrentVersion\"

    ''' <summary>
    ''' Shows in the status bar how many entries the list holds, with the same text as the count
    ''' under the list.
    ''' </summary>
    Private Sub RefreshStatus()
        labelStatus.Text = ListItems.Items.Count & " " & PrivavioLang.lang.GetValue("Startup", "ItemsFound")
    End Sub

    ''' <summary>
    ''' Counts one more registry entry read for the section, listed or skipped.
    ''' </summary>
    Private Sub UpdateCounters()
        _loadedCount += 1
        RefreshStatus()
    End Sub

End Class
End Namespace
