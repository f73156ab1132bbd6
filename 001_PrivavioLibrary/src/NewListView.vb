Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The list control of the process explorer and the startup manager: a ListView that keeps an icon
''' per key in its large and small image lists.
''' </summary>
Public Class NewListView
    Inherits ListView

    Public Property ColumnBackcolor As Color
    Public Property OwnerListItem As ListViewItem

    ''' <summary>
    ''' Puts the two icons under the key into LargeImageList and SmallImageList, creating the lists
    ''' when absent. An icon already under the key is replaced.
    ''' </summary>
    Public Sub AddIcon(ByVal key As String, ByVal largeIcon As Icon, ByVal smallIcon As Icon)
        If LargeImageList Is Nothing Then LargeImageList = NewImageList(32)
        If SmallImageList Is Nothing Then SmallImageList = NewImageList(16)
        PutIcon(LargeImageList, key, largeIcon)
        PutIcon(SmallImageList, key, smallIcon)
    End Sub

    Private Shared Function NewImageList(ByVal size As Integer) As ImageList
        Dim list As New ImageList
        list.ColorDepth = ColorDepth.Depth32Bit
        list.ImageSize = New Size(size, size)
        Return list
    End Function

    Private Shared Sub PutIcon(ByVal list As ImageList, ByVal key As String, ByVal ico As Icon)
        If ico Is Nothing Then Exit Sub
        If list.Images.ContainsKey(key) Then list.Images.RemoveByKey(key)
        list.Images.Add(key, ico)
    End Sub

End Class
