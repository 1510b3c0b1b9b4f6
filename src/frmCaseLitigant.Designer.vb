Imports C1.Win.C1FlexGrid
Imports OBVOTIX.OBVOTIXLibrary
Imports OBVOTIX.OBVOTIXLibrary.OBVOTIXGlobalFunctions
Imports OBVOTIX.OBVOTIXLibrary.JIMSData
Imports OBVOTIX.OBVOTIXLibrary.DefaultSettings
Imports OBVOTIX.OBVOTIXLibrary.OrderDatabaseServer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCaseLitigant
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCaseLitigant))
        Me.CaseNum = New OBVOTIXCaseNumberControls.OBVOTIXCaseNumber()
        Me.lblCaseNum = New System.Windows.Forms.Label()
        Me.grd = New OBVOTIX.OBVOTIXGrid()
        Me.lblLitigant = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblDocument = New System.Windows.Forms.Label()
        Me.txtDocPath = New System.Windows.Forms.TextBox()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CaseNum
        '
        Me.CaseNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CaseNum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CaseNum.Location = New System.Drawing.Point(122, 65)
        Me.CaseNum.MaximumSize = New System.Drawing.Size(155, 20)
        Me.CaseNum.MinimumSize = New System.Drawing.Size(155, 20)
        Me.CaseNum.Name = "CaseNum"
        Me.CaseNum.ShowLitigantFields = False
        Me.CaseNum.Size = New System.Drawing.Size(155, 20)
        Me.CaseNum.TabIndex = 3
        Me.CaseNum.TextBackColor = System.Drawing.SystemColors.Window
        '
        'lblCaseNum
        '
        Me.lblCaseNum.Location = New System.Drawing.Point(10, 65)
        Me.lblCaseNum.Name = "lblCaseNum"
        Me.lblCaseNum.Size = New System.Drawing.Size(106, 20)
        Me.lblCaseNum.TabIndex = 2
        Me.lblCaseNum.Text = "Enter case number:"
        '
        'grd
        '
        Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
        Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd.ForeColor = System.Drawing.Color.Black
        Me.grd.Location = New System.Drawing.Point(122, 103)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grd.Size = New System.Drawing.Size(334, 241)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 5
        Me.grd.UseCompatibleTextRendering = True
        '
        'lblLitigant
        '
        Me.lblLitigant.Location = New System.Drawing.Point(10, 103)
        Me.lblLitigant.Name = "lblLitigant"
        Me.lblLitigant.Size = New System.Drawing.Size(88, 17)
        Me.lblLitigant.TabIndex = 4
        Me.lblLitigant.Text = "Select litigant:"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(10, 391)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(444, 25)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(10, 360)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(444, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDocument
        '
        Me.lblDocument.Location = New System.Drawing.Point(10, 17)
        Me.lblDocument.Name = "lblDocument"
        Me.lblDocument.Size = New System.Drawing.Size(88, 13)
        Me.lblDocument.TabIndex = 0
        Me.lblDocument.Text = "Document:"
        '
        'txtDocPath
        '
        Me.txtDocPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDocPath.Enabled = False
        Me.txtDocPath.Location = New System.Drawing.Point(122, 12)
        Me.txtDocPath.Multiline = True
        Me.txtDocPath.Name = "txtDocPath"
        Me.txtDocPath.Size = New System.Drawing.Size(330, 40)
        Me.txtDocPath.TabIndex = 1
        '
        'frmCaseLitigant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(465, 426)
        Me.Controls.Add(Me.txtDocPath)
        Me.Controls.Add(Me.lblDocument)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblLitigant)
        Me.Controls.Add(Me.grd)
        Me.Controls.Add(Me.lblCaseNum)
        Me.Controls.Add(Me.CaseNum)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(481, 464)
        Me.Name = "frmCaseLitigant"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Case Number and Litigants"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CaseNum As OBVOTIXCaseNumberControls.OBVOTIXCaseNumber
    Friend WithEvents lblCaseNum As System.Windows.Forms.Label
    Friend WithEvents grd As OBVOTIX.OBVOTIXGrid
    Friend WithEvents lblLitigant As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDocument As System.Windows.Forms.Label
    Friend WithEvents txtDocPath As System.Windows.Forms.TextBox
End Class
