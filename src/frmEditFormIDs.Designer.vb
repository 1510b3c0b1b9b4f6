<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFormIDs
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditFormIDs))
        Me.lblFilingTypes = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblFormIDs = New System.Windows.Forms.Label()
        Me.mnuPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopupDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtFormID = New OBVOTIXAlphamericBox(Me.components)
        Me.txtDocName = New OBVOTIXAlphamericBox(Me.components)
        Me.lblFormName = New System.Windows.Forms.Label()
        Me.dlblFilingType = New OBVOTIXDataLabel()
        Me.mnuPopup.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFilingTypes
        '
        Me.lblFilingTypes.Location = New System.Drawing.Point(10, 15)
        Me.lblFilingTypes.Name = "lblFilingTypes"
        Me.lblFilingTypes.Size = New System.Drawing.Size(84, 13)
        Me.lblFilingTypes.TabIndex = 0
        Me.lblFilingTypes.Text = "Filing type:"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(13, 141)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(592, 25)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(13, 110)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(592, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblFormIDs
        '
        Me.lblFormIDs.Location = New System.Drawing.Point(10, 47)
        Me.lblFormIDs.Name = "lblFormIDs"
        Me.lblFormIDs.Size = New System.Drawing.Size(74, 13)
        Me.lblFormIDs.TabIndex = 2
        Me.lblFormIDs.Text = "Form ID:"
        '
        'mnuPopup
        '
        Me.mnuPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopupDelete})
        Me.mnuPopup.Name = "mnuPopup"
        Me.mnuPopup.Size = New System.Drawing.Size(108, 26)
        Me.mnuPopup.Text = "mnuPopup"
        '
        'mnuPopupDelete
        '
        Me.mnuPopupDelete.Name = "mnuPopupDelete"
        Me.mnuPopupDelete.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopupDelete.Text = "Delete"
        '
        'txtFormID
        '
        Me.txtFormID.AllowPeriods = True
        Me.txtFormID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtFormID.FormatString = Nothing
        Me.txtFormID.Location = New System.Drawing.Point(103, 43)
        Me.txtFormID.MaxLength = 20
        Me.txtFormID.Name = "txtFormID"
        Me.txtFormID.Size = New System.Drawing.Size(122, 20)
        Me.txtFormID.TabIndex = 3
        '
        'txtDocName
        '
        Me.txtDocName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDocName.FormatString = Nothing
        Me.txtDocName.Location = New System.Drawing.Point(103, 75)
        Me.txtDocName.MaxLength = 70
        Me.txtDocName.Name = "txtDocName"
        Me.txtDocName.Size = New System.Drawing.Size(500, 20)
        Me.txtDocName.TabIndex = 5
        '
        'lblFormName
        '
        Me.lblFormName.Location = New System.Drawing.Point(10, 79)
        Me.lblFormName.Name = "lblFormName"
        Me.lblFormName.Size = New System.Drawing.Size(89, 13)
        Me.lblFormName.TabIndex = 4
        Me.lblFormName.Text = "Form name:"
        '
        'dlblFilingType
        '
        Me.dlblFilingType.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dlblFilingType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dlblFilingType.Location = New System.Drawing.Point(103, 11)
        Me.dlblFilingType.Name = "dlblFilingType"
        Me.dlblFilingType.Size = New System.Drawing.Size(327, 20)
        Me.dlblFilingType.TabIndex = 1
        '
        'frmEditFormIDs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(610, 175)
        Me.Controls.Add(Me.dlblFilingType)
        Me.Controls.Add(Me.lblFormName)
        Me.Controls.Add(Me.txtDocName)
        Me.Controls.Add(Me.txtFormID)
        Me.Controls.Add(Me.lblFormIDs)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblFilingTypes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditFormIDs"
        Me.Text = "Edit Form ID"
        Me.mnuPopup.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFilingTypes As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblFormIDs As System.Windows.Forms.Label
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopupDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtFormID As obvotix.OBVOTIXAlphamericBox
    Friend WithEvents txtDocName As OBVOTIX.OBVOTIXAlphamericBox
    Friend WithEvents lblFormName As System.Windows.Forms.Label
    Friend WithEvents dlblFilingType As obvotix.OBVOTIXDataLabel
End Class
