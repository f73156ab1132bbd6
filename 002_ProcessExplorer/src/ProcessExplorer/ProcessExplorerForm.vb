' Declares the process viewer window as a partial form class. It holds the control fields, a Win32
' window-update lock import, a few fields of working state, and the form's construction and
' disposal. The constructor only calls InitializeComponent, so any other setup has to happen in
' that call or after it. Field initializers have already built the two string lists and the
' registry helper before that call. Dispose releases the component container only on an explicit
' dispose, then always passes on to the base form.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports PrivavioLibrary
Imports PrivavioLibrary.PrivavioProcess
Imports System.Diagnostics.FileVersionInfo
Imports Microsoft.Win32

Namespace ProcessExplorer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ProcessExplorerForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Win32 LockWindowUpdate stops drawing in the window whose handle is passed, and a call with
    ''' zero lifts the lock. Only one window can be locked at a time, and a nonzero return means the
    ''' call succeeded.
    ''' </summary>
    Private Declare Function LockWindowUpdate Lib "User32" (ByVal hwnd As Integer) As Integer

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Public HelpToolTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new object to one of
    ''' these fields moves its handlers from the old object to the new one.
    ''' </summary>
    Public WithEvents tmrClose As System.Windows.Forms.Timer
    Public WithEvents _lblSplash_0 As System.Windows.Forms.Label
    Public WithEvents lblAnalyzing As System.Windows.Forms.Label
    Public WithEvents _lblx_11 As System.Windows.Forms.Label
    Public WithEvents cLogo As System.Windows.Forms.Panel
    Public WithEvents tmrStart As System.Windows.Forms.Timer
    Public WithEvents picProcIcon As System.Windows.Forms.PictureBox
    Public WithEvents txtFullPath As System.Windows.Forms.TextBox
    Public WithEvents txtParentID As System.Windows.Forms.TextBox
    Public WithEvents lblProcName As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents lblProcID As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents lblBoolMT As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents lblNumThreads As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents lblnumModules As System.Windows.Forms.Label
    Public WithEvents lblProcTime As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents lblProcMem As System.Windows.Forms.Label
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents xFrame As System.Windows.Forms.GroupBox
    Public WithEvents _cmdProcExp_0 As System.Windows.Forms.Button
    Public WithEvents _picContainer_2 As System.Windows.Forms.PictureBox
    Public WithEvents _picContainer_1 As System.Windows.Forms.PictureBox
    Public WithEvents _picContainer_0 As System.Windows.Forms.PictureBox
    Public WithEvents picIcon As System.Windows.Forms.PictureBox
    Public WithEvents lblq As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    ''' <summary>
    ''' These menu, bar and style fields use DotNetBar types, so they match the Office2007Form base
    ''' rather than the standard WinForms controls above.
    ''' </summary>
    Friend WithEvents ContextMenuBar1 As DevComponents.DotNetBar.ContextMenuBar
    Friend WithEvents buttonConCopyAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyDescription As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyName As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyPublisher As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonConCopyTarget As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents BarMenu As DevComponents.DotNetBar.Bar
    Friend WithEvents buttonTerminate As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonAdvanced As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonSearchOnline As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopyAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonSelectAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonExit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents listProcess As PrivavioProcessViewer.NewListView
    Friend WithEvents ctreeProcess As System.Windows.Forms.TreeView
    Friend WithEvents imgStList As System.Windows.Forms.ImageList
    Friend WithEvents imgStBig As System.Windows.Forms.ImageList
    Friend WithEvents imgStSmall As System.Windows.Forms.ImageList
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ProgressLoading As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ContextMenu As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ProgressBarX1 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents picLoading As DevComponents.DotNetBar.PanelEx
    Friend WithEvents picTerminating As DevComponents.DotNetBar.PanelEx
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager

    Private _processPath As String
    Private _selectedPath As String
    ''' <summary>
    ''' Short limits this value to the range -32768 to 32767.
    ''' </summary>
    Private _index As Short
    Public IsAnalyzing As Boolean
    Private _versionInfo As System.Diagnostics.FileVersionInfo
    Dim _formIcon As System.Drawing.Icon

    ''' <summary>
    ''' Field initializers run before the constructor body, so both lists exist, empty, before
    ''' InitializeComponent runs.
    ''' </summary>
    Dim _processNames As Collections.Generic.List(Of String) = New Collections.Generic.List(Of String)
    Dim _itemKeys As Collections.Generic.List(Of String) = New Collections.Generic.List(Of String)
    ''' <summary>
    ''' Each form instance creates its own registry helper at construction, so no other instance
    ''' shares it.
    ''' </summary>
    Dim _registry As PrivavioLibrary.PrivavioRegistry = New PrivavioLibrary.PrivavioRegistry

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call. From a finalizer, the managed
        ' components may already be finalized, so they are left alone.
        If disposing Then
            ' _components stays Nothing when the designer needed no container. Without this check,
            ' Dispose would throw a NullReferenceException.
            If _components IsNot Nothing Then
                _components.Dispose()
            End If
        End If
        ' Runs on both paths so that the base form always releases its own handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
