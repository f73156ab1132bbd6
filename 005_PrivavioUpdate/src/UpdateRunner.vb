''' <summary>Hands over to the downloaded update program.</summary>
Public Class UpdateRunner

    Public Structure UpdateProgram
        Public StrFilename As String
    End Structure

    ''' <summary>Starts the program named by StrFilename in the application folder and waits for it to end; True when it ran.</summary>
    Public Shared Function RunAndWait(ByVal State As UpdateProgram) As Boolean
        Try
            Using proc As Process = Process.Start(My.Application.Info.DirectoryPath & State.StrFilename)
                proc.WaitForExit()
            End Using
            Return True
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
        Return False
    End Function

End Class
