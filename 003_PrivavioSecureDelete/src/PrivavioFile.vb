''' <summary>
''' Wraps one path as either a file or a folder, deciding once in the constructor which kind it is.
''' The constructor builds a matching FileInfo or DirectoryInfo, and each overridden member then
''' forwards to whichever one was built. Size is the exception: for a folder it rescans the folder's
''' whole tree on every read.
''' </summary>
Public Class PrivavioFile
    Inherits System.IO.FileSystemInfo
    Private oFileInfo As System.IO.FileInfo
    Private oDirectoryInfo As System.IO.DirectoryInfo
    ''' <summary>
    ''' Starts True and is cleared only when IsFolder reports the path is not a folder; of the two
    ''' info objects, only the one this flag selects is ever set.
    ''' </summary>
    Private bIsFolder As Boolean = True
    Private xFullName As String = ""
    Private oFiles As New PrivavioLibrary.PrivavioFiles

    Public Sub New(ByVal xstrFilePath As String)
        Try
            ' The raw path is kept so that Size can build a fresh DirectoryInfo from it.
            xFullName = xstrFilePath
            If Not PrivavioLibrary.PrivavioFiles.IsFolder(xFullName) Then
                bIsFolder = False
                oFileInfo = New System.IO.FileInfo(xstrFilePath)
            Else
                oDirectoryInfo = New System.IO.DirectoryInfo(xstrFilePath)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' A bare Throw rethrows the same exception with its stack intact, after logging it.
            Throw
        End Try
    End Sub

    Public ReadOnly Property Size() As Long
        Get
            If bIsFolder Then
                Dim oDirInfo As New IO.DirectoryInfo(xFullName)
                ' Sums the lengths of files at every depth, e.g. 100 and 250 bytes in nested
                ' folders gives 350; an empty tree gives 0.
                Dim Files as IO.FileInfo() = oDirInfo.GetFiles("*.*", IO.SearchOption.AllDirectories)
                Dim lngDirSize As Long = 0
                For Each oFile As IO.FileInfo In Files
                    lngDirSize += oFile.Length
                Next
                Return lngDirSize
            Else
                Return oFileInfo.Length
            End If
        End Get
    End Property

    Public Overrides Sub Delete()
        If bIsFolder Then
            ' DirectoryInfo.Delete without arguments removes only an empty directory and throws
            ' otherwise.
            oDirectoryInfo.Delete()
        Else
            oFileInfo.Delete()
        End If
    End Sub

    Public Overrides ReadOnly Property Exists() As Boolean
        Get
            If bIsFolder Then
                Return oDirectoryInfo.Exists
            Else
                Return oFileInfo.Exists
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property FullName() As String
        Get
            If bIsFolder Then
                Return oDirectoryInfo.FullName
            Else
                Return oFileInfo.FullName
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            If bIsFolder Then
                Return oDirectoryInfo.Name
            Else
                Return oFileInfo.Name
            End If
        End Get
    End Property

    Public ReadOnly Property IsDirectory() As Boolean
        Get
            Return bIsFolder
        End Get
    End Property

    Public ReadOnly Property IsFile() As Boolean
        Get
            Return Not bIsFolder
        End Get
    End Property
End Class
