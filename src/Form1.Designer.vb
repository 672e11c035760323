<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnAddFolderFiles = New System.Windows.Forms.Button()
        Me.BtnRemoveAllFiles = New System.Windows.Forms.Button()
        Me.BtnRemoveFile = New System.Windows.Forms.Button()
        Me.BtnAddFile = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkSoftwareTag = New System.Windows.Forms.CheckBox()
        Me.txtSoftwareTag = New System.Windows.Forms.TextBox()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.ChkSubject = New System.Windows.Forms.CheckBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.ChkCaption = New System.Windows.Forms.CheckBox()
        Me.txtBZ = New System.Windows.Forms.TextBox()
        Me.ChkBZ = New System.Windows.Forms.CheckBox()
        Me.ChkAuthor = New System.Windows.Forms.CheckBox()
        Me.txtCopyRight = New System.Windows.Forms.TextBox()
        Me.ChkCopyRight = New System.Windows.Forms.CheckBox()
        Me.lnkClearProperties = New System.Windows.Forms.LinkLabel()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.RbRemoveAll = New System.Windows.Forms.RadioButton()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.BtnApply = New System.Windows.Forms.Button()
        Me.openFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblStep)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(846, 525)
        Me.SplitContainer1.SplitterDistance = 227
        Me.SplitContainer1.TabIndex = 1
        '
        'ListBox1
        '
        Me.ListBox1.AllowDrop = True
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(0, 0)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.ScrollAlwaysVisible = True
        Me.ListBox1.Size = New System.Drawing.Size(737, 227)
        Me.ListBox1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnAddFolderFiles)
        Me.Panel1.Controls.Add(Me.BtnRemoveAllFiles)
        Me.Panel1.Controls.Add(Me.BtnRemoveFile)
        Me.Panel1.Controls.Add(Me.BtnAddFile)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(737, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(109, 227)
        Me.Panel1.TabIndex = 1
        '
        'BtnAddFolderFiles
        '
        Me.BtnAddFolderFiles.Location = New System.Drawing.Point(19, 46)
        Me.BtnAddFolderFiles.Name = "BtnAddFolderFiles"
        Me.BtnAddFolderFiles.Size = New System.Drawing.Size(75, 23)
        Me.BtnAddFolderFiles.TabIndex = 11
        Me.BtnAddFolderFiles.Text = "添加文件夹"
        Me.BtnAddFolderFiles.UseVisualStyleBackColor = True
        '
        'BtnRemoveAllFiles
        '
        Me.BtnRemoveAllFiles.Location = New System.Drawing.Point(19, 137)
        Me.BtnRemoveAllFiles.Name = "BtnRemoveAllFiles"
        Me.BtnRemoveAllFiles.Size = New System.Drawing.Size(78, 23)
        Me.BtnRemoveAllFiles.TabIndex = 10
        Me.BtnRemoveAllFiles.Text = "清空列表"
        Me.BtnRemoveAllFiles.UseVisualStyleBackColor = True
        '
        'BtnRemoveFile
        '
        Me.BtnRemoveFile.Location = New System.Drawing.Point(19, 108)
        Me.BtnRemoveFile.Name = "BtnRemoveFile"
        Me.BtnRemoveFile.Size = New System.Drawing.Size(78, 23)
        Me.BtnRemoveFile.TabIndex = 9
        Me.BtnRemoveFile.Text = "移除"
        Me.BtnRemoveFile.UseVisualStyleBackColor = True
        '
        'BtnAddFile
        '
        Me.BtnAddFile.Location = New System.Drawing.Point(19, 17)
        Me.BtnAddFile.Name = "BtnAddFile"
        Me.BtnAddFile.Size = New System.Drawing.Size(78, 23)
        Me.BtnAddFile.TabIndex = 8
        Me.BtnAddFile.Text = "添加文件"
        Me.BtnAddFile.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(846, 212)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lnkClearProperties)
        Me.TabPage1.Controls.Add(Me.chkSoftwareTag)
        Me.TabPage1.Controls.Add(Me.txtSoftwareTag)
        Me.TabPage1.Controls.Add(Me.txtSubject)
        Me.TabPage1.Controls.Add(Me.ChkSubject)
        Me.TabPage1.Controls.Add(Me.txtAuthor)
        Me.TabPage1.Controls.Add(Me.txtCaption)
        Me.TabPage1.Controls.Add(Me.ChkCaption)
        Me.TabPage1.Controls.Add(Me.txtBZ)
        Me.TabPage1.Controls.Add(Me.ChkBZ)
        Me.TabPage1.Controls.Add(Me.ChkAuthor)
        Me.TabPage1.Controls.Add(Me.txtCopyRight)
        Me.TabPage1.Controls.Add(Me.ChkCopyRight)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(838, 186)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "设置属性-详细信息   "
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkSoftwareTag
        '
        Me.chkSoftwareTag.AutoSize = True
        Me.chkSoftwareTag.Location = New System.Drawing.Point(418, 120)
        Me.chkSoftwareTag.Name = "chkSoftwareTag"
        Me.chkSoftwareTag.Size = New System.Drawing.Size(84, 16)
        Me.chkSoftwareTag.TabIndex = 19
        Me.chkSoftwareTag.Text = "程序名称："
        Me.chkSoftwareTag.UseVisualStyleBackColor = True
        '
        'txtSoftwareTag
        '
        Me.txtSoftwareTag.Location = New System.Drawing.Point(508, 115)
        Me.txtSoftwareTag.Name = "txtSoftwareTag"
        Me.txtSoftwareTag.Size = New System.Drawing.Size(247, 21)
        Me.txtSoftwareTag.TabIndex = 18
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(80, 115)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(247, 21)
        Me.txtSubject.TabIndex = 17
        '
        'ChkSubject
        '
        Me.ChkSubject.AutoSize = True
        Me.ChkSubject.Location = New System.Drawing.Point(25, 120)
        Me.ChkSubject.Name = "ChkSubject"
        Me.ChkSubject.Size = New System.Drawing.Size(60, 16)
        Me.ChkSubject.TabIndex = 16
        Me.ChkSubject.Text = "标记："
        Me.ChkSubject.UseVisualStyleBackColor = True
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(508, 68)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(247, 21)
        Me.txtAuthor.TabIndex = 11
        '
        'txtCaption
        '
        Me.txtCaption.Location = New System.Drawing.Point(80, 27)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(247, 21)
        Me.txtCaption.TabIndex = 15
        '
        'ChkCaption
        '
        Me.ChkCaption.AutoSize = True
        Me.ChkCaption.Location = New System.Drawing.Point(25, 30)
        Me.ChkCaption.Name = "ChkCaption"
        Me.ChkCaption.Size = New System.Drawing.Size(60, 16)
        Me.ChkCaption.TabIndex = 14
        Me.ChkCaption.Text = "标题："
        Me.ChkCaption.UseVisualStyleBackColor = True
        '
        'txtBZ
        '
        Me.txtBZ.Location = New System.Drawing.Point(80, 68)
        Me.txtBZ.Name = "txtBZ"
        Me.txtBZ.Size = New System.Drawing.Size(247, 21)
        Me.txtBZ.TabIndex = 13
        '
        'ChkBZ
        '
        Me.ChkBZ.AutoSize = True
        Me.ChkBZ.Location = New System.Drawing.Point(25, 73)
        Me.ChkBZ.Name = "ChkBZ"
        Me.ChkBZ.Size = New System.Drawing.Size(60, 16)
        Me.ChkBZ.TabIndex = 12
        Me.ChkBZ.Text = "备注："
        Me.ChkBZ.UseVisualStyleBackColor = True
        '
        'ChkAuthor
        '
        Me.ChkAuthor.AutoSize = True
        Me.ChkAuthor.Location = New System.Drawing.Point(418, 73)
        Me.ChkAuthor.Name = "ChkAuthor"
        Me.ChkAuthor.Size = New System.Drawing.Size(60, 16)
        Me.ChkAuthor.TabIndex = 10
        Me.ChkAuthor.Text = "作者："
        Me.ChkAuthor.UseVisualStyleBackColor = True
        '
        'txtCopyRight
        '
        Me.txtCopyRight.Location = New System.Drawing.Point(508, 28)
        Me.txtCopyRight.Name = "txtCopyRight"
        Me.txtCopyRight.Size = New System.Drawing.Size(247, 21)
        Me.txtCopyRight.TabIndex = 9
        '
        'ChkCopyRight
        '
        Me.ChkCopyRight.AutoSize = True
        Me.ChkCopyRight.Location = New System.Drawing.Point(418, 30)
        Me.ChkCopyRight.Name = "ChkCopyRight"
        Me.ChkCopyRight.Size = New System.Drawing.Size(84, 16)
        Me.ChkCopyRight.TabIndex = 8
        Me.ChkCopyRight.Text = "版权信息："
        Me.ChkCopyRight.UseVisualStyleBackColor = True
        '
        'lnkClearProperties
        '
        Me.lnkClearProperties.AutoSize = True
        Me.lnkClearProperties.Location = New System.Drawing.Point(25, 158)
        Me.lnkClearProperties.Name = "lnkClearProperties"
        Me.lnkClearProperties.Size = New System.Drawing.Size(89, 12)
        Me.lnkClearProperties.TabIndex = 20
        Me.lnkClearProperties.TabStop = True
        Me.lnkClearProperties.Text = "如何删除属性？"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.RbRemoveAll)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(838, 186)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "删除属性和个人信息"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'RbRemoveAll
        '
        Me.RbRemoveAll.AutoSize = True
        Me.RbRemoveAll.Checked = True
        Me.RbRemoveAll.Location = New System.Drawing.Point(58, 30)
        Me.RbRemoveAll.Name = "RbRemoveAll"
        Me.RbRemoveAll.Size = New System.Drawing.Size(131, 16)
        Me.RbRemoveAll.TabIndex = 0
        Me.RbRemoveAll.TabStop = True
        Me.RbRemoveAll.Text = "删除所有可删除属性"
        Me.RbRemoveAll.UseVisualStyleBackColor = True
        '
        'lblStep
        '
        Me.lblStep.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStep.Location = New System.Drawing.Point(0, 212)
        Me.lblStep.Name = "lblStep"
        Me.lblStep.Size = New System.Drawing.Size(846, 35)
        Me.lblStep.TabIndex = 3
        Me.lblStep.Text = "修改前请务必做好文件备份，以免万一修改异常错误时损失文件。"
        Me.lblStep.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.BtnApply)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 247)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.Panel2.Size = New System.Drawing.Size(846, 47)
        Me.Panel2.TabIndex = 0
        '
        'BtnApply
        '
        Me.BtnApply.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnApply.Location = New System.Drawing.Point(335, 10)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(182, 27)
        Me.BtnApply.TabIndex = 0
        Me.BtnApply.Text = "应用修改"
        Me.BtnApply.UseVisualStyleBackColor = True
        '
        'openFileDialog1
        '
        Me.openFileDialog1.FileName = "openFileDialog1"
        Me.openFileDialog1.Multiselect = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(846, 525)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents BtnApply As Button
    Friend WithEvents BtnRemoveAllFiles As Button
    Friend WithEvents BtnRemoveFile As Button
    Friend WithEvents BtnAddFile As Button
    Friend WithEvents lblStep As Label
    Private WithEvents openFileDialog1 As OpenFileDialog
    Friend WithEvents BtnAddFolderFiles As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents txtBZ As TextBox
    Friend WithEvents ChkBZ As CheckBox
    Friend WithEvents txtAuthor As TextBox
    Friend WithEvents ChkAuthor As CheckBox
    Friend WithEvents txtCopyRight As TextBox
    Friend WithEvents ChkCopyRight As CheckBox
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents RbRemoveAll As RadioButton
    Friend WithEvents ChkCaption As CheckBox
    Friend WithEvents txtCaption As TextBox
    Friend WithEvents txtSubject As TextBox
    Friend WithEvents ChkSubject As CheckBox
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents chkSoftwareTag As CheckBox
    Friend WithEvents txtSoftwareTag As TextBox
    Friend WithEvents lnkClearProperties As LinkLabel
End Class
