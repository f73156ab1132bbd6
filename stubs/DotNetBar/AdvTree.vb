' Stand-in for DevComponents AdvTree (DevComponents.AdvTree, part of DotNetBar), not served here:
' an AdvTree shows its Nodes on a TreeView that fills it and raises NodeClick when a node is
' clicked or Node.RaiseClick is called. Styles and connectors keep their values, drawn plainly.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace AdvTree

    Public Class AdvTree
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
        Private ReadOnly _nodes As New NodeCollection(Tree.Nodes)

        Public Event NodeClick As EventHandler(Of TreeNodeMouseEventArgs)

        Public Sub New()
            Controls.Add(Tree)
            AddHandler Tree.NodeMouseClick, AddressOf OnTreeNodeMouseClick
            AddHandler Tree.AfterExpand, AddressOf OnTreeExpandedChanged
            AddHandler Tree.AfterCollapse, AddressOf OnTreeExpandedChanged
        End Sub

        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property

        ''' <summary>
        ''' The columns and their widths are only stored here: the TreeView shows each node's text
        ''' alone, with no header row, whereas DotNetBar's AdvTree draws its Columns as headers
        ''' above the nodes.
        ''' </summary>
        Public ReadOnly Property Columns As New Collection(Of ColumnHeader)
        Public ReadOnly Property Styles As New Collection(Of ElementStyle)
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property NodeStyle As ElementStyle
        Public Property NodesConnector As NodeConnector
        Public Property LicenseKey As String

        Public Property PathSeparator As String
            Get
                Return Tree.PathSeparator
            End Get
            Set(ByVal value As String)
                Tree.PathSeparator = value
            End Set
        End Property

        Public Property ImageList As ImageList
            Get
                Return Tree.ImageList
            End Get
            Set(ByVal value As ImageList)
                Tree.ImageList = value
            End Set
        End Property

        Public ReadOnly Property SelectedNode As Node
            Get
                If Tree.SelectedNode Is Nothing Then Return Nothing
                Return CType(Tree.SelectedNode.Tag, Node)
            End Get
        End Property

        ''' <summary>Index of the selected node among the shown (expanded) nodes, top to bottom; -1 for none.</summary>
        Public Property SelectedIndex As Integer
            Get
                Dim n As TreeNode = If(Tree.Nodes.Count > 0, Tree.Nodes(0), Nothing)
                Dim i As Integer = 0
                While n IsNot Nothing
                    If n Is Tree.SelectedNode Then Return i
                    n = n.NextVisibleNode
                    i += 1
                End While
                Return -1
            End Get
            Set(ByVal value As Integer)
                Dim n As TreeNode = If(Tree.Nodes.Count > 0 AndAlso value >= 0, Tree.Nodes(0), Nothing)
                For i As Integer = 1 To value
                    If n Is Nothing Then Exit For
                    n = n.NextVisibleNode
                Next
                Tree.SelectedNode = n
            End Set
        End Property

        Public Sub ExpandAll()
            Tree.ExpandAll()
        End Sub

        Friend Sub OnNodeClick(ByVal e As TreeNodeMouseEventArgs)
            RaiseEvent NodeClick(Me, e)
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            Tree.BackColor = BackColor
        End Sub

        Private Sub OnTreeNodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
            Tree.SelectedNode = e.Node
            OnNodeClick(New TreeNodeMouseEventArgs(CType(e.Node.Tag, Node), e.Button, e.Clicks, e.X, e.Y, e.Delta))
        End Sub

        Private Sub OnTreeExpandedChanged(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            CType(e.Node.Tag, Node).ShowImage()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A node, shown as a TreeNode; ImageExpandedIndex is shown while it is expanded.</summary>
    Public Class Node
        Friend ReadOnly View As New TreeNode
        Private ReadOnly _nodes As New NodeCollection(View.Nodes)
        Private _imageIndex As Integer = -1
        Private _imageExpandedIndex As Integer = -1

        Public Sub New(ByVal text As String)
            View.Text = text
            View.Tag = Me
        End Sub

        Public Property Name As String
            Get
                Return View.Name
            End Get
            Set(ByVal value As String)
                View.Name = value
            End Set
        End Property

        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property

        Public Property ImageIndex As Integer
            Get
                Return _imageIndex
            End Get
            Set(ByVal value As Integer)
                _imageIndex = value
                ShowImage()
            End Set
        End Property

        Public Property ImageExpandedIndex As Integer
            Get
                Return _imageExpandedIndex
            End Get
            Set(ByVal value As Integer)
                _imageExpandedIndex = value
                ShowImage()
            End Set
        End Property

        Friend Sub ShowImage()
            View.ImageIndex = If(View.IsExpanded AndAlso _imageExpandedIndex >= 0, _imageExpandedIndex, _imageIndex)
            View.SelectedImageIndex = View.ImageIndex
        End Sub

        ''' <summary>Raises the owning tree's NodeClick for this node, as a left click.</summary>
        Public Sub RaiseClick()
            Dim owner As AdvTree = If(View.TreeView Is Nothing, Nothing, TryCast(View.TreeView.Parent, AdvTree))
            If owner IsNot Nothing Then owner.OnNodeClick(New TreeNodeMouseEventArgs(Me, MouseButtons.Left, 1, 0, 0, 0))
        End Sub
    End Class

    ''' <summary>Nodes of a tree or of a node, kept in step with the TreeNodes that show them.</summary>
    Public Class NodeCollection
        Private ReadOnly _views As TreeNodeCollection

        Friend Sub New(ByVal views As TreeNodeCollection)
            _views = views
        End Sub

        Public Sub Add(ByVal node As Node)
            _views.Add(node.View)
            node.ShowImage()
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Node
            Get
                Return CType(_views(index).Tag, Node)
            End Get
        End Property
    End Class

    ''' <summary>A column of an AdvTree.</summary>
    Public Class ColumnHeader
        Public Property Name As String
        Public ReadOnly Property Width As New ColumnWidth
    End Class

    ''' <summary>Width of an AdvTree column: automatic or an absolute number of pixels.</summary>
    Public Class ColumnWidth
        Public Property AutoSize As Boolean
        Public Property Absolute As Integer
    End Class

    ''' <summary>The lines between nodes; its colour is kept.</summary>
    Public Class NodeConnector
        Inherits Component

        Public Property LineColor As Color
    End Class

    Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs

        Public ReadOnly Node As Node

        Public Sub New(ByVal node As Node, ByVal button As MouseButtons, ByVal clicks As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delta As Integer)
            MyBase.New(button, clicks, x, y, delta)
            Me.Node = node
        End Sub
    End Class

End Namespace
