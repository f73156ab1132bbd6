Namespace ProcessExplorer
''' <summary>
''' The Advanced Information window: one process's name, id, parent id, path, memory, start time
''' and CPU, each on its own row.
''' </summary>
Friend Class ProcessDetailsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents listDetails As System.Windows.Forms.ListView

    Public Sub New(ByVal process As ProcessInfo)
        Dim path As String = ""
        Dim started As String = ""
        InitializeComponent()
        Try
            path = process.MainModule().FileName
        Catch ex As Exception
        End Try
        Try
            started = process.StartTime().ToString()
        Catch ex As Exception
        End Try
        Me.Text = process.ProcessName()
        AddDetail("Name", process.ProcessName())
        AddDetail("Process ID", process.ProcessId().ToString())
        AddDetail("Parent process ID", process.ParentProcessId().ToString())
        AddDetail("Path", path)
        AddDetail("Memory", process.MemorySize().ToString("N0") & " bytes")
        AddDetail("Start time", started)
        AddDetail("CPU", process.CpuUsage().ToString("P1"))
    End Sub

    Private Sub AddDetail(ByVal name As String, ByVal value As String)
        listDetails.Items.Add(name).SubItems.Add(value)
    End Sub

    Private Sub InitializeComponent()
        Me.listDetails = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        Me.listDetails.Columns.Add("Property", 120)
        Me.listDetails.Columns.Add("Value", 300)
        Me.listDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listDetails.FullRowSelect = True
        Me.listDetails.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.listDetails.View = System.Windows.Forms.View.Details
        Me.ClientSize = New System.Drawing.Size(440, 160)
        Me.Controls.Add(Me.listDetails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
