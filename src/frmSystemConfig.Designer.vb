<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSystemConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSystemConfig))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblRepoSystem = New System.Windows.Forms.Label()
        Me.txtDefaultPath = New System.Windows.Forms.TextBox()
        Me.btnOpenDefault = New System.Windows.Forms.Button()
        Me.lblOffice = New System.Windows.Forms.Label()
        Me.cboOffice = New OBVOTIX.OBVOTIXComboBox()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(11, 119)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(338, 25)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(11, 88)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(338, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblRepoSystem
        '
        Me.lblRepoSystem.AutoSize = True
        Me.lblRepoSystem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepoSystem.Location = New System.Drawing.Point(11, 43)
        Me.lblRepoSystem.Name = "lblRepoSystem"
        Me.lblRepoSystem.Size = New System.Drawing.Size(119, 13)
        Me.lblRepoSystem.TabIndex = 2
        Me.lblRepoSystem.Text = "Imaging repository path:"
        '
        'txtDefaultPath
        '
        Me.txtDefaultPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDefaultPath.Location = New System.Drawing.Point(41, 60)
        Me.txtDefaultPath.Name = "txtDefaultPath"
        Me.txtDefaultPath.Size = New System.Drawing.Size(274, 20)
        Me.txtDefaultPath.TabIndex = 3
        '
        'btnOpenDefault
        '
        Me.btnOpenDefault.Image = CType(resources.GetObject("btnOpenDefault.Image"), System.Drawing.Image)
        Me.btnOpenDefault.Location = New System.Drawing.Point(321, 59)
        Me.btnOpenDefault.Name = "btnOpenDefault"
        Me.btnOpenDefault.Size = New System.Drawing.Size(30, 23)
        Me.btnOpenDefault.TabIndex = 4
        Me.btnOpenDefault.UseVisualStyleBackColor = True
        '
        'lblOffice
        '
        Me.lblOffice.AutoSize = True
        Me.lblOffice.Location = New System.Drawing.Point(11, 16)
        Me.lblOffice.Name = "lblOffice"
        Me.lblOffice.Size = New System.Drawing.Size(38, 13)
        Me.lblOffice.TabIndex = 0
        Me.lblOffice.Text = "Office:"
        '
        'cboOffice
        '
        Me.cboOffice.GridXML = resources.GetString("cboOffice.GridXML")
        Me.cboOffice.Location = New System.Drawing.Point(65, 12)
        Me.cboOffice.Name = "cboOffice"
        Me.cboOffice.Size = New System.Drawing.Size(143, 20)
        Me.cboOffice.TabIndex = 1
        Me.cboOffice.ValueField = "1"
        '
        'frmSystemConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 158)
        Me.Controls.Add(Me.lblOffice)
        Me.Controls.Add(Me.lblRepoSystem)
        Me.Controls.Add(Me.txtDefaultPath)
        Me.Controls.Add(Me.btnOpenDefault)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cboOffice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSystemConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Config"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblRepoSystem As System.Windows.Forms.Label
    Friend WithEvents txtDefaultPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenDefault As System.Windows.Forms.Button
    Friend WithEvents lblOffice As System.Windows.Forms.Label
    Friend WithEvents cboOffice As OBVOTIX.OBVOTIXComboBox
End Class
