Imports System.Runtime.InteropServices
Imports System.Text

Namespace PrivavioProcess

    ''' <summary>
    ''' One running process, read through System.Diagnostics.Process. The parent id and the owner
    ''' have no .NET call, so they come from Win32; a process that cannot be opened gives 0 and "".
    ''' </summary>
    Public Class ProcessInfo

        Private Const PROCESS_QUERY_LIMITED_INFORMATION As Integer = &H1000
        Private Const READ_CONTROL As Integer = &H20000
        Private Const SE_KERNEL_OBJECT As Integer = 6
        Private Const OWNER_SECURITY_INFORMATION As Integer = 1

        Private Structure ProcessBasicInformation
            Dim ExitStatus As IntPtr
            Dim PebBaseAddress As IntPtr
            Dim AffinityMask As IntPtr
            Dim BasePriority As IntPtr
            Dim UniqueProcessId As IntPtr
            Dim InheritedFromUniqueProcessId As IntPtr
        End Structure

        Private Declare Function OpenProcess Lib "kernel32" (ByVal access As Integer, ByVal inherit As Boolean, ByVal pid As Integer) As IntPtr
        Private Declare Function CloseHandle Lib "kernel32" (ByVal handle As IntPtr) As Boolean
        Private Declare Function LocalFree Lib "kernel32" (ByVal memory As IntPtr) As IntPtr
        Private Declare Function NtQueryInformationProcess Lib "ntdll.dll" (ByVal handle As IntPtr, ByVal infoClass As Integer, ByRef info As ProcessBasicInformation, ByVal size As Integer, ByRef returned As Integer) As Integer
        Private Declare Function GetSecurityInfo Lib "advapi32.dll" (ByVal handle As IntPtr, ByVal objectType As Integer, ByVal info As Integer, ByRef owner As IntPtr, ByVal group As IntPtr, ByVal dacl As IntPtr, ByVal sacl As IntPtr, ByRef descriptor As IntPtr) As Integer
        Private Declare Function LookupAccountSid Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal systemName As IntPtr, ByVal sid As IntPtr, ByVal name As StringBuilder, ByRef nameSize As Integer, ByVal domain As StringBuilder, ByRef domainSize As Integer, ByRef use As Integer) As Boolean

        ''' <summary>
        ''' The location of a process: the folder of its program file.
        ''' </summary>
        Public Class Location
            Public Path As String
        End Class

        Private _process As Process
        Private _parentId As Integer = -1

        Private Sub New(ByVal process As Process)
            _process = process
        End Sub

        Public Shared Sub GetAll(ByRef list As ProcessInfo())
            Dim processes As Process() = Process.GetProcesses()
            ReDim list(processes.Length - 1)
            For i As Integer = 0 To processes.Length - 1
                list(i) = New ProcessInfo(processes(i))
            Next
        End Sub

        Public Function ProcessId() As Integer
            Return _process.Id
        End Function

        Public Function ProcessName() As String
            Return _process.ProcessName
        End Function

        Public Function MainModule() As ProcessModule
            Return _process.MainModule
        End Function

        Public Function StartTime() As Date
            Return _process.StartTime
        End Function

        Public Function MemorySize() As Long
            Return _process.WorkingSet64
        End Function

        ''' <summary>
        ''' Path is "" when the program file cannot be read.
        ''' </summary>
        Public Function GetLocation() As Location
            Dim result As New Location
            Try
                result.Path = IO.Path.GetDirectoryName(_process.MainModule.FileName)
            Catch ex As Exception
            End Try
            If result.Path Is Nothing Then result.Path = ""
            Return result
        End Function

        ''' <summary>
        ''' The share of one processor the process has used since it started: 0.25 is a quarter of one
        ''' processor's time, and more than one processor's worth still gives 1. 0 when it cannot be read.
        ''' </summary>
        Public Function CpuUsage() As Double
            Try
                Dim elapsed As Double = (Date.Now - _process.StartTime).TotalMilliseconds
                If elapsed <= 0 Then Return 0
                Return Math.Min(1.0, _process.TotalProcessorTime.TotalMilliseconds / elapsed)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Read once per snapshot: callers ask for it for every key comparison.
        ''' </summary>
        Public Function ParentProcessId() As Integer
            Dim info As ProcessBasicInformation
            Dim returned As Integer
            If _parentId >= 0 Then Return _parentId
            _parentId = 0
            Dim handle As IntPtr = OpenProcess(PROCESS_QUERY_LIMITED_INFORMATION, False, _process.Id)
            If handle = IntPtr.Zero Then Return _parentId
            If NtQueryInformationProcess(handle, 0, info, Marshal.SizeOf(info), returned) = 0 Then
                _parentId = info.InheritedFromUniqueProcessId.ToInt32()
            End If
            CloseHandle(handle)
            Return _parentId
        End Function

        ''' <summary>
        ''' The account that owns the process, or "" when the process may not be opened or its owner
        ''' has no account name, as Windows gives for such a process.
        ''' </summary>
        Public Function OwnerName() As String
            Dim owner As IntPtr
            Dim descriptor As IntPtr
            Dim name As New StringBuilder(256)
            Dim domain As New StringBuilder(256)
            Dim nameSize As Integer = name.Capacity
            Dim domainSize As Integer = domain.Capacity
            Dim use As Integer
            Dim result As String = ""
            Dim handle As IntPtr = OpenProcess(READ_CONTROL, False, _process.Id)
            If handle = IntPtr.Zero Then Return result
            If GetSecurityInfo(handle, SE_KERNEL_OBJECT, OWNER_SECURITY_INFORMATION, owner, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, descriptor) = 0 Then
                If LookupAccountSid(IntPtr.Zero, owner, name, nameSize, domain, domainSize, use) Then
                    result = name.ToString()
                End If
                LocalFree(descriptor)
            End If
            CloseHandle(handle)
            Return result
        End Function
    End Class
End Namespace
