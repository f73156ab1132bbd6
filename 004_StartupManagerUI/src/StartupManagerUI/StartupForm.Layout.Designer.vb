Namespace StartupManagerUI
Partial Class StartupForm
    Inherits DevComponents.DotNetBar.Office2007Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartupForm))
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.cLogo = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.tmrCheck = New System.Windows.Forms.Timer(Me._components)
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.SectionPictureBoxes = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me._components)
        Me.imtop = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me._components)
        Me.SectionLabels = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me._components)
        Me.treeSections = New DevComponents.AdvTree.AdvTree()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.imgStList = New System.Windows.Forms.ImageList(Me._components)
        Me.imgStSmall = New System.Windows.Forms.ImageList(Me._components)
        Me.imgStBig = New System.Windows.Forms.ImageList(Me._components)
        Me.ListItems = New PrivavioStartupManager.NewListView()
        Me.BarMenu = New DevComponents.DotNetBar.Bar()
        Me.buttonStartApp = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonAdd = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopyAll = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopyDescription = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopyName = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopyPublisher = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopyTarget = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonSave = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonExit = New DevComponents.DotNetBar.ButtonItem()
        Me.barStatus = New DevComponents.DotNetBar.Bar()
        Me.labelStatus = New DevComponents.DotNetBar.LabelItem()
        Me.ContextMenuBar1 = New DevComponents.DotNetBar.ContextMenuBar()
        Me.ContextMenu = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConStartApp = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConAdd = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConCopyAll = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConCopyDescription = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConCopyName = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConCopyPublisher = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConCopyTarget = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConSave = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonConRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me._components)
        Me.cLogo.SuspendLayout()
        CType(Me.SectionPictureBoxes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imtop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SectionLabels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.treeSections, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'cLogo
        Me.cLogo.BackColor = System.Drawing.SystemColors.Control
        Me.cLogo.Controls.Add(Me.TitleLabel)
        Me.cLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cLogo.Dock = System.Windows.Forms.DockStyle.Top
        Me.cLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cLogo.Location = New System.Drawing.Point(0, 0)
        Me.cLogo.Name = "cLogo"
        Me.cLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cLogo.Size = New System.Drawing.Size(847, 37)
        Me.cLogo.TabIndex = 3
        Me.cLogo.TabStop = True
        'TitleLabel
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TitleLabel.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.SystemColors.Window
        Me.SectionLabels.SetIndex(Me.TitleLabel, CType(11, Short))
        Me.TitleLabel.Location = New System.Drawing.Point(3, 6)
        Me.TitleLabel.Name = "_lblx_11"
        Me.TitleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TitleLabel.Size = New System.Drawing.Size(242, 25)
        Me.TitleLabel.TabIndex = 4
        Me.TitleLabel.Tag = ""
        Me.TitleLabel.Text = "Privavio Startup Manager"
        'tmrCheck
        Me.tmrCheck.Interval = 200
        'FooterLabel
        Me.FooterLabel.AutoSize = True
        Me.FooterLabel.BackColor = System.Drawing.Color.Transparent
        Me.FooterLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FooterLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FooterLabel.ForeColor = System.Drawing.SystemColors.Window
        Me.SectionLabels.SetIndex(Me.FooterLabel, CType(0, Short))
        Me.FooterLabel.Location = New System.Drawing.Point(8, 456)
        Me.FooterLabel.Name = "_lblx_0"
        Me.FooterLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FooterLabel.Size = New System.Drawing.Size(0, 14)
        Me.FooterLabel.TabIndex = 2
        Me.FooterLabel.Tag = "8"
        'treeSections
        Me.treeSections.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.treeSections.AllowDrop = True
        Me.treeSections.BackColor = System.Drawing.SystemColors.Window
        Me.treeSections.BackgroundStyle.Class = "TreeBorderKey"
        Me.treeSections.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.treeSections.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeSections.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.treeSections.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAE482C43972"
        Me.treeSections.Location = New System.Drawing.Point(0, 70)
        Me.treeSections.Name = "treeSections"
        Me.treeSections.NodesConnector = Me.NodeConnector1
        Me.treeSections.NodeStyle = Me.ElementStyle1
        Me.treeSections.PathSeparator = ";"
        Me.treeSections.Size = New System.Drawing.Size(263, 368)
        Me.treeSections.Styles.Add(Me.ElementStyle1)
        Me.treeSections.TabIndex = 15
        Me.treeSections.Text = "tree"
        'NodeConnector1
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        'ElementStyle1
        Me.ElementStyle1.Class = ""
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        'imgStList
        Me.imgStList.ImageStream = CType(resources.GetObject("imgStList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgStList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgStList.Images.SetKeyName(0, "res_privavio")
        Me.imgStList.Images.SetKeyName(1, "res_ico")
        Me.imgStList.Images.SetKeyName(2, "res_loading")
        Me.imgStList.Images.SetKeyName(3, "res_critical")
        Me.imgStList.Images.SetKeyName(4, "res_startup")
        Me.imgStList.Images.SetKeyName(5, "res_missed")
        'imgStSmall
        Me.imgStSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgStSmall.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgStSmall.TransparentColor = System.Drawing.Color.Transparent
        'imgStBig
        Me.imgStBig.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgStBig.ImageSize = New System.Drawing.Size(32, 32)
        Me.imgStBig.TransparentColor = System.Drawing.Color.Transparent
        'ListItems
        Me.ListItems.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListItems.CheckBoxes = True
        Me.ListItems.ColumnBackcolor = Nothing
        Me.ContextMenuBar1.SetContextMenuEx(Me.ListItems, Me.ContextMenu)
        Me.ListItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ListItems.FullRowSelect = True
        Me.ListItems.Location = New System.Drawing.Point(263, 70)
        Me.ListItems.Name = "ListItems"
        Me.ListItems.OwnerListItem = Nothing
        Me.ListItems.ShowItemToolTips = True
        Me.ListItems.Size = New System.Drawing.Size(584, 368)
        Me.ListItems.TabIndex = 16
        Me.ListItems.UseCompatibleStateImageBehavior = False
        Me.ListItems.View = System.Windows.Forms.View.Details
        'BarMenu
        Me.BarMenu.AntiAlias = True
        Me.BarMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarMenu.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonStartApp, Me.buttonAdd, Me.buttonEdit, Me.buttonCopy, Me.buttonDelete, Me.buttonSave, Me.buttonRefresh, Me.buttonExit})
        Me.BarMenu.Location = New System.Drawing.Point(0, 37)
        Me.BarMenu.Name = "BarMenu"
        Me.BarMenu.RoundCorners = False
        Me.BarMenu.Size = New System.Drawing.Size(847, 33)
        Me.BarMenu.Stretch = True
        Me.BarMenu.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.BarMenu.TabIndex = 17
        Me.BarMenu.TabStop = False
        Me.BarMenu.Text = "BarMenu"
        'buttonStartApp
        Me.buttonStartApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonStartApp.Image = CType(resources.GetObject("buttonStartApp.Image"), System.Drawing.Image)
        Me.buttonStartApp.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonStartApp.Name = "buttonStartApp"
        Me.buttonStartApp.Text = "Start Application"
        'buttonAdd
        Me.buttonAdd.BeginGroup = True
        Me.buttonAdd.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonAdd.Image = CType(resources.GetObject("buttonAdd.Image"), System.Drawing.Image)
        Me.buttonAdd.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonAdd.Name = "buttonAdd"
        Me.buttonAdd.Text = "Add"
        'buttonEdit
        Me.buttonEdit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonEdit.Image = CType(resources.GetObject("buttonEdit.Image"), System.Drawing.Image)
        Me.buttonEdit.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonEdit.Name = "buttonEdit"
        Me.buttonEdit.Text = "Edit"
        'buttonCopy
        Me.buttonCopy.AutoExpandOnClick = True
        Me.buttonCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonCopy.Image = CType(resources.GetObject("buttonCopy.Image"), System.Drawing.Image)
        Me.buttonCopy.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonCopy.Name = "buttonCopy"
        Me.buttonCopy.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonCopyAll, Me.buttonCopyDescription, Me.buttonCopyName, Me.buttonCopyPublisher, Me.buttonCopyTarget})
        Me.buttonCopy.Text = "Copy"
        'buttonCopyAll
        Me.buttonCopyAll.Name = "buttonCopyAll"
        Me.buttonCopyAll.Text = "All"
        'buttonCopyDescription
        Me.buttonCopyDescription.BeginGroup = True
        Me.buttonCopyDescription.Name = "buttonCopyDescription"
        Me.buttonCopyDescription.Text = "Description"
        'buttonCopyName
        Me.buttonCopyName.Name = "buttonCopyName"
        Me.buttonCopyName.Text = "Name"
        'buttonCopyPublisher
        Me.buttonCopyPublisher.Name = "buttonCopyPublisher"
        Me.buttonCopyPublisher.Text = "Publisher"
        'buttonCopyTarget
        Me.buttonCopyTarget.Name = "buttonCopyTarget"
        Me.buttonCopyTarget.Text = "Target"
        'buttonDelete
        Me.buttonDelete.BeginGroup = True
        Me.buttonDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonDelete.Image = CType(resources.GetObject("buttonDelete.Image"), System.Drawing.Image)
        Me.buttonDelete.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonDelete.Name = "buttonDelete"
        Me.buttonDelete.Text = "Delete"
        'buttonSave
        Me.buttonSave.BeginGroup = True
        Me.buttonSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonSave.Enabled = False
        Me.buttonSave.Image = CType(resources.GetObject("buttonSave.Image"), System.Drawing.Image)
        Me.buttonSave.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonSave.Name = "buttonSave"
        Me.buttonSave.Text = "Save"
        'buttonRefresh
        Me.buttonRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonRefresh.Image = CType(resources.GetObject("buttonRefresh.Image"), System.Drawing.Image)
        Me.buttonRefresh.Name = "buttonRefresh"
        Me.buttonRefresh.Text = "Refresh"
        'buttonExit
        Me.buttonExit.BeginGroup = True
        Me.buttonExit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonExit.Image = CType(resources.GetObject("buttonExit.Image"), System.Drawing.Image)
        Me.buttonExit.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonExit.Name = "buttonExit"
        Me.buttonExit.Text = "Exit"
        'barStatus
        Me.barStatus.AccessibleDescription = "DotNetBar Bar (BarFooter)"
        Me.barStatus.AccessibleName = "BarFooter"
        Me.barStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.barStatus.AntiAlias = True
        Me.barStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.barStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelStatus})
        Me.barStatus.ItemSpacing = 2
        Me.barStatus.Location = New System.Drawing.Point(0, 438)
        Me.barStatus.Name = "barStatus"
        Me.barStatus.Size = New System.Drawing.Size(847, 18)
        Me.barStatus.Stretch = True
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barStatus.TabIndex = 122
        Me.barStatus.TabStop = False
        'labelStatus
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.PaddingLeft = 2
        Me.labelStatus.PaddingRight = 2
        Me.labelStatus.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.labelStatus.Stretch = True
        'ContextMenuBar1
        Me.ContextMenuBar1.AntiAlias = True
        Me.ContextMenuBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ContextMenu})
        Me.ContextMenuBar1.Location = New System.Drawing.Point(412, 222)
        Me.ContextMenuBar1.Name = "ContextMenuBar1"
        Me.ContextMenuBar1.Size = New System.Drawing.Size(136, 25)
        Me.ContextMenuBar1.Stretch = True
        Me.ContextMenuBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ContextMenuBar1.TabIndex = 123
        Me.ContextMenuBar1.TabStop = False
        Me.ContextMenuBar1.Text = "ContextMenuBar1"
        'ContextMenu
        Me.ContextMenu.AutoExpandOnClick = True
        Me.ContextMenu.Name = "ContextMenu"
        Me.ContextMenu.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonConStartApp, Me.buttonConAdd, Me.buttonConEdit, Me.buttonConCopy, Me.buttonConDelete, Me.buttonConSave, Me.buttonConRefresh})
        Me.ContextMenu.Text = "ContextMenu"
        'buttonConStartApp
        Me.buttonConStartApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonConStartApp.Image = CType(resources.GetObject("buttonConStartApp.Image"), System.Drawing.Image)
        Me.buttonConStartApp.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.buttonConStartApp.Name = "buttonConStartApp"
        Me.buttonConStartApp.Text = "Start Application"
        'buttonConAdd
        Me.buttonConAdd.BeginGroup = True
        Me.buttonConAdd.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonConAdd.Image = CType(resources.GetObject("buttonConAdd.Image"), System.Drawing.Image)
        Me.buttonConAdd.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.buttonConAdd.Name = "buttonConAdd"
        Me.buttonConAdd.Text = "Add"
        'buttonConEdit
        Me.buttonConEdit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonConEdit.Image = CType(resources.GetObject("buttonConEdit.Image"), System.Drawing.Image)
        Me.buttonConEdit.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.buttonConEdit.Name = "buttonConEdit"
        Me.buttonConEdit.Text = "Edit"
        'buttonConCopy
        Me.buttonConCopy.AutoExpandOnClick = True
        Me.buttonConCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonConCopy.Image = CType(resources.GetObject("buttonConCopy.Image"), System.Drawing.Image)
        Me.buttonConCopy.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.buttonConCopy.Name = "buttonConCopy"
        Me.buttonConCopy.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonConCopyAll, Me.buttonConCopyDescription, Me.buttonConCopyName, Me.buttonConCopyPublisher, Me.buttonConCopyTarget})
        Me.buttonConCopy.Text = "Copy"
        'buttonConCopyAll
        Me.buttonConCopyAll.Name = "buttonConCopyAll"
        Me.buttonConCopyAll.Text = "All"
        'buttonConCopyDescription
        Me.buttonConCopyDescription.BeginGroup = True
        Me.buttonConCopyDescription.Name = "buttonConCopyDescription"
        Me.buttonConCopyDescription.Text = "Description"
        'buttonConCopyName
        Me.buttonConCopyName.Name = "buttonConCopyName"
        Me.buttonConCopyName.Text = "Name"
        'buttonConCopyPublisher
        Me.buttonConCopyPublisher.Name = "buttonConCopyPublisher"
        Me.buttonConCopyPublisher.Text = "Publisher"
        'buttonConCopyTarget
        Me.buttonConCopyTarget.Name = "buttonConCopyTarget"
        Me.buttonConCopyTarget.Text = "Target"
        'buttonConDelete
        Me.buttonConDelete.BeginGroup = True
        Me.buttonConDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonConDelete.Image = CType(resources.GetObject("buttonConDelete.Image"), System.Drawing.Image)
        Me.buttonConDelete.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.buttonConDelete.Name = "buttonConDelete"
        Me.buttonConDelete.Text = "Delete"
        'buttonConSave
        Me.buttonConSave.BeginGroup = True
        Me.buttonConSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonConSave.Image = CType(resources.GetObject("buttonConSave.Image"), System.Drawing.Image)
        Me.buttonConSave.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.buttonConSave.Name = "buttonConSave"
        Me.buttonConSave.Text = "Save"
        'buttonConRefresh
        Me.buttonConRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonConRefresh.Image = CType(resources.GetObject("buttonConRefresh.Image"), System.Drawing.Image)
        Me.buttonConRefresh.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.buttonConRefresh.Name = "buttonConRefresh"
        Me.buttonConRefresh.Text = "Refresh"
        'StyleManager1
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007Blue
        'StartupForm
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(847, 456)
        Me.Controls.Add(Me.ContextMenuBar1)
        Me.Controls.Add(Me.ListItems)
        Me.Controls.Add(Me.treeSections)
        Me.Controls.Add(Me.barStatus)
        Me.Controls.Add(Me.FooterLabel)
        Me.Controls.Add(Me.BarMenu)
        Me.Controls.Add(Me.cLogo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "cMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Privavio Startup Manager"
        Me.cLogo.ResumeLayout(False)
        Me.cLogo.PerformLayout()
        CType(Me.SectionPictureBoxes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imtop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SectionLabels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.treeSections, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
