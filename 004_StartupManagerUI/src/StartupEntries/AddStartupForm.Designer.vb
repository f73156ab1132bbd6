Namespace StartupEntries
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AddStartupForm
    Inherits DevComponents.DotNetBar.Office2007Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ItemToolTip As System.Windows.Forms.ToolTip
    Public WithEvents txtItemName As System.Windows.Forms.TextBox
    Public WithEvents cmbStart As System.Windows.Forms.ComboBox
    Public WithEvents txtPathToExe As System.Windows.Forms.TextBox
    Public WithEvents NameLabel As System.Windows.Forms.Label
    Public WithEvents StartLocationLabel As System.Windows.Forms.Label
    Public WithEvents HeaderLabel As System.Windows.Forms.Label
    Public WithEvents HeaderImage As System.Windows.Forms.PictureBox
    Public WithEvents Image2 As System.Windows.Forms.PictureBox
    Public WithEvents PathLabel As System.Windows.Forms.Label
    Public WithEvents cmdSelectManually As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents ImageArray As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents LabelArray As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddStartupForm))
        Me.ItemToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtItemName = New System.Windows.Forms.TextBox
        Me.cmbStart = New System.Windows.Forms.ComboBox
        Me.txtPathToExe = New System.Windows.Forms.TextBox
        Me.NameLabel = New System.Windows.Forms.Label
        Me.StartLocationLabel = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.HeaderImage = New System.Windows.Forms.PictureBox
        Me.Image2 = New System.Windows.Forms.PictureBox
        Me.PathLabel = New System.Windows.Forms.Label
        Me.cmdSelectManually = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.ImageArray = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.LabelArray = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.OKButton = New DevComponents.DotNetBar.ButtonX
        Me.CancelButton_Renamed = New DevComponents.DotNetBar.ButtonX
        Me.btnSelectFolder = New DevComponents.DotNetBar.ButtonX
        CType(Me.HeaderImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSelectManually, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabelArray, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtItemName
        '
        Me.txtItemName.AcceptsReturn = True
        Me.txtItemName.BackColor = System.Drawing.SystemColors.Window
        Me.txtItemName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtItemName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtItemName.Location = New System.Drawing.Point(8, 116)
        Me.txtItemName.MaxLength = 0
        Me.txtItemName.Name = "txtItemName"
        Me.txtItemName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtItemName.Size = New System.Drawing.Size(353, 22)
        Me.txtItemName.TabIndex = 2
        '
        'cmbStart
        '
        Me.cmbStart.BackColor = System.Drawing.SystemColors.Window
        Me.cmbStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbStart.Location = New System.Drawing.Point(8, 164)
        Me.cmbStart.Name = "cmbStart"
        Me.cmbStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbStart.Size = New System.Drawing.Size(353, 22)
        Me.cmbStart.TabIndex = 3
        '
        'txtPathToExe
        '
        Me.txtPathToExe.AcceptsReturn = True
        Me.txtPathToExe.BackColor = System.Drawing.SystemColors.Window
        Me.txtPathToExe.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPathToExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPathToExe.Location = New System.Drawing.Point(8, 68)
        Me.txtPathToExe.MaxLength = 0
        Me.txtPathToExe.Name = "txtPathToExe"
        Me.txtPathToExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPathToExe.Size = New System.Drawing.Size(310, 22)
        Me.txtPathToExe.TabIndex = 0
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.BackColor = System.Drawing.Color.Transparent
        Me.NameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.NameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelArray.SetIndex(Me.NameLabel, CType(3, Short))
        Me.NameLabel.Location = New System.Drawing.Point(5, 99)
        Me.NameLabel.Name = "_lblT_3"
        Me.NameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NameLabel.Size = New System.Drawing.Size(67, 14)
        Me.NameLabel.TabIndex = 9
        Me.NameLabel.Text = "Item Name:"
        '
        'StartLocationLabel
        '
        Me.StartLocationLabel.AutoSize = True
        Me.StartLocationLabel.BackColor = System.Drawing.Color.Transparent
        Me.StartLocationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StartLocationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelArray.SetIndex(Me.StartLocationLabel, CType(2, Short))
        Me.StartLocationLabel.Location = New System.Drawing.Point(5, 147)
        Me.StartLocationLabel.Name = "_lblT_2"
        Me.StartLocationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartLocationLabel.Size = New System.Drawing.Size(63, 14)
        Me.StartLocationLabel.TabIndex = 8
        Me.StartLocationLabel.Text = "When Start:"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.BackColor = System.Drawing.Color.Transparent
        Me.HeaderLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.HeaderLabel.Font = New System.Drawing.Font("Lucida Fax", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.HeaderLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelArray.SetIndex(Me.HeaderLabel, CType(0, Short))
        Me.HeaderLabel.Location = New System.Drawing.Point(5, 11)
        Me.HeaderLabel.Name = "_lblT_0"
        Me.HeaderLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HeaderLabel.Size = New System.Drawing.Size(148, 18)
        Me.HeaderLabel.TabIndex = 7
        Me.HeaderLabel.Text = "Add new application"
        '
        'HeaderImage
        '
        Me.HeaderImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.HeaderImage.Image = CType(resources.GetObject("_imgtop_9.Image"), System.Drawing.Image)
        Me.ImageArray.SetIndex(Me.HeaderImage, CType(9, Short))
        Me.HeaderImage.Location = New System.Drawing.Point(0, -1)
        Me.HeaderImage.Name = "_imgtop_9"
        Me.HeaderImage.Size = New System.Drawing.Size(382, 38)
        Me.HeaderImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HeaderImage.TabIndex = 10
        Me.HeaderImage.TabStop = False
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(0, 10)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(382, 29)
        Me.Image2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image2.TabIndex = 11
        Me.Image2.TabStop = False
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.BackColor = System.Drawing.Color.Transparent
        Me.PathLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PathLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelArray.SetIndex(Me.PathLabel, CType(1, Short))
        Me.PathLabel.Location = New System.Drawing.Point(5, 51)
        Me.PathLabel.Name = "_lblT_1"
        Me.PathLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PathLabel.Size = New System.Drawing.Size(70, 14)
        Me.PathLabel.TabIndex = 6
        Me.PathLabel.Text = "Path to Exe:"
        '
        'OKButton
        '
        Me.OKButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButton.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.OKButton.Location = New System.Drawing.Point(124, 201)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(110, 26)
        Me.OKButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OKButton.TabIndex = 12
        Me.OKButton.Text = "Add Item"
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButton_Renamed.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(251, 201)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(110, 26)
        Me.CancelButton_Renamed.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CancelButton_Renamed.TabIndex = 13
        Me.CancelButton_Renamed.Text = "Cancel"
        '
        'btnSelectFolder
        '
        Me.btnSelectFolder.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSelectFolder.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnSelectFolder.Location = New System.Drawing.Point(324, 68)
        Me.btnSelectFolder.Name = "btnSelectFolder"
        Me.btnSelectFolder.Size = New System.Drawing.Size(39, 22)
        Me.btnSelectFolder.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnSelectFolder.TabIndex = 14
        Me.btnSelectFolder.Text = "..."
        '
        'AddStartupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(372, 238)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSelectFolder)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.txtItemName)
        Me.Controls.Add(Me.cmbStart)
        Me.Controls.Add(Me.txtPathToExe)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.StartLocationLabel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.HeaderImage)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.PathLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Lucida Fax", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAddApplication"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add application"
        CType(Me.HeaderImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSelectManually, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabelArray, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OKButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButton_Renamed As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnSelectFolder As DevComponents.DotNetBar.ButtonX
#End Region
End Class
End Namespace
