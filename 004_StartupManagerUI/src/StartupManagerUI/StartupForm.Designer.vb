Namespace StartupManagerUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal e As Boolean)
        If e Then
            If _components IsNot Nothing Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(e)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private _components As System.ComponentModel.IContainer

    Public HelpToolTip As System.Windows.Forms.ToolTip
    Public WithEvents TitleLabel As System.Windows.Forms.Label
    Public WithEvents cLogo As System.Windows.Forms.Panel
    Public WithEvents tmrCheck As System.Windows.Forms.Timer
    Public WithEvents FooterLabel As System.Windows.Forms.Label
    Public WithEvents SectionPictureBoxes As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents imtop As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents SectionLabels As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Friend WithEvents treeSections As DevComponents.AdvTree.AdvTree
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents imgStList As System.Windows.Forms.ImageList
    Friend WithEvents imgStSmall As System.Windows.Forms.ImageList
    Friend WithEvents imgStBig As System.Windows.Forms.ImageList
    Friend WithEvents ListItems As DranoVio.NewListView
    Friend WithEvents BarMenu As DevComponents.DotNetBar.Bar
    Friend WithEvents buttonStartApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonAdd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonExit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
    Friend WithEvents buttonCopyAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopyDescription As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopyName As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopyPublisher As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopyTarget As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ContextMenuBar1 As DevComponents.DotNetBar.ContextMenuBar
    Friend WithEvents ContextMenu As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConStartApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConAdd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyDescription As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyName As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyPublisher As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyTarget As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager

    Public Registry As New PrivavioLibrary.PrivavioRegistry()
    Public Folders As New PrivavioLibrary.SpecialFolders()
    Private _currentItem As Short
    Private _itemCount As Short
    Public ItemCollection As Collection
    Private _groupPrograms As System.Windows.Forms.ListViewGroup
    Private _groupUserRunOnce As System.Windows.Forms.ListViewGroup
    Private _groupMachineRun As System.Windows.Forms.ListViewGroup
    Private _groupMachineRunOnce As System.Windows.Forms.ListViewGroup
    Private Group64Primary As System.Windows.Forms.ListViewGroup
    Private Group64Secondary As System.Windows.Forms.ListViewGroup
    Private _commonGroup As System.Windows.Forms.ListViewGroup
    Private _groupDisabled As System.Windows.Forms.ListViewGroup
    Private _selectedIndex As Short
    Private _columnWidths As Integer()
    Private _columnOrder As Integer()
    Private _lastSortColumn As Integer
    Private _sortDirection As Integer
    Private _configPath As String
    Private _baseFont As System.Drawing.Font = CType(System.Windows.Forms.Control.DefaultFont.Clone(), System.Drawing.Font)
    Private _fileVersionInfo As System.Diagnostics.FileVersionInfo
    Private IsIdle As Boolean = False
    Private ReloadPending As Boolean = False
    Private Use64BitRegistry As Boolean = PrivavioLibrary.Privavio64bit.Is64BitSystem()
    Private _iconCount As Short = 0
    Private FileManager As New PrivavioLibrary.PrivavioFiles()
End Class
End Namespace
