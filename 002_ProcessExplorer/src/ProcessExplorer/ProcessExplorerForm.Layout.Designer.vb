Imports EmbeddedAssemblyLoading

Namespace ProcessExplorer
Partial Friend Class ProcessExplorerForm
    Inherits DevComponents.DotNetBar.Office2007Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		If EmbeddedAssemblyLoader.DecryptAndValidate(40) Then
			Exit Sub
		End If
        _components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProcessExplorerForm))
        HelpToolTip = New System.Windows.Forms.ToolTip(_components)
        Me.txtFullPath = New System.Windows.Forms.TextBox
        Me.txtParentID = New System.Windows.Forms.TextBox
        Me.lblProcID = New System.Windows.Forms.Label
        Me.lblBoolMT = New System.Windows.Forms.Label
        Me.lblNumThreads = New System.Windows.Forms.Label
        Me.lblnumModules = New System.Windows.Forms.Label
        Me.lblProcTime = New System.Windows.Forms.Label
        Me.lblProcMem = New System.Windows.Forms.Label
        Me.tmrClose = New System.Windows.Forms.Timer(_components)
        Me.ProgressBarX1 = New DevComponents.DotNetBar.Controls.ProgressBarX
        Me._lblSplash_0 = New System.Windows.Forms.Label
        Me.ProgressLoading = New DevComponents.DotNetBar.Controls.ProgressBarX
        Me.lblAnalyzing = New System.Windows.Forms.Label
        Me.tmrProc = New System.Windows.Forms.Timer(_components)
        Me.cLogo = New System.Windows.Forms.Panel
        Me._lblx_11 = New System.Windows.Forms.Label
        Me.tmrStart = New System.Windows.Forms.Timer(_components)
        Me.xFrame = New System.Windows.Forms.GroupBox
        Me.Picture1 = New System.Windows.Forms.Panel
        Me.picProcIcon = New System.Windows.Forms.PictureBox
        Me.lblProcName = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me._cmdProcExp_0 = New System.Windows.Forms.Button
        Me._picContainer_2 = New System.Windows.Forms.PictureBox
        Me._picContainer_1 = New System.Windows.Forms.PictureBox
        Me._picContainer_0 = New System.Windows.Forms.PictureBox
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblq = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._lblTitle_0 = New System.Windows.Forms.Label
        Me.Image2 = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(_components)
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(_components)
        Me.cmdProcExp = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(_components)
        Me.TopImages = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(_components)
        Me.imtop = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(_components)
        Me.lblSplash = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(_components)
        Me.lblTitle = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(_components)
        Me.ExtraLabels = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(_components)
        Me.picContainer = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(_components)
        Me.xtLabel = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(_components)
        Me.ContextMenuBar1 = New DevComponents.DotNetBar.ContextMenuBar
        Me.ContextMenu = New DevComponents.DotNetBar.ButtonItem
        Me.listProcess = New PrivavioProcessViewer.NewListView
        Me.imgStBig = New System.Windows.Forms.ImageList(_components)
        Me.imgStList = New System.Windows.Forms.ImageList(_components)
        Me.buttonConCopyAll = New DevComponents.DotNetBar.ButtonItem
        Me.buttonConCopyDescription = New DevComponents.DotNetBar.ButtonItem
        Me.buttonConCopyName = New DevComponents.DotNetBar.ButtonItem
        Me.buttonConCopyPublisher = New DevComponents.DotNetBar.ButtonItem
        Me.buttonConCopyTarget = New DevComponents.DotNetBar.ButtonItem
        Me.BarMenu = New DevComponents.DotNetBar.Bar
        Me.buttonRefresh = New DevComponents.DotNetBar.ButtonItem
        Me.buttonTerminate = New DevComponents.DotNetBar.ButtonItem
        Me.buttonAdvanced = New DevComponents.DotNetBar.ButtonItem
        Me.buttonSearchOnline = New DevComponents.DotNetBar.ButtonItem
        Me.buttonSelectAll = New DevComponents.DotNetBar.ButtonItem
        Me.buttonCopy = New DevComponents.DotNetBar.ButtonItem
        Me.buttonCopyAll = New DevComponents.DotNetBar.ButtonItem
        Me.buttonExit = New DevComponents.DotNetBar.ButtonItem
        Me.ctreeProcess = New System.Windows.Forms.TreeView
        Me.imgStSmall = New System.Windows.Forms.ImageList(_components)
        Me.barStatus = New DevComponents.DotNetBar.Bar
        Me.labelStatus = New DevComponents.DotNetBar.LabelItem
        Me.picLoading = New DevComponents.DotNetBar.PanelEx
        Me.picTerminating = New DevComponents.DotNetBar.PanelEx
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(_components)
        Me.cLogo.SuspendLayout()
        Me.xFrame.SuspendLayout()
        Me.Picture1.SuspendLayout()
        CType(Me.picProcIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picContainer_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picContainer_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picContainer_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdProcExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imtop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblSplash, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExtraLabels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xtLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picLoading.SuspendLayout()
        Me.picTerminating.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFullPath
        '
        Me.txtFullPath.AcceptsReturn = True
        Me.txtFullPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtFullPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFullPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFullPath.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(5068), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFullPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFullPath.Location = New System.Drawing.Point(8, 64)
        Me.txtFullPath.MaxLength = 0
        Me.txtFullPath.Name = EmbeddedAssemblyLoader.DecryptString(5082)
        Me.txtFullPath.ReadOnly = True
        Me.txtFullPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFullPath.Size = New System.Drawing.Size(229, 14)
        Me.txtFullPath.TabIndex = 8
        Me.HelpToolTip.SetToolTip(Me.txtFullPath, EmbeddedAssemblyLoader.DecryptString(5108))
        '
        'txtParentID
        '
        Me.txtParentID.AcceptsReturn = True
        Me.txtParentID.BackColor = System.Drawing.SystemColors.Window
        Me.txtParentID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtParentID.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(5164), 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParentID.ForeColor = System.Drawing.Color.Black
        Me.txtParentID.Location = New System.Drawing.Point(100, 128)
        Me.txtParentID.MaxLength = 0
        Me.txtParentID.Name = EmbeddedAssemblyLoader.DecryptString(5178)
        Me.txtParentID.ReadOnly = True
        Me.txtParentID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtParentID.Size = New System.Drawing.Size(141, 14)
        Me.txtParentID.TabIndex = 7
        Me.txtParentID.Text = EmbeddedAssemblyLoader.DecryptString(5204)
        Me.txtParentID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.HelpToolTip.SetToolTip(Me.txtParentID, EmbeddedAssemblyLoader.DecryptString(5226))
        '
        'lblProcID
        '
        Me.lblProcID.BackColor = System.Drawing.Color.Transparent
        Me.lblProcID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcID.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(5330), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcID.Location = New System.Drawing.Point(104, 104)
        Me.lblProcID.Name = EmbeddedAssemblyLoader.DecryptString(5344)
        Me.lblProcID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcID.Size = New System.Drawing.Size(133, 17)
        Me.lblProcID.TabIndex = 21
        Me.lblProcID.Text = EmbeddedAssemblyLoader.DecryptString(5366)
        Me.lblProcID.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HelpToolTip.SetToolTip(Me.lblProcID, EmbeddedAssemblyLoader.DecryptString(5388))
        '
        'lblBoolMT
        '
        Me.lblBoolMT.BackColor = System.Drawing.Color.Transparent
        Me.lblBoolMT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBoolMT.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(5458), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBoolMT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBoolMT.Location = New System.Drawing.Point(108, 152)
        Me.lblBoolMT.Name = EmbeddedAssemblyLoader.DecryptString(5472)
        Me.lblBoolMT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBoolMT.Size = New System.Drawing.Size(129, 17)
        Me.lblBoolMT.TabIndex = 19
        Me.lblBoolMT.Text = EmbeddedAssemblyLoader.DecryptString(5494)
        Me.lblBoolMT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HelpToolTip.SetToolTip(Me.lblBoolMT, EmbeddedAssemblyLoader.DecryptString(5518))
        '
        'lblNumThreads
        '
        Me.lblNumThreads.BackColor = System.Drawing.Color.Transparent
        Me.lblNumThreads.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumThreads.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(5602), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumThreads.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumThreads.Location = New System.Drawing.Point(108, 168)
        Me.lblNumThreads.Name = EmbeddedAssemblyLoader.DecryptString(5616)
        Me.lblNumThreads.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumThreads.Size = New System.Drawing.Size(129, 17)
        Me.lblNumThreads.TabIndex = 17
        Me.lblNumThreads.Text = EmbeddedAssemblyLoader.DecryptString(5646)
        Me.lblNumThreads.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HelpToolTip.SetToolTip(Me.lblNumThreads, EmbeddedAssemblyLoader.DecryptString(5652))
        '
        'lblnumModules
        '
        Me.lblnumModules.BackColor = System.Drawing.Color.Transparent
        Me.lblnumModules.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnumModules.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(5720), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnumModules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblnumModules.Location = New System.Drawing.Point(108, 184)
        Me.lblnumModules.Name = EmbeddedAssemblyLoader.DecryptString(5734)
        Me.lblnumModules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnumModules.Size = New System.Drawing.Size(129, 17)
        Me.lblnumModules.TabIndex = 14
        Me.lblnumModules.Text = EmbeddedAssemblyLoader.DecryptString(5764)
        Me.lblnumModules.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HelpToolTip.SetToolTip(Me.lblnumModules, EmbeddedAssemblyLoader.DecryptString(5770))
        '
        'lblProcTime
        '
        Me.lblProcTime.BackColor = System.Drawing.Color.Transparent
        Me.lblProcTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcTime.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(5902), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcTime.Location = New System.Drawing.Point(108, 200)
        Me.lblProcTime.Name = EmbeddedAssemblyLoader.DecryptString(5916)
        Me.lblProcTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcTime.Size = New System.Drawing.Size(129, 17)
        Me.lblProcTime.TabIndex = 13
        Me.lblProcTime.Text = EmbeddedAssemblyLoader.DecryptString(5942)
        Me.lblProcTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HelpToolTip.SetToolTip(Me.lblProcTime, EmbeddedAssemblyLoader.DecryptString(5948))
        '
        'lblProcMem
        '
        Me.lblProcMem.BackColor = System.Drawing.Color.Transparent
        Me.lblProcMem.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcMem.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6030), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcMem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcMem.Location = New System.Drawing.Point(120, 216)
        Me.lblProcMem.Name = EmbeddedAssemblyLoader.DecryptString(6044)
        Me.lblProcMem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcMem.Size = New System.Drawing.Size(105, 17)
        Me.lblProcMem.TabIndex = 10
        Me.lblProcMem.Text = EmbeddedAssemblyLoader.DecryptString(6068)
        Me.lblProcMem.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.HelpToolTip.SetToolTip(Me.lblProcMem, EmbeddedAssemblyLoader.DecryptString(6074))
        '
        'ProgressBarX1
        '
        Me.ProgressBarX1.BackgroundStyle.Class = ""
        Me.ProgressBarX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarX1.ChunkColor = System.Drawing.Color.Red
        Me.ProgressBarX1.ChunkColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ProgressBarX1.FocusCuesEnabled = False
        Me.ProgressBarX1.Location = New System.Drawing.Point(16, 56)
        Me.ProgressBarX1.Name = EmbeddedAssemblyLoader.DecryptString(6144)
        Me.ProgressBarX1.ProgressType = DevComponents.DotNetBar.eProgressItemType.Marquee
        Me.ProgressBarX1.Size = New System.Drawing.Size(274, 23)
        Me.ProgressBarX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ProgressBarX1.TabIndex = 47
        Me.ProgressBarX1.TabStop = False
        Me.ProgressBarX1.Text = EmbeddedAssemblyLoader.DecryptString(6174)
        '
        '_lblSplash_0
        '
        Me._lblSplash_0.AutoSize = True
        Me._lblSplash_0.BackColor = System.Drawing.Color.Transparent
        Me._lblSplash_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblSplash_0.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6204), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me._lblSplash_0.ForeColor = System.Drawing.Color.Black
        Me.lblSplash.SetIndex(Me._lblSplash_0, CType(0, Short))
        Me._lblSplash_0.Location = New System.Drawing.Point(12, 25)
        Me._lblSplash_0.Name = EmbeddedAssemblyLoader.DecryptString(6220)
        Me._lblSplash_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblSplash_0.Size = New System.Drawing.Size(209, 14)
        Me._lblSplash_0.TabIndex = 41
        Me._lblSplash_0.Text = EmbeddedAssemblyLoader.DecryptString(6248)
        '
        'ProgressLoading
        '
        Me.ProgressLoading.BackgroundStyle.Class = ""
        Me.ProgressLoading.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressLoading.FocusCuesEnabled = False
        Me.ProgressLoading.Location = New System.Drawing.Point(16, 56)
        Me.ProgressLoading.Name = EmbeddedAssemblyLoader.DecryptString(6318)
        Me.ProgressLoading.Size = New System.Drawing.Size(326, 23)
        Me.ProgressLoading.TabIndex = 46
        Me.ProgressLoading.TabStop = False
        Me.ProgressLoading.Text = EmbeddedAssemblyLoader.DecryptString(6352)
        '
        'lblAnalyzing
        '
        Me.lblAnalyzing.AutoEllipsis = True
        Me.lblAnalyzing.BackColor = System.Drawing.Color.Transparent
        Me.lblAnalyzing.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAnalyzing.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6382), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblAnalyzing.ForeColor = System.Drawing.Color.Black
        Me.lblSplash.SetIndex(Me.lblAnalyzing, CType(1, Short))
        Me.lblAnalyzing.Location = New System.Drawing.Point(16, 24)
        Me.lblAnalyzing.Name = EmbeddedAssemblyLoader.DecryptString(6398)
        Me.lblAnalyzing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAnalyzing.Size = New System.Drawing.Size(326, 14)
        Me.lblAnalyzing.TabIndex = 37
        Me.lblAnalyzing.Text = EmbeddedAssemblyLoader.DecryptString(6426)
        '
        'tmrProc
        '
        Me.tmrProc.Interval = 2000
        '
        'cLogo
        '
        Me.cLogo.BackColor = System.Drawing.SystemColors.Control
        Me.cLogo.Controls.Add(Me._lblx_11)
        Me.cLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cLogo.Dock = System.Windows.Forms.DockStyle.Top
        Me.cLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cLogo.Location = New System.Drawing.Point(0, 0)
        Me.cLogo.Name = EmbeddedAssemblyLoader.DecryptString(6490)
        Me.cLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cLogo.Size = New System.Drawing.Size(784, 37)
        Me.cLogo.TabIndex = 28
        Me.cLogo.TabStop = True
        '
        '_lblx_11
        '
        Me._lblx_11.AutoSize = True
        Me._lblx_11.BackColor = System.Drawing.Color.Transparent
        Me._lblx_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblx_11.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6504), 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me._lblx_11.ForeColor = System.Drawing.SystemColors.Window
        Me.ExtraLabels.SetIndex(Me._lblx_11, CType(11, Short))
        Me._lblx_11.Location = New System.Drawing.Point(8, 6)
        Me._lblx_11.Name = EmbeddedAssemblyLoader.DecryptString(6520)
        Me._lblx_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblx_11.Size = New System.Drawing.Size(226, 25)
        Me._lblx_11.TabIndex = 29
        Me._lblx_11.Tag = EmbeddedAssemblyLoader.DecryptString(6540)
        Me._lblx_11.Text = EmbeddedAssemblyLoader.DecryptString(6556)
        '
        'tmrStart
        '
        Me.tmrStart.Interval = 500
        '
        'xFrame
        '
        Me.xFrame.BackColor = System.Drawing.SystemColors.Window
        Me.xFrame.Controls.Add(Me.Picture1)
        Me.xFrame.ForeColor = System.Drawing.SystemColors.WindowText
        Me.xFrame.Location = New System.Drawing.Point(456, 96)
        Me.xFrame.Name = EmbeddedAssemblyLoader.DecryptString(6602)
        Me.xFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.xFrame.Size = New System.Drawing.Size(273, 345)
        Me.xFrame.TabIndex = 5
        Me.xFrame.TabStop = False
        Me.xFrame.Text = EmbeddedAssemblyLoader.DecryptString(6618)
        Me.xFrame.Visible = False
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.Controls.Add(Me.picProcIcon)
        Me.Picture1.Controls.Add(Me.txtFullPath)
        Me.Picture1.Controls.Add(Me.txtParentID)
        Me.Picture1.Controls.Add(Me.lblProcName)
        Me.Picture1.Controls.Add(Me.Label11)
        Me.Picture1.Controls.Add(Me.lblProcID)
        Me.Picture1.Controls.Add(Me.Label12)
        Me.Picture1.Controls.Add(Me.lblBoolMT)
        Me.Picture1.Controls.Add(Me.Label13)
        Me.Picture1.Controls.Add(Me.lblNumThreads)
        Me.Picture1.Controls.Add(Me.Label14)
        Me.Picture1.Controls.Add(Me.Label17)
        Me.Picture1.Controls.Add(Me.lblnumModules)
        Me.Picture1.Controls.Add(Me.lblProcTime)
        Me.Picture1.Controls.Add(Me.Label21)
        Me.Picture1.Controls.Add(Me.Label20)
        Me.Picture1.Controls.Add(Me.lblProcMem)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Location = New System.Drawing.Point(16, 24)
        Me.Picture1.Name = EmbeddedAssemblyLoader.DecryptString(6660)
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(249, 337)
        Me.Picture1.TabIndex = 6
        Me.Picture1.TabStop = True
        '
        'picProcIcon
        '
        Me.picProcIcon.BackColor = System.Drawing.SystemColors.Window
        Me.picProcIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.picProcIcon.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6680), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picProcIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picProcIcon.Location = New System.Drawing.Point(8, 8)
        Me.picProcIcon.Name = EmbeddedAssemblyLoader.DecryptString(6694)
        Me.picProcIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picProcIcon.Size = New System.Drawing.Size(36, 36)
        Me.picProcIcon.TabIndex = 9
        Me.picProcIcon.TabStop = False
        '
        'lblProcName
        '
        Me.lblProcName.AutoSize = True
        Me.lblProcName.BackColor = System.Drawing.Color.Transparent
        Me.lblProcName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcName.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6720), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcName.Location = New System.Drawing.Point(48, 28)
        Me.lblProcName.Name = EmbeddedAssemblyLoader.DecryptString(6734)
        Me.lblProcName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcName.Size = New System.Drawing.Size(122, 16)
        Me.lblProcName.TabIndex = 23
        Me.lblProcName.Text = EmbeddedAssemblyLoader.DecryptString(6760)
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6794), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(8, 104)
        Me.Label11.Name = EmbeddedAssemblyLoader.DecryptString(6808)
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(71, 15)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = EmbeddedAssemblyLoader.DecryptString(6826)
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6852), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(8, 152)
        Me.Label12.Name = EmbeddedAssemblyLoader.DecryptString(6866)
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(88, 15)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = EmbeddedAssemblyLoader.DecryptString(6884)
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6918), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(8, 168)
        Me.Label13.Name = EmbeddedAssemblyLoader.DecryptString(6932)
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(56, 15)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = EmbeddedAssemblyLoader.DecryptString(6950)
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(6970), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(8, 128)
        Me.Label14.Name = EmbeddedAssemblyLoader.DecryptString(6984)
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(68, 15)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = EmbeddedAssemblyLoader.DecryptString(7002)
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(7028), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(8, 184)
        Me.Label17.Name = EmbeddedAssemblyLoader.DecryptString(7042)
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(57, 15)
        Me.Label17.TabIndex = 15
        Me.Label17.Text = EmbeddedAssemblyLoader.DecryptString(7060)
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(7080), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(8, 200)
        Me.Label21.Name = EmbeddedAssemblyLoader.DecryptString(7094)
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(80, 15)
        Me.Label21.TabIndex = 12
        Me.Label21.Text = EmbeddedAssemblyLoader.DecryptString(7112)
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(7142), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(8, 216)
        Me.Label20.Name = EmbeddedAssemblyLoader.DecryptString(7156)
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(102, 15)
        Me.Label20.TabIndex = 11
        Me.Label20.Text = EmbeddedAssemblyLoader.DecryptString(7174)
        '
        '_cmdProcExp_0
        '
        Me._cmdProcExp_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdProcExp_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdProcExp_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProcExp.SetIndex(Me._cmdProcExp_0, CType(0, Short))
        Me._cmdProcExp_0.Location = New System.Drawing.Point(696, 144)
        Me._cmdProcExp_0.Name = EmbeddedAssemblyLoader.DecryptString(7208)
        Me._cmdProcExp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdProcExp_0.Size = New System.Drawing.Size(97, 25)
        Me._cmdProcExp_0.TabIndex = 4
        Me._cmdProcExp_0.Text = EmbeddedAssemblyLoader.DecryptString(7238)
        Me._cmdProcExp_0.UseVisualStyleBackColor = False
        Me._cmdProcExp_0.Visible = False
        '
        '_picContainer_2
        '
        Me._picContainer_2.BackColor = System.Drawing.SystemColors.Window
        Me._picContainer_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._picContainer_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._picContainer_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._picContainer_2.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(7256)), System.Drawing.Image)
        Me.picContainer.SetIndex(Me._picContainer_2, CType(2, Short))
        Me._picContainer_2.Location = New System.Drawing.Point(448, 336)
        Me._picContainer_2.Name = EmbeddedAssemblyLoader.DecryptString(7302)
        Me._picContainer_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picContainer_2.Size = New System.Drawing.Size(18, 18)
        Me._picContainer_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picContainer_2.TabIndex = 3
        Me._picContainer_2.TabStop = False
        Me._picContainer_2.Visible = False
        '
        '_picContainer_1
        '
        Me._picContainer_1.BackColor = System.Drawing.SystemColors.Window
        Me._picContainer_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._picContainer_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picContainer_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._picContainer_1.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(7336)), System.Drawing.Image)
        Me.picContainer.SetIndex(Me._picContainer_1, CType(1, Short))
        Me._picContainer_1.Location = New System.Drawing.Point(280, 352)
        Me._picContainer_1.Name = EmbeddedAssemblyLoader.DecryptString(7382)
        Me._picContainer_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picContainer_1.Size = New System.Drawing.Size(18, 18)
        Me._picContainer_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picContainer_1.TabIndex = 2
        Me._picContainer_1.TabStop = False
        Me._picContainer_1.Visible = False
        '
        '_picContainer_0
        '
        Me._picContainer_0.BackColor = System.Drawing.SystemColors.Window
        Me._picContainer_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._picContainer_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picContainer_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._picContainer_0.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(7416)), System.Drawing.Image)
        Me.picContainer.SetIndex(Me._picContainer_0, CType(0, Short))
        Me._picContainer_0.Location = New System.Drawing.Point(280, 328)
        Me._picContainer_0.Name = EmbeddedAssemblyLoader.DecryptString(7462)
        Me._picContainer_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picContainer_0.Size = New System.Drawing.Size(18, 18)
        Me._picContainer_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picContainer_0.TabIndex = 1
        Me._picContainer_0.TabStop = False
        Me._picContainer_0.Visible = False
        '
        'picIcon
        '
        Me.picIcon.BackColor = System.Drawing.Color.White
        Me.picIcon.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.picIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picIcon.Location = New System.Drawing.Point(272, 344)
        Me.picIcon.Name = EmbeddedAssemblyLoader.DecryptString(7496)
        Me.picIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picIcon.Size = New System.Drawing.Size(21, 21)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIcon.TabIndex = 0
        Me.picIcon.TabStop = False
        Me.picIcon.Visible = False
        '
        'lblq
        '
        Me.lblq.BackColor = System.Drawing.Color.Transparent
        Me.lblq.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblq.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(7514), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblq.ForeColor = System.Drawing.SystemColors.Window
        Me.lblq.Location = New System.Drawing.Point(16, 519)
        Me.lblq.Name = EmbeddedAssemblyLoader.DecryptString(7530)
        Me.lblq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblq.Size = New System.Drawing.Size(441, 15)
        Me.lblq.TabIndex = 27
        Me.lblq.Text = EmbeddedAssemblyLoader.DecryptString(7542)
        '
        '_Label1_1
        '
        Me._Label1_1.AutoSize = True
        Me._Label1_1.BackColor = System.Drawing.Color.Transparent
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(7648), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(8, 8)
        Me._Label1_1.Name = EmbeddedAssemblyLoader.DecryptString(7662)
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(160, 15)
        Me._Label1_1.TabIndex = 26
        Me._Label1_1.Text = EmbeddedAssemblyLoader.DecryptString(7684)
        '
        '_Label1_2
        '
        Me._Label1_2.AutoSize = True
        Me._Label1_2.BackColor = System.Drawing.Color.Transparent
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(7736), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
        Me._Label1_2.Location = New System.Drawing.Point(576, 8)
        Me._Label1_2.Name = EmbeddedAssemblyLoader.DecryptString(7750)
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(24, 15)
        Me._Label1_2.TabIndex = 25
        Me._Label1_2.Text = EmbeddedAssemblyLoader.DecryptString(7772)
        '
        '_lblTitle_0
        '
        Me._lblTitle_0.AutoSize = True
        Me._lblTitle_0.BackColor = System.Drawing.Color.Transparent
        Me._lblTitle_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTitle_0.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(7782), 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me._lblTitle_0.ForeColor = System.Drawing.Color.White
        Me.lblTitle.SetIndex(Me._lblTitle_0, CType(0, Short))
        Me._lblTitle_0.Location = New System.Drawing.Point(56, 40)
        Me._lblTitle_0.Name = EmbeddedAssemblyLoader.DecryptString(7796)
        Me._lblTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTitle_0.Size = New System.Drawing.Size(172, 22)
        Me._lblTitle_0.TabIndex = 24
        Me._lblTitle_0.Text = EmbeddedAssemblyLoader.DecryptString(7822)
        '
        'ContextMenuBar1
        '
        Me.ContextMenuBar1.AntiAlias = True
        Me.ContextMenuBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ContextMenu})
        Me.ContextMenuBar1.Location = New System.Drawing.Point(412, 387)
        Me.ContextMenuBar1.Name = EmbeddedAssemblyLoader.DecryptString(7858)
        Me.ContextMenuBar1.Size = New System.Drawing.Size(136, 25)
        Me.ContextMenuBar1.Stretch = True
        Me.ContextMenuBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ContextMenuBar1.TabIndex = 125
        Me.ContextMenuBar1.TabStop = False
        Me.ContextMenuBar1.Text = EmbeddedAssemblyLoader.DecryptString(7892)
        '
        'ContextMenu
        '
        Me.ContextMenu.AutoExpandOnClick = True
        Me.ContextMenu.Name = EmbeddedAssemblyLoader.DecryptString(7926)
        Me.ContextMenu.Text = EmbeddedAssemblyLoader.DecryptString(7952)
        '
        'listProcess
        '
        Me.listProcess.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listProcess.ColumnBackcolor = Nothing
        Me.ContextMenuBar1.SetContextMenuEx(Me.listProcess, Me.ContextMenu)
        Me.listProcess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listProcess.FullRowSelect = True
        Me.listProcess.GridLines = True
        Me.listProcess.LargeImageList = Me.imgStBig
        Me.listProcess.Location = New System.Drawing.Point(0, 70)
        Me.listProcess.Name = EmbeddedAssemblyLoader.DecryptString(7970)
        Me.listProcess.OwnerListItem = Nothing
        Me.listProcess.Size = New System.Drawing.Size(784, 421)
        Me.listProcess.SmallImageList = Me.imgStList
        Me.listProcess.TabIndex = 127
        Me.listProcess.UseCompatibleStateImageBehavior = False
        Me.listProcess.View = System.Windows.Forms.View.Details
        '
        'imgStBig
        '
        Me.imgStBig.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgStBig.ImageSize = New System.Drawing.Size(32, 32)
        Me.imgStBig.TransparentColor = System.Drawing.Color.Transparent
        '
        'imgStList
        '
        Me.imgStList.ImageStream = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(7996)), System.Windows.Forms.ImageListStreamer)
        Me.imgStList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgStList.Images.SetKeyName(0, EmbeddedAssemblyLoader.DecryptString(8042))
        Me.imgStList.Images.SetKeyName(1, EmbeddedAssemblyLoader.DecryptString(8062))
        Me.imgStList.Images.SetKeyName(2, EmbeddedAssemblyLoader.DecryptString(8102))
        Me.imgStList.Images.SetKeyName(3, EmbeddedAssemblyLoader.DecryptString(8142))
        Me.imgStList.Images.SetKeyName(4, EmbeddedAssemblyLoader.DecryptString(8182))
        Me.imgStList.Images.SetKeyName(5, EmbeddedAssemblyLoader.DecryptString(8200))
        '
        'buttonConCopyAll
        '
        Me.buttonConCopyAll.Name = EmbeddedAssemblyLoader.DecryptString(8242)
        Me.buttonConCopyAll.Text = EmbeddedAssemblyLoader.DecryptString(8278)
        '
        'buttonConCopyDescription
        '
        Me.buttonConCopyDescription.BeginGroup = True
        Me.buttonConCopyDescription.Name = EmbeddedAssemblyLoader.DecryptString(8298)
        Me.buttonConCopyDescription.Text = EmbeddedAssemblyLoader.DecryptString(8350)
        '
        'buttonConCopyName
        '
        Me.buttonConCopyName.Name = EmbeddedAssemblyLoader.DecryptString(8376)
        Me.buttonConCopyName.Text = EmbeddedAssemblyLoader.DecryptString(8414)
        '
        'buttonConCopyPublisher
        '
        Me.buttonConCopyPublisher.Name = EmbeddedAssemblyLoader.DecryptString(8426)
        Me.buttonConCopyPublisher.Text = EmbeddedAssemblyLoader.DecryptString(8474)
        '
        'buttonConCopyTarget
        '
        Me.buttonConCopyTarget.Name = EmbeddedAssemblyLoader.DecryptString(8496)
        Me.buttonConCopyTarget.Text = EmbeddedAssemblyLoader.DecryptString(8538)
        '
        'BarMenu
        '
        Me.BarMenu.AntiAlias = True
        Me.BarMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarMenu.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonRefresh, Me.buttonTerminate, Me.buttonAdvanced, Me.buttonSearchOnline, Me.buttonSelectAll, Me.buttonCopy, Me.buttonExit})
        Me.BarMenu.Location = New System.Drawing.Point(0, 37)
        Me.BarMenu.Name = EmbeddedAssemblyLoader.DecryptString(8554)
        Me.BarMenu.RoundCorners = False
        Me.BarMenu.Size = New System.Drawing.Size(784, 33)
        Me.BarMenu.Stretch = True
        Me.BarMenu.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.BarMenu.TabIndex = 124
        Me.BarMenu.TabStop = False
        Me.BarMenu.Text = EmbeddedAssemblyLoader.DecryptString(8572)
        '
        'buttonRefresh
        '
        Me.buttonRefresh.BeginGroup = True
        Me.buttonRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonRefresh.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(8584)), System.Drawing.Image)
        Me.buttonRefresh.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonRefresh.Name = EmbeddedAssemblyLoader.DecryptString(8626)
        Me.buttonRefresh.Text = EmbeddedAssemblyLoader.DecryptString(8656)
        Me.buttonRefresh.Visible = False
        '
        'buttonTerminate
        '
        Me.buttonTerminate.BeginGroup = True
        Me.buttonTerminate.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonTerminate.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(8674)), System.Drawing.Image)
        Me.buttonTerminate.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonTerminate.Name = EmbeddedAssemblyLoader.DecryptString(8720)
        Me.buttonTerminate.Text = EmbeddedAssemblyLoader.DecryptString(8754)
        '
        'buttonAdvanced
        '
        Me.buttonAdvanced.BeginGroup = True
        Me.buttonAdvanced.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonAdvanced.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(8792)), System.Drawing.Image)
        Me.buttonAdvanced.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonAdvanced.Name = EmbeddedAssemblyLoader.DecryptString(8836)
        Me.buttonAdvanced.Text = EmbeddedAssemblyLoader.DecryptString(8868)
        '
        'buttonSearchOnline
        '
        Me.buttonSearchOnline.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonSearchOnline.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(8912)), System.Drawing.Image)
        Me.buttonSearchOnline.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonSearchOnline.Name = EmbeddedAssemblyLoader.DecryptString(8964)
        Me.buttonSearchOnline.Text = EmbeddedAssemblyLoader.DecryptString(9004)
        '
        'buttonSelectAll
        '
        Me.buttonSelectAll.BeginGroup = True
        Me.buttonSelectAll.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonSelectAll.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(9034)), System.Drawing.Image)
        Me.buttonSelectAll.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonSelectAll.Name = EmbeddedAssemblyLoader.DecryptString(9080)
        Me.buttonSelectAll.Text = EmbeddedAssemblyLoader.DecryptString(9114)
        '
        'buttonCopy
        '
        Me.buttonCopy.AutoExpandOnClick = True
        Me.buttonCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonCopy.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(9138)), System.Drawing.Image)
        Me.buttonCopy.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonCopy.Name = EmbeddedAssemblyLoader.DecryptString(9174)
        Me.buttonCopy.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonCopyAll})
        Me.buttonCopy.Text = EmbeddedAssemblyLoader.DecryptString(9198)
        '
        'buttonCopyAll
        '
        Me.buttonCopyAll.Name = EmbeddedAssemblyLoader.DecryptString(9210)
        Me.buttonCopyAll.Text = EmbeddedAssemblyLoader.DecryptString(9240)
        '
        'buttonExit
        '
        Me.buttonExit.BeginGroup = True
        Me.buttonExit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonExit.Image = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(9260)), System.Drawing.Image)
        Me.buttonExit.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonExit.Name = EmbeddedAssemblyLoader.DecryptString(9296)
        Me.buttonExit.Text = EmbeddedAssemblyLoader.DecryptString(9320)
        '
        'ctreeProcess
        '
        Me.ctreeProcess.Location = New System.Drawing.Point(462, 376)
        Me.ctreeProcess.Name = EmbeddedAssemblyLoader.DecryptString(9332)
        Me.ctreeProcess.Size = New System.Drawing.Size(121, 65)
        Me.ctreeProcess.TabIndex = 128
        Me.ctreeProcess.Visible = False
        '
        'imgStSmall
        '
        Me.imgStSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgStSmall.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgStSmall.TransparentColor = System.Drawing.Color.Transparent
        '
        'barStatus
        '
        Me.barStatus.AccessibleDescription = EmbeddedAssemblyLoader.DecryptString(9360)
        Me.barStatus.AccessibleName = EmbeddedAssemblyLoader.DecryptString(9414)
        Me.barStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.barStatus.AntiAlias = True
        Me.barStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.barStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barStatus.Font = New System.Drawing.Font(EmbeddedAssemblyLoader.DecryptString(9444), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelStatus})
        Me.barStatus.ItemSpacing = 2
        Me.barStatus.Location = New System.Drawing.Point(0, 491)
        Me.barStatus.Name = EmbeddedAssemblyLoader.DecryptString(9460)
        Me.barStatus.Size = New System.Drawing.Size(784, 18)
        Me.barStatus.Stretch = True
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barStatus.TabIndex = 129
        Me.barStatus.TabStop = False
        '
        'labelStatus
        '
        Me.labelStatus.Name = EmbeddedAssemblyLoader.DecryptString(9482)
        Me.labelStatus.PaddingLeft = 2
        Me.labelStatus.PaddingRight = 2
        Me.labelStatus.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.labelStatus.Stretch = True
        '
        'picLoading
        '
        Me.picLoading.CanvasColor = System.Drawing.SystemColors.Control
        Me.picLoading.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.picLoading.Controls.Add(Me.ProgressLoading)
        Me.picLoading.Controls.Add(Me.lblAnalyzing)
        Me.picLoading.Location = New System.Drawing.Point(240, 320)
        Me.picLoading.Name = EmbeddedAssemblyLoader.DecryptString(9508)
        Me.picLoading.Size = New System.Drawing.Size(360, 100)
        Me.picLoading.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.picLoading.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.picLoading.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.picLoading.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.picLoading.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.picLoading.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.picLoading.Style.GradientAngle = 90
        Me.picLoading.TabIndex = 130
        Me.picLoading.Visible = False
        '
        'picTerminating
        '
        Me.picTerminating.CanvasColor = System.Drawing.SystemColors.Control
        Me.picTerminating.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.picTerminating.Controls.Add(Me.ProgressBarX1)
        Me.picTerminating.Controls.Add(Me._lblSplash_0)
        Me.picTerminating.Location = New System.Drawing.Point(240, 204)
        Me.picTerminating.Name = EmbeddedAssemblyLoader.DecryptString(9532)
        Me.picTerminating.Size = New System.Drawing.Size(305, 100)
        Me.picTerminating.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.picTerminating.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.picTerminating.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.picTerminating.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.picTerminating.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.picTerminating.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.picTerminating.Style.GradientAngle = 90
        Me.picTerminating.TabIndex = 131
        Me.picTerminating.Visible = False
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007Blue
        '
        'ProcessExplorerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(784, 509)
        Me.Controls.Add(Me.picTerminating)
        Me.Controls.Add(Me.picLoading)
        Me.Controls.Add(Me.ContextMenuBar1)
        Me.Controls.Add(Me.listProcess)
        Me.Controls.Add(Me.barStatus)
        Me.Controls.Add(Me.ctreeProcess)
        Me.Controls.Add(Me.BarMenu)
        Me.Controls.Add(Me.cLogo)
        Me.Controls.Add(Me.xFrame)
        Me.Controls.Add(Me._cmdProcExp_0)
        Me.Controls.Add(Me._picContainer_2)
        Me.Controls.Add(Me._picContainer_1)
        Me.Controls.Add(Me._picContainer_0)
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.lblq)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me._Label1_2)
        Me.Controls.Add(Me._lblTitle_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject(EmbeddedAssemblyLoader.DecryptString(9564)), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(8, 34)
        Me.Name = EmbeddedAssemblyLoader.DecryptString(9588)
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = EmbeddedAssemblyLoader.DecryptString(9622)
        Me.cLogo.ResumeLayout(False)
        Me.cLogo.PerformLayout()
        Me.xFrame.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        CType(Me.picProcIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picContainer_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picContainer_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picContainer_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdProcExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imtop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblSplash, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExtraLabels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picContainer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xtLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picLoading.ResumeLayout(False)
        Me.picTerminating.ResumeLayout(False)
        Me.picTerminating.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
