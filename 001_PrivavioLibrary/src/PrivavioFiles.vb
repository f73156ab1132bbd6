' Enumerates, sizes, filters and deletes files and folders on Windows, and reads icons and
' shortcut targets for them. The Win32 FindFirstFile/FindNextFile calls do the recursive walks in
' GetFilesInternal and GetDirectorySizeInternal, and the public GetFiles and GetSizeOf wrap those
' walks. RemoveFolder and RemoveAppFolder delete what GetFiles returns. Path fragments are
' produced at each use by PrivavioXor.GetString. The shared bStopRemove flag is only ever set to
' True here, by StopRemove, and the removal loops poll it, so once it is set every later removal
' returns False until other code clears it. The instance fields intPercents and
' NotAllFilesWereDeleted carry progress and partial failures back to the caller.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DevComponents.Dotnetbar
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Public Class PrivavioFiles
    
    ''' <summary>
    ''' Shared across all instances; CheckPath, GetPFile and CheckForArguments compare paths
    ''' against, or substitute, the folder paths it exposes.
    ''' </summary>
    Public Shared spec As New SpecialFolders
    Public reg As New PrivavioRegistry
    ''' <summary>
    ''' Used in place of a plain delete whenever the Shredd or SecureDelete flag is passed to
    ''' RemoveFolder, RemoveFile or RemoveAppFolder.
    ''' </summary>
    Public ShreddFiles As New PrivavioShredd

    ''' <summary>
    ''' The four unit labels are filled lazily by FormatByteSize from PrivavioLang on its first call
    ''' and reused after that.
    ''' </summary>
    Public sByteText As String
    Public sKilobyteText As String
    Public sMegabyteText As String
    Public sGigabyteText As String
    ''' <summary>
    ''' Set to True by RemoveAppFolder when a folder could not be removed and still exists; nothing
    ''' in this class resets it.
    ''' </summary>
    Public NotAllFilesWereDeleted As Boolean
    ''' <summary>
    ''' Progress from 0 to 100, rewritten per file by RemoveFolder; with 4 files, the second file
    ''' gives (2 / 4) * 100 = 50.
    ''' </summary>
    Public intPercents As Integer
    ''' <summary>
    ''' Shared, so calling StopRemove through any instance halts removal in every instance.
    ''' </summary>
    Public Shared bStopRemove As Boolean = False
    Public Shared Sub StopRemove()
        bStopRemove = True
    End Sub
    ''' <summary>
    ''' Serializes the object graph with BinaryFormatter into a memory buffer; a non-serializable
    ''' graph throws, is logged through PrivavioLog.Handle, and Nothing is returned.
    ''' </summary>
    Public Shared Function ObjectToByteArray(ByVal _Object As Object) As Byte()
        Try
            Dim bf As BinaryFormatter
            Dim ms As MemoryStream

            ms = New MemoryStream
            bf = New BinaryFormatter

            bf.Serialize(ms, _Object)

            Return ms.ToArray
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The two 32-bit halves of a Win32 FILETIME; held here only so FindData has the size the API
    ''' expects.
    ''' </summary>
    Private Structure FileTime
        Dim LowDateTime As Integer
        Dim HighDateTime As Integer
    End Structure
    ''' <summary>
    ''' This layout is what FindFirstFileA/FindNextFileA fill in. Field order, the MAX_PATH and 14
    ''' character sizes and the Integer widths must stay as they are, or the marshaled names and
    ''' sizes shift.
    ''' </summary>
    Private Structure FindData

        Dim Attributes As Integer

        Dim CreationTime As FileTime
        Dim LastAccessTime As FileTime
        Dim LastWriteTime As FileTime

        Dim FileSizeHigh As Integer
        Dim FileSizeLow As Integer

        Dim Reserved0 As Integer
        Dim Reserved1 As Integer

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> _
        Dim FileName As String

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> _
        Dim AlternateFileName As String
    End Structure
    ''' <summary>
    ''' FindFirstFile returns -1 when nothing matches or the search cannot start; the loops below
    ''' run only for other handle values.
    ''' </summary>
    Private Const INVALID_HANDLE_VALUE As Long = -1
    Private Const MAX_PATH As Integer = 260
    Private Const INVALID_VALUE As Integer = -1
    ''' <summary>
    ''' The directory bit (16) within FindData.Attributes.
    ''' </summary>
    Private Const vbFileAttributeDirectory As Integer = 16
    Private m_FindData As FindData
    ''' <summary>
    ''' These are the ANSI entry points, so the names come back through the ByValTStr fields of
    ''' FindData.
    ''' </summary>
    Private Declare Function FindFirstFile Lib "kernel32" Alias "FindFirstFileA" (ByVal pathname As String, ByRef data As FindData) As IntPtr
    Private Declare Auto Function FindNextFile Lib "kernel32" Alias "FindNextFileA" (ByVal FFILE As IntPtr, ByRef data As FindData) As Boolean
    Private Declare Function FindClose Lib "kernel32" (ByVal hFile As IntPtr) As Boolean
    ''' <summary>
    ''' Adds the byte size of every file below path into Total, recursing into subfolders. The path
    ''' must already end with a separator, because entry names are appended directly; GetSizeOf
    ''' ensures this. An exception on one entry is swallowed, so the walk moves on to the next
    ''' entry.
    ''' </summary>
    Private Sub GetDirectorySizeInternal(ByVal path As String, ByRef Total As Long)
        Dim FFILE As Long, WFD As New FindData, sPath As String
        sPath = path & PrivavioXor.GetString("DgAEHQAdAwkCU0lC")
        FFILE = FindFirstFile(sPath, WFD)
        If Not FFILE = INVALID_HANDLE_VALUE Then
            Do
                Try
                    ' Two fixed names from GetString are skipped before attributes are looked at,
                    ' so those entries are neither summed nor recursed into.
                    If Not (WFD.FileName.ToString = PrivavioXor.GetString("DAIKHg==")) And Not (WFD.FileName.ToString = PrivavioXor.GetString("DAIKHwg=")) Then
                        ' A nonzero And result counts as True, so any entry with the directory bit
                        ' set is recursed into rather than summed.
                        If WFD.Attributes And vbFileAttributeDirectory Then
                            GetDirectorySizeInternal(path & WFD.FileName.Trim & PrivavioXor.GetString("QUgCARQ="), Total)
                        Else
                            ' Joins the 64-bit size from its halves. The mask keeps a low half
                            ' with its top bit set from turning negative: FileSizeHigh = 1 and
                            ' FileSizeLow = -1 give 4294967296 + 4294967295 = 8589934591.
                            Total += WFD.FileSizeHigh * 4294967296L + (WFD.FileSizeLow And &HFFFFFFFFL)
                        End If
                    End If
                Catch ex As Exception

                End Try
            Loop While FindNextFile(FFILE, WFD)

        End If
        ' Releases the search handle that FindFirstFile opened.
        FindClose(FFILE)
    End Sub
    ''' <summary>
    ''' Appends full paths to the caller's list. Recursive calls share that same list, so the
    ''' results build up in walk order across folders. The mask filters by suffix only, after the
    ''' fixed search pattern has listed every entry.
    ''' </summary>
    Private Sub GetFilesInternal(ByVal path As String, ByVal mask As String, ByVal Recurse As Boolean, ByRef files As List(Of String))
        Try
            ' Guarantees a trailing suffix, so that path & name forms a full path for both the
            ' pattern and the results.
            If Not path.EndsWith(PrivavioXor.GetString("UxQU")) Then path = path & PrivavioXor.GetString("UxQU")
            Dim maskext As String = ""
            ' maskext is the text after the first separator in mask. If mask ends with that
            ' separator, or does not contain it, maskext stays empty and no filtering happens. For
            ' a 5-character mask with the separator at index 1, maskext is the last 3 characters.
            If Not mask.EndsWith(PrivavioXor.GetString("Uw==")) Then
                If mask.Contains(PrivavioXor.GetString("Uw==")) Then
                    maskext = mask.Substring(mask.IndexOf(PrivavioXor.GetString("Uw==")) + 1)
                End If
            End If

            Dim FFILE As Long, WFD As New FindData, sPath As String, sFilename As String
            ' The pattern given to FindFirstFile is fixed; the caller's mask has no effect on
            ' which entries the API returns.
            sPath = path & PrivavioXor.GetString("DgAEHQAdAwkCU0sH")
            FFILE = FindFirstFile(sPath, WFD)
            If Not FFILE = INVALID_HANDLE_VALUE Then
                Do
                    Try
                        If Not (WFD.FileName.ToString = PrivavioXor.GetString("DAIKHh4=")) And Not (WFD.FileName.ToString = PrivavioXor.GetString("DAIKHh8=")) Then
                            ' With Recurse False, directories are not descended into; they fall to
                            ' the Else branch and are added like files if they pass the suffix
                            ' test.
                            If (WFD.Attributes And vbFileAttributeDirectory) And Recurse Then
                                GetFilesInternal(path & WFD.FileName.Trim & PrivavioXor.GetString("QUgCARQ="), mask, Recurse, files)
                            Else
                                sFilename = WFD.FileName.Trim
                                If maskext <> "" Then
                                    ' EndsWith here is case-sensitive, so a suffix that differs
                                    ' only in case is not matched.
                                    If sFilename.EndsWith(maskext) Then
                                        files.Add(path & sFilename)
                                    End If
                                Else
                                    files.Add(path & sFilename)
                                End If

                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Loop While FindNextFile(FFILE, WFD)

            End If
            FindClose(FFILE)
        Catch ex As Exception
            ' A failure outside the per-entry handler is logged, and files keeps everything
            ' collected before it.
            PrivavioLog.Handle(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Gives each call a new list, so results from earlier calls never leak into later ones.
    ''' </summary>
    Public Function GetFiles(ByVal Path As String, ByVal Mask As String, ByVal Recurse As Boolean) As List(Of String)
        Dim files As List(Of String) = New List(Of String)
        GetFilesInternal(Path, Mask, Recurse, files)

        Return files
    End Function
    ''' <summary>
    ''' A non-recursive listing with a fixed mask taken from GetString.
    ''' </summary>
    Public Function GetFiles(ByVal Path As String) As List(Of String)
        Dim files As List(Of String) = New List(Of String)
        GetFilesInternal(Path, PrivavioXor.GetString("VhMFEBsV"), False, files)

        Return files
    End Function
    ''' <summary>
    ''' Returns an icon handle as an Integer. The Win32 function returns 0 when the file holds no
    ''' icon at that index.
    ''' </summary>
    Public Declare Function ExtractIcon Lib "shell32.dll" Alias "ExtractIconA" (ByVal hInst As Integer, ByVal lpszExeFileName As String, ByVal nIconIndex As Integer) As Integer
    Public Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As Integer, ByRef phiconSmall As Integer, ByVal nIcons As Integer) As Integer

    ''' <summary>
    ''' An empty name returns 0 without calling the API; otherwise it passes instance 0 and the icon
    ''' at Index.
    ''' </summary>
    Public Function ExtractFileIcon(ByRef File As String, Optional ByRef Index As Short = 0) As Integer
        If File = "" Then Return 0

        Return PrivavioFiles.ExtractIcon(0, File, Index)

    End Function
    ''' <summary>
    ''' Drops the first three characters and splits the rest into segments, then counts back from
    ''' the end. For segments a, b, c, FolderNum 2 gives b. If FolderNum is 0, negative or larger
    ''' than the count, the loop runs to the end and returns the first segment. An empty Path throws
    ''' on Substring, which is logged, and "" is returned.
    ''' </summary>
    Public Shared Function GetFolderName(ByRef Path As String, ByRef FolderNum As Short) As String
        Try

            ' Path is ByRef, so removing this trailing character also changes the caller's
            ' variable.
            If Path.Substring(Path.Length - 1) = PrivavioXor.GetString("cg==") Then Path = Path.Substring(0, Path.Length - 1)
            Dim folder As String = ""
            Dim i As Short
            Dim cnt As Short

            Dim segments As Collection
            segments = New Collection
            Dim segment As Object
            For Each segment In Split(Mid(Path, 4), PrivavioXor.GetString("cw=="))
                segments.Add(segment)
            Next segment
            For i = segments.Count To 1 Step -1
                cnt = cnt + 1
                folder = segments(i)
                If cnt = FolderNum Then Exit For
            Next i
            ' Only the local collection is emptied; folder already holds the answer.
            segments.Clear()

            Return folder
        Catch ex As Exception
            PrivavioLog.Handle(ex)
        End Try

        Return ""
    End Function
    ''' <summary>
    ''' Shows the icon at Index of icPath in the PictureBox, passing the module handle from
    ''' Support.GetHInstance; when no icon comes back, the current image is left as it is.
    ''' </summary>
    Public Sub GetLargeIcon(ByRef icPath As String, ByRef pDisp As PictureBox, ByRef Index As Short)
        'CHECK FOR MAIN EXECUTABLE ICON
        Dim FICON As Integer
        FICON = PrivavioFiles.ExtractIcon(Support.GetHInstance.ToInt32, icPath, Index)
        If FICON > 0 Then

            ' ToBitmap copies the icon into a managed bitmap, and that bitmap is what the control
            ' keeps.
            pDisp.Image = Icon.FromHandle(New IntPtr(FICON)).ToBitmap()
            pDisp.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the PictureBox overload, applied to a DotNetBar ReflectionImage.
    ''' </summary>
    Public Sub GetLargeIcon(ByRef icPath As String, ByRef pDisp As DevComponents.DotNetBar.Controls.ReflectionImage, ByRef Index As Short)
        'CHECK FOR MAIN EXECUTABLE ICON
        Dim FICON As Integer
        FICON = PrivavioFiles.ExtractIcon(Support.GetHInstance.ToInt32, icPath, Index)
        If FICON > 0 Then
            pDisp.Image = Icon.FromHandle(New IntPtr(FICON)).ToBitmap()
            pDisp.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Removes one trailing character, then returns the text after the last separator; InStrRev
    ''' gives 0 when there is none, so the whole string is returned. For a 5-character value with
    ''' the separator at position 3, Right(Folder, 5 - 3) gives the last 2 characters. The trimming
    ''' is written back to the caller through ByRef.
    ''' </summary>
    Public Function GetLastFolderName(ByRef Folder As String) As String
        If Right(Folder, 1) = PrivavioXor.GetString("cQ==") Then Folder = Left(Folder, Len(Folder) - 1)
        Return Right(Folder, Len(Folder) - InStrRev(Folder, PrivavioXor.GetString("cA==")))
    End Function
    Public Sub RunFile(ByRef FileName As String)
        ' Runs a fixed command prefix plus FileName with normal focus; Shell returns at once
        ' without waiting for the process to finish.
        Shell(PrivavioXor.GetString("VQceRBQLQx8LBhNfGxkHWhJZXA==") & FileName, AppWinStyle.NormalFocus)
    End Sub
    ''' <summary>
    ''' Returns 0 for a missing path or on any exception. Folders are summed by
    ''' GetDirectorySizeInternal, and single files are measured by FileInfo.Length.
    ''' </summary>
    Public Function GetSizeOf(ByVal DirPath As String) As Long
        Try
            Dim bytesCount As Long = 0
            If Not PathExists(DirPath) Then Return 0
            If IsFolder(DirPath) = True Then
                ' GetDirectorySizeInternal appends names directly, so the folder path needs its
                ' trailing separator first.
                If Not DirPath.EndsWith(PrivavioXor.GetString("cQ==")) Then DirPath = DirPath & PrivavioXor.GetString("cQ==")
                GetDirectorySizeInternal(DirPath, bytesCount)
            Else
                Dim dinfo As New FileInfo(DirPath)
                bytesCount = dinfo.Length
                dinfo = Nothing
            End If

            Return bytesCount

        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Despite the Byte type, the result is only 1 (at least one file anywhere below DirPath) or 0.
    ''' A file path, or an unreadable subfolder, makes Directory.GetFiles throw, which also yields
    ''' 0.
    ''' </summary>
    Public Function SizeOf(ByVal DirPath As String) As Byte
        Try

            If Not PathExists(DirPath) Then Return 0
            Dim sFiles() As String = Directory.GetFiles(DirPath, PrivavioXor.GetString("VhMFEBsV"), SearchOption.AllDirectories)
            If sFiles.Length > 0 Then
                Return 1
            Else
                Return 0
            End If


        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Any error from File.GetAttributes, including a path that does not exist, gives False, so
    ''' missing paths are treated as files by callers such as PathExists.
    ''' </summary>
    Public Shared Function IsFolder(ByRef sPath As String) As Boolean
        Try


            Dim attr As FileAttributes = File.GetAttributes(sPath)
            Dim IsDir As Boolean = False

            If (attr And FileAttributes.Directory) Then
                IsDir = True
            End If
            Return IsDir
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Divides by 1024 for each step up and rounds to a whole number with digit grouping. 5242880
    ''' becomes 5120 with the kilobyte label, then 5 with the megabyte label, and 5 is then returned
    ''' with strAppend. bSize is late-bound, and a failure returns bSize itself converted to a
    ''' string.
    ''' </summary>
    Public Function FormatByteSize(ByVal bSize As Object, Optional ByRef strAppend As String = "") As String
        Try


            ' Only sByteText is tested, so if the lookup returns an empty label, all four lookups
            ' run again on every call.
            If sByteText = "" Then
                sByteText = PrivavioLang.lang.GetValue(PrivavioXor.GetString("EQwlCQMCHhgDHBU="), PrivavioXor.GetString("AwsZGwsCHh0="))
                sKilobyteText = PrivavioLang.lang.GetValue(PrivavioXor.GetString("EQw6DwADFQ0YDhs="), PrivavioXor.GetString("Dh8EBxUBQhRP"))
                sMegabyteText = PrivavioLang.lang.GetValue(PrivavioXor.GetString("FQQKHgQ=Gx0XHQ=="), PrivavioXor.GetString("AwUYBQtMGxMXIg4CHQ=="))
                sGigabyteText = PrivavioLang.lang.GetValue(PrivavioXor.GetString("EBMVGkMKERcD"), PrivavioXor.GetString("AwsZHgIVCwoUDBA="))

            End If

            Dim textByte As String = ""
            ' A DBNull value, as read from a data row, formats as an empty string instead of
            ' throwing.
            If IsDBNull(bSize) Then Return ""
            If bSize = 0 Then Return PrivavioXor.GetString("KQ==") & sByteText & PrivavioXor.GetString("WQ==") & strAppend

            ' Values below 1024 are not scaled: 512 gives "512" followed by the byte label and
            ' strAppend.
            If bSize < 1024 Then Return FormatNumber(bSize, 0, , , True) & PrivavioXor.GetString("WA==") & sByteText & PrivavioXor.GetString("Wg==") & strAppend

            If bSize >= 1024 Then bSize = bSize / 1024 : textByte = PrivavioXor.GetString("Wg==") & sKilobyteText & PrivavioXor.GetString("WA==") & strAppend
            If bSize >= 1024 Then bSize = bSize / 1024 : textByte = PrivavioXor.GetString("WQ==") & sMegabyteText & PrivavioXor.GetString("WA==") & strAppend
            If bSize >= 1024 Then bSize = bSize / 1024 : textByte = PrivavioXor.GetString("Wg==") & sGigabyteText & PrivavioXor.GetString("WA==") & strAppend
            ' A fourth division, past gigabytes, replaces the unit label with a separator only, so
            ' values of that size carry no unit.
            If bSize >= 1024 Then bSize = bSize / 1024 : textByte = PrivavioXor.GetString("WA==") & strAppend
            Return FormatNumber(bSize, 0, , , True) & textByte

        Catch ex As Exception
            Return bSize
        End Try
    End Function
    ''' <summary>
    ''' An existing folder is returned unchanged. Any other value goes through GetPPath, and one
    ''' trailing character is dropped unless AddSlash is True. The function name acts as the result
    ''' variable.
    ''' </summary>
    Public Shared Function GetPath(ByVal FilePath As String, Optional ByVal AddSlash As Boolean = False) As String
        If FilePath = Nothing Then Return ""
        If IsFolder(FilePath) Then Return FilePath
        GetPath = GetPPath(FilePath)
        If GetPath Is Nothing Then Return ""
        If GetPath.EndsWith(PrivavioXor.GetString("XQ==")) AndAlso AddSlash = False Then GetPath = GetPath.Substring(0, GetPath.Length - 1)

    End Function
    ''' <summary>
    ''' Splits a command string into its executable part, which is returned, and its argument tail,
    ''' which is written to sArgumens. When no marker matches, sArgumens is left untouched and only
    ''' the substitution below is applied.
    ''' </summary>
    Public Function CheckForArguments(ByVal sPath As String, ByRef sArgumens As String) As String

        Dim RTstr As String = sPath

        Try
            Dim tmp As Integer
            ' The marked text is replaced with spec.ProgramFiles before the string is split.
            If RTstr.ToLower.Contains(PrivavioXor.GetString("JRcCDQwblpGVtJaYxpGTGg==")) Then
                RTstr = Replace(RTstr, PrivavioXor.GetString("YRcCDQwb"), spec.ProgramFiles)
            End If
            If RTstr.Contains(PrivavioXor.GetString("QgwBBw0=")) Then
                ' When the second marker is absent, IndexOf returns -1 and is used as a start
                ' index, which throws; the Catch then returns RTstr as rewritten so far.
                tmp = RTstr.IndexOf(PrivavioXor.GetString("QgwBBw0="), RTstr.IndexOf(PrivavioXor.GetString("Rg0KCA==")))
                ' tmp is -1 when the marker is missing after that start, so the split runs only on
                ' a real match.
                If tmp > 0 Then
                    sArgumens = RTstr.Substring(RTstr.IndexOf(PrivavioXor.GetString("AA0CAA==")) + 5)
                    RTstr = RTstr.Substring(0, RTstr.IndexOf(PrivavioXor.GetString("QkE=")) + 4)
                End If


            ElseIf RTstr.ToLower.Contains(PrivavioXor.GetString("JhkfCBo=ARERAQA=")) Then
                tmp = RTstr.IndexOf(PrivavioXor.GetString("AwAIQjc="), RTstr.IndexOf(PrivavioXor.GetString("RgQKRzM=")))
                If tmp > 0 Then
                    sArgumens = RTstr.Substring(RTstr.IndexOf(PrivavioXor.GetString("QkE3")) + 8)
                    RTstr = RTstr.Substring(0, RTstr.IndexOf(PrivavioXor.GetString("BAM=Rwk=Rw==")) + 7)
                End If

            End If
            ' The Catch returns the partly rewritten string, so callers never see an exception
            ' from this method.
            Return RTstr
        Catch ex As Exception
            Return RTstr
        End Try
    End Function
    ''' <summary>
    ''' Normalizes a path and returns "" when it names one of the protected locations checked here.
    ''' The checks run in order and each sees the earlier result; once the path is blank it stays
    ''' blank. Callers such as SearchForAppIcon and GetWorkingPath treat "" as a rejection.
    ''' </summary>
    Public Shared Function CheckPath(ByVal FilePath As String) As String
        If FilePath Is Nothing Then Return ""
        If IsFolder(FilePath) AndAlso Not FilePath.EndsWith(PrivavioXor.GetString("XA==")) Then FilePath = FilePath & PrivavioXor.GetString("XA==")
        If Left(FilePath, 1) = PrivavioXor.GetString("cg==") Then FilePath = Replace(FilePath, PrivavioXor.GetString("cg=="), "") : FilePath = Replace(FilePath, PrivavioXor.GetString("UA=="), "")
        ' c is the lowercased first letter of the Windows folder path, so the root comparisons
        ' below apply only to that drive.
        Dim c As String = spec.Windows.Substring(0, 1).ToLower
        ' GetLongFilename returns "" when any segment cannot be found, which also rejects the
        ' path.
        If FilePath.Contains(PrivavioXor.GetString("cw==")) Then FilePath = GetLongFilename(FilePath)
        If FilePath.ToLower = spec.ProgramFiles.ToLower Then FilePath = ""

        If FilePath.ToLower = c & PrivavioXor.GetString("cw==") Then FilePath = ""
        If FilePath.ToLower = c & PrivavioXor.GetString("cw=Aw==") Then FilePath = ""

        If FilePath.ToLower = c & PrivavioXor.GetString("cw==Aw==") Then FilePath = ""
        If FilePath.ToLower = c & PrivavioXor.GetString("cw=Aw==Ag==") Then FilePath = ""

        If FilePath.ToLower = c & PrivavioXor.GetString("cw=Aw==Ag==Ag==") Then FilePath = ""


        If FilePath.ToLower.Contains(PrivavioXor.GetString("MBwTCBQKJUcTGAJZ")) Then FilePath = ""
        If FilePath.ToLower.Contains(PrivavioXor.GetString("MBwTCBQKGUAYQQ==")) Then FilePath = ""

        If FilePath.ToLower.Contains(PrivavioXor.GetString("Sw==MRYUHAAEQQEQC0s=")) Then FilePath = ""

        If FilePath.ToLower.Contains(PrivavioXor.GetString("Sw==MBoCEAwdWgEQC0s=")) Then FilePath = ""
        If FilePath.ToLower.Contains(PrivavioXor.GetString("Sw==MBoCEAwdWgEQC0s=Sg==")) Then FilePath = ""
        If FilePath.ToLower.Contains(PrivavioXor.GetString("Sw==MBoEHhUCAURJBgZRL0g=")) Then FilePath = ""
        If FilePath.ToLower.Contains(PrivavioXor.GetString("Sw==MBoEHhUCAURJBgZRL0cKGUo=")) Then FilePath = ""

        If FilePath.ToLower = (spec.ApplicationData & PrivavioXor.GetString("cw==")).ToLower Then FilePath = ""
        ' Any path that lacks this marker is blanked, so only paths containing it can survive the
        ' remaining checks.
        If Not FilePath.ToLower.Contains(PrivavioXor.GetString("MBwTCBQK")) Then FilePath = ""
        If FilePath.ToLower.Contains(PrivavioXor.GetString("MBwTCBQK")) Then
            If spec.ProgramFiles <> "" Then
                ' The marked portion is replaced with the Program Files path, and only when spec
                ' provides one.
                FilePath = FilePath.Replace(PrivavioXor.GetString("MBwTCBQKJUcTGAJZ"), spec.ProgramFiles)
            End If
        End If

        If spec.ProgramFiles IsNot Nothing AndAlso spec.ProgramFiles <> "" Then
            If FilePath.ToLower = spec.ProgramFiles.ToLower Then FilePath = ""
            ' Also rejects the Program Files path with its last character removed, so it matches
            ' with or without a trailing separator.
            If FilePath.ToLower = spec.ProgramFiles.Substring(0, spec.ProgramFiles.Length - 1).ToLower Then FilePath = ""
        End If

        If FilePath.ToLower = spec.Documents.ToLower Then FilePath = ""
        If FilePath.ToLower = spec.CommonDesktop.ToLower Then FilePath = ""
        If FilePath.ToLower = spec.Desktop.ToLower Then FilePath = ""


        Return FilePath
    End Function
    ''' <summary>
    ''' Removes one matching leading character and one matching trailing character; the change is
    ''' written back to the caller through ByRef.
    ''' </summary>
    Public Function CheckString(ByRef sString As String) As String
        If Left(sString, 1) = PrivavioXor.GetString("IA==") Then sString = Mid(sString, 2)
        If Right(sString, 1) = PrivavioXor.GetString("IQ==") Then sString = Left(sString, Len(sString) - 1)
        Return sString
    End Function
    ''' <summary>
    ''' Nothing and "" both return False. IsFolder decides whether File.Exists or Directory.Exists
    ''' is asked, and a missing path reaches File.Exists and returns False.
    ''' </summary>
    Public Function PathExists(ByRef Path As String) As Boolean
        If Path = Nothing Then Return False
        If IsFolder(Path) = False Then
            If File.Exists(Path) Then Return True
        Else
            If Directory.Exists(Path) = True Then Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Extracts a path from a raw string. It trims, appends a marker if there is none, strips a
    ''' leading and a trailing character, then takes the text from the start position onward for dx
    ''' characters. Path is ByRef, so the trimmed form goes back to the caller.
    ''' </summary>
    Public Shared Function GetPPath(ByRef Path As String, Optional ByRef cstart As Short = 0) As String
        If Path = Nothing Or Path = "" Then Return ""
        Dim dContent As String
        Dim PosFound As Short
        Path = Path.Trim
        If InStr(Path, PrivavioXor.GetString("Rw==")) <= 0 And Not Right(Path, 1) = PrivavioXor.GetString("Rw==") Then Path = Path & PrivavioXor.GetString("Rw==")
        If Left(Path, 1) = PrivavioXor.GetString("cg==") Then Path = Mid(Path, 2)
        If Right(Path, 1) = PrivavioXor.GetString("XA==") Then Path = Left(Path, Len(Path) - 1)

        If cstart = 0 Then
            ' PosFound is one less than the marker's 1-based position, so Mid starts one character
            ' before the marker. A missing marker gives -1, and "" is returned.
            PosFound = InStr(Path, PrivavioXor.GetString("QV0=")) - 1
        Else
            PosFound = cstart
        End If
        If PosFound < 0 Then Return ""

        Dim dx As Short
        dx = GetLastPoint(PosFound, Path, PrivavioXor.GetString("XA=="))
        ' With no separator after the start, the whole length is used, so the text up to the end
        ' is kept.
        If dx <= 0 Then dx = Len(Path) 'IN CASE IF FILE IS LAST ON LINE

        dContent = Mid(Path, PosFound, dx)
        Return dContent
    End Function
    ''' <summary>
    ''' Turns a raw registry or command value into a file path. It substitutes folders from spec,
    ''' strips stray edge characters, and when the character four places from the end is not the
    ''' expected marker it probes candidate names with PathExists. Each probe that succeeds
    ''' reassigns Path, so later probes test the already changed value.
    ''' </summary>
    Public Function GetPFile(ByRef Path As String, Optional ByRef cstart As Short = 0) As String
        ''GET PATH TO FILE AND HIS FILENAME WITH EXTENSION
        Dim PFile As String = ""
        Dim tmpstring As String = ""

        If Path = "" Then Return ""

        If InStr(Path, PrivavioXor.GetString("OA==")) > 0 Then Path = Replace(Path, PrivavioXor.GetString("OA=="), PrivavioXor.GetString("NH0KCw=="))

        ' Mid(Path, 16) drops the first 15 characters and keeps the rest after spec.ProgramFiles.
        If InStr(LCase(Path), PrivavioXor.GetString("JRcCDQwb")) > 0 Then Path = spec.ProgramFiles & Mid(Path, 16)

        If InStr(LCase(Path), PrivavioXor.GetString("Q08FEgAd")) > 0 Then Path = Replace(Path, PrivavioXor.GetString("Q08FEgAdcgEOX1M="), spec.Windows)

        If Left(Path, 1) = PrivavioXor.GetString("XA==") Then Path = Mid(Path, 2)

        If Right(Path, 1) = PrivavioXor.GetString("Tw==") Then Path = Left(Path, Len(Path) - 1)

        If Path.Length > 4 Then
            If Not Path.Substring(Path.Length - 4, 1) = PrivavioXor.GetString("Lg==") Then
                If PathExists(Path & PrivavioXor.GetString("Jw1zBA==")) Then Path = Path & PrivavioXor.GetString("Jw1zBA==")
                If PathExists(Path & PrivavioXor.GetString("Jx9zBA==")) Then Path = Path & PrivavioXor.GetString("Jw9zBA==")
                If PathExists(Path & PrivavioXor.GetString("JxMKEQk=")) Then Path = Path & PrivavioXor.GetString("JwYEEEQ=")
                If PathExists(spec.Windows & PrivavioXor.GetString("VR9zDwANRwgs") & Path & PrivavioXor.GetString("Jxx0BQQ=")) Then Path = spec.Windows & PrivavioXor.GetString("VR9zDwANRwgs") & Path & PrivavioXor.GetString("Jxx0BQQ=")
                If PathExists(spec.WindowsSystem & PrivavioXor.GetString("VR9+EQ1VRwgs") & Path & PrivavioXor.GetString("Jxx0BQQ=")) Then Path = spec.WindowsSystem & PrivavioXor.GetString("Wh0Pc14K") & Path & PrivavioXor.GetString("Jxx0BQQ=")
                If PathExists(spec.Windows & PrivavioXor.GetString("VR9zDwANRw==") & Path) Then Path = spec.Windows & PrivavioXor.GetString("VR9zDwANRw==") & Path
                If PathExists(spec.WindowsSystem & PrivavioXor.GetString("Wh0Pc14K") & Path) Then Path = spec.WindowsSystem & PrivavioXor.GetString("Wh0Pc14K") & Path

                ' When both markers are present, the string is cut 4 characters past the last
                ' occurrence of the second marker, and that cut is returned only if it exists on
                ' disk.
                If Path.Contains(PrivavioXor.GetString("Pw==")) AndAlso Path.Contains(PrivavioXor.GetString("Ww==")) Then
                    tmpstring = Path.Substring(Path.IndexOf(PrivavioXor.GetString("XA==")) - 1)
                    tmpstring = Path.Substring(0, Path.LastIndexOf(PrivavioXor.GetString("Ww==")) + 4)
                    If PathExists(tmpstring) Then Return tmpstring
                End If
            End If
        End If
        Return Path
    End Function

    ''' <summary>
    ''' While the first marker still occurs after j, j moves to the next occurrence of the second
    ''' marker. After a second round, the position found in that round is returned; otherwise the
    ''' result is 0. GetLastPoint reads a nonzero result as the place where another path begins.
    ''' </summary>
    Public Shared Function IsMorePath(ByRef Path As String) As Short
        Dim i As Short, j As Short = 1, PosFound As Short
        Do While InStr(j + 1, Path, PrivavioXor.GetString("Tw==")) > 0
            PosFound = InStr(j + 1, Path, PrivavioXor.GetString("Rw=="))
            i = i + 1
            If i = 2 Then Exit Do
            j = PosFound
        Loop
        If i > 1 Then Return PosFound Else Return 0
    End Function
    ''' <summary>
    ''' Returns the 1-based position of the last occurrence of NotPoint after start, or 0 when there
    ''' is none. For example, "axbxc" with NotPoint "x" and start 0 finds 2 and then 4, and returns
    ''' 4. start is read but not changed.
    ''' </summary>
    Public Shared Function GetLastPoint(ByRef start As Short, ByRef Path As String, Optional ByRef NotPoint As String = "") As Short

        Dim PosMultiFound As Short
        Dim cstart As Short
        Dim PosFound As Short
        cstart = start
        If NotPoint = "" Then NotPoint = PrivavioXor.GetString("Lg==")

        PosMultiFound = IsMorePath(Path)

        If PosMultiFound = 0 Then
            Do Until InStr(cstart + 1, Path, NotPoint) <= 0
                PosFound = InStr(cstart + 1, Path, NotPoint)
                cstart = PosFound
            Loop
        Else
            ' When IsMorePath reports a second path, only the text before it is searched, so the
            ' result stays within the first path.
            Do Until InStr(cstart + 1, Left(Path, PosMultiFound - 1), NotPoint) <= 0
                PosFound = InStr(cstart + 1, Left(Path, PosMultiFound - 1), NotPoint)
                cstart = PosFound
            Loop
        End If

        Return PosFound


    End Function
    ''' <summary>
    ''' The GetString result is converted to a Char array, so any of its characters counts as a
    ''' separator. Everything up to and including the last one is kept; with none, sep becomes 0 and
    ''' "" is returned.
    ''' </summary>
    Public Function FolderFromFileName(ByVal FileFullPath As String) As String
        Dim sep As Integer = FileFullPath.LastIndexOfAny(PrivavioXor.GetString("XC8="))
        sep = sep + 1
        FolderFromFileName = FileFullPath.Substring(0, sep)
    End Function
    Public Function GetFileName(ByRef FullPath As String, Optional ByRef WithoutExtension As Boolean = False) As String
        If WithoutExtension Then
            Return System.IO.Path.GetFileNameWithoutExtension(FullPath)
        End If
        Return System.IO.Path.GetFileName(FullPath)
    End Function
    ''' <summary>
    ''' Deletes every file below FolderName, then the folder tree, and returns True on success. A
    ''' folder reported by PrivavioExclusions.IsCriticalFolder returns True without deleting
    ''' anything. A stop request returns False partway through, leaving the files that were already
    ''' removed gone.
    ''' </summary>
    Public Function RemoveFolder(ByRef FolderName As String, ByRef Shredd As Boolean) As Boolean

        If bStopRemove = True Then Return False
        If PrivavioExclusions.IsCriticalFolder(FolderName) = True Then Return True
        If Not Shredd Then
            Try
                Dim j As Short
                Dim Files As List(Of String) = GetFiles(FolderName, PrivavioXor.GetString("VhMFEBsV"), True)
                For Each sfile In Files
                    ' DoEvents keeps the UI responsive between files and lets a StopRemove call
                    ' from the UI land before the next check.
                    Application.DoEvents()
                    If bStopRemove = True Then Return False
                    j = j + 1
                    ' The / operator yields a Double that is rounded into the Integer; with 3
                    ' files, j = 1 gives 33.33, stored as 33.
                    intPercents = (j / Files.Count) * 100
                    Try
                        ' A file that cannot be deleted is skipped here; the recursive
                        ' Directory.Delete below tries it again.
                        IO.File.Delete(sfile)
                    Catch ex As Exception
                    End Try

                Next
                ' A recursive delete that also removes subfolders; if anything is still locked it
                ' throws, and the method returns False.
                Directory.Delete(FolderName, True)
            Catch ex As Exception
                Return False
            End Try
            Return True
        Else
            Try
                Dim j As Short
                ' The shredding branch lists files with a different mask, so files that do not
                ' match it are left to Directory.Delete.
                Dim Files As List(Of String) = GetFiles(FolderName, PrivavioXor.GetString("VhMFAQ0cAQ==="), True)
                For Each sFile In Files
                    If bStopRemove = True Then Return False
                    j = j + 1
                    intPercents = (j / Files.Count) * 100
                    Application.DoEvents()
                    ShreddFiles.ShredFile(sFile)
                Next

                Directory.Delete(FolderName, True)
                ' The result goes through the function name; the Catch sets False instead.
                RemoveFolder = True
            Catch ex As Exception
                RemoveFolder = False
            End Try
        End If

    End Function
    ''' <summary>
    ''' A plain delete reports failure as False. The shredding branch always returns True, because
    ''' the result of ShredFile is not checked.
    ''' </summary>
    Public Function RemoveFile(ByRef sFilename As String, ByRef Shredd As Boolean) As Boolean
        If Not Shredd Then
            Try
                IO.File.Delete(sFilename)
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            ShreddFiles.ShredFile(sFilename)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Removes Path, then walks up through its parents, deleting each one that has no files, no
    ''' subfolders and is not critical, and stops at the first that fails a test. If the first
    ''' removal fails and Path still exists, it is added to listNotDeleted and
    ''' NotAllFilesWereDeleted is set.
    ''' </summary>
    Public Function RemoveAppFolder(ByRef Path As String, ByVal SecureDelete As Boolean, ByRef listNotDeleted As List(Of String)) As Boolean
        If bStopRemove = True Then Return False
        Try
            If RemoveFolder(Path, SecureDelete) = True Then
                ' The trailing character is removed first, so LastIndexOf finds the separator
                ' before the last folder name rather than the trailing one.
                If Path.EndsWith(PrivavioXor.GetString("Xg==")) Then Path = Path.Remove((Path.Length - 1))
                Path = Path.Substring(0, Path.LastIndexOf(PrivavioXor.GetString("XA==")))
                Do While Me.GetFiles(Path).Count = 0 AndAlso (Directory.GetDirectories(Path).Length = 0 AndAlso PrivavioExclusions.IsCriticalFolder(Path) = False)
                    If bStopRemove = True Then Return False
                    Application.DoEvents()
                    RemoveFolder(Path, SecureDelete)
                    ' Each pass moves Path up one level. If no separator is left, Substring
                    ' throws, and the outer handler logs the exception and returns False.
                    Path = Path.Substring(0, Path.LastIndexOf(PrivavioXor.GetString("Lw==")))
                Loop
                Return True
            Else
                If PathExists(Path) Then
                    listNotDeleted.Add(Path)
                    NotAllFilesWereDeleted = True
                    Return False
                End If
                Return False
            End If
        Catch ex As Exception
            PrivavioLog.Handle(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks for a file in the application's folder that yields an icon. Paths that are missing or
    ''' blanked by CheckPath are rejected first. Four GetFiles searches then run in order, and the
    ''' first acceptable hit is returned. Any exception, including one from an empty gAppName, gives
    ''' "".
    ''' </summary>
    Public Function SearchForAppIcon(ByRef gAppName As String, ByRef Path As String) As String

        Try
            'IF IS NULL PATH
            If Path Is Nothing Then
                Return ""
            End If
            If Not PathExists(Path) Then
                Return ""
            End If

            ' Only CheckPath's verdict is used here; Path itself is not replaced by its normalized
            ' form.
            If CheckPath(Path) = "" Then
                Return ""
            End If

            If Path = "" Then
                Return ""
            End If
            ' GetPPath reduces Path to its folder part before the searches start.
            Path = GetPPath(Path)
            If Not Right(Path, 1) = PrivavioXor.GetString("Lw==") Then Path = Path & PrivavioXor.GetString("Lw==")
            Dim tmpfile As List(Of String) = GetFiles(Path, PrivavioXor.GetString("VRzDwBXTURgUGw=="), False)
            For Each FF In tmpfile
                Dim s As String = GetFileName(FF)
                Dim Fs As String = GetFileName(FF, True)
                Application.DoEvents()
                ' A file qualifies when its name without extension appears in the application
                ' name, or when the first letters of the two names match, ignoring case.
                If gAppName.ToLower.Contains(Fs.ToLower) Or gAppName.Substring(0, 1).ToLower = s.Substring(0, 1).ToLower Then
                    If ExtractIcon(0, FF, 0) > 0 Then Return FF
                End If
            Next

            tmpfile = GetFiles(Path, PrivavioXor.GetString("RgQKRzNTclc="), True)
            For Each F In tmpfile
                Application.DoEvents()
                ' The second search returns its first hit with no icon check.
                Return F
            Next

            tmpfile = GetFiles(Path, PrivavioXor.GetString("WxMLQ0MKRwEYTFo="), True)
            For Each S In tmpfile
                Application.DoEvents()

                If ExtractIcon(0, S, 0) > 0 Then Return S
            Next

            tmpfile = GetFiles(Path, PrivavioXor.GetString("WwIHcl4BQhcDRlo="), True)
            For Each D In tmpfile
                Application.DoEvents()
                If ExtractIcon(0, D, 0) > 0 Then Return D
            Next

            Return ""
        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Replace removes every current occurrence, but joining the pieces can form new ones, so the
    ''' loop repeats until none are left.
    ''' </summary>
    Public Function CompressSpaces(ByVal Txt As String) As String
        Do Until InStr(Txt, PrivavioXor.GetString("Ug==Tg==")) <= 0

            Txt = Replace(Txt, PrivavioXor.GetString("Ug==Tg=="), "")
        Loop
        Return Txt

    End Function
    ''' <summary>
    ''' Reads Data in 2-character pairs. Each pair gets a GetString prefix, goes through CInt and
    ''' then Chr. A string of odd length returns Nothing.
    ''' </summary>
    Public Function HexToStr(ByVal Data As String) As String
        HexToStr = ""
        If Len(Data) Mod 2 <> 0 Then Return Nothing
        Dim i As Short
        For i = 1 To Len(Data) Step 2
            HexToStr = HexToStr & Chr(CInt(PrivavioXor.GetString("JQ==") & Mid(Data, i, 2)))
        Next
        Return HexToStr
    End Function
    ''' <summary>
    ''' Reads a binary value under HKEY_LOCAL_MACHINE, at a key made from a fixed prefix plus Key.
    ''' The bytes are turned back into text and passed through CompressSpaces and then GetPFile. A
    ''' missing value returns "".
    ''' </summary>
    Public Function GetIconFile(ByRef Key As String) As String
        GetIconFile = ""
        Dim i As Object, RegString As Object
        Dim RegData() As Byte
        RegData = reg.GetRegValue(PrivavioRegistry.ERegistryClassConstants.HKEY_LOCAL_MACHINE, PrivavioXor.GetString("RQwZAQYANAMsCQ==") & Key, PrivavioXor.GetString("CC8MBxMLPQslCRMfBgw="), Nothing)
        If RegData Is Nothing Then Return ""
        For Each i In RegData
            ' Hex gives a single digit for bytes below 16, HexToStr returns Nothing for that
            ' odd-length text, and the byte therefore adds nothing to RegString.
            RegString = RegString & HexToStr(Hex(i))
        Next i
        GetIconFile = Me.GetPFile(CompressSpaces(RegString))
    End Function
    ''' <summary>
    ''' Rebuilds a path one segment at a time. Dir returns each existing entry's name, including
    ''' system, hidden and directory entries, and the first two characters of the input are kept as
    ''' the prefix. A trailing separator is appended so the last segment is processed too. Any
    ''' segment that cannot be found returns "".
    ''' </summary>
    Public Shared Function GetLongFilename(ByVal sShortName As String) As String
        Dim dx As Short, strOrig As String, strNew As String
        strOrig = ""
        strNew = ""
        dx = 0
        sShortName = sShortName & PrivavioXor.GetString("Lw==")
        ' The search starts at position 4, so the drive prefix is not treated as a segment.
        dx = InStr(4, sShortName, PrivavioXor.GetString("Lw=="))
        Do While dx <> 0
            strNew = Dir(Left$(sShortName, dx - 1), vbSystem Or vbHidden Or vbDirectory)
            If strNew = "" Then Return ""
            strOrig = strOrig & PrivavioXor.GetString("Lw==") & strNew
            dx = InStr(dx + 1, sShortName, PrivavioXor.GetString("Lw=="))
        Loop
        strNew = Left$(sShortName, 2) & strOrig
        If Right(strNew, 2) = PrivavioXor.GetString("Lw==") Then strNew = Left(strNew, Len(strNew) - 1)
        Return strNew
    End Function
    ''' <summary>
    ''' Collects files for a single tDirectory through GetDirInfo; the result is Nothing when no
    ''' files were found.
    ''' </summary>
    Public Function GetFilesFromDirectory(ByVal targetDirectory As tDirectory) As String()

        Dim fileEntries() As String = Nothing

        GetDirInfo(targetDirectory, fileEntries)

        Return fileEntries

    End Function
    ''' <summary>
    ''' Concatenates the files of each entry in input order, skipping entries whose PathToDirectory
    ''' is Nothing, and returns Nothing if no files were found at all.
    ''' </summary>
    Public Function GetFilesFromDirectories(ByVal targetDirectories() As tDirectory) As String()

        Dim fileEntries() As String = Nothing

        Dim fileCollection() As String = Nothing

        For Each targetDirectory As tDirectory In targetDirectories
            Application.DoEvents()
            If targetDirectory.PathToDirectory IsNot Nothing Then

                GetDirInfo(targetDirectory, fileEntries)
                If fileEntries IsNot Nothing AndAlso fileEntries.Length > 0 Then

                    Dim j As Integer
                    If fileCollection Is Nothing Then

                        ' ReDim Preserve on a Nothing array simply allocates one of the new size.
                        ReDim Preserve fileCollection(fileEntries.Length - 1)
                        j = 0

                    Else

                        j = fileCollection.Length
                        ReDim Preserve fileCollection(fileCollection.Length + fileEntries.Length - 1)

                    End If
                    ' ConstrainedCopy either copies the whole range or leaves the target
                    ' unchanged.
                    Array.ConstrainedCopy(fileEntries, 0, fileCollection, j, fileEntries.Length)
                    ' Reset so the next GetDirInfo starts a new array instead of appending to this
                    ' folder's files.
                    fileEntries = Nothing
                End If

            End If

        Next

        Return fileCollection

    End Function

    ''' <summary>
    ''' Appends the files of one folder, and of its subfolders when the flag is set, to fileEntries,
    ''' growing the array with ReDim Preserve for each folder. Each level has its own Try, so an
    ''' unreadable subfolder loses only its own files. A failure at this level ends the rest of this
    ''' level silently.
    ''' </summary>
    Private Sub GetDirInfo(ByVal targetDirectory As tDirectory, ByRef fileEntries() As String)
        Try
            Dim dirEntries() As String
            Dim I As Integer
            Dim subDirEntries() As String
            Dim subDirectory As String

            dirEntries = Directory.GetFiles(targetDirectory.PathToDirectory)
            If dirEntries.Length > 0 Then

                If fileEntries Is Nothing Then

                    ReDim Preserve fileEntries(dirEntries.Length - 1)
                    I = 0

                Else

                    I = fileEntries.Length
                    ReDim Preserve fileEntries(fileEntries.Length + dirEntries.Length - 1)

                End If

                Application.DoEvents()
                Array.ConstrainedCopy(dirEntries, 0, fileEntries, I, dirEntries.Length)

            End If

            ' If it needs to also search sub directories...
            ' GetDirInfo() is called recursively using the subdirectory path
            If targetDirectory.IncludeSubDirectories Then

                subDirEntries = Directory.GetDirectories(targetDirectory.PathToDirectory)

                For Each subDirectory In subDirEntries
                    Dim temp As tDirectory

                    ' A new tDirectory is filled in for each subfolder, carrying the same
                    ' subfolder setting down.
                    temp.PathToDirectory = subDirectory
                    temp.IncludeSubDirectories = targetDirectory.IncludeSubDirectories

                    ' Recursive call
                    GetDirInfo(temp, fileEntries)

                Next

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates a shortcut file at SpecFolder, a separator and Name, through a late-bound COM object
    ''' from CreateObject. Arguments, target and icon are set, and Save then writes the file.
    ''' </summary>
    Public Sub CreateShortcut(ByRef Name As String, ByRef SpecFolder As String, ByRef PathToEXE As String, ByRef CommandLine As String, ByRef iconfile As String)
        Dim WshShell As Object = CreateObject(PrivavioXor.GetString("PhECDBgBJVM3BAwNHg8EFA0cGQ=="))
        Dim linkName As String = SpecFolder & PrivavioXor.GetString("Vw==") & Name
        Dim Lnk As Object = WshShell.CreateShortcut(linkName)
        Lnk.Arguments = CommandLine
        Lnk.TargetPath = PathToEXE
        Lnk.IconLocation = iconfile
        Lnk.Save()
    End Sub
    ''' <summary>
    ''' Opens the shortcut through COM and returns its target. When FileName contains the marker,
    ''' the CheckPath-filtered working directory is returned instead. A target that contains the
    ''' second marker but does not exist is retried with a substring removed.
    ''' </summary>
    Public Function GetTargetPath(ByVal FileName As String) As String
        If FileName = Nothing Or FileName = "" Then Return ""
        Dim WshShell, Shortcut As Object, Target As String
        WshShell = CreateObject(PrivavioXor.GetString("PhECDBgBJVM0AQUdHAY="))
        Shortcut = WshShell.CreateShortcut(FileName)

        Target = Shortcut.TargetPath ' SHORTCUT TARGET PATH
        If InStr(FileName, PrivavioXor.GetString("Cw==")) > 0 Then Target = CheckPath(Shortcut.WorkingDirectory)
        If InStr(Target, PrivavioXor.GetString("NhMfEwAVQhMcGAM=")) > 0 And PathExists(Target) = False Then
            Dim strTable As String = Replace(Target, PrivavioXor.GetString("Gh9zBg=="), "")
            If PathExists(strTable) Then Target = strTable
        End If
        Return Target
    End Function
    ''' <summary>
    ''' Returns the shortcut's working directory after CheckPath, so a protected location comes back
    ''' as "".
    ''' </summary>
    Public Function GetWorkingPath(ByVal FileName As String) As String
        If FileName = Nothing Or FileName = "" Then Return ""
        Dim WshShell, Shortcut As Object
        WshShell = CreateObject(PrivavioXor.GetString("PhECDBgBJUMsCQYbHggWFAIe"))
        Shortcut = WshShell.CreateShortcut(FileName)
        Return CheckPath(Shortcut.WorkingDirectory)
    End Function

    ''' <summary>
    ''' Pairs a folder with whether GetDirInfo should descend into its subfolders; as a value type,
    ''' each recursive call gets its own copy.
    ''' </summary>
    Public Structure tDirectory

        Public PathToDirectory As String
        Public IncludeSubDirectories As Boolean

    End Structure
End Class
