<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SASamsInterfaceMainGUI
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SASamsInterfaceMainGUI))
        Me.btCreateInterface = New System.Windows.Forms.Button()
        Me.lbProcessingStatus = New System.Windows.Forms.Label()
        Me.btGetDatabasePath = New System.Windows.Forms.Button()
        Me.fbdInterfaceFile = New System.Windows.Forms.FolderBrowserDialog()
        Me.ofdDatabasePath = New System.Windows.Forms.OpenFileDialog()
        Me.btExit = New System.Windows.Forms.Button()
        Me.btPostFile = New System.Windows.Forms.Button()
        Me.rbUseFTPPost = New System.Windows.Forms.RadioButton()
        Me.rbUseHTTPPost = New System.Windows.Forms.RadioButton()
        Me.tbHostAddress = New System.Windows.Forms.TextBox()
        Me.tbFTPRoot = New System.Windows.Forms.TextBox()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.lbHostAddress = New System.Windows.Forms.Label()
        Me.lbFTPRoot = New System.Windows.Forms.Label()
        Me.lbUsername = New System.Windows.Forms.Label()
        Me.tbUsername = New System.Windows.Forms.TextBox()
        Me.lbPassword = New System.Windows.Forms.Label()
        Me.lbPort = New System.Windows.Forms.Label()
        Me.tbPort = New System.Windows.Forms.TextBox()
        Me.rbProvincial = New System.Windows.Forms.RadioButton()
        Me.rbSchool = New System.Windows.Forms.RadioButton()
        Me.lbProcessingEnvironment = New System.Windows.Forms.Label()
        Me.cbSaveConfiguration = New System.Windows.Forms.CheckBox()
        Me.tbSelections = New System.Windows.Forms.TextBox()
        Me.lbSelectionStatus = New System.Windows.Forms.Label()
        Me.rbPointOfPresence = New System.Windows.Forms.RadioButton()
        Me.pnlProcessingEnvironment = New System.Windows.Forms.Panel()
        Me.ofdInterfaceFilesPath = New System.Windows.Forms.OpenFileDialog()
        Me.pnlProcessingEnvironment.SuspendLayout()
        Me.SuspendLayout()
        '
        'btCreateInterface
        '
        Me.btCreateInterface.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btCreateInterface.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btCreateInterface.Enabled = False
        Me.btCreateInterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCreateInterface.Location = New System.Drawing.Point(218, 354)
        Me.btCreateInterface.Name = "btCreateInterface"
        Me.btCreateInterface.Size = New System.Drawing.Size(126, 24)
        Me.btCreateInterface.TabIndex = 9
        Me.btCreateInterface.Text = "Create Interface"
        Me.btCreateInterface.UseVisualStyleBackColor = True
        '
        'lbProcessingStatus
        '
        Me.lbProcessingStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbProcessingStatus.BackColor = System.Drawing.Color.Lavender
        Me.lbProcessingStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbProcessingStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbProcessingStatus.ForeColor = System.Drawing.Color.Black
        Me.lbProcessingStatus.Location = New System.Drawing.Point(66, 23)
        Me.lbProcessingStatus.Name = "lbProcessingStatus"
        Me.lbProcessingStatus.Padding = New System.Windows.Forms.Padding(20, 0, 20, 0)
        Me.lbProcessingStatus.Size = New System.Drawing.Size(424, 68)
        Me.lbProcessingStatus.TabIndex = 12
        Me.lbProcessingStatus.Text = "Welcome to SASAMS Interface Management"
        Me.lbProcessingStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbProcessingStatus.Visible = False
        '
        'btGetDatabasePath
        '
        Me.btGetDatabasePath.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btGetDatabasePath.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btGetDatabasePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btGetDatabasePath.Location = New System.Drawing.Point(86, 354)
        Me.btGetDatabasePath.Name = "btGetDatabasePath"
        Me.btGetDatabasePath.Size = New System.Drawing.Size(126, 24)
        Me.btGetDatabasePath.TabIndex = 8
        Me.btGetDatabasePath.Text = "Select Database"
        Me.btGetDatabasePath.UseVisualStyleBackColor = True
        '
        'fbdInterfaceFile
        '
        Me.fbdInterfaceFile.Description = "Please specify a folder for the SASAMS interface files"
        '
        'ofdDatabasePath
        '
        Me.ofdDatabasePath.Filter = "MS Access (*.mdb) | *.mdb"
        Me.ofdDatabasePath.RestoreDirectory = True
        Me.ofdDatabasePath.ShowReadOnly = True
        Me.ofdDatabasePath.Title = "Select SASAMS Database"
        '
        'btExit
        '
        Me.btExit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btExit.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btExit.Location = New System.Drawing.Point(218, 384)
        Me.btExit.Name = "btExit"
        Me.btExit.Size = New System.Drawing.Size(126, 24)
        Me.btExit.TabIndex = 11
        Me.btExit.Text = "Exit"
        Me.btExit.UseVisualStyleBackColor = True
        '
        'btPostFile
        '
        Me.btPostFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btPostFile.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btPostFile.Enabled = False
        Me.btPostFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btPostFile.Location = New System.Drawing.Point(350, 354)
        Me.btPostFile.Name = "btPostFile"
        Me.btPostFile.Size = New System.Drawing.Size(126, 24)
        Me.btPostFile.TabIndex = 10
        Me.btPostFile.Text = "Post File"
        Me.btPostFile.UseVisualStyleBackColor = True
        '
        'rbUseFTPPost
        '
        Me.rbUseFTPPost.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbUseFTPPost.AutoSize = True
        Me.rbUseFTPPost.BackColor = System.Drawing.Color.Transparent
        Me.rbUseFTPPost.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbUseFTPPost.Location = New System.Drawing.Point(169, 258)
        Me.rbUseFTPPost.Name = "rbUseFTPPost"
        Me.rbUseFTPPost.Size = New System.Drawing.Size(103, 17)
        Me.rbUseFTPPost.TabIndex = 6
        Me.rbUseFTPPost.Text = "Use FTP Post"
        Me.rbUseFTPPost.UseVisualStyleBackColor = False
        Me.rbUseFTPPost.Visible = False
        '
        'rbUseHTTPPost
        '
        Me.rbUseHTTPPost.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbUseHTTPPost.AutoSize = True
        Me.rbUseHTTPPost.BackColor = System.Drawing.Color.Transparent
        Me.rbUseHTTPPost.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbUseHTTPPost.Location = New System.Drawing.Point(290, 258)
        Me.rbUseHTTPPost.Name = "rbUseHTTPPost"
        Me.rbUseHTTPPost.Size = New System.Drawing.Size(113, 17)
        Me.rbUseHTTPPost.TabIndex = 7
        Me.rbUseHTTPPost.Text = "Use HTTP Post"
        Me.rbUseHTTPPost.UseVisualStyleBackColor = False
        Me.rbUseHTTPPost.Visible = False
        '
        'tbHostAddress
        '
        Me.tbHostAddress.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tbHostAddress.Location = New System.Drawing.Point(171, 206)
        Me.tbHostAddress.Name = "tbHostAddress"
        Me.tbHostAddress.Size = New System.Drawing.Size(129, 20)
        Me.tbHostAddress.TabIndex = 3
        Me.tbHostAddress.Visible = False
        '
        'tbFTPRoot
        '
        Me.tbFTPRoot.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tbFTPRoot.Location = New System.Drawing.Point(171, 232)
        Me.tbFTPRoot.Name = "tbFTPRoot"
        Me.tbFTPRoot.Size = New System.Drawing.Size(232, 20)
        Me.tbFTPRoot.TabIndex = 5
        Me.tbFTPRoot.Visible = False
        '
        'tbPassword
        '
        Me.tbPassword.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tbPassword.Location = New System.Drawing.Point(344, 180)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(113, 20)
        Me.tbPassword.TabIndex = 2
        Me.tbPassword.Visible = False
        '
        'lbHostAddress
        '
        Me.lbHostAddress.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbHostAddress.AutoSize = True
        Me.lbHostAddress.BackColor = System.Drawing.Color.Transparent
        Me.lbHostAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbHostAddress.Location = New System.Drawing.Point(100, 209)
        Me.lbHostAddress.Name = "lbHostAddress"
        Me.lbHostAddress.Size = New System.Drawing.Size(33, 13)
        Me.lbHostAddress.TabIndex = 10
        Me.lbHostAddress.Text = "Host"
        Me.lbHostAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbHostAddress.Visible = False
        '
        'lbFTPRoot
        '
        Me.lbFTPRoot.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbFTPRoot.AutoSize = True
        Me.lbFTPRoot.BackColor = System.Drawing.Color.Transparent
        Me.lbFTPRoot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFTPRoot.Location = New System.Drawing.Point(100, 235)
        Me.lbFTPRoot.Name = "lbFTPRoot"
        Me.lbFTPRoot.Size = New System.Drawing.Size(58, 13)
        Me.lbFTPRoot.TabIndex = 11
        Me.lbFTPRoot.Text = "Directory"
        Me.lbFTPRoot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbFTPRoot.Visible = False
        '
        'lbUsername
        '
        Me.lbUsername.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbUsername.AutoSize = True
        Me.lbUsername.BackColor = System.Drawing.Color.Transparent
        Me.lbUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUsername.Location = New System.Drawing.Point(100, 183)
        Me.lbUsername.Name = "lbUsername"
        Me.lbUsername.Size = New System.Drawing.Size(63, 13)
        Me.lbUsername.TabIndex = 12
        Me.lbUsername.Text = "Username"
        Me.lbUsername.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbUsername.Visible = False
        '
        'tbUsername
        '
        Me.tbUsername.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tbUsername.Location = New System.Drawing.Point(171, 180)
        Me.tbUsername.Name = "tbUsername"
        Me.tbUsername.Size = New System.Drawing.Size(103, 20)
        Me.tbUsername.TabIndex = 1
        Me.tbUsername.Visible = False
        '
        'lbPassword
        '
        Me.lbPassword.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbPassword.AutoSize = True
        Me.lbPassword.BackColor = System.Drawing.Color.Transparent
        Me.lbPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPassword.Location = New System.Drawing.Point(277, 183)
        Me.lbPassword.Name = "lbPassword"
        Me.lbPassword.Size = New System.Drawing.Size(61, 13)
        Me.lbPassword.TabIndex = 14
        Me.lbPassword.Text = "Password"
        Me.lbPassword.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbPassword.Visible = False
        '
        'lbPort
        '
        Me.lbPort.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbPort.AutoSize = True
        Me.lbPort.BackColor = System.Drawing.Color.Transparent
        Me.lbPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPort.Location = New System.Drawing.Point(308, 209)
        Me.lbPort.Name = "lbPort"
        Me.lbPort.Size = New System.Drawing.Size(30, 13)
        Me.lbPort.TabIndex = 15
        Me.lbPort.Text = "Port"
        Me.lbPort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbPort.Visible = False
        '
        'tbPort
        '
        Me.tbPort.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tbPort.Location = New System.Drawing.Point(344, 206)
        Me.tbPort.Name = "tbPort"
        Me.tbPort.Size = New System.Drawing.Size(59, 20)
        Me.tbPort.TabIndex = 4
        Me.tbPort.Visible = False
        '
        'rbProvincial
        '
        Me.rbProvincial.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbProvincial.AutoSize = True
        Me.rbProvincial.BackColor = System.Drawing.Color.White
        Me.rbProvincial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbProvincial.Location = New System.Drawing.Point(139, 1)
        Me.rbProvincial.Name = "rbProvincial"
        Me.rbProvincial.Size = New System.Drawing.Size(81, 17)
        Me.rbProvincial.TabIndex = 16
        Me.rbProvincial.Text = "Provincial"
        Me.rbProvincial.UseVisualStyleBackColor = False
        Me.rbProvincial.Visible = False
        '
        'rbSchool
        '
        Me.rbSchool.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbSchool.AutoSize = True
        Me.rbSchool.BackColor = System.Drawing.Color.White
        Me.rbSchool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbSchool.Location = New System.Drawing.Point(224, 1)
        Me.rbSchool.Name = "rbSchool"
        Me.rbSchool.Size = New System.Drawing.Size(64, 17)
        Me.rbSchool.TabIndex = 17
        Me.rbSchool.Text = "School"
        Me.rbSchool.UseVisualStyleBackColor = False
        Me.rbSchool.Visible = False
        '
        'lbProcessingEnvironment
        '
        Me.lbProcessingEnvironment.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbProcessingEnvironment.AutoSize = True
        Me.lbProcessingEnvironment.BackColor = System.Drawing.Color.Transparent
        Me.lbProcessingEnvironment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbProcessingEnvironment.Location = New System.Drawing.Point(56, 146)
        Me.lbProcessingEnvironment.Name = "lbProcessingEnvironment"
        Me.lbProcessingEnvironment.Size = New System.Drawing.Size(143, 13)
        Me.lbProcessingEnvironment.TabIndex = 18
        Me.lbProcessingEnvironment.Text = "Processing Environment"
        Me.lbProcessingEnvironment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbProcessingEnvironment.Visible = False
        '
        'cbSaveConfiguration
        '
        Me.cbSaveConfiguration.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cbSaveConfiguration.AutoSize = True
        Me.cbSaveConfiguration.BackColor = System.Drawing.Color.Transparent
        Me.cbSaveConfiguration.Checked = True
        Me.cbSaveConfiguration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSaveConfiguration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSaveConfiguration.Location = New System.Drawing.Point(171, 113)
        Me.cbSaveConfiguration.Name = "cbSaveConfiguration"
        Me.cbSaveConfiguration.Size = New System.Drawing.Size(234, 17)
        Me.cbSaveConfiguration.TabIndex = 19
        Me.cbSaveConfiguration.Text = "Only Specify and Save Configuration"
        Me.cbSaveConfiguration.UseVisualStyleBackColor = False
        '
        'tbSelections
        '
        Me.tbSelections.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tbSelections.BackColor = System.Drawing.SystemColors.Window
        Me.tbSelections.Location = New System.Drawing.Point(87, 295)
        Me.tbSelections.Multiline = True
        Me.tbSelections.Name = "tbSelections"
        Me.tbSelections.ReadOnly = True
        Me.tbSelections.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbSelections.Size = New System.Drawing.Size(387, 51)
        Me.tbSelections.TabIndex = 20
        Me.tbSelections.WordWrap = False
        '
        'lbSelectionStatus
        '
        Me.lbSelectionStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbSelectionStatus.AutoSize = True
        Me.lbSelectionStatus.BackColor = System.Drawing.Color.Transparent
        Me.lbSelectionStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSelectionStatus.Location = New System.Drawing.Point(142, 278)
        Me.lbSelectionStatus.Name = "lbSelectionStatus"
        Me.lbSelectionStatus.Size = New System.Drawing.Size(281, 13)
        Me.lbSelectionStatus.TabIndex = 21
        Me.lbSelectionStatus.Text = "Save Configuration Specification (No Execution)"
        Me.lbSelectionStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbPointOfPresence
        '
        Me.rbPointOfPresence.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbPointOfPresence.AutoSize = True
        Me.rbPointOfPresence.BackColor = System.Drawing.Color.White
        Me.rbPointOfPresence.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPointOfPresence.Location = New System.Drawing.Point(8, 1)
        Me.rbPointOfPresence.Name = "rbPointOfPresence"
        Me.rbPointOfPresence.Size = New System.Drawing.Size(126, 17)
        Me.rbPointOfPresence.TabIndex = 22
        Me.rbPointOfPresence.Text = "Point-of-Presence"
        Me.rbPointOfPresence.UseVisualStyleBackColor = False
        Me.rbPointOfPresence.Visible = False
        '
        'pnlProcessingEnvironment
        '
        Me.pnlProcessingEnvironment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProcessingEnvironment.Controls.Add(Me.rbPointOfPresence)
        Me.pnlProcessingEnvironment.Controls.Add(Me.rbSchool)
        Me.pnlProcessingEnvironment.Controls.Add(Me.rbProvincial)
        Me.pnlProcessingEnvironment.Location = New System.Drawing.Point(205, 142)
        Me.pnlProcessingEnvironment.Name = "pnlProcessingEnvironment"
        Me.pnlProcessingEnvironment.Size = New System.Drawing.Size(293, 23)
        Me.pnlProcessingEnvironment.TabIndex = 23
        Me.pnlProcessingEnvironment.Visible = False
        '
        'ofdInterfaceFilesPath
        '
        Me.ofdInterfaceFilesPath.Filter = "Interface Files (*.xml) | *.xml"
        Me.ofdInterfaceFilesPath.Title = "Select SASAMS Interface Files"
        '
        'SASamsInterfaceMainGUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.BackgroundImage = My.Resources.Resources.Splash_page
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(554, 414)
        Me.Controls.Add(Me.pnlProcessingEnvironment)
        Me.Controls.Add(Me.lbSelectionStatus)
        Me.Controls.Add(Me.tbSelections)
        Me.Controls.Add(Me.cbSaveConfiguration)
        Me.Controls.Add(Me.lbProcessingEnvironment)
        Me.Controls.Add(Me.tbPort)
        Me.Controls.Add(Me.lbPort)
        Me.Controls.Add(Me.lbPassword)
        Me.Controls.Add(Me.tbUsername)
        Me.Controls.Add(Me.lbUsername)
        Me.Controls.Add(Me.lbFTPRoot)
        Me.Controls.Add(Me.lbHostAddress)
        Me.Controls.Add(Me.tbPassword)
        Me.Controls.Add(Me.tbFTPRoot)
        Me.Controls.Add(Me.tbHostAddress)
        Me.Controls.Add(Me.rbUseHTTPPost)
        Me.Controls.Add(Me.rbUseFTPPost)
        Me.Controls.Add(Me.btPostFile)
        Me.Controls.Add(Me.btExit)
        Me.Controls.Add(Me.btGetDatabasePath)
        Me.Controls.Add(Me.lbProcessingStatus)
        Me.Controls.Add(Me.btCreateInterface)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SASamsInterfaceMainGUI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SASAMS Interface Manager"
        Me.TopMost = True
        Me.pnlProcessingEnvironment.ResumeLayout(False)
        Me.pnlProcessingEnvironment.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCreateInterface As System.Windows.Forms.Button
    Friend WithEvents lbProcessingStatus As System.Windows.Forms.Label
    Friend WithEvents btGetDatabasePath As System.Windows.Forms.Button
    Friend WithEvents fbdInterfaceFile As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ofdDatabasePath As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btExit As System.Windows.Forms.Button
    Friend WithEvents btPostFile As System.Windows.Forms.Button
    Friend WithEvents rbUseFTPPost As System.Windows.Forms.RadioButton
    Friend WithEvents rbUseHTTPPost As System.Windows.Forms.RadioButton
    Friend WithEvents tbHostAddress As System.Windows.Forms.TextBox
    Friend WithEvents tbFTPRoot As System.Windows.Forms.TextBox
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents lbHostAddress As System.Windows.Forms.Label
    Friend WithEvents lbFTPRoot As System.Windows.Forms.Label
    Friend WithEvents lbUsername As System.Windows.Forms.Label
    Friend WithEvents tbUsername As System.Windows.Forms.TextBox
    Friend WithEvents lbPassword As System.Windows.Forms.Label
    Friend WithEvents lbPort As System.Windows.Forms.Label
    Friend WithEvents tbPort As System.Windows.Forms.TextBox
    Friend WithEvents rbProvincial As System.Windows.Forms.RadioButton
    Friend WithEvents rbSchool As System.Windows.Forms.RadioButton
    Friend WithEvents lbProcessingEnvironment As System.Windows.Forms.Label
    Friend WithEvents cbSaveConfiguration As System.Windows.Forms.CheckBox
    Friend WithEvents tbSelections As System.Windows.Forms.TextBox
    Friend WithEvents lbSelectionStatus As System.Windows.Forms.Label
    Friend WithEvents rbPointOfPresence As System.Windows.Forms.RadioButton
    Friend WithEvents pnlProcessingEnvironment As System.Windows.Forms.Panel
    Friend WithEvents ofdInterfaceFilesPath As OpenFileDialog
End Class
