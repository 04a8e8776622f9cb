<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblDate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MainProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtFilename = New System.Windows.Forms.TextBox()
        Me.lblFileEntry = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.cmdChooseFile = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdRead = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblActive = New System.Windows.Forms.Label()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.cmdProcess = New System.Windows.Forms.Button()
        Me.lblFileStatus = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lblArchive = New System.Windows.Forms.Label()
        Me.lblDeleted = New System.Windows.Forms.Label()
        Me.chkRebuild = New System.Windows.Forms.CheckBox()
        Me.cmdRebuild = New System.Windows.Forms.Button()
        Me.grpbox519 = New System.Windows.Forms.GroupBox()
        Me.txt519 = New System.Windows.Forms.TextBox()
        Me.btn519user = New System.Windows.Forms.RadioButton()
        Me.btn519def = New System.Windows.Forms.RadioButton()
        Me.cmdChooseFolder = New System.Windows.Forms.Button()
        Me.grpbox5110 = New System.Windows.Forms.GroupBox()
        Me.txt5110 = New System.Windows.Forms.TextBox()
        Me.btn5110user = New System.Windows.Forms.RadioButton()
        Me.btn5110def = New System.Windows.Forms.RadioButton()
        Me.cmdChooseProdFolder = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.MainMenu.SuspendLayout()
        Me.MainStatusStrip.SuspendLayout()
        Me.grpbox519.SuspendLayout()
        Me.grpbox5110.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ResetToolStripMenuItem})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(643, 24)
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(127, 22)
        Me.ToolStripMenuItem1.Text = "PrintForm"
        '
        'ResetToolStripMenuItem
        '
        Me.ResetToolStripMenuItem.Name = "ResetToolStripMenuItem"
        Me.ResetToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ResetToolStripMenuItem.Text = "Reset"
        '
        'MainStatusStrip
        '
        Me.MainStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblDate, Me.MainProgressBar, Me.lblStatus})
        Me.MainStatusStrip.Location = New System.Drawing.Point(0, 294)
        Me.MainStatusStrip.Name = "MainStatusStrip"
        Me.MainStatusStrip.Size = New System.Drawing.Size(643, 22)
        Me.MainStatusStrip.TabIndex = 1
        Me.MainStatusStrip.Text = "MainStatusStrip"
        '
        'lblDate
        '
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(31, 17)
        Me.lblDate.Text = "Date"
        '
        'MainProgressBar
        '
        Me.MainProgressBar.Enabled = False
        Me.MainProgressBar.Name = "MainProgressBar"
        Me.MainProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.MainProgressBar.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(39, 17)
        Me.lblStatus.Text = "Status"
        '
        'txtFilename
        '
        Me.txtFilename.Enabled = False
        Me.txtFilename.Location = New System.Drawing.Point(140, 327)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(265, 20)
        Me.txtFilename.TabIndex = 3
        Me.txtFilename.Text = "hud.xml"
        Me.txtFilename.Visible = False
        '
        'lblFileEntry
        '
        Me.lblFileEntry.AutoSize = True
        Me.lblFileEntry.Enabled = False
        Me.lblFileEntry.Location = New System.Drawing.Point(406, 360)
        Me.lblFileEntry.Name = "lblFileEntry"
        Me.lblFileEntry.Size = New System.Drawing.Size(83, 13)
        Me.lblFileEntry.TabIndex = 4
        Me.lblFileEntry.Text = "Enter Filename: "
        Me.lblFileEntry.Visible = False
        '
        'cmdChooseFile
        '
        Me.cmdChooseFile.Enabled = False
        Me.cmdChooseFile.Location = New System.Drawing.Point(501, 263)
        Me.cmdChooseFile.Name = "cmdChooseFile"
        Me.cmdChooseFile.Size = New System.Drawing.Size(71, 25)
        Me.cmdChooseFile.TabIndex = 5
        Me.cmdChooseFile.Text = "Dir..."
        Me.cmdChooseFile.UseVisualStyleBackColor = True
        Me.cmdChooseFile.Visible = False
        '
        'cmdExit
        '
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(498, 264)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(112, 24)
        Me.cmdExit.TabIndex = 6
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdRead
        '
        Me.cmdRead.Enabled = False
        Me.cmdRead.Location = New System.Drawing.Point(411, 327)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(71, 24)
        Me.cmdRead.TabIndex = 7
        Me.cmdRead.Text = "Read"
        Me.cmdRead.UseVisualStyleBackColor = True
        Me.cmdRead.Visible = False
        '
        'lblActive
        '
        Me.lblActive.AutoSize = True
        Me.lblActive.Location = New System.Drawing.Point(15, 228)
        Me.lblActive.Name = "lblActive"
        Me.lblActive.Size = New System.Drawing.Size(0, 13)
        Me.lblActive.TabIndex = 8
        Me.lblActive.Visible = False
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(27, 318)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(462, 20)
        Me.txtFolder.TabIndex = 9
        Me.txtFolder.TabStop = False
        Me.txtFolder.Visible = False
        '
        'cmdProcess
        '
        Me.cmdProcess.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProcess.Location = New System.Drawing.Point(498, 232)
        Me.cmdProcess.Name = "cmdProcess"
        Me.cmdProcess.Size = New System.Drawing.Size(112, 25)
        Me.cmdProcess.TabIndex = 11
        Me.cmdProcess.Text = "Process"
        Me.cmdProcess.UseVisualStyleBackColor = True
        '
        'lblFileStatus
        '
        Me.lblFileStatus.AutoSize = True
        Me.lblFileStatus.Location = New System.Drawing.Point(68, 341)
        Me.lblFileStatus.Name = "lblFileStatus"
        Me.lblFileStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblFileStatus.TabIndex = 12
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.Location = New System.Drawing.Point(12, 269)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(61, 13)
        Me.lblLabel.TabIndex = 13
        Me.lblLabel.Text = "Scrubbing: "
        Me.lblLabel.Visible = False
        '
        'lblArchive
        '
        Me.lblArchive.AutoSize = True
        Me.lblArchive.Location = New System.Drawing.Point(15, 239)
        Me.lblArchive.Name = "lblArchive"
        Me.lblArchive.Size = New System.Drawing.Size(0, 13)
        Me.lblArchive.TabIndex = 14
        '
        'lblDeleted
        '
        Me.lblDeleted.AutoSize = True
        Me.lblDeleted.Location = New System.Drawing.Point(15, 256)
        Me.lblDeleted.Name = "lblDeleted"
        Me.lblDeleted.Size = New System.Drawing.Size(0, 13)
        Me.lblDeleted.TabIndex = 15
        '
        'chkRebuild
        '
        Me.chkRebuild.AutoSize = True
        Me.chkRebuild.Enabled = False
        Me.chkRebuild.Location = New System.Drawing.Point(48, 362)
        Me.chkRebuild.Name = "chkRebuild"
        Me.chkRebuild.Size = New System.Drawing.Size(189, 17)
        Me.chkRebuild.TabIndex = 16
        Me.chkRebuild.Text = "Rebuild SytatoDocs v5.1.10 files "
        Me.chkRebuild.UseVisualStyleBackColor = True
        Me.chkRebuild.Visible = False
        '
        'cmdRebuild
        '
        Me.cmdRebuild.Location = New System.Drawing.Point(254, 354)
        Me.cmdRebuild.Name = "cmdRebuild"
        Me.cmdRebuild.Size = New System.Drawing.Size(112, 25)
        Me.cmdRebuild.TabIndex = 17
        Me.cmdRebuild.Text = "Correct Production"
        Me.cmdRebuild.UseVisualStyleBackColor = True
        '
        'grpbox519
        '
        Me.grpbox519.Controls.Add(Me.txt519)
        Me.grpbox519.Controls.Add(Me.btn519user)
        Me.grpbox519.Controls.Add(Me.btn519def)
        Me.grpbox519.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpbox519.Location = New System.Drawing.Point(15, 34)
        Me.grpbox519.Name = "grpbox519"
        Me.grpbox519.Size = New System.Drawing.Size(615, 94)
        Me.grpbox519.TabIndex = 18
        Me.grpbox519.TabStop = False
        Me.grpbox519.Text = "5.1.9 to 5.1.10 File Update r2.5"
        '
        'txt519
        '
        Me.txt519.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt519.Location = New System.Drawing.Point(162, 51)
        Me.txt519.Name = "txt519"
        Me.txt519.Size = New System.Drawing.Size(433, 22)
        Me.txt519.TabIndex = 10
        '
        'btn519user
        '
        Me.btn519user.AutoSize = True
        Me.btn519user.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn519user.Location = New System.Drawing.Point(12, 54)
        Me.btn519user.Name = "btn519user"
        Me.btn519user.Size = New System.Drawing.Size(135, 20)
        Me.btn519user.TabIndex = 1
        Me.btn519user.TabStop = True
        Me.btn519user.Text = "User Defined Path:"
        Me.btn519user.UseVisualStyleBackColor = True
        '
        'btn519def
        '
        Me.btn519def.AutoSize = True
        Me.btn519def.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn519def.Location = New System.Drawing.Point(12, 24)
        Me.btn519def.Name = "btn519def"
        Me.btn519def.Size = New System.Drawing.Size(458, 20)
        Me.btn519def.TabIndex = 0
        Me.btn519def.TabStop = True
        Me.btn519def.Text = "Default Target Path:   C:\Program Files\SytatoDocsV\SDServer\Data\Files"
        Me.btn519def.UseVisualStyleBackColor = True
        '
        'cmdChooseFolder
        '
        Me.cmdChooseFolder.Enabled = False
        Me.cmdChooseFolder.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChooseFolder.Location = New System.Drawing.Point(655, 86)
        Me.cmdChooseFolder.Name = "cmdChooseFolder"
        Me.cmdChooseFolder.Size = New System.Drawing.Size(112, 25)
        Me.cmdChooseFolder.TabIndex = 11
        Me.cmdChooseFolder.Text = "Select Folder:"
        Me.cmdChooseFolder.UseVisualStyleBackColor = True
        Me.cmdChooseFolder.Visible = False
        '
        'grpbox5110
        '
        Me.grpbox5110.Controls.Add(Me.txt5110)
        Me.grpbox5110.Controls.Add(Me.btn5110user)
        Me.grpbox5110.Controls.Add(Me.btn5110def)
        Me.grpbox5110.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpbox5110.Location = New System.Drawing.Point(15, 130)
        Me.grpbox5110.Name = "grpbox5110"
        Me.grpbox5110.Size = New System.Drawing.Size(615, 94)
        Me.grpbox5110.TabIndex = 19
        Me.grpbox5110.TabStop = False
        Me.grpbox5110.Text = "Touch-Up Tool for Files already Converted to 5.1.10 by earlier verion of File Upd" & _
    "ater"
        '
        'txt5110
        '
        Me.txt5110.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt5110.Location = New System.Drawing.Point(162, 49)
        Me.txt5110.Name = "txt5110"
        Me.txt5110.Size = New System.Drawing.Size(433, 22)
        Me.txt5110.TabIndex = 10
        '
        'btn5110user
        '
        Me.btn5110user.AutoSize = True
        Me.btn5110user.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn5110user.Location = New System.Drawing.Point(12, 52)
        Me.btn5110user.Name = "btn5110user"
        Me.btn5110user.Size = New System.Drawing.Size(135, 20)
        Me.btn5110user.TabIndex = 2
        Me.btn5110user.TabStop = True
        Me.btn5110user.Text = "User Defined Path:"
        Me.btn5110user.UseVisualStyleBackColor = True
        '
        'btn5110def
        '
        Me.btn5110def.AutoSize = True
        Me.btn5110def.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn5110def.Location = New System.Drawing.Point(12, 24)
        Me.btn5110def.Name = "btn5110def"
        Me.btn5110def.Size = New System.Drawing.Size(373, 20)
        Me.btn5110def.TabIndex = 1
        Me.btn5110def.TabStop = True
        Me.btn5110def.Text = "Default Target Path:   C:\SytatoDocsV\SDServer\Data\Files"
        Me.btn5110def.UseVisualStyleBackColor = True
        '
        'cmdChooseProdFolder
        '
        Me.cmdChooseProdFolder.Enabled = False
        Me.cmdChooseProdFolder.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChooseProdFolder.Location = New System.Drawing.Point(655, 184)
        Me.cmdChooseProdFolder.Name = "cmdChooseProdFolder"
        Me.cmdChooseProdFolder.Size = New System.Drawing.Size(112, 25)
        Me.cmdChooseProdFolder.TabIndex = 11
        Me.cmdChooseProdFolder.Text = "Select Folder:"
        Me.cmdChooseProdFolder.UseVisualStyleBackColor = True
        Me.cmdChooseProdFolder.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(76, 268)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(409, 14)
        Me.ProgressBar1.TabIndex = 20
        Me.ProgressBar1.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(643, 316)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.cmdChooseFolder)
        Me.Controls.Add(Me.cmdChooseProdFolder)
        Me.Controls.Add(Me.grpbox5110)
        Me.Controls.Add(Me.grpbox519)
        Me.Controls.Add(Me.cmdRebuild)
        Me.Controls.Add(Me.chkRebuild)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.lblDeleted)
        Me.Controls.Add(Me.lblArchive)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.lblFileStatus)
        Me.Controls.Add(Me.cmdProcess)
        Me.Controls.Add(Me.lblActive)
        Me.Controls.Add(Me.cmdRead)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdChooseFile)
        Me.Controls.Add(Me.lblFileEntry)
        Me.Controls.Add(Me.txtFilename)
        Me.Controls.Add(Me.MainStatusStrip)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "frmMain"
        Me.Text = "SytatoDocs"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.MainStatusStrip.ResumeLayout(False)
        Me.MainStatusStrip.PerformLayout()
        Me.grpbox519.ResumeLayout(False)
        Me.grpbox519.PerformLayout()
        Me.grpbox5110.ResumeLayout(False)
        Me.grpbox5110.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents MainStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MainProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents lblFileEntry As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdChooseFile As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblActive As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents PrintForm1 As Microsoft.VisualBasic.Devices.ComputerInfo
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdProcess As System.Windows.Forms.Button
    Friend WithEvents lblFileStatus As System.Windows.Forms.Label
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents lblArchive As System.Windows.Forms.Label
    Friend WithEvents lblDeleted As System.Windows.Forms.Label

    Friend WithEvents chkRebuild As System.Windows.Forms.CheckBox
    Friend WithEvents cmdRebuild As System.Windows.Forms.Button
    Friend WithEvents grpbox519 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdChooseFolder As System.Windows.Forms.Button
    Friend WithEvents txt519 As System.Windows.Forms.TextBox
    Friend WithEvents btn519user As System.Windows.Forms.RadioButton
    Friend WithEvents btn519def As System.Windows.Forms.RadioButton
    Friend WithEvents grpbox5110 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdChooseProdFolder As System.Windows.Forms.Button
    Friend WithEvents txt5110 As System.Windows.Forms.TextBox
    Friend WithEvents btn5110user As System.Windows.Forms.RadioButton
    Friend WithEvents btn5110def As System.Windows.Forms.RadioButton
    Friend WithEvents ResetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

End Class
