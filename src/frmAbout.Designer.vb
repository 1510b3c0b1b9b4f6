<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.ObvotixSysInfo1 = New OBVOTIX.OBVOTIXSysInfo()
        Me.mnu = New System.Windows.Forms.MenuStrip()
        Me.mnuAppFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppEmail = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppOnlineSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ObvotixSysInfo1
        '
        Me.ObvotixSysInfo1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObvotixSysInfo1.ApplicationID = "PCJIMS Drop Box"
        Me.ObvotixSysInfo1.Description = "PC/JIMS Drop Box is a Microsoft Windows interface to the Contoso Systems" & _
            " JIMS AS400 applicaiton."
        Me.ObvotixSysInfo1.Location = New System.Drawing.Point(4, 25)
        Me.ObvotixSysInfo1.MinimumSize = New System.Drawing.Size(445, 311)
        Me.ObvotixSysInfo1.Name = "ObvotixSysInfo1"
        Me.ObvotixSysInfo1.Picture = CType(resources.GetObject("ObvotixSysInfo1.Picture"), System.Drawing.Image)
        Me.ObvotixSysInfo1.Size = New System.Drawing.Size(462, 329)
        Me.ObvotixSysInfo1.TabIndex = 0
        Me.ObvotixSysInfo1.Title = "PCJIMS Drop Box"
        Me.ObvotixSysInfo1.Version = "1.0.0"
        '
        'mnu
        '
        Me.mnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppFile, Me.mnuAppHelp})
        Me.mnu.Location = New System.Drawing.Point(0, 0)
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(468, 24)
        Me.mnu.TabIndex = 1
        Me.mnu.Text = "File"
        '
        'mnuAppFile
        '
        Me.mnuAppFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppFileExit})
        Me.mnuAppFile.Name = "mnuAppFile"
        Me.mnuAppFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuAppFile.Text = "&File"
        '
        'mnuAppFileExit
        '
        Me.mnuAppFileExit.Name = "mnuAppFileExit"
        Me.mnuAppFileExit.Size = New System.Drawing.Size(92, 22)
        Me.mnuAppFileExit.Text = "E&xit"
        '
        'mnuAppHelp
        '
        Me.mnuAppHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppEmail, Me.mnuAppOnlineSupport})
        Me.mnuAppHelp.Name = "mnuAppHelp"
        Me.mnuAppHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuAppHelp.Text = "&Help"
        '
        'mnuAppEmail
        '
        Me.mnuAppEmail.Name = "mnuAppEmail"
        Me.mnuAppEmail.Size = New System.Drawing.Size(154, 22)
        Me.mnuAppEmail.Text = "&E-Mail Us"
        '
        'mnuAppOnlineSupport
        '
        Me.mnuAppOnlineSupport.Name = "mnuAppOnlineSupport"
        Me.mnuAppOnlineSupport.Size = New System.Drawing.Size(154, 22)
        Me.mnuAppOnlineSupport.Text = "&Online Support"
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(468, 358)
        Me.Controls.Add(Me.mnu)
        Me.Controls.Add(Me.ObvotixSysInfo1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAbout"
        Me.Text = "About"
        Me.mnu.ResumeLayout(False)
        Me.mnu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ObvotixSysInfo1 As OBVOTIX.OBVOTIXSysInfo
    Friend WithEvents mnu As MenuStrip
    Friend WithEvents mnuAppFile As ToolStripMenuItem
    Friend WithEvents mnuAppFileExit As ToolStripMenuItem
    Friend WithEvents mnuAppHelp As ToolStripMenuItem
    Friend WithEvents mnuAppEmail As ToolStripMenuItem
    Friend WithEvents mnuAppOnlineSupport As ToolStripMenuItem
End Class
