<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdate
    Inherits DevComponents.DotNetBar.Office2007Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdate))
        Me.txtInf = New System.Windows.Forms.RichTextBox
        Me.tmr2 = New System.Windows.Forms.Timer(Me.components)
        Me.pic1 = New System.Windows.Forms.PictureBox
        Me.tmr = New System.Windows.Forms.Timer(Me.components)
        Me.lblUpdate = New System.Windows.Forms.Label
        Me.ProgBar = New DevComponents.DotNetBar.Controls.ProgressBarX
        Me._lblTitle_0 = New System.Windows.Forms.Label
        Me._imgtop_4 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.buttonCancel = New DevComponents.DotNetBar.ButtonX
        Me.buttonUpdate = New DevComponents.DotNetBar.ButtonX
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgtop_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtInf
        '
        Me.txtInf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInf.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtInf.Location = New System.Drawing.Point(12, 56)
        Me.txtInf.Name = "txtInf"
        Me.txtInf.Size = New System.Drawing.Size(411, 183)
        Me.txtInf.TabIndex = 1
        Me.txtInf.Text = ""
        '
        'tmr2
        '
        '
        'pic1
        '
        Me.pic1.Image = CType(resources.GetObject("pic1.Image"), System.Drawing.Image)
        Me.pic1.Location = New System.Drawing.Point(12, 274)
        Me.pic1.Name = "pic1"
        Me.pic1.Size = New System.Drawing.Size(32, 32)
        Me.pic1.TabIndex = 2
        Me.pic1.TabStop = False
        Me.pic1.Visible = False
        '
        'tmr
        '
        Me.tmr.Interval = 500
        '
        'lblUpdate
        '
        Me.lblUpdate.AutoSize = True
        Me.lblUpdate.Location = New System.Drawing.Point(12, 56)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(39, 13)
        Me.lblUpdate.TabIndex = 3
        Me.lblUpdate.Text = "Label1"
        Me.lblUpdate.Visible = False
        '
        'ProgBar
        '
        '
        '
        '
        Me.ProgBar.BackgroundStyle.Class = ""
        Me.ProgBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgBar.Location = New System.Drawing.Point(12, 245)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(411, 23)
        Me.ProgBar.TabIndex = 5
        Me.ProgBar.TextVisible = True
        Me.ProgBar.Visible = False
        '
        '_lblTitle_0
        '
        Me._lblTitle_0.AutoEllipsis = True
        Me._lblTitle_0.BackColor = System.Drawing.Color.Transparent
        Me._lblTitle_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTitle_0.Font = New System.Drawing.Font("Lucida Sans Unicode", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me._lblTitle_0.ForeColor = System.Drawing.Color.White
        Me._lblTitle_0.Location = New System.Drawing.Point(9, 10)
        Me._lblTitle_0.Name = "_lblTitle_0"
        Me._lblTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTitle_0.Size = New System.Drawing.Size(325, 30)
        Me._lblTitle_0.TabIndex = 26
        Me._lblTitle_0.Text = "PrivavioUpdate"
        '
        '_imgtop_4
        '
        Me._imgtop_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgtop_4.Image = CType(resources.GetObject("_imgtop_4.Image"), System.Drawing.Image)
        Me._imgtop_4.Location = New System.Drawing.Point(-3, -3)
        Me._imgtop_4.Name = "_imgtop_4"
        Me._imgtop_4.Size = New System.Drawing.Size(445, 47)
        Me._imgtop_4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgtop_4.TabIndex = 27
        Me._imgtop_4.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-30, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(595, 45)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 28
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.buttonCancel)
        Me.Panel1.Controls.Add(Me.buttonUpdate)
        Me.Panel1.Location = New System.Drawing.Point(209, 279)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(214, 29)
        Me.Panel1.TabIndex = 29
        '
        'buttonCancel
        '
        Me.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonCancel.Location = New System.Drawing.Point(110, 3)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(100, 23)
        Me.buttonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonCancel.TabIndex = 1
        Me.buttonCancel.Text = "Закрыть"
        '
        'buttonUpdate
        '
        Me.buttonUpdate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonUpdate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonUpdate.Location = New System.Drawing.Point(6, 3)
        Me.buttonUpdate.Name = "buttonUpdate"
        Me.buttonUpdate.Size = New System.Drawing.Size(100, 23)
        Me.buttonUpdate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonUpdate.TabIndex = 0
        Me.buttonUpdate.Text = "Проверка..."
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007Blue
        '
        'frmUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(435, 315)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me._lblTitle_0)
        Me.Controls.Add(Me._imgtop_4)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.lblUpdate)
        Me.Controls.Add(Me.pic1)
        Me.Controls.Add(Me.txtInf)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Обновление - Privavio AntiVirus"
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgtop_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents txtInf As System.Windows.Forms.RichTextBox
    Friend WithEvents tmr2 As System.Windows.Forms.Timer
    Friend WithEvents pic1 As System.Windows.Forms.PictureBox
    Friend WithEvents tmr As System.Windows.Forms.Timer
    Friend WithEvents lblUpdate As System.Windows.Forms.Label
    Friend WithEvents ProgBar As DevComponents.DotNetBar.Controls.ProgressBarX
    Public WithEvents _lblTitle_0 As System.Windows.Forms.Label
    Public WithEvents _imgtop_4 As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents buttonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonUpdate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
End Class
