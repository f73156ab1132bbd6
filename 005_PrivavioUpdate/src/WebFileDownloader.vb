Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Threading

''' <summary>Downloads a file in the background and raises its events on the thread that started the download.</summary>
Public Class WebFileDownloader

    ''' <summary>
    ''' Every event is raised on the thread whose synchronization context was captured when the
    ''' download started, never on the worker thread that reads the response.
    ''' </summary>
    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Event FileDownloadComplete()
    Public Event FileDownloadFailed(ByVal ex As Exception)

    Public Sub DownloadFileWithProgress(ByVal URL As String, ByVal Location As String)
        ' CreateOperation captures the caller's current SynchronizationContext; on a thread that
        ' has none, the default context runs Send inline on the worker thread and Post on the
        ' thread pool.
        Dim op As AsyncOperation = AsyncOperationManager.CreateOperation(Nothing)
        Dim worker As New Thread(Sub() Download(URL, Location, op))
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub Download(ByVal URL As String, ByVal Location As String, ByVal op As AsyncOperation)
        Try
            Using response As WebResponse = WebRequest.Create(URL).GetResponse()
                Dim size As Long = response.ContentLength
                ' ContentLength is -1 when the response carries no length, so the size event is
                ' skipped and only progress totals arrive.
                If size >= 0 Then op.SynchronizationContext.Send(Sub(s) RaiseEvent FileDownloadSizeObtained(size), Nothing)
                ' FileMode.Create overwrites an existing file, and a failure partway leaves the
                ' partial file in place.
                Using input As Stream = response.GetResponseStream(), output As New FileStream(Location, FileMode.Create)
                    Dim buffer(8191) As Byte
                    Dim total As Long = 0
                    Dim count As Integer = input.Read(buffer, 0, buffer.Length)
                    Do While count > 0
                        output.Write(buffer, 0, count)
                        total += count
                        ' Send blocks the worker until the handlers return, so each read of up to
                        ' 8192 bytes raises one event with the running total.
                        op.SynchronizationContext.Send(Sub(s) RaiseEvent AmountDownloadedChanged(total), Nothing)
                        count = input.Read(buffer, 0, buffer.Length)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            ' PostOperationCompleted ends the operation, and Exit Sub keeps FileDownloadComplete
            ' from following, so each download raises exactly one of the two.
            op.PostOperationCompleted(Sub(s) RaiseEvent FileDownloadFailed(ex), Nothing)
            Exit Sub
        End Try
        op.PostOperationCompleted(Sub(s) RaiseEvent FileDownloadComplete(), Nothing)
    End Sub

    ''' <summary>A short human size text: bytes, KB, MB, GB.</summary>
    Public Shared Function FormatFileSize(ByVal Size As Long) As String
        Dim units() As String = {"bytes", "KB", "MB", "GB", "TB"}
        Dim value As Double = Size
        Dim unit As Integer = 0
        ' 1536 becomes 1.5 with unit 1, giving "1.5 KB"; 500 stays "500 bytes", and negative sizes
        ' never enter the loop.
        Do While value >= 1024 AndAlso unit < units.Length - 1
            value /= 1024
            unit += 1
        Loop
        Return value.ToString(If(unit = 0, "0", "0.##")) & " " & units(unit)
    End Function

End Class
