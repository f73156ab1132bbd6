Imports System.IO

''' <summary>
''' Secure delete: a file's bytes are overwritten before the file is removed.
''' </summary>
Public Class PrivavioShredd

    ''' <summary>
    ''' Overwrites every byte of the file with zeros, flushes that to disk, then deletes the file.
    ''' A missing or locked file throws.
    ''' </summary>
    Public Sub ShredFile(ByVal sPath As String)
        File.SetAttributes(sPath, FileAttributes.Normal)
        Using fs As New FileStream(sPath, FileMode.Open, FileAccess.Write, FileShare.None)
            Dim buffer(65535) As Byte
            Dim remaining As Long = fs.Length
            Do While remaining > 0
                Dim count As Integer = CInt(Math.Min(remaining, buffer.Length))
                fs.Write(buffer, 0, count)
                remaining -= count
            Loop
            fs.Flush(True)
        End Using
        File.Delete(sPath)
    End Sub

End Class
