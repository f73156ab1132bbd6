' Stand-in for DevComponents DotNetBar (DevComponents.DotNetBar), a WinForms control suite not
' served here. Only the members the project calls, done plainly on System.Windows.Forms: a Bar
' shows its items on a ToolStrip and raises each ButtonItem's Click, a ButtonItem with SubItems
' drops them down, ContextMenuBar.SetContextMenuEx gives a control a ContextMenuStrip, and the
' style types keep their values and draw nothing special.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DotNetBar

    Public Enum eStyle
        Office2007Blue
    End Enum

    Public Enum eBarType
        Toolbar
        StatusBar
    End Enum

    Public Enum eBorderType
        None
        SingleLine
    End Enum

    Public Enum eButtonStyle
        [Default]
        ImageAndText
    End Enum

    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
    End Enum

    Public Enum eCornerType
        Inherit
        Square
    End Enum

    Public Enum eDotNetBarStyle
        Office2007
        StyleManagerControlled
    End Enum

    Public Enum eGrabHandleStyle
        None
        ResizeHandle
    End Enum

    Public Enum eProgressItemType
        Standard
        Marquee
    End Enum

    Public Enum eButtonColor
        BlueWithBackground
        OrangeWithBackground
    End Enum

    ''' <summary>A Form; the Office 2007 look is not drawn.</summary>
    Public Class Office2007Form
        Inherits Form
    End Class

    ''' <summary>Keeps the chosen style and tint for the whole application; draws nothing.</summary>
    Public Class StyleManager
        Inherits Component

        Private Shared _style As eStyle

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property ManagerStyle As eStyle
            Get
                Return _style
            End Get
            Set(ByVal value As eStyle)
                _style = value
            End Set
        End Property

        Public Shared Property ColorTint As Color

        Public Shared Sub ChangeStyle(ByVal newStyle As eStyle, ByVal blendColor As Color)
            _style = newStyle
            ColorTint = blendColor
        End Sub
    End Class

    ''' <summary>An entry of a Bar or of a drop-down; shown through a ToolStripItem.</summary>
    Public MustInherit Class BaseItem
        ' Shown before the item when BeginGroup is set.
        Friend ReadOnly Separator As New ToolStripSeparator With {.Available = False}
        Private _name As String = ""
        Private _visible As Boolean = True
        Private _beginGroup As Boolean

        Friend MustOverride ReadOnly Property ItemView As ToolStripItem

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
                ItemView.Name = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return ItemView.Text
            End Get
            Set(ByVal value As String)
                ItemView.Text = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                ItemView.Available = value
                Separator.Available = value AndAlso _beginGroup
            End Set
        End Property

        Public Property BeginGroup As Boolean
            Get
                Return _beginGroup
            End Get
            Set(ByVal value As Boolean)
                _beginGroup = value
                Separator.Available = value AndAlso _visible
            End Set
        End Property
    End Class

    ''' <summary>Items of a Bar or sub-items of a ButtonItem, kept in step with the ToolStrip items that show them.</summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        ' Where the views go; SetContextMenuEx moves them to a ContextMenuStrip.
        Friend Target As ToolStripItemCollection

        Friend Sub New(ByVal target As ToolStripItemCollection)
            Me.Target = target
        End Sub

        Public Sub AddRange(ByVal items As BaseItem())
            For Each item As BaseItem In items
                Add(item)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseItem)
            MyBase.InsertItem(index, item)
            Target.Insert(index * 2, item.Separator)
            Target.Insert(index * 2 + 1, item.ItemView)
        End Sub
    End Class

    ''' <summary>A button, shown as a ToolStripMenuItem: a click raises Click, and SubItems drop down from it.</summary>
    Public Class ButtonItem
        Inherits BaseItem

        Friend ReadOnly View As New ToolStripMenuItem
        Private ReadOnly _subItems As SubItemsCollection
        Private _enabled As Boolean = True
        Private _image As Image
        Private _imageFixedSize As Size

        Public Event Click As EventHandler

        Public Sub New()
            _subItems = New SubItemsCollection(View.DropDownItems)
            AddHandler View.Click, AddressOf OnViewClick
        End Sub

        Public Sub New(ByVal sName As String, ByVal ItemText As String)
            Me.New()
            Name = sName
            Text = ItemText
        End Sub

        Friend Overrides ReadOnly Property ItemView As ToolStripItem
            Get
                Return View
            End Get
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return _subItems
            End Get
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                View.Enabled = value
            End Set
        End Property

        Public Property AutoExpandOnClick As Boolean

        Public Property ButtonStyle As eButtonStyle

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                ShowImage()
            End Set
        End Property

        Public Property ImageFixedSize As Size
            Get
                Return _imageFixedSize
            End Get
            Set(ByVal value As Size)
                _imageFixedSize = value
                ShowImage()
            End Set
        End Property

        Private Sub ShowImage()
            If _image Is Nothing OrElse _imageFixedSize.IsEmpty Then
                View.Image = _image
            Else
                View.Image = New Bitmap(_image, _imageFixedSize)
                View.ImageScaling = ToolStripItemImageScaling.None
            End If
        End Sub

        ''' <summary>A new item with the same values, copies of the sub-items and the same Click handlers.</summary>
        Public Function Copy() As BaseItem
            Dim c As New ButtonItem(Name, Text)
            c.Enabled = Enabled
            c.Visible = Visible
            c.BeginGroup = BeginGroup
            c.AutoExpandOnClick = AutoExpandOnClick
            c.ButtonStyle = ButtonStyle
            c._image = _image
            c.ImageFixedSize = ImageFixedSize
            c.ClickEvent = ClickEvent
            For Each s As BaseItem In SubItems
                If TypeOf s Is ButtonItem Then c.SubItems.Add(CType(s, ButtonItem).Copy())
            Next
            Return c
        End Function

        Private Sub OnViewClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A text entry, shown as a ToolStripLabel.</summary>
    Public Class LabelItem
        Inherits BaseItem

        Friend ReadOnly View As New ToolStripLabel

        Friend Overrides ReadOnly Property ItemView As ToolStripItem
            Get
                Return View
            End Get
        End Property

        Public Property PaddingLeft As Integer
            Get
                Return View.Padding.Left
            End Get
            Set(ByVal value As Integer)
                View.Padding = New Padding(value, View.Padding.Top, View.Padding.Right, View.Padding.Bottom)
            End Set
        End Property

        Public Property PaddingRight As Integer
            Get
                Return View.Padding.Right
            End Get
            Set(ByVal value As Integer)
                View.Padding = New Padding(View.Padding.Left, View.Padding.Top, value, View.Padding.Bottom)
            End Set
        End Property

        Public Property SingleLineColor As Color

        Public Property Stretch As Boolean
    End Class

    ''' <summary>A bar of items, shown on a ToolStrip that fills it.</summary>
    Public Class Bar
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}
        Private ReadOnly _items As New SubItemsCollection(Strip.Items)

        Public Sub New()
            Controls.Add(Strip)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return _items
            End Get
        End Property

        Public Property AntiAlias As Boolean
        Public Property BarType As eBarType
        Public Property GrabHandleStyle As eGrabHandleStyle
        Public Property ItemSpacing As Integer
        Public Property RoundCorners As Boolean
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Strip.Font = Font
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Holds context menus; not shown itself. SetContextMenuEx gives a control the menu of an item's SubItems.</summary>
    Public Class ContextMenuBar
        Inherits Bar

        Public Sub New()
            Visible = False
        End Sub

        Public Sub SetContextMenuEx(ByVal ctrl As Control, ByVal item As BaseItem)
            Dim button As ButtonItem = TryCast(item, ButtonItem)
            If button Is Nothing Then Return
            Dim menu As New ContextMenuStrip
            ' The sub-items' views move to the menu, and later sub-items go there too.
            Dim views(button.SubItems.Target.Count - 1) As ToolStripItem
            button.SubItems.Target.CopyTo(views, 0)
            menu.Items.AddRange(views)
            button.SubItems.Target = menu.Items
            ctrl.ContextMenuStrip = menu
        End Sub
    End Class

    ''' <summary>A color of an ItemStyle, taken from a color scheme part; kept, not drawn.</summary>
    Public Class ColorEx
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    ''' <summary>The look of a PanelEx; kept, not drawn, except that a SingleLine border gives the panel a plain one.</summary>
    Public Class ItemStyle
        Private ReadOnly _panel As Panel
        Private _border As eBorderType

        Friend Sub New(ByVal panel As Panel)
            _panel = panel
        End Sub

        Public Property Border As eBorderType
            Get
                Return _border
            End Get
            Set(ByVal value As eBorderType)
                _border = value
                _panel.BorderStyle = If(value = eBorderType.SingleLine, BorderStyle.FixedSingle, BorderStyle.None)
            End Set
        End Property

        Public Property Alignment As StringAlignment
        Public Property GradientAngle As Integer
        Public ReadOnly Property BackColor1 As New ColorEx
        Public ReadOnly Property BackColor2 As New ColorEx
        Public ReadOnly Property BorderColor As New ColorEx
        Public ReadOnly Property ForeColor As New ColorEx
    End Class

    ''' <summary>A Panel painted in its CanvasColor.</summary>
    Public Class PanelEx
        Inherits Panel

        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As ItemStyle

        Public Sub New()
            Style = New ItemStyle(Me)
        End Sub

        Public Property CanvasColor As Color
            Get
                Return BackColor
            End Get
            Set(ByVal value As Color)
                BackColor = value
            End Set
        End Property
    End Class

    ''' <summary>A Button; its colour table and style are kept, not drawn.</summary>
    Public Class ButtonX
        Inherits Button

        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
    End Class

    ''' <summary>Look of an element (background of a progress bar, nodes of a tree); kept, not drawn.</summary>
    Public Class ElementStyle
        Inherits Component

        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
        Public Property Name As String
        Public Property TextColor As Color
    End Class

End Namespace
