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
        Me.mnuApp = New System.Windows.Forms.MenuStrip()
        Me.mnuAppFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileLogOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppDD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppDocQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppTechnical = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTechnicalSysConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTechnicalFilingCodes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTechnicalOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTechnicalOtherServerSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTechnicalOtherPassword = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpInviteSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.gb = New System.Windows.Forms.GroupBox()
        Me.Login = New OBVOTIXLogin()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.SessionInfo = New OBVOTIXSessionInfo()
        Me.mnuApp.SuspendLayout()
        Me.gb.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuApp
        '
        Me.mnuApp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppFile, Me.mnuAppDD, Me.mnuAppDocQ, Me.mnuAppTechnical, Me.mnuAppHelp})
        Me.mnuApp.Location = New System.Drawing.Point(0, 0)
        Me.mnuApp.Name = "mnuApp"
        Me.mnuApp.Size = New System.Drawing.Size(578, 24)
        Me.mnuApp.TabIndex = 0
        '
        'mnuAppFile
        '
        Me.mnuAppFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileLogOut, Me.mnuFileExit})
        Me.mnuAppFile.Name = "mnuAppFile"
        Me.mnuAppFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuAppFile.Text = "&File"
        '
        'mnuFileLogOut
        '
        Me.mnuFileLogOut.Name = "mnuFileLogOut"
        Me.mnuFileLogOut.Size = New System.Drawing.Size(117, 22)
        Me.mnuFileLogOut.Text = "&Log Out"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(117, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuAppDD
        '
        Me.mnuAppDD.Name = "mnuAppDD"
        Me.mnuAppDD.Size = New System.Drawing.Size(73, 20)
        Me.mnuAppDD.Text = "&Drag Drop"
        '
        'mnuAppDocQ
        '
        Me.mnuAppDocQ.Name = "mnuAppDocQ"
        Me.mnuAppDocQ.Size = New System.Drawing.Size(81, 20)
        Me.mnuAppDocQ.Text = "Signature &Q"
        Me.mnuAppDocQ.Visible = False
        '
        'mnuAppTechnical
        '
        Me.mnuAppTechnical.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTechnicalSysConfig, Me.mnuTechnicalFilingCodes, Me.mnuTechnicalOther})
        Me.mnuAppTechnical.Name = "mnuAppTechnical"
        Me.mnuAppTechnical.Size = New System.Drawing.Size(68, 20)
        Me.mnuAppTechnical.Text = "&Technical"
        '
        'mnuTechnicalSysConfig
        '
        Me.mnuTechnicalSysConfig.Name = "mnuTechnicalSysConfig"
        Me.mnuTechnicalSysConfig.Size = New System.Drawing.Size(199, 22)
        Me.mnuTechnicalSysConfig.Text = "&System Config"
        '
        'mnuTechnicalFilingCodes
        '
        Me.mnuTechnicalFilingCodes.Name = "mnuTechnicalFilingCodes"
        Me.mnuTechnicalFilingCodes.Size = New System.Drawing.Size(199, 22)
        Me.mnuTechnicalFilingCodes.Text = "&Filing Type/Form Codes"
        '
        'mnuTechnicalOther
        '
        Me.mnuTechnicalOther.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTechnicalOtherServerSetting, Me.mnuTechnicalOtherPassword})
        Me.mnuTechnicalOther.Name = "mnuTechnicalOther"
        Me.mnuTechnicalOther.Size = New System.Drawing.Size(199, 22)
        Me.mnuTechnicalOther.Text = "&Other"
        '
        'mnuTechnicalOtherServerSetting
        '
        Me.mnuTechnicalOtherServerSetting.Name = "mnuTechnicalOtherServerSetting"
        Me.mnuTechnicalOtherServerSetting.Size = New System.Drawing.Size(168, 22)
        Me.mnuTechnicalOtherServerSetting.Text = "&Server Setting"
        '
        'mnuTechnicalOtherPassword
        '
        Me.mnuTechnicalOtherPassword.Name = "mnuTechnicalOtherPassword"
        Me.mnuTechnicalOtherPassword.Size = New System.Drawing.Size(168, 22)
        Me.mnuTechnicalOtherPassword.Text = "Change &Password"
        '
        'mnuAppHelp
        '
        Me.mnuAppHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpInviteSupport, Me.mnuHelpAbout})
        Me.mnuAppHelp.Name = "mnuAppHelp"
        Me.mnuAppHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuAppHelp.Text = "&Help"
        '
        'mnuHelpInviteSupport
        '
        Me.mnuHelpInviteSupport.Name = "mnuHelpInviteSupport"
        Me.mnuHelpInviteSupport.Size = New System.Drawing.Size(192, 22)
        Me.mnuHelpInviteSupport.Text = "&Invite Remote Support"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(192, 22)
        Me.mnuHelpAbout.Text = "&About"
        '
        'gb
        '
        Me.gb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb.Controls.Add(Me.Login)
        Me.gb.Controls.Add(Me.pic)
        Me.gb.Controls.Add(Me.SessionInfo)
        Me.gb.Location = New System.Drawing.Point(4, 27)
        Me.gb.Name = "gb"
        Me.gb.Size = New System.Drawing.Size(567, 720)
        Me.gb.TabIndex = 1
        Me.gb.TabStop = False
        Me.gb.Text = "Talrazo Associates Limited: PCJIMS Drop Box"
        '
        'Login
        '
        Me.Login.CheckLicenseForAppID = "PCJIMS Drop Box.exe"
        Me.Login.Database = Nothing
        Me.Login.Location = New System.Drawing.Point(202, 20)
        Me.Login.Margin = New System.Windows.Forms.Padding(4)
        Me.Login.MinimumSize = New System.Drawing.Size(225, 116)
        Me.Login.Name = "Login"
        Me.Login.Size = New System.Drawing.Size(225, 204)
        Me.Login.TabIndex = 0
        '
        'pic
        '
        Me.pic.ErrorImage = Nothing
        Me.pic.Image = CType(resources.GetObject("pic.Image"), System.Drawing.Image)
        Me.pic.InitialImage = Nothing
        Me.pic.Location = New System.Drawing.Point(6, 19)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(189, 204)
        Me.pic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic.TabIndex = 3
        Me.pic.TabStop = False
        '
        'SessionInfo
        '
        Me.SessionInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SessionInfo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SessionInfo.Location = New System.Drawing.Point(6, 483)
        Me.SessionInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.SessionInfo.MinimumSize = New System.Drawing.Size(479, 209)
        Me.SessionInfo.Name = "SessionInfo"
        Me.SessionInfo.Size = New System.Drawing.Size(551, 230)
        Me.SessionInfo.TabIndex = 1
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(578, 751)
        Me.Controls.Add(Me.gb)
        Me.Controls.Add(Me.mnuApp)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuApp
        Me.MaximumSize = New System.Drawing.Size(594, 790)
        Me.MinimumSize = New System.Drawing.Size(594, 790)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PCJIMS Drop Box"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mnuApp.ResumeLayout(False)
        Me.mnuApp.PerformLayout()
        Me.gb.ResumeLayout(False)
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuApp As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuAppFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpInviteSupport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gb As System.Windows.Forms.GroupBox
    Friend WithEvents Login As OBVOTIXLogin
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents SessionInfo As OBVOTIXSessionInfo
    Friend WithEvents mnuFileLogOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppTechnical As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTechnicalOther As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTechnicalOtherServerSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTechnicalOtherPassword As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTechnicalFilingCodes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppDD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTechnicalSysConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppDocQ As System.Windows.Forms.ToolStripMenuItem
End Class
