Imports System.Windows.Forms

''' <summary>
''' Open-file dialog in the shape of the old common-dialog control: set hOwner, InitDir and
''' Filter_Renamed ("Description|*.ext|..."), call ShowOpen, then read FileName ("" when cancelled).
''' </summary>
Public Class PrivavioDialogs

    Public hOwner As Integer
    Public InitDir As String = ""
    Public Filter_Renamed As String = ""
    Public FileName As String = ""

    Public Sub ShowOpen()
        Using dlg As New OpenFileDialog
            dlg.InitialDirectory = InitDir
            dlg.Filter = Filter_Renamed
            dlg.FileName = ""
            Dim owner As Control = Control.FromHandle(New IntPtr(hOwner))
            Dim result As DialogResult
            If owner IsNot Nothing Then
                result = dlg.ShowDialog(owner)
            Else
                result = dlg.ShowDialog()
            End If
            If result = DialogResult.OK Then FileName = dlg.FileName Else FileName = ""
        End Using
    End Sub

End Class
